Imports Microsoft.Win32

''' <summary>
''' Connection data of the host's open company and the lookup of the DLL registered for the
''' add-in class.
''' </summary>
Public Class GT_COM
    ''' <summary>
    ''' Copies the host's connection data and operator. InitOK is False when the host handed no
    ''' server, database or operator, as the program could not log in without them.
    ''' </summary>
    Public Shared Function GTConnection(d As ZestManLib.IZestawienieComDane) As StructBazaSQL
        Dim s As New StructBazaSQL
        If d Is Nothing Then Return s
        s.SqlSrv = If(d.Serwer, "").Trim
        s.SqlBaza = If(d.Baza, "").Trim
        s.WinAuth = d.AutentykacjaWindows
        s.SqlLogin = If(s.WinAuth, "", If(d.Login, ""))
        s.SqlHaslo = If(s.WinAuth, "", If(d.Haslo, ""))
        s.GTUserId = d.UzytkownikId
        s.GTUserNazwiskoImie = If(d.UzytkownikNazwa, "")
        s.GTUserHaslo = If(d.UzytkownikHaslo, "")
        s.InitOK = s.SqlSrv <> "" AndAlso s.SqlBaza <> "" AndAlso s.GTUserId > 0
        Return s
    End Function

    ''' <summary>
    ''' Path of the DLL registered for the COM class ProgId (its CodeBase or InprocServer32 under
    ''' HKEY_CLASSES_ROOT). Where the class is not registered (no COM registry, as under Mono),
    ''' the file of the loaded assembly that holds the type of that full name. "" when not found.
    ''' </summary>
    Public Shared Function DllFileName(ProgId As String) As String
        Try
            Using k As RegistryKey = Registry.ClassesRoot.OpenSubKey(ProgId & "\CLSID")
                Dim clsid As String = If(k Is Nothing, Nothing, CStr(k.GetValue("")))
                If Not String.IsNullOrEmpty(clsid) Then
                    Using s As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID\" & clsid & "\InprocServer32")
                        Dim p As String = If(s Is Nothing, Nothing, CStr(If(s.GetValue("CodeBase"), s.GetValue(""))))
                        If Not String.IsNullOrEmpty(p) Then Return If(p.StartsWith("file:", StringComparison.OrdinalIgnoreCase), New Uri(p).LocalPath, p)
                    End Using
                End If
            End Using
        Catch ex As Exception
        End Try
        For Each a As Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
            If a.GetType(ProgId, False) IsNot Nothing AndAlso Not String.IsNullOrEmpty(a.Location) Then Return a.Location
        Next
        Return ""
    End Function

    Public Structure StructBazaSQL
        Public InitOK As Boolean
        Public GTUserId As Integer
        Public GTUserNazwiskoImie As String
        Public GTUserHaslo As String
        Public WinAuth As Boolean
        Public SqlBaza As String
        Public SqlSrv As String
        Public SqlLogin As String
        Public SqlHaslo As String
    End Structure
End Class
