' Menu handlers and helper functions for the main form's document grid dgv_dok and its e-mail
' sending. Grid handlers change the in-memory table DTDok or the selected grid rows directly, then
' refresh the grid. The template dialog fm_WzorzecEmail is filled from the selected row and the
' checked radio button, and its choice is read back after it closes. Helper functions query or
' write the database through Myconn.SqlConn with sql_Select and sql_Exec, and report failures
' through blad or a returned message. SprawdzCzyTrwaWysylka asks pSesjaId whether a send of the
' same kind is already running elsewhere.
Option Explicit On
Imports System.IO
Imports System.Data.SqlClient
Imports ObviRio.JR.Utils.GUI.Forms

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Clears the attached-file data for every payer of the selected rows. Matching uses PlatnikId
    ''' across the whole DTDok table, so unselected rows of the same payer are cleared too. For
    ''' example, selecting one row of payer 7 clears all of payer 7's rows.
    ''' </summary>
    Private Sub mnu_dgv_dok_UsunPliki_Click(sender As Object, e As EventArgs) Handles mnu_dgv_dok_UsunPliki.Click
        Dim PlatId As Integer
        Dim ColPlIdx As Integer
        If dgv_dok.SelectedRows.Count > 0 Then
            Dim row As DataGridViewRow

            ' The column index is looked up once so the refresh loop below can address the
            ' eml_PlikiJest cell by position.
            ColPlIdx = dgv_dok.Columns("eml_PlikiJest").Index

            For Each row In dgv_dok.SelectedRows
                PlatId = CInt(row.Cells("PlatnikId").Value)
                Dim row2 As DataRow
                For Each row2 In DTDok.Rows
                    If row2("PlatnikId") = PlatId Then
                        row2("eml_Pliki") = DBNull.Value
                        row2("eml_PlikiJest") = False
                    End If
                Next
            Next
            ' Every grid row is refreshed, not only the selected ones, because the clearing above
            ' can change unselected rows of the same payer.
            For i As Integer = 0 To dgv_dok.Rows.Count - 1
                dgv_dok.UpdateCellValue(ColPlIdx, i)
            Next
        Else
            ' With nothing selected, only a tooltip is shown and no data changes.
            TipShowUni(dgv_dok, ToolTip1,
                       "Zaznacz pozycję do usunięcia opisu", True, 1.5D)
        End If
    End Sub

    Private Sub WczytajLicZPlikuToolStripMenuItem_Click(sender As Object, e As EventArgs)
        LicInfo.WybierzWczytajLicenseDB(Myconn.SqlConn)
    End Sub

    ''' <summary>
    ''' Relaunches this executable with the runas verb and a /TSK argument carrying the connection
    ''' settings, then waits for it to finish.
    ''' </summary>
    Private Sub UstawianieHarmonogramuAutomatycznejWysyłkiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UstawianieHarmonogramuAutomatycznejWysyłkiToolStripMenuItem.Click
        Dim Proc As Process = New Process

        ' Fields are joined with Chr(254) as the separator in a fixed order: the TRP marker,
        ' server, login, PassCode of the password, 1 or 0 for Windows authentication, then the
        ' database. Whatever reads /TSK must split them in this same order.
        Dim Opcje As String = Wspolne_RALSAZA.Str2Hex("TRP" +
                                                      Chr(254) + Myconn.SqlSrv +
                                                      Chr(254) + Myconn.SqlLogin +
                                                      Chr(254) + PassCode(Myconn.SqlHaslo) +
                                                      Chr(254) + If(Myconn.WinAuth, "1", "0") +
                                                      Chr(254) + Myconn.SqlBaza,
                                                    2)
        ' The value is quoted so it stays a single command-line argument.
        Dim Opcje2 As String = "/TSK """ + Opcje + """"

        If File.Exists(Application.ExecutablePath) Then
            Try
                Proc.StartInfo.UseShellExecute = True
                Proc.StartInfo.WorkingDirectory = Environment.CurrentDirectory
                Proc.StartInfo.FileName = Application.ExecutablePath
                Proc.StartInfo.Arguments = Opcje2
                Proc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                Proc.StartInfo.Verb = "runas"
                Proc.Start()
                ' This blocks the UI thread while the elevated process runs, up to the timeout.
                Proc.WaitForExit(900000) '15 min
            Catch ex As Exception
                MsgBox("Bład startu procesu. Opis błędu: " + ex.Message, MsgBoxStyle.Critical, "Błąd")
            End Try
        Else
            MsgBox("Błąd uruchomienia programu z podwyższonymi uprawnieniami: " + Environment.NewLine + Application.ExecutablePath + Environment.NewLine + "Parametr: " + Opcje2, MsgBoxStyle.Critical, "Błąd")
        End If
        ' Reached on every path, including both error branches, so the Process object is always
        ' disposed.
        Proc.Dispose()
    End Sub
    ''' <summary>
    ''' Opens the template dialog for the current sending kind and applies the chosen template to
    ''' all selected rows. RodzWys stays -1 if none of the four radio buttons below is checked.
    ''' </summary>
    Private Sub mnu_dgv_dok_ZmienSzablon_Click(sender As Object, e As EventArgs) Handles mnu_dgv_dok_ZmienSzablon.Click
        Dim fm As fm_WzorzecEmail
        fm = New fm_WzorzecEmail

        Dim RodzWys As Integer = -1

        ' KSeF sending is excluded, so the handler exits before the dialog is shown.
        If rb_KSeF.Checked Then
            TipShowUni(rb_KSeF, ToolTip1, "Funkcja nie jest dostępna dla wysyłki KSeF", True, 1.5D)
            Exit Sub
        End If

        If dgv_dok.SelectedRows.Count > 0 Then
            ' The dialog is preselected with the template of the first selected row only.
            If Not IsDBNull(dgv_dok.SelectedRows(0).Cells("eml_WzorzecId").Value) Then
                fm.WybranyWzorzecId = CInt(dgv_dok.SelectedRows(0).Cells("eml_WzorzecId").Value)
            End If
        End If

        If rb_fs_kfs.Checked Then
            RodzWys = 1
        End If
        If rb_nal.Checked Then
            RodzWys = 2
        End If
        If rb_wez.Checked Then
            RodzWys = 3
        End If
        If rb_Mailing.Checked Then RodzWys = 5
        fm.RodzajWysylki = RodzWys
        fm.ShowDialog(Me)

        ' A value of 0 or less after the dialog closes counts as no choice and leaves the grid
        ' unchanged.
        If fm.WybranyWzorzecId > 0 Then
            For Each row As DataGridViewRow In dgv_dok.SelectedRows
                row.Cells("eml_WzorzecId").Value = fm.WybranyWzorzecId
                row.Cells("eml_WzorzecNazwa").Value = fm.WybranyWzorzecNazwa
            Next
        End If

        fm.Close()
        fm.Dispose()
    End Sub
    Private Sub PrzekształcanieLEMATToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PrzekształcanieLEMATToolStripMenuItem.Click
        LemarPrzeksztalc()
    End Sub

    ''' <summary>
    ''' The log is reloaded only while PrgInit is set, so changes made while it is False don't query
    ''' the log.
    ''' </summary>
    Private Sub cmbM_log_Status_Rodzaj_Changed()
        If PrgInit Then
            reload_log()
        End If
    End Sub

    ''' <summary>
    ''' Builds a comma-separated list of ZK numbers linked to the given document. The first UNION
    ''' branch covers a type 2 document, or type 21 with subtype 2. It finds its type 16 document
    ''' either directly through dok_DoDokId or through a type 11 document that points at it. The
    ''' second branch covers a type 6 document whose dok_DoDokId points at a type 2 document, and
    ''' reuses that document's links. The result is an empty string when nothing matches.
    ''' </summary>
    Private Function ZkDoFS(DokId As Integer) As String
        Dim RetZK = ""

        Dim sSQL As String
        Dim tmpDT As New DataTable
        Dim ZK As String

        sSQL = ""
        Try
            sSQL = "SELECT D.dok_id, D.dok_NrPelny, ISNULL (ZK.dok_NrPelny, ZKW.dok_NrPelny) ZK, ISNULL (ZK.dok_NrPelnyOryg, ZKW.dok_NrPelnyOryg) ZKO FROM dbo.dok__dokument D " + NewLine(1)
            sSQL = sSQL + "LEFT JOIN dbo.dok__dokument ZK ON (D.dok_DoDokId=ZK.dok_id AND ZK.dok_Typ=16) " + NewLine(1)
            sSQL = sSQL + "LEFT JOIN dbo.dok__dokument WZ ON (D.dok_id=WZ.dok_DoDokId AND WZ.dok_Typ=11) LEFT JOIN dbo.dok__dokument ZKW ON (WZ.dok_id=ZKW.dok_DoDokId AND ZKW.dok_Typ=16) " + NewLine(1)
            sSQL = sSQL + "WHERE D.dok_id=" + DokId.ToString + " AND (D.dok_Typ=2 OR (D.dok_Typ=21 AND D.dok_PodTyp=2)) " + NewLine(1)
            sSQL = sSQL + "UNION ALL SELECT KFS.dok_id, KFS.dok_NrPelny, ISNULL (ZK.dok_NrPelny, ZKW.dok_NrPelny) ZK, ISNULL (ZK.dok_NrPelnyOryg, ZKW.dok_NrPelnyOryg) ZKO " + NewLine(1)
            sSQL = sSQL + "FROM dbo.dok__dokument KFS INNER JOIN dbo.dok__dokument D ON (KFS.dok_DoDokId=D.dok_id AND D.dok_Typ=2) " + NewLine(1)
            sSQL = sSQL + "LEFT JOIN dbo.dok__dokument ZK ON (D.dok_DoDokId=ZK.dok_id AND ZK.dok_Typ=16) " + NewLine(1)
            sSQL = sSQL + "LEFT JOIN dbo.dok__dokument WZ ON (D.dok_id=WZ.dok_DoDokId AND WZ.dok_Typ=11) LEFT JOIN dbo.dok__dokument ZKW ON (WZ.dok_id=ZKW.dok_DoDokId AND ZKW.dok_Typ=16) " + NewLine(1)
            sSQL = sSQL + "WHERE KFS.dok_id=" + DokId.ToString + " AND KFS.dok_Typ=6"

            If sql_Select(Myconn.SqlConn, True, tmpDT, sSQL, Nothing, Nothing, 1500, Nothing) Then
                Dim row2 As DataRow
                For Each row2 In tmpDT.Rows
                    ZK = ""
                    ' In each row, the original number ZKO takes precedence over ZK. Rows where
                    ' both are null or empty add nothing.
                    If Not IsDBNull(row2("ZKO")) AndAlso Not String.IsNullOrEmpty(CStr(row2("ZKO"))) Then
                        ZK = row2("ZKO").ToString.Trim
                    ElseIf Not IsDBNull(row2("ZK")) AndAlso Not String.IsNullOrEmpty(CStr(row2("ZK"))) Then
                        ZK = row2("ZK").ToString.Trim
                    End If

                    If Not String.IsNullOrEmpty(ZK.Trim) Then
                        ' The separator goes only between entries, so rows giving "A" and "B"
                        ' produce "A, B".
                        RetZK = RetZK + If(String.IsNullOrEmpty(RetZK.Trim), "", ", ") + ZK.Trim
                    End If
                Next
            End If

        Catch ex As Exception
            ' The error report includes the full SQL text, and the function still returns an empty
            ' string.
            blad("Błąd wyliczenia danych ZK do FS/KFS." + NewLine(1) + "Identyfikator dokumentu: " + DokId.ToString + NewLine(1) + "Zapytanie SQL: " + NewLine(1) + sSQL, ex, Nothing, Nothing)
            RetZK = ""
        End Try
        Return RetZK
    End Function

    ''' <summary>
    ''' Looks up the template by htm_Id in the cached DTWzorceEmail table and stops at the first
    ''' match. With no match, the new cDokumWysylka is returned untouched.
    ''' </summary>
    Private Function KontoEmailWzorcaWysylki(IdWzorcaWysylkiHTML As Integer) As cDokumWysylka
        Dim res As cDokumWysylka = New cDokumWysylka

        Dim row2 As DataRow
        For Each row2 In DTWzorceEmail.Rows
            If row2("htm_Id") = IdWzorcaWysylkiHTML Then
                ' A null account id becomes -1.
                res.KontoEmailId = CInt(If(IsDBNull(row2("htm_KontoId")), -1, row2("htm_KontoId")))
                ' MoznaLaczyc is the inverse of htm_NieLaczDokumentow: 0 gives True, any other
                ' value gives False, and null gives True.
                res.MoznaLaczyc = CBool(If(IsDBNull(row2("htm_NieLaczDokumentow")), True, row2("htm_NieLaczDokumentow") = 0))
                Exit For
            End If
        Next

        Return res
    End Function
    ''' <summary>
    ''' Returns True when sending should be held back because another workstation is sending the
    ''' same kind. In automatic mode with konf.VBool4 set, the check is skipped and False is
    ''' returned. In manual mode the user decides: Yes returns False and No returns True. In
    ''' automatic mode without that flag, any other workstation found means True.
    ''' </summary>
    Private Function SprawdzCzyTrwaWysylka(CzyAutomat As Boolean, RodzajWysylki As IdWiadomosciEnum) As Boolean
        Dim res As Boolean = False
        If CzyAutomat AndAlso konf.VBool4 Then
            Return False
        End If

        Dim ktoPracujeStr As List(Of String) = pSesjaId.KtoPracujeStr(CInt(RodzajWysylki), -1, True, False, False)
        ' A Nothing or empty list means no one else is working, so the function returns False
        ' without logging.
        If ktoPracujeStr IsNot Nothing AndAlso ktoPracujeStr.Count > 0 Then
            Dim str_oper As String
            Select Case RodzajWysylki
                Case IdWiadomosciEnum.InfoFS
                    str_oper = "dokumentów Sprzedaży FS/KFS/PAi/WZ"
                Case IdWiadomosciEnum.InfoNal
                    str_oper = "informacji o należnościach"
                Case IdWiadomosciEnum.WezwanieEmail
                    str_oper = "wezwań do zapłaty"
                Case IdWiadomosciEnum.Mailing
                    str_oper = "informacji do klientów/Mailing"
                Case Else
                    str_oper = ""
            End Select
            Dim tmp1 As String = ""
            For Each tekst As String In ktoPracujeStr
                tmp1 += tekst + NewLine(1)
            Next
            If Not CzyAutomat Then
                If FlexibleMessageBox.Show("<c><b>Na innym stanowisku trwa aktualnie wysyłka " + str_oper + "</b><cr>Nie jest zalecane kontynuowanie do czasu zakończenia wysyłki<cr><cr>Stanowisko prowadzące aktualnie wysyłkę:<cr>" + tmp1 + NewLine(1) + NewLine(1) + "<b>Czy kontynuować ?</b>", "Uwaga wystąpiły błędy", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    res = False
                Else
                    res = True
                End If
            Else
                res = True
            End If

            ' This is logged in both modes, whatever the user answered.
            LogFL.ZapiszLog("Na innym stanowisku trwa wysyłka " + str_oper + ":" + NewLine(1) + tmp1, True)

        End If

        Return res
    End Function

    ''' <summary>
    ''' Writes one row to the send log for a KSeF send. Returns an empty string on success, or a
    ''' timestamped error line that starts with a line break.
    ''' </summary>
    Private Function InsertLogWysylkiKSeF(DokId As Integer,
                                      sNrDok As String,
                                      StatusWys As Integer,
                                      KontrahentId As Integer,
                                      sOpis As String,
                                      sNrKSeF As String) As String
        Dim ret As String
        Dim sSQL As String
        Dim parameters(9) As SqlClient.SqlParameter
        ret = ""

        ' Parameters are bound by name, so the array order doesn't have to follow the VALUES list.
        sSQL = "INSERT dbo.ralsaza_LogWysylkiEmailNal (eml_DokId, eml_Rodzaj, eml_DateTime, eml_Status, eml_Info, eml_dokNrPelny, eml_dokPlatnikId, eml_htmId, eml_Email, eml_Opis) " +
               "VALUES (@ID,@RD,@DT,@ST,@INFO,@NR,@ADRH,@WZE,@EML,@EMOP)"
        ' The description is trimmed and cut to 500 characters.
        parameters(0) = New SqlClient.SqlParameter("@INFO", Microsoft.VisualBasic.Left(sOpis.Trim, 500)) With {.SqlDbType = SqlDbType.NVarChar}
        parameters(1) = New SqlClient.SqlParameter("@DT", Now) With {.SqlDbType = SqlDbType.DateTime}
        parameters(2) = New SqlClient.SqlParameter("@ID", DokId) With {.SqlDbType = SqlDbType.Int}
        ' The kind is fixed at 6 for these entries, and the template id and eml_Opis are always
        ' null.
        parameters(3) = New SqlClient.SqlParameter("@RD", 6) With {.SqlDbType = SqlDbType.Int}
        parameters(4) = New SqlClient.SqlParameter("@ST", StatusWys) With {.SqlDbType = SqlDbType.Int}
        parameters(5) = New SqlClient.SqlParameter("@ADRH", KontrahentId) With {.SqlDbType = SqlDbType.Int}
        parameters(6) = New SqlClient.SqlParameter("@NR", sNrDok) With {.SqlDbType = SqlDbType.NVarChar}
        parameters(7) = New SqlClient.SqlParameter("@WZE", DBNull.Value) With {.SqlDbType = SqlDbType.Int}
        ' The eml_Email column receives the KSeF number, or null when that number is empty.
        parameters(8) = New SqlClient.SqlParameter("@EML", If(String.IsNullOrEmpty(sNrKSeF), DBNull.Value, CObj(sNrKSeF))) With {.SqlDbType = SqlDbType.NVarChar}
        parameters(9) = New SqlClient.SqlParameter("@EMOP", DBNull.Value) With {.SqlDbType = SqlDbType.Image}

        If Not sql_Exec(Myconn.SqlConn, True, sSQL, Nothing, Nothing, parameters, 1500) Then
            ret += NewLine(1) + zapisz_log_dt() + "  Błąd zapisu do logu informacji o wysyłce Email"
        End If

        Return ret
    End Function

End Class
