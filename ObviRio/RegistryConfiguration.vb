Imports Microsoft.Win32

Public Class RegistryConfiguration
    Dim Inited As Boolean = False
    Dim Projekt As String
    Dim RegHKLM As Boolean

    ''' <summary>
    ''' Konstruktor klasy - może (opcjonalnie) zainicjować od razu odczyt / zapis do rejestru
    ''' </summary>
    ''' <param name="NazwaProjektuKrotka">Opcjonalnie: Nazwa projektu (w rejestrze będzie podkluczem klucza producenta w gałęzi SOFTWARE)</param>
    ''' <param name="HKLM">Czy ma być ustawione na HKEY_LOCAL_MACHINE = True, czy na HKEY_CURRENT_USER = False - przy HKLM trzeba mieć odpowiednie uprawnienia (UAC)</param>
    Public Sub New(Optional ByVal NazwaProjektuKrotka As String = "", Optional ByVal HKLM As Boolean = False)
        'jeśli już jest nazwa projektu, to init
        If NazwaProjektuKrotka.Trim.Length > 0 Then
            Init(NazwaProjektuKrotka, HKLM)
        End If
    End Sub

    ''' <summary>
    ''' Jeśli nie podano go wcześniej w konstruktorze klasy, to inicjujemy podając nazwę projektu i HKLM/HKCU informację
    ''' </summary>
    ''' <param name="NazwaProjektuKrotka">Nazwa projektu (w rejestrze będzie podkluczem klucza producenta w gałęzi SOFTWARE)</param>
    ''' <param name="HKLM">Czy ma być ustawione na HKEY_LOCAL_MACHINE = True, czy na HKEY_CURRENT_USER = False - przy HKLM trzeba mieć odpowiednie uprawnienia (UAC)</param>
    Public Sub Init(ByVal NazwaProjektuKrotka As String, ByVal HKLM As Boolean)
        ' Unlike the constructor, no Trim is done, so a name made only of spaces is accepted here.
        ' A later call replaces the project and hive.
        If NazwaProjektuKrotka.Length > 0 Then
            Projekt = NazwaProjektuKrotka
            RegHKLM = HKLM
            Inited = True
        End If
    End Sub

    ''' <summary>
    ''' Zapisuje do rejestru, w gałęzi przewidzianej dla projektu dany klucz i wartość 
    ''' </summary>
    ''' <param name="RegistryKey">KLUCZ</param>
    ''' <param name="RegValue">WARTOŚĆ dla klucza</param>
    ''' <returns>True / False w zależności od powodzenia</returns>
    Public Function WriteRegConfigKey(ByVal RegistryKey As String, ByVal RegValue As Object) As Boolean
        'domyślnie false
        Dim FuncResult As Boolean = False

        Dim RegistrySub As Microsoft.Win32.RegistryKey
        Dim RegistrySub2 As Microsoft.Win32.RegistryKey

        If Inited Then
            Try
                'czy jest klucz, jak nie to dodaj
                If Me.CheckRegKey("SOFTWARE\\VELDORA SOFT\\" & Projekt) = False Then

                    If RegHKLM Then
                        RegistrySub2 = Registry.LocalMachine.OpenSubKey("SOFTWARE", True)
                    Else
                        RegistrySub2 = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
                    End If

                    ' The vendor key is created first and the handle closed, then reopened to
                    ' create the project key. When both exist, CreateSubKey only opens them.
                    RegistrySub = RegistrySub2.CreateSubKey("VELDORA SOFT")
                    RegistrySub.Close()
                    RegistrySub2.Close()

                    'otwieramy ponownie, by zapisać podklucz projektu
                    If RegHKLM Then
                        RegistrySub2 = Registry.LocalMachine.OpenSubKey("SOFTWARE\\VELDORA SOFT", True)
                    Else
                        RegistrySub2 = Registry.CurrentUser.OpenSubKey("SOFTWARE\\VELDORA SOFT", True)
                    End If

                    RegistrySub = RegistrySub2.CreateSubKey(Projekt)
                    RegistrySub.SetValue(RegistryKey, RegValue)
                    RegistrySub.Close()
                    RegistrySub2.Close()
                Else
                    'klucz jest, zapisujemy dane dla projektu
                    If RegHKLM Then
                        RegistrySub2 = Registry.LocalMachine.OpenSubKey("Software\\VELDORA SOFT\\" & Projekt, True)
                    Else
                        RegistrySub2 = Registry.CurrentUser.OpenSubKey("Software\\VELDORA SOFT\\" & Projekt, True)
                    End If
                    RegistrySub2.SetValue(RegistryKey, RegValue)
                    RegistrySub2.Close()
                End If

                'zwracany rezultat
                FuncResult = True

            Catch ex As Exception

            End Try

        End If

        ' Returns False when Init has not succeeded, or when any step throws, for example writing
        ' under HKLM without elevation.
        Return FuncResult

    End Function

    ''' <summary>
    ''' Odczytuje wartość dla klucza z podkatalogu projektu (przy braku wpisu zapisuje i zwraca wartość domyślną)
    ''' </summary>
    ''' <param name="RegistryKey">KLUCZ</param>
    ''' <param name="DefaultValue">Wartość domyślna jeśli nie ma jeszcze wpisu</param>
    Public Function ReadRegConfigKey(ByVal RegistryKey As String, ByVal DefaultValue As String) As String
        ' Stays "" when the object is not initialised.
        Dim FuncResult As String = ""
        Dim RegistrySub As Microsoft.Win32.RegistryKey

        If Inited Then
            Try
                If RegHKLM Then
                    RegistrySub = Registry.LocalMachine.OpenSubKey("Software\\VELDORA SOFT\\" & Projekt, False)
                Else
                    RegistrySub = Registry.CurrentUser.OpenSubKey("Software\\VELDORA SOFT\\" & Projekt, False)
                End If

                If Not RegistrySub Is Nothing Then
                    FuncResult = RegistrySub.GetValue(RegistryKey, "1__!__1")
                    RegistrySub.Close()
                Else
                    FuncResult = "1__!__1"
                End If

                ' The marker stands for "no value". A stored string equal to it, even with
                ' surrounding spaces, is also taken as missing, so it is overwritten with
                ' DefaultValue.
                If FuncResult.ToString.Trim = "1__!__1" Then
                    Me.WriteRegConfigKey(RegistryKey, DefaultValue)
                    FuncResult = DefaultValue
                End If

            Catch ex As Exception
                If Not RegistrySub Is Nothing Then RegistrySub.Close()
                FuncResult = DefaultValue
            End Try

        End If

        Return FuncResult
    End Function

    ''' <summary>
    ''' Odczytuje wartość liczbową dla klucza z podkatalogu projektu (przy braku wpisu zapisuje i zwraca wartość domyślną)
    ''' </summary>
    ''' <param name="RegistryKey">KLUCZ</param>
    ''' <param name="DefaultValue">Wartość domyślna jeśli nie ma jeszcze wpisu</param>
    Public Function ReadRegConfigKey(ByVal RegistryKey As String, ByVal DefaultValue As Integer) As Integer
        Dim FuncResult As Integer = 0
        Dim RegistrySub As Microsoft.Win32.RegistryKey

        If Inited Then
            Try
                If RegHKLM Then
                    RegistrySub = Registry.LocalMachine.OpenSubKey("Software\\VELDORA SOFT\\" & Projekt, False)
                Else
                    RegistrySub = Registry.CurrentUser.OpenSubKey("Software\\VELDORA SOFT\\" & Projekt, False)
                End If

                ' When the project key does not exist, RegistrySub is Nothing and this call
                ' throws. The Catch then returns DefaultValue without storing it. A stored value
                ' that cannot be converted to Integer ends the same way.
                FuncResult = RegistrySub.GetValue(RegistryKey, 987576931)
                RegistrySub.Close()
                ' A stored value that happens to equal 987576931 is taken as missing and
                ' overwritten with DefaultValue.
                If FuncResult = 987576931 Then
                    Me.WriteRegConfigKey(RegistryKey, DefaultValue)
                    FuncResult = DefaultValue
                End If

            Catch ex As Exception
                ' Like the string overload, this one falls back to DefaultValue on error.
                FuncResult = DefaultValue
            End Try

        End If

        Return FuncResult
    End Function

    Private Function CheckRegKey(ByVal RegistryKey As String) As Boolean
        'domyślnie false
        Dim FuncResult As Boolean = False

        'sprawdz czy jest
        Dim RegistrySub As Microsoft.Win32.RegistryKey

        Try
            If RegHKLM Then
                RegistrySub = Registry.LocalMachine.OpenSubKey(RegistryKey, False)
            Else
                RegistrySub = Registry.CurrentUser.OpenSubKey(RegistryKey, False)
            End If

            If Not RegistrySub Is Nothing Then
                ' The value read here is discarded. The result depends only on whether the key
                ' could be opened.
                RegistrySub.GetValue("Wartosc", "brak")
                RegistrySub.Close()
                FuncResult = True
            End If

        Catch ex As Exception

        End Try

        Return FuncResult
    End Function

End Class
