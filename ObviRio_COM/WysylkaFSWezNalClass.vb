Imports ZestManLib
Imports System
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Add-in entry point: the host calls Wykonaj, which starts the separate executable found in the
''' same folder as this DLL.
''' </summary>
Public Class WysylkaFSWezNalClass
    Implements ZestManLib.IZestawienieWlasne

    Private Const NazwaPlikuEXE = "ObviRio"
    Private Const NazwaClass = "WysylkaFSWezNalClass"
    Private Const NazwaAssmebly = "ObviRio_COM"
    Private Const NazwaZestawieniaCOM = "Wysyłka Faktur Wezwań Należności dla Subiekta GT/Navireo"
    Private Const OpisZestawieniaCOM = "Program umożliwia automatyczną wysyłkę mailem dokumentów sprzedaży (FS/KFS/PAi/WZ/KM), Informacji o należnościach, Wezwań do zapłaty, Malingu. Brenwick Systems 2021 http://www.brenwick.example"
    Private Const CzyMoznaUruchamiacWielokrotnie = False

    ''' <summary>
    ''' Shared, so every Wykonaj call overwrites the connection data from the previous one.
    ''' </summary>
    Public Shared GTStruct As GT_COM.StructBazaSQL

    ''' <summary>
    ''' Nazwa zestawienia używając polskich znaków, jakie będzie wyświetlane w programie
    ''' </summary>
    ReadOnly Property Nazwa As String Implements ZestManLib.IZestawienieWlasne.Nazwa
        Get
            Dim a As String = NazwaZestawieniaCOM
            Return a
        End Get
    End Property

    ''' <summary>
    ''' Opis zestawienia
    ''' </summary>
    ReadOnly Property Opis As String Implements ZestManLib.IZestawienieWlasne.Opis
        Get
            Dim a As String = OpisZestawieniaCOM
            Return a
        End Get
    End Property

    ReadOnly Property Programy As Integer Implements ZestManLib.IZestawienieWlasne.Programy
        Get
            Dim a As Integer = 4097
            Return a
        End Get
    End Property
    Sub Wykonaj(ByVal pZestawienieComDane As ZestManLib.IZestawienieComDane) Implements ZestManLib.IZestawienieWlasne.Wykonaj
        Dim plik As String
        Dim Nazwapliku As String = NazwaPlikuEXE & ".exe"
        Dim parametrysplitX(9) As String
        Dim i As Short
        Dim Parametr As String

        Try

            GTStruct = GT_COM.GTConnection(pZestawienieComDane)

            ' If the connection cannot be set up, the error is reported and no program is started.
            If GTStruct.InitOK = False Then
                blad("Bład uruchomienia połączenia z bazą Insert GT", Nothing, Nothing, Nothing)
                Exit Sub
            End If

            parametrysplitX(0) = pZestawienieComDane.MagazynId.ToString()
            parametrysplitX(1) = GTStruct.GTUserId.ToString()
            parametrysplitX(2) = GTStruct.GTUserNazwiskoImie
            parametrysplitX(3) = GTStruct.GTUserHaslo
            parametrysplitX(4) = IIf(GTStruct.WinAuth = True, "1", "0")
            parametrysplitX(5) = GTStruct.SqlBaza
            parametrysplitX(6) = GTStruct.SqlSrv
            parametrysplitX(7) = GTStruct.SqlLogin
            parametrysplitX(8) = PassCode(GTStruct.SqlHaslo)

            Parametr = ""

            ' Fields are joined by position with no names, each followed by Chr(&HFE), the last
            ' one included, so their order must stay as written.
            For i = 0 To 8
                Parametr = Parametr & parametrysplitX(i) & Chr(&HFE)
            Next

            ' The joined text is encoded so that it can be passed as one line.
            Parametr = Str2Hex(Parametr, 2)

            plik = GT_COM.DllFileName(NazwaAssmebly & "." & NazwaClass)

            ' The executable is looked up beside the DLL that is registered for this class, not in
            ' the working directory.
            plik = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(plik), Nazwapliku)

            If File.Exists(plik) Then
                ' The parameter holds the passwords, so it goes to the program's standard input, which
                ' other processes cannot read; the command line carries only its suffix.
                Using Proces As Process = Process.Start(New ProcessStartInfo(plik, "TzG3") With {.UseShellExecute = False, .RedirectStandardInput = True})
                    Proces.StandardInput.WriteLine(Parametr & "TzG3")
                    Proces.StandardInput.Close()
                End Using
            Else
                blad("Brak pliku z programem głównym", Nothing, Nothing, Nothing)
            End If

        Catch ex As Exception
            blad("Błąd w pliku COM", ex, Nothing, Nothing)

        End Try
    End Sub
End Class
