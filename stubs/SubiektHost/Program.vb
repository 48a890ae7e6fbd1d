' Stand-in for the host's part of an add-in call (Subiekt GT calling a "zestawienie własne"):
' creates the add-in by its ProgId, shows its name and calls Wykonaj with the connection of the
' open company and the logged-in operator. The data come from OBVIRIO_SQLSRV, OBVIRIO_SQLLOGIN,
' OBVIRIO_SQLPASS, OBVIRIO_SQLDB, OBVIRIO_MAGAZYN, OBVIRIO_GTUSERID, OBVIRIO_GTUSER and
' OBVIRIO_GTHASLO (the operator password as pd_Uzytkownik.uz_Haslo stores it). Without COM
' registration the add-in is loaded from OBVIRIO_COM_DLL, by default the add-in's build folder
' (ObviRio_COM/bin/<configuration>/net48), where ObviRio.exe and its libraries sit beside it.
' Like the host, it stays open until the program that the add-in started has ended.
Imports ZestManLib

Module Program
    Private Class DaneHosta
        Implements IZestawienieComDane
        Private Shared Function Env(Nazwa As String, Domyslna As String) As String
            Return If(Environment.GetEnvironmentVariable(Nazwa), Domyslna)
        End Function
        Public ReadOnly Property MagazynId As Integer = CInt(Env("OBVIRIO_MAGAZYN", "1")) Implements IZestawienieComDane.MagazynId
        Public ReadOnly Property Serwer As String = Env("OBVIRIO_SQLSRV", "127.0.0.1,14330") Implements IZestawienieComDane.Serwer
        Public ReadOnly Property Baza As String = Env("OBVIRIO_SQLDB", "subiekt_test") Implements IZestawienieComDane.Baza
        Public ReadOnly Property AutentykacjaWindows As Boolean = False Implements IZestawienieComDane.AutentykacjaWindows
        Public ReadOnly Property Login As String = Env("OBVIRIO_SQLLOGIN", "sa") Implements IZestawienieComDane.Login
        Public ReadOnly Property Haslo As String = Env("OBVIRIO_SQLPASS", "") Implements IZestawienieComDane.Haslo
        Public ReadOnly Property UzytkownikId As Integer = CInt(Env("OBVIRIO_GTUSERID", "1")) Implements IZestawienieComDane.UzytkownikId
        Public ReadOnly Property UzytkownikNazwa As String = Env("OBVIRIO_GTUSER", "Kowalski Jan") Implements IZestawienieComDane.UzytkownikNazwa
        Public ReadOnly Property UzytkownikHaslo As String = Env("OBVIRIO_GTHASLO", "004F005900200031") Implements IZestawienieComDane.UzytkownikHaslo
    End Class

    Sub Main()
        Const ProgId As String = "ObviRio_COM.WysylkaFSWezNalClass"
        ' A registered COM class is found by its ProgId; without COM registration (Mono) the
        ' add-in's assembly beside this program is loaded instead.
        Dim t As Type = Nothing
        Try
            t = Type.GetTypeFromProgID(ProgId)
        Catch ex As NotImplementedException
        End Try
        If t Is Nothing Then
            Dim bin As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)
            Dim konfiguracja As String = IO.Path.GetFileName(IO.Path.GetDirectoryName(bin))
            Dim dll As String = If(Environment.GetEnvironmentVariable("OBVIRIO_COM_DLL"),
                IO.Path.Combine(bin, "..", "..", "..", "..", "..", "ObviRio_COM", "bin", konfiguracja, "net48", "ObviRio_COM.dll"))
            t = Reflection.Assembly.LoadFrom(IO.Path.GetFullPath(dll)).GetType(ProgId, True)
        End If
        Dim zest As IZestawienieWlasne = CType(Activator.CreateInstance(t), IZestawienieWlasne)
        Console.WriteLine(zest.Nazwa)
        Dim przed As New HashSet(Of Integer)(Process.GetProcesses().Select(Function(p) p.Id))
        zest.Wykonaj(New DaneHosta())
        ' The host stays open while the program the add-in started runs (ObviRio.exe, which under
        ' Mono bears the runtime's name, so it is known as a process new since the call).
        For Each p As Process In Process.GetProcesses().Where(Function(x) Not przed.Contains(x.Id))
            Try
                p.WaitForExit()
            Catch ex As Exception ' the process ended before it was awaited
            End Try
        Next
    End Sub
End Module
