' Stand-in for the KSeF part of InsERT Sfera (the automation of the host program Subiekt GT /
' Navireo): the e-invoice manager EFakturyKSeFManager and its background task OperacjaWTle. Neither
' the host nor the national e-invoice service (KSeF) is on this machine. Plain stand-in: the check
' reads the fields an e-invoice needs from the Subiekt database, "generating" marks the e-invoice
' as made, and "sending" runs on a background thread and records in the database what the host
' records after a send: dok_StatusKSeF, dok_BladKSeF and a ksef_NumerKSeF row (number
' NIP-YYYYMMDD-random hex) joined by dok_NumerKSeFId. Status codes are the program's
' (Form1.strKSeFStatus): 1 to send with e-invoice, 2 being sent, 4 rejected, 5 registered,
' 7 to send (e-invoice to generate), 8 communication error.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Namespace InsERT
    Public Enum StatusKSeFEnum
        gtaStatusKSeFDoWyslania = 7
    End Enum
    Public Enum TrybOczekiwaniaNaNrKSeFEnum : gtaTrybOczekiwaniaNaNrKSeFCzekaj : End Enum

    Partial Public Class Subiekt
        Public ReadOnly Property EFakturyKSeFManager As EFakturyKSeFManager
            Get
                Return New EFakturyKSeFManager(Sesja)
            End Get
        End Property
    End Class
    Partial Public Class Navireo
        Public ReadOnly Property EFakturyKSeFManager As EFakturyKSeFManager
            Get
                Return New EFakturyKSeFManager(Sesja)
            End Get
        End Property
    End Class

    Public Class EFakturyKSeFManager
        Private ReadOnly Sesja As SesjaSfery
        Friend Sub New(S As SesjaSfery)
            Sesja = S
        End Sub

        ''' <summary>Throws, as the host does with a COM error, when the invoice lacks a field the e-invoice needs.</summary>
        Public Sub SprawdzPoprawnoscEFakturyKSeF(DokId As Integer)
            Dim Braki As String = BrakiEFaktury(Sesja, DokId)
            If Braki.Length > 0 Then Throw New COMException("Dokument nie spełnia wymagań e-faktury KSeF. Brak: " & Braki)
        End Sub

        ''' <summary>Makes the e-invoice: the document becomes "to send with e-invoice" (1).</summary>
        Public Sub GenerujEFaktureKSeF(DokId As Integer)
            SprawdzPoprawnoscEFakturyKSeF(DokId)
            Wykonaj(Sesja, "UPDATE dbo.dok__Dokument SET dok_StatusKSeF=1, dok_StatusGeneracjiKSeF=1, dok_BladKSeF=NULL WHERE dok_Id=@P1", DokId)
        End Sub

        ''' <summary>Starts sending the documents in the background; the task waits for the KSeF numbers.</summary>
        Public Function WyslijEFakturyKSeF(DokIds As Integer(), Tryb As TrybOczekiwaniaNaNrKSeFEnum) As OperacjaWTle
            Return New OperacjaWTle(Sesja, DokIds)
        End Function

        ''' <summary>The missing fields of the invoice, comma separated; "" when none.</summary>
        Friend Shared Function BrakiEFaktury(S As SesjaSfery, DokId As Integer) As String
            Dim Dok As DataTable = S.Wybierz("SELECT D.dok_NrPelny, D.dok_DataWyst, A.adr_NIP, (SELECT COUNT(*) FROM dbo.dok_Pozycja WHERE ob_DokHanId=D.dok_Id) AS Pozycji " &
                                             "FROM dbo.dok__Dokument D LEFT JOIN dbo.adr__Ewid A ON A.adr_IdObiektu=D.dok_PlatnikId AND A.adr_TypAdresu=1 WHERE D.dok_Id=@P1", DokId)
            If Dok.Rows.Count = 0 Then Throw New COMException("Nie znaleziono dokumentu o identyfikatorze " & DokId.ToString)
            Dim R As DataRow = Dok.Rows(0)
            Dim Braki As New List(Of String)
            If NIP(S.Wybierz("SELECT adr_NIP FROM dbo.adr__Ewid WHERE adr_TypAdresu=8")).Length = 0 Then Braki.Add("NIP sprzedawcy")
            If Cyfry(R("adr_NIP")).Length <> 10 Then Braki.Add("NIP nabywcy")
            If IsDBNull(R("dok_NrPelny")) OrElse R("dok_NrPelny").ToString.Trim.Length = 0 Then Braki.Add("numer faktury")
            If IsDBNull(R("dok_DataWyst")) Then Braki.Add("data wystawienia")
            If Liczba(R("Pozycji")) = 0 Then Braki.Add("pozycje faktury")
            Return String.Join(", ", Braki)
        End Function

        ''' <summary>The ten digits of the NIP in the first row, or "".</summary>
        Friend Shared Function NIP(DT As DataTable) As String
            Dim N As String = If(DT.Rows.Count = 0, "", Cyfry(DT.Rows(0)(0)))
            Return If(N.Length = 10, N, "")
        End Function

        Private Shared Function Cyfry(Wartosc As Object) As String
            Return If(IsDBNull(Wartosc) OrElse Wartosc Is Nothing, "", New String(Wartosc.ToString.Where(Function(c) Char.IsDigit(c)).ToArray))
        End Function

        Friend Shared Sub Wykonaj(S As SesjaSfery, Polecenie As String, ParamArray Wartosci As Object())
            Using Cmd As New SqlCommand(Polecenie, S.Polaczenie)
                For i As Integer = 0 To Wartosci.Length - 1
                    Cmd.Parameters.AddWithValue("@P" & (i + 1).ToString, If(Wartosci(i), DBNull.Value))
                Next
                Cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' A send running on its own thread. Each document is checked again and either rejected (4,
    ''' with the reason in dok_BladKSeF) or registered (5, with a new KSeF number). Blad holds only
    ''' an error of the task itself.
    ''' </summary>
    Public Class OperacjaWTle
        Private ReadOnly Zamek As New Object
        Private ReadOnly Watek As Threading.Thread
        Private _Zakonczona As Boolean, _Przerwij As Boolean
        Private _Opis As String = "Wysyłka e-faktur do KSeF", _Status As String = "", _Blad As String = ""
        Private Shared ReadOnly Los As New Random

        Friend Sub New(S As SesjaSfery, DokIds As Integer())
            Watek = New Threading.Thread(Sub() Wyslij(S, DokIds)) With {.IsBackground = True}
            Watek.Start()
        End Sub

        Public ReadOnly Property Zakonczona As Boolean
            Get
                SyncLock Zamek
                    Return _Zakonczona
                End SyncLock
            End Get
        End Property
        Public ReadOnly Property Opis As String
            Get
                SyncLock Zamek
                    Return _Opis
                End SyncLock
            End Get
        End Property
        Public ReadOnly Property Status As String
            Get
                SyncLock Zamek
                    Return _Status
                End SyncLock
            End Get
        End Property
        Public ReadOnly Property Blad As String
            Get
                SyncLock Zamek
                    Return _Blad
                End SyncLock
            End Get
        End Property

        ''' <summary>Stops after the document being sent; the rest keep their status.</summary>
        Public Sub Przerwij()
            SyncLock Zamek
                _Przerwij = True
            End SyncLock
            Watek.Join()
        End Sub

        Private Sub Wyslij(S As SesjaSfery, DokIds As Integer())
            Dim Wyslane As Integer = 0
            Try
                For i As Integer = 0 To DokIds.Length - 1
                    SyncLock Zamek
                        If _Przerwij Then Exit For
                        _Status = "dokument " & (i + 1).ToString & " z " & DokIds.Length.ToString
                    End SyncLock
                    If WyslijDokument(S, DokIds(i)) Then Wyslane += 1
                Next
                SyncLock Zamek
                    _Opis = "Zakończono wysyłkę e-faktur do KSeF"
                    _Status = "zarejestrowano " & Wyslane.ToString & " z " & DokIds.Length.ToString
                End SyncLock
            Catch ex As Exception
                SyncLock Zamek
                    _Blad = ex.Message
                End SyncLock
            Finally
                SyncLock Zamek
                    _Zakonczona = True
                End SyncLock
            End Try
        End Sub

        ''' <summary>True when KSeF gave the document a number.</summary>
        Private Shared Function WyslijDokument(S As SesjaSfery, DokId As Integer) As Boolean
            Dim Dok As DataTable = S.Wybierz("SELECT dok_StatusKSeF FROM dbo.dok__Dokument WHERE dok_Id=@P1", DokId)
            If Dok.Rows.Count = 0 Then Throw New COMException("Nie znaleziono dokumentu o identyfikatorze " & DokId.ToString)
            Dim Stan As Integer = CInt(Liczba(Dok.Rows(0)("dok_StatusKSeF")))
            If Not {1, 4, 8}.Contains(Stan) Then
                EFakturyKSeFManager.Wykonaj(S, "UPDATE dbo.dok__Dokument SET dok_BladKSeF=@P1 WHERE dok_Id=@P2", "Dokument nie ma e-faktury do wysłania", DokId)
                Return False
            End If
            EFakturyKSeFManager.Wykonaj(S, "UPDATE dbo.dok__Dokument SET dok_StatusKSeF=2, dok_BladKSeF=NULL WHERE dok_Id=@P1", DokId)
            Dim Braki As String = EFakturyKSeFManager.BrakiEFaktury(S, DokId)
            If Braki.Length > 0 Then
                EFakturyKSeFManager.Wykonaj(S, "UPDATE dbo.dok__Dokument SET dok_StatusKSeF=4, dok_BladKSeF=@P1 WHERE dok_Id=@P2", "Faktura odrzucona przez KSeF. Brak: " & Braki, DokId)
                Return False
            End If
            Dim Hex As String
            SyncLock Los
                Hex = Los.Next(&H1000000).ToString("X6") & Los.Next(&H1000000).ToString("X6") & "-" & Los.Next(256).ToString("X2")
            End SyncLock
            Dim Numer As String = EFakturyKSeFManager.NIP(S.Wybierz("SELECT adr_NIP FROM dbo.adr__Ewid WHERE adr_TypAdresu=8")) & "-" & Date.Today.ToString("yyyyMMdd") & "-" & Hex
            EFakturyKSeFManager.Wykonaj(S, "INSERT INTO dbo.ksef_NumerKSeF (ksefnr_Id, ksefnr_NumerKSeF, ksefnr_DataNadania) SELECT ISNULL(MAX(ksefnr_Id),0)+1, @P1, @P2 FROM dbo.ksef_NumerKSeF", Numer, Date.Now)
            EFakturyKSeFManager.Wykonaj(S, "UPDATE dbo.dok__Dokument SET dok_StatusKSeF=5, dok_BladKSeF=NULL, dok_NumerKSeFId=(SELECT ksefnr_Id FROM dbo.ksef_NumerKSeF WHERE ksefnr_NumerKSeF=@P1) WHERE dok_Id=@P2", Numer, DokId)
            Return True
        End Function
    End Class
End Namespace
