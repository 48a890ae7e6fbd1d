' Creates and migrates the SQL Server tables behind the e-mail sending module, and looks up stored
' HTML templates. TworzTabele builds any missing table with its full current column set. Each
' UpdateTo routine adds the columns of one schema step inside a single transaction on the shared
' Myconn.SqlConn, and terminates the application if that step fails. UpdateTo2_10 and UpdateTo2_20
' call PrzeliczKolejnosc inside their own transaction, so the new order numbers are written or
' discarded together with the column changes. UpdateTo2_00 also moves SMTP account settings from
' the konf and konfMailing configuration objects into KontoEmailKonfiguracja records and blanks
' the old fields.
Imports System.Drawing
Imports System.Net.Mail

Imports MimeKit
Imports MimeKit.Text
Imports MailKit
Imports MailKit.Net
Imports MailKit.Net.Smtp

Imports System.Data.SqlClient
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports iTextSharp.text
Imports iTextSharp.text.pdf


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the htm_Id of the template with the given name and type. It returns -1 when the name
    ''' is null or empty, the query fails, no row matches, or the id is DBNull. If several rows
    ''' share the name and type, ORDER BY htm_Id makes the lowest id win. The name goes through
    ''' str2sqlQuot before being concatenated, while the integer type is appended as text.
    ''' </summary>
    Private Function IdWzorcaTyp(ByVal NazwaWzorca As String, ByVal TypWzorca As Integer) As Integer
        Dim ret As Integer = -1
        Dim TmpTable As New DataTable
        If Not String.IsNullOrEmpty(NazwaWzorca) Then
            If sql_Select(Myconn.SqlConn, True, TmpTable, "SELECT htm_Id FROM dbo.ralsaza_EmailHTMLNal WHERE htm_nazwa=" & str2sqlQuot(NazwaWzorca, False) & " And htm_TypW=" & TypWzorca.ToString & " ORDER BY htm_Id", Nothing, Nothing, 1500, Nothing) AndAlso TmpTable.Rows.Count > 0 Then
                If Not IsDBNull(TmpTable.Rows(0)("htm_id")) Then
                    ret = TmpTable.Rows(0)("htm_id")
                End If
            Else
                ' Reached when the query fails or returns no rows. An empty name skips the lookup
                ' and logs nothing. The caller gets -1, and the log says the default template was
                ' used.
                LogFL.ZapiszLog("BŁĄD Nie znaleziono wymaganego wzorca wysyłki " & NazwaWzorca & ". Użyto domyślnego.", True)
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Adds htm_WezwanieDni and seeds it. Existing rows first get 0 from the column default, then
    ''' rows of template type 3 take the value of konfNal.VInt3.
    ''' </summary>
    Private Sub UpdateTo1_20()
        Dim sqlLis(2) As String
        Dim transakcja As SqlTransaction = Nothing
        Try
            sqlLis(0) = "ALTER TABLE dbo.ralsaza_EmailHTMLNal ADD htm_WezwanieDni int Not NULL CONSTRAINT DF_ralsaza_EmailHTMLNal_htm_WezwanieDni Default 0"
            sqlLis(1) = "ALTER TABLE dbo.ralsaza_EmailHTMLNal Set (LOCK_ESCALATION = TABLE)"
            sqlLis(2) = "UPDATE dbo.ralsaza_EmailHTMLNal Set htm_WezwanieDni= " & konfNal.VInt3.ToString & " WHERE htm_TypW=3"

            ' All statements of the step share one transaction, so when sql_Exec reports a
            ' failure, every statement of this step can be rolled back together.
            transakcja = Myconn.SqlConn.BeginTransaction()
            If sql_Exec(Myconn.SqlConn, True, sqlLis, "Bład aktualizacji bazy danych Do wersji 1.20", transakcja, Nothing, 1500) Then
                transakcja.Commit()
            Else
                ' On failure the step is undone, the connection is closed and End stops the whole
                ' process at once. DoEvents first lets pending window messages be handled.
                transakcja.Rollback()
                Myconn.SqlConn.Close()
                Application.DoEvents()
                End
            End If
        Catch ex As Exception
            ' transakcja is still Nothing if BeginTransaction itself threw, so Rollback is
            ' attempted only once a transaction exists.
            If transakcja IsNot Nothing Then
                transakcja.Rollback()
            End If
            blad("Bład aktualizacj bazy danych Do wersji 1.20", ex, Nothing, Nothing)
            Myconn.SqlConn.Close()
            Application.DoEvents()
            End
        End Try
    End Sub


    ''' <summary>
    ''' Adds the nullable image column eml_Opis to the send log. It follows the same
    ''' commit-or-terminate pattern as UpdateTo1_20.
    ''' </summary>
    Private Sub UpdateTo1_28()
        Dim sqlLis(1) As String
        Dim transakcja As SqlTransaction = Nothing
        Try
            sqlLis(0) = "ALTER TABLE dbo.ralsaza_LogWysylkiEmailNal ADD eml_Opis image NULL"
            sqlLis(1) = "ALTER TABLE dbo.ralsaza_LogWysylkiEmailNal Set (LOCK_ESCALATION = TABLE)"

            transakcja = Myconn.SqlConn.BeginTransaction()
            If sql_Exec(Myconn.SqlConn, True, sqlLis, "Bład aktualizacji bazy danych Do wersji 1.28", transakcja, Nothing, 1500) Then
                transakcja.Commit()
            Else
                transakcja.Rollback()
                Myconn.SqlConn.Close()
                Application.DoEvents()
                End
            End If
        Catch ex As Exception
            If transakcja IsNot Nothing Then
                transakcja.Rollback()
            End If
            blad("Bład aktualizacj bazy danych Do wersji 1.28", ex, Nothing, Nothing)
            Myconn.SqlConn.Close()
            Application.DoEvents()
            End
        End Try
    End Sub

    ''' <summary>
    ''' Renumbers wze_Kolejnosc as 1, 2, 3 and so on, separately inside each (wze_TypW,
    ''' wze_DokDefiniowalnyId) group. It keeps the current relative order, treats a NULL order as 0
    ''' and breaks ties by wze_id. No return type is declared, so it returns an Object holding a
    ''' Boolean, which callers convert implicitly. Both the read and the updates use trans, so
    ''' columns added earlier in the same transaction are visible.
    ''' </summary>
    Friend Shared Function PrzeliczKolejnosc(ByVal PokazBlad As Boolean, ByVal trans As SqlTransaction)
        Dim ret As Boolean
        Dim tabWzorcow As New DataTable
        ret = True

        ' If reading the groups fails, the function returns False without updating anything.
        If sql_Select(Myconn.SqlConn, True, tabWzorcow, "SELECT DISTINCT wze_TypW, wze_DokDefiniowalnyId FROM dbo.ralsaza_EmailFSWzr ORDER BY wze_TypW, wze_DokDefiniowalnyId", "Błąd odczytu typów wzorców wydruku", trans, 1500, Nothing) Then
            For Each wiersz As DataRow In tabWzorcow.Rows
                ' After the first failed update ret stays False, so the remaining groups are
                ' skipped and False is returned.
                If ret Then
                    Dim sql As String
                    ' Example for one group: ids 5, 7 and 9 with wze_Kolejnosc NULL, 2 and 1 sort
                    ' as 5 (0), 9 (1), 7 (2), so they receive 1, 2 and 3. TOP 10000 permits ORDER
                    ' BY inside the derived table. A group with more rows would have only its
                    ' first 10000 renumbered.
                    sql = "UPDATE W SET wze_Kolejnosc=Z.kk FROM dbo.ralsaza_EmailFSWzr W" &
                          " INNER JOIN (SELECT TOP 10000 wze_id, ROW_NUMBER () OVER (ORDER BY wze_TypW, wze_DokDefiniowalnyId, ISNULL (wze_Kolejnosc,0), wze_id) as kk" &
                          " FROM dbo.ralsaza_EmailFSWzr" &
                          " WHERE wze_TypW=" & wiersz("wze_TypW").ToString & " AND wze_DokDefiniowalnyId=" & wiersz("wze_DokDefiniowalnyId").ToString &
                          " ORDER BY wze_TypW, wze_DokDefiniowalnyId, ISNULL (wze_Kolejnosc,0), wze_id) Z ON W.wze_id=Z.wze_id"

                    ' With PokazBlad False no error message is passed to sql_Exec for the updates.
                    ' The earlier read always passes its message.
                    ret = sql_Exec(Myconn.SqlConn, True, sql, If(PokazBlad, "Błąd aktualizacji bazy danych kolejności wzorców", Nothing), trans, Nothing, 1500)
                End If
            Next
        Else
            ret = False
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Adds wze_Kolejnosc and fills it straight away. The commit happens only if both the ALTER
    ''' statements and the renumbering succeed; otherwise the step is rolled back and the
    ''' application ends.
    ''' </summary>
    Private Sub UpdateTo2_10()
        Dim sqlLis(1) As String
        Dim transakcja As SqlTransaction = Nothing
        Try
            sqlLis(0) = "ALTER TABLE dbo.ralsaza_EmailFSWzr ADD wze_Kolejnosc int NULL"
            sqlLis(1) = "ALTER TABLE dbo.ralsaza_EmailFSWzr Set (LOCK_ESCALATION = TABLE)"

            transakcja = Myconn.SqlConn.BeginTransaction()
            Dim ret As Boolean = sql_Exec(Myconn.SqlConn, True, sqlLis, "Bład aktualizacji bazy danych do wersji 2.10", transakcja, Nothing, 1500)
            If ret Then
                ret = PrzeliczKolejnosc(True, transakcja)
            End If
            If ret Then
                transakcja.Commit()
            Else
                transakcja.Rollback()
                Myconn.SqlConn.Close()
                Application.DoEvents()
                End
            End If
        Catch ex As Exception
            If transakcja IsNot Nothing Then
                transakcja.Rollback()
            End If
            blad("Bład aktualizacj bazy danych do wersji 2.10", ex, Nothing, Nothing)
            Myconn.SqlConn.Close()
            Application.DoEvents()
            End
        End Try
    End Sub


    ''' <summary>
    ''' Adds four int and two nvarchar parameter columns, each ALTER followed by the LOCK_ESCALATION
    ''' setting for the table. It then renumbers wze_Kolejnosc again within the same transaction.
    ''' </summary>
    Private Sub UpdateTo2_20()
        Dim sqlLis(11) As String
        Dim transakcja As SqlTransaction = Nothing
        Try
            sqlLis(0) = "ALTER TABLE dbo.ralsaza_EmailFSWzr ADD wze_iPar1 int NULL"
            sqlLis(1) = "ALTER TABLE dbo.ralsaza_EmailFSWzr Set (LOCK_ESCALATION = TABLE)"
            sqlLis(2) = "ALTER TABLE dbo.ralsaza_EmailFSWzr ADD wze_iPar2 int NULL"
            sqlLis(3) = "ALTER TABLE dbo.ralsaza_EmailFSWzr Set (LOCK_ESCALATION = TABLE)"
            sqlLis(4) = "ALTER TABLE dbo.ralsaza_EmailFSWzr ADD wze_iPar3 int NULL"
            sqlLis(5) = "ALTER TABLE dbo.ralsaza_EmailFSWzr Set (LOCK_ESCALATION = TABLE)"
            sqlLis(6) = "ALTER TABLE dbo.ralsaza_EmailFSWzr ADD wze_iPar4 int NULL"
            sqlLis(7) = "ALTER TABLE dbo.ralsaza_EmailFSWzr Set (LOCK_ESCALATION = TABLE)"
            sqlLis(8) = "ALTER TABLE dbo.ralsaza_EmailFSWzr ADD wze_sPar1 [nvarchar] (50) COLLATE Polish_CI_AS NULL"
            sqlLis(9) = "ALTER TABLE dbo.ralsaza_EmailFSWzr Set (LOCK_ESCALATION = TABLE)"
            sqlLis(10) = "ALTER TABLE dbo.ralsaza_EmailFSWzr ADD wze_sPar2 [nvarchar] (255) COLLATE Polish_CI_AS NULL"
            sqlLis(11) = "ALTER TABLE dbo.ralsaza_EmailFSWzr Set (LOCK_ESCALATION = TABLE)"

            transakcja = Myconn.SqlConn.BeginTransaction()
            Dim ret As Boolean = sql_Exec(Myconn.SqlConn, True, sqlLis, "Bład aktualizacji bazy danych do wersji 2.20", transakcja, Nothing, 1500)
            If ret Then
                ret = PrzeliczKolejnosc(True, transakcja)
            End If
            If ret Then
                transakcja.Commit()
            Else
                transakcja.Rollback()
                Myconn.SqlConn.Close()
                Application.DoEvents()
                End
            End If
        Catch ex As Exception
            If transakcja IsNot Nothing Then
                transakcja.Rollback()
            End If
            blad("Bład aktualizacj bazy danych do wersji 2.20", ex, Nothing, Nothing)
            Myconn.SqlConn.Close()
            Application.DoEvents()
            End
        End Try
    End Sub


    ''' <summary>
    ''' Adds account, country, document and SMS columns and fills their defaults (-1 for ids, 0 for
    ''' flags). It then migrates the SMTP settings into KontoEmailKonfiguracja records. Only a
    ''' failure of the table changes aborts the step. Later migration failures are collected in
    ''' info, committed anyway and shown to the user as one message.
    ''' </summary>
    Private Sub UpdateTo2_00()
        Dim sqlLis(15) As String
        Dim transakcja As SqlTransaction = Nothing
        Dim trzeba As Boolean = True
        Dim info As String = ""
        ' konf.VStr7 is captured here because the konf fields are blanked further down. This way
        ' the mailing account created later still receives the original value.
        Dim konfVStr7 As String = konf.VStr7

        Try
            sqlLis(0) = "ALTER TABLE dbo.ralsaza_EmailFSWzr ADD wze_KrajId int NULL"
            sqlLis(1) = "ALTER TABLE dbo.ralsaza_EmailFSWzr Set (LOCK_ESCALATION = TABLE)"
            sqlLis(2) = "ALTER TABLE dbo.ralsaza_EmailFSWzr ADD wze_DokDefiniowalnyId int NULL"
            sqlLis(3) = "ALTER TABLE dbo.ralsaza_EmailFSWzr Set (LOCK_ESCALATION = TABLE)"
            sqlLis(4) = "ALTER TABLE dbo.ralsaza_EmailHTMLNal ADD htm_KontoId int NULL"
            sqlLis(5) = "ALTER TABLE dbo.ralsaza_EmailHTMLNal Set (LOCK_ESCALATION = TABLE)"
            sqlLis(6) = "ALTER TABLE dbo.ralsaza_EmailHTMLNal ADD htm_NieLaczDokumentow int NULL"
            sqlLis(7) = "ALTER TABLE dbo.ralsaza_EmailHTMLNal Set (LOCK_ESCALATION = TABLE)"
            sqlLis(8) = "ALTER TABLE dbo.ralsaza_EmailHTMLNal ADD htm_NieWysylajZalDane bit NULL"
            sqlLis(9) = "ALTER TABLE dbo.ralsaza_EmailHTMLNal Set (LOCK_ESCALATION = TABLE)"
            sqlLis(10) = "ALTER TABLE dbo.ralsaza_EmailHTMLNal ADD htm_NieWysylajEmail bit NULL"
            sqlLis(11) = "ALTER TABLE dbo.ralsaza_EmailHTMLNal Set (LOCK_ESCALATION = TABLE)"
            sqlLis(12) = "ALTER TABLE dbo.ralsaza_EmailHTMLNal ADD htm_SzablonSMSid int NULL"
            sqlLis(13) = "ALTER TABLE dbo.ralsaza_EmailHTMLNal Set (LOCK_ESCALATION = TABLE)"
            ' These UPDATEs run after the ADD statements in the same list, so every existing row
            ' gets explicit values instead of NULL in the new columns.
            sqlLis(14) = "UPDATE dbo.ralsaza_EmailFSWzr Set wze_KrajId=-1, wze_DokDefiniowalnyId=0"
            sqlLis(15) = "UPDATE dbo.ralsaza_EmailHTMLNal Set htm_KontoId=-1, htm_NieLaczDokumentow=0, htm_NieWysylajZalDane=0, htm_NieWysylajEmail=0, htm_SzablonSMSid=-1"

            transakcja = Myconn.SqlConn.BeginTransaction()
            If sql_Exec(Myconn.SqlConn, True, sqlLis, "Bład aktualizacji bazy danych Do wersji 2.00", transakcja, Nothing, 1500) Then
                Dim kx As New KontoEmailKonfiguracja(Myconn.SqlConn, Wspolne_RALSAZA.TypKontaEmail.Systemowy, 0, Nothing)
                ' The encryption flag maps to the RodzajSzyfrowania enum as 1 when konf.VBool5 is
                ' set, otherwise 0. The call runs inside transakcja, so the new account row is
                ' committed or rolled back with the schema changes.
                If kx.DodajPowrawKonfiguracjeEmail(-1, True, konf.VStr2, konf.VStr5, konf.VStr3, konf.VStr4, konf.VInt1, CType(If(konf.VBool5, 1, 0), KontoEmailKonfiguracja.RodzajSzyfrowania), konf.VBool4, konf.VStr7, transakcja, 0) Then
                    konf.VInt1 = kx.EmailIdKonfiguracji
                    konf.VInt6 = kx.EmailIdKonfiguracji
                    konfNal.VInt3 = kx.EmailIdKonfiguracji
                Else
                    ' Even when adding fails, the three settings take whatever EmailIdKonfiguracji
                    ' holds. The error is only recorded in info.
                    konf.VInt1 = kx.EmailIdKonfiguracji
                    konf.VInt6 = kx.EmailIdKonfiguracji
                    konfNal.VInt3 = kx.EmailIdKonfiguracji
                    info &= "Błąd dodawnia konfiguracji konta email głównego" & Wspolne_RALSAZA.NewLine(1)
                End If

                ' The old inline account fields are cleared now that their values live in the
                ' account record. The cleared configuration is then written within the same
                ' transaction.
                konf.VStr2 = ""
                konf.VStr3 = ""
                konf.VStr4 = ""
                konf.VStr5 = ""
                konf.VStr7 = ""
                konf.VInt9 = 3
                konf.VBool4 = False
                konf.VBool5 = False

                If Not konf.WriteConfig(Nothing, transakcja) Then
                    info &= "Błąd zapisu konfiguracji Email konta głownego" & Wspolne_RALSAZA.NewLine(1)
                End If

                If Not konfNal.WriteConfig(Nothing, transakcja) Then
                    info &= "Błąd zapisu konfiguracji Email konta głownego" & Wspolne_RALSAZA.NewLine(1)
                End If
            Else
                ' trzeba False skips the mailing migration and makes the code below throw. Control
                ' then reaches the Catch block, which rolls back and ends the application.
                info &= "Błąd wykonania modyfikacji tabel. "
                trzeba = False
            End If

            If trzeba Then
                ' The mailing account is created only when konfMailing.VBool3 is set. Otherwise,
                ' or when creation fails, konfMailing.VInt1 becomes -1.
                If konfMailing.VBool3 Then
                    Dim kx As New KontoEmailKonfiguracja(Myconn.SqlConn, Wspolne_RALSAZA.TypKontaEmail.Systemowy, 0, Nothing)
                    If kx.DodajPowrawKonfiguracjeEmail(-1, False, konfMailing.VStr2, konfMailing.VStr5, konfMailing.VStr3, konfMailing.VStr4, konfMailing.VInt1, CType(If(konfMailing.VBool1, 1, 0), KontoEmailKonfiguracja.RodzajSzyfrowania), konfMailing.VBool4, konfVStr7, transakcja, 0) Then
                        konfMailing.VInt1 = kx.EmailIdKonfiguracji
                    Else
                        info &= "Błąd dodawnia konfiguracji konta Email Mailingu. " & Wspolne_RALSAZA.NewLine(1)
                        konfMailing.VInt1 = -1
                    End If
                Else
                    konfMailing.VInt1 = -1
                End If
                konfMailing.VStr2 = ""
                konfMailing.VStr3 = ""
                konfMailing.VStr4 = ""
                konfMailing.VStr5 = ""
                konfMailing.VStr1 = ""
                konfMailing.VBool3 = False
                konfMailing.VBool4 = False

                If Not konfMailing.WriteConfig(Nothing, transakcja) Then
                    info &= "Błąd zapisu konfiguracji Email konta mailingu" & Wspolne_RALSAZA.NewLine(1)
                End If

            End If
            ' Reaching here with trzeba True commits even if info holds errors. The user then sees
            ' the collected messages and is asked to fix the e-mail account configuration by hand.
            If trzeba Then
                transakcja.Commit()
                If Not String.IsNullOrEmpty(info) Then
                    blad("Wystąpiły błędy podczas aktualizacji do wersji 2.0" & Wspolne_RALSAZA.NewLine(1) &
                         "Prosze przejrzeć informację o błędach i ręcznie poprawić konfigurację kont Email" & Wspolne_RALSAZA.NewLine(1) & Wspolne_RALSAZA.NewLine(1) & info, Nothing, Nothing, Nothing)
                End If
            Else
                Throw New Exception(info)
            End If
        Catch ex As Exception
            If transakcja IsNot Nothing Then
                transakcja.Rollback()
            End If
            blad("Bład aktualizacj bazy danych Do wersji 2.00", ex, Nothing, Nothing)
            Myconn.SqlConn.Close()
            Application.DoEvents()
            End
        End Try
    End Sub


    ''' <summary>
    ''' Creates any of the three module tables that is missing, with every column the UpdateTo
    ''' routines add, so a new database needs none of those steps. A failed create closes the
    ''' connection, clears all connection pools and ends the application.
    ''' </summary>
    Private Sub TworzTabele()
        Dim TmpTable As New DataTable
        Dim sqlLis(-1) As String
        ' A failing SELECT is taken as the sign that the table is missing, and the drop-if-exists
        ' makes sure CREATE TABLE starts from nothing. TmpTable is reused by each check.
        If Not sql_Select(Myconn.SqlConn, True, TmpTable, "Select * FROM dbo.ralsaza_EmailHTMLNal", Nothing, Nothing, 1500, Nothing) Then
            ReDim sqlLis(-1)
            ' sqlLis was declared empty with (-1). Resizing it to 2 gives two slots, for the drop
            ' and the create statements.
            Array.Resize(sqlLis, 2)
            sqlLis(0) = "If exists (Select * from sysobjects where id = object_id('[dbo].[ralsaza_EmailHTMLNal]') and xtype = 'U') " & vbNewLine
            sqlLis(0) &= "  drop table [dbo].[ralsaza_EmailHTMLNal]"
            sqlLis(1) = "CREATE TABLE [dbo].[ralsaza_EmailHTMLNal] (" & Wspolne_RALSAZA.NewLine(1)
            sqlLis(1) &= " [htm_Id] [int] IDENTITY (1, 1) NOT NULL," & Wspolne_RALSAZA.NewLine(1)
            sqlLis(1) &= " [htm_TypW] [int] NOT NULL," & Wspolne_RALSAZA.NewLine(1)
            sqlLis(1) &= " [htm_Dane] [ntext] COLLATE Polish_CI_AS NULL," & Wspolne_RALSAZA.NewLine(1)
            sqlLis(1) &= " [htm_Temat] [nvarchar] (255) COLLATE Polish_CI_AS NULL," & Wspolne_RALSAZA.NewLine(1)
            sqlLis(1) &= " [htm_Nazwa] [nvarchar] (50) COLLATE Polish_CI_AS NULL," & Wspolne_RALSAZA.NewLine(1)
            sqlLis(1) &= " [htm_Domyslny] [bit] NULL,"
            sqlLis(1) &= " [htm_Dane2] [ntext] COLLATE Polish_CI_AS NULL," & Wspolne_RALSAZA.NewLine(1)
            sqlLis(1) &= " [htm_WezwanieTyp] [int] NULL," & Wspolne_RALSAZA.NewLine(1)
            sqlLis(1) &= " [htm_WezwanieDni] [int] NOT NULL DEFAULT ((0))," & Wspolne_RALSAZA.NewLine(1)
            sqlLis(1) &= " [htm_KontoId] [int] NULL," & Wspolne_RALSAZA.NewLine(1)
            sqlLis(1) &= " [htm_NieLaczDokumentow] [int] NULL," & Wspolne_RALSAZA.NewLine(1)
            sqlLis(1) &= " [htm_NieWysylajZalDane] [bit] NULL," & Wspolne_RALSAZA.NewLine(1)
            sqlLis(1) &= " [htm_NieWysylajEmail] [bit] NULL," & Wspolne_RALSAZA.NewLine(1)
            sqlLis(1) &= " [htm_SzablonSMSid] [int] NULL) ON [PRIMARY]" & Wspolne_RALSAZA.NewLine(1)

            If Not sql_Exec(Myconn.SqlConn, True, sqlLis, "Błąd tworzenia tabeli opisu wysyłek", Nothing, Nothing, 1500) Then
                Myconn.SqlConn.Close()
                SqlClient.SqlConnection.ClearAllPools()
                End
            End If
        End If

        If Not sql_Select(Myconn.SqlConn, True, TmpTable, "SELECT * FROM dbo.ralsaza_EmailFSWzr", Nothing, Nothing, 1500, Nothing) Then
            ReDim sqlLis(-1)
            Array.Resize(sqlLis, 2)
            sqlLis(0) = "if exists (select * from sysobjects where id = object_id('[dbo].[ralsaza_EmailFSWzr]') and xtype = 'U') " & vbNewLine
            sqlLis(0) &= "  drop table [dbo].[ralsaza_EmailFSWzr]"
            sqlLis(1) = "CREATE TABLE [dbo].[ralsaza_EmailFSWzr] (" & vbNewLine
            sqlLis(1) &= " [wze_Id] [int] IDENTITY (1, 1) NOT NULL," & Environment.NewLine
            sqlLis(1) &= " [wze_TypW] [int] NOT NULL," & Environment.NewLine
            sqlLis(1) &= " [wze_IdWz] [int] NOT NULL," & Environment.NewLine
            sqlLis(1) &= " [wze_MagId] [int] NULL," & Environment.NewLine
            sqlLis(1) &= " [wze_KhCecha] [int] NULL," & Environment.NewLine
            sqlLis(1) &= " [wze_KatId] [int] NULL," & Environment.NewLine
            sqlLis(1) &= " [wze_Waluta] char (3) COLLATE Polish_CI_AS NULL," & Environment.NewLine
            sqlLis(1) &= " [wze_htmId] [int] NULL," & Environment.NewLine
            sqlLis(1) &= " [wze_KrajId] [int] NULL," & Environment.NewLine
            sqlLis(1) &= " [wze_DokDefiniowalnyId] [int] NULL," & Environment.NewLine
            sqlLis(1) &= " [wze_Kolejnosc] [int] NULL, " & Environment.NewLine
            sqlLis(1) &= " [wze_iPar1] [int] NULL, " & Environment.NewLine
            sqlLis(1) &= " [wze_iPar2] [int] NULL, " & Environment.NewLine
            sqlLis(1) &= " [wze_iPar3] [int] NULL, " & Environment.NewLine
            sqlLis(1) &= " [wze_iPar4] [int] NULL, " & Environment.NewLine
            sqlLis(1) &= " [wze_sPar1] [nvarchar] (50) COLLATE Polish_CI_AS NULL, " & Environment.NewLine
            sqlLis(1) &= " [wze_sPar2] [nvarchar] (255) COLLATE Polish_CI_AS NULL " & Environment.NewLine
            sqlLis(1) &= " ) ON [PRIMARY]"

            If Not sql_Exec(Myconn.SqlConn, True, sqlLis, "Błąd tworzenia tabeli schematów wzorców wydruku", Nothing, Nothing, 1500) Then
                Myconn.SqlConn.Close()
                SqlClient.SqlConnection.ClearAllPools()
                End
            End If
        End If

        ' The log table is checked through sysobjects instead. It is created only when that query
        ' succeeds and finds no row, so a failed query leaves it untouched.
        If sql_Select(Myconn.SqlConn, True, TmpTable, "Select * from sysobjects where id = object_id('[dbo].[ralsaza_LogWysylkiEmailNal]') and xtype = 'U'", Nothing, Nothing, 1500, Nothing) AndAlso
           TmpTable.Rows.Count = 0 Then

            ReDim sqlLis(-1)
            Array.Resize(sqlLis, 3)
            sqlLis(0) = "if exists (select * from sysobjects where id = object_id('[dbo].[ralsaza_LogWysylkiEmailNal]') and xtype = 'U') " & Environment.NewLine
            sqlLis(0) &= "  drop table [dbo].[ralsaza_LogWysylkiEmailNal]"
            sqlLis(1) = "CREATE TABLE [dbo].[ralsaza_LogWysylkiEmailNal] (" & Environment.NewLine
            sqlLis(1) &= "[eml_Id] [int] IDENTITY (1, 1) NOT NULL ," & Environment.NewLine
            sqlLis(1) &= "[eml_DokId] [int] NOT NULL ," & Environment.NewLine
            sqlLis(1) &= "[eml_Rodzaj] [int] NOT NULL ," & Environment.NewLine
            sqlLis(1) &= "[eml_DateTime] [datetime] NULL ," & Environment.NewLine
            ' The SQL -- comment runs to the end of its line, so the trailing newline is required
            ' for the following column definitions to be parsed.
            sqlLis(1) &= "[eml_Status] [int] NOT NULL,  -- 1 - Poprawnie, 0, -1 -- błąd" & Environment.NewLine
            sqlLis(1) &= "[eml_Info] [varchar] (500) COLLATE Polish_CI_AS NULL," & Environment.NewLine
            sqlLis(1) &= "[eml_dokNrPelny] [varchar] (100) COLLATE Polish_CI_AS NULL," & Environment.NewLine
            sqlLis(1) &= "[eml_dokPlatnikId] [int] NOT NULL," & Environment.NewLine
            sqlLis(1) &= "[eml_htmId] [int] NULL," & Environment.NewLine
            sqlLis(1) &= "[eml_Email] [varchar] (100) COLLATE Polish_CI_AS NULL," & Environment.NewLine
            sqlLis(1) &= "[eml_Opis] [image] NULL" & Environment.NewLine
            sqlLis(1) &= ") ON [PRIMARY]" & Environment.NewLine
            ' The index on eml_DokId, eml_Status and eml_Rodzaj is created in the same sql_Exec
            ' call, right after the table.
            sqlLis(2) = "CREATE  INDEX [IX_ralsaza_LogWysylkiEmailNal] ON [dbo].[ralsaza_LogWysylkiEmailNal] ([eml_DokId], [eml_Status], [eml_Rodzaj])  ON [PRIMARY]"

            If Not sql_Exec(Myconn.SqlConn, True, sqlLis, "Błąd tworzenia tabeli opisu wysyłek", Nothing, Nothing, 1500) Then
                Myconn.SqlConn.Close()
                SqlClient.SqlConnection.ClearAllPools()
                End
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a log prefix from the current date and time in the short formats of the current
    ''' culture. The trailing space lets a message be appended directly.
    ''' </summary>
    Friend Shared Function zapisz_log_dt() As String
        Return DateTime.Today.ToShortDateString() & " " & DateTime.Now.ToShortTimeString() & " "
    End Function
End Class
