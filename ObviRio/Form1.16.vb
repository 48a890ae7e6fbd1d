' Runs the main form's document sending and the editing of per-payer email descriptions and
' attachments. Before an invoice or KSeF send, it checks the month's invoice numbering and asks
' the user whether to go on. It then runs the chosen send routine inside a
' TrwaInnaOperacja(False)/(True) bracket and reloads the document grid. Descriptions and file
' lists are edited in a modal fm_PodgladHTML dialog and written back to the DTDok rows or grid
' cells. Smaller handlers filter the send log, draw KSeF status icons, deflate description text
' and open the help PDF.
Imports System.IO
Imports System.IO.Compression
Imports System.Net.Http
Imports System.Text
Imports ObviRio.JR.Utils.GUI.Forms
Imports [Select].HtmlToPdf
Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports MailKit.Search


Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Returns True when sending may go on. It reads every dok_typ=2 document in a window around
    ''' the current month and keeps, for each warehouse, the last number, full number and date seen.
    ''' Each later row of the same warehouse must carry the next number and must not be dated
    ''' earlier. Errors are collected into one message, and the user's Yes or No decides the result.
    ''' If the read fails or finds no rows, the result stays True.
    ''' </summary>
    Private Function SprawdzNumeryFakturyRALSAZA() As Boolean
        Dim DT As New DataTable
        Dim Numer As StNumeryFS
        Dim NumeryFS As New List(Of StNumeryFS)
        Dim k As Integer
        Dim BladOpis As String
        Dim prDat, ostDat, MinDt, MaxDt As Date
        Dim SprNumOK As Boolean = True
        ' The check runs only outside automatic synchronisation and only when SprawdzNip returns
        ' True for the fixed number; otherwise the send is let through at once.
        If pSynchAutomat OrElse Not SprawdzNip(Myconn.SqlConn, "1234567890", False, Nothing) Then Return True
        ' The window starts five days before the first of this month and ends on its last day, so
        ' the month's first invoices are compared with the previous month's tail. For a day in
        ' March of a non-leap year, MinDt is 24 February and MaxDt is 31 March.
        MinDt = New Date(Date.Now.Year, Date.Now.Month, 1).AddDays(-5)
        MaxDt = New Date(Date.Now.Year, Date.Now.Month, 1).AddMonths(1).AddDays(-1)

        ' ORDER BY warehouse, then number, is required: the loop only compares each row with the
        ' previous row of the same warehouse, so any other order would report false gaps. Only
        ' dok_MagId, dok_Nr, Numer and Data are read by the check.
        Dim sCol As String = "SELECT CAST (0 as bit) as Wybierz, D.dok_DataWyst as Data, D.dok_NrPelny as Numer, A.adrh_symbol as Symbol, A.adrh_Nazwa as Nazwa, D.dok_WartNetto as 'Wart. Netto', D.dok_WartBrutto as 'Wart. Brutto', D.dok_id, D.dok_magid, D.dok_nr, M.mag_symbol " & NewLine(1) &
                             "FROM dbo.dok__dokument D LEFT JOIN dbo.adr_historia A ON A.adrh_Id=D.dok_PlatnikAdreshid LEFT JOIN dbo.sl_Magazyn M ON M.mag_Id=D.dok_MagId " & NewLine(1) &
                             "WHERE D.dok_typ=2 AND (D.dok_DataWyst BETWEEN " & dt2str(MinDt, Daty2StrEnum.Dt2StrSQL) & " AND " & dt2str(MaxDt, Daty2StrEnum.Dt2StrSQL) & ") " &
                             "ORDER BY D.dok_magid, D.dok_nr"

        If sql_Select(Myconn.SqlConn, True, DT, sCol, "Błąd odczytu listy faktur", Nothing, 1500, Nothing) Then
            If DT.Rows.Count > 0 Then
                BladOpis = ""
                prDat = Date.Now
                ostDat = Date.Now
                With DT
                    For Each DV As DataRow In .Rows
                        ' k stays -1 when this warehouse has not been seen yet; the linear search
                        ' finds its slot in NumeryFS otherwise.
                        k = -1
                        Numer = New StNumeryFS
                        For i As Integer = 0 To NumeryFS.Count - 1
                            If NumeryFS(i).MagId = DV.Item("dok_MagId") Then
                                k = i
                                Exit For
                            End If
                        Next
                        If k > -1 Then
                            Numer = NumeryFS(k)
                            ' A gap is any number that is not exactly one more than the last. For
                            ' example, 17 followed by 19 is reported, and so is a repeated 17,
                            ' since 17 + 1 is 18. The first row of each warehouse has nothing to
                            ' compare with and is never reported.
                            If Numer.Nr + 1 <> DV.Item("dok_Nr") Then
                                BladOpis += " Błąd NUMERU LUKA !!! Faktura: " & DV.Item("Numer") & " z dnia: " & dt2str(DV.Item("Data"), Daty2StrEnum.Dt2StrPolska) & "   Numer poprzedni: " & Numer.NrPelny & " z dnia: " & dt2str(Numer.Dt, Daty2StrEnum.Dt2StrPolska) & Environment.NewLine
                                SprNumOK = False
                            End If
                            ' A date error means a higher number with an earlier issue date than
                            ' the previous number in the same warehouse.
                            If Numer.Dt > DV.Item("Data") Then
                                BladOpis += " Błąd DATY, przestawiona !!! Faktura: " & DV.Item("Numer") & " z dnia: " & dt2str(DV.Item("Data"), Daty2StrEnum.Dt2StrPolska) & "   Numer poprzedni: " & Numer.NrPelny & " z dnia: " & dt2str(Numer.Dt, Daty2StrEnum.Dt2StrPolska) & Environment.NewLine
                                SprNumOK = False
                            End If
                        Else
                            Numer = New StNumeryFS
                        End If
                        ' After the checks, the current row becomes the warehouse's reference, so
                        ' the next row is compared with it and not with the first one.
                        Numer.MagId = DV.Item("dok_MagId")
                        Numer.Nr = DV.Item("dok_Nr")
                        Numer.NrPelny = DV.Item("Numer")
                        Numer.Dt = DV.Item("Data")
                        ' The updated record is stored back at index k, or appended for a new
                        ' warehouse; without this the next comparison would use stale values.
                        If k > -1 Then
                            NumeryFS(k) = Numer
                        Else
                            NumeryFS.Add(Numer)
                        End If
                        If prDat > DV.Item("Data") Then prDat = DV.Item("Data")
                        If ostDat < DV.Item("Data") Then ostDat = DV.Item("Data")
                    Next
                End With
                If Not String.IsNullOrEmpty(BladOpis) Then
                    ' The <c>, <cr> and <b> tags are the markup FlexibleMessageBox renders for
                    ' centring, line breaks and bold.
                    BladOpis = "<c>Sprawdzenie Numeracji Dokumentów w okresie: " & dt2str(MinDt, Daty2StrEnum.Dt2StrPolska) & " - " & dt2str(MaxDt, Daty2StrEnum.Dt2StrPolska) & "<cr><cr>" & BladOpis & "<cr><cr><b>Czy kontynuować wysyłkę faktur ?</b>"
                    ' Button2 (No) is the default, so pressing Enter stops the send. Answering Yes
                    ' returns True even though errors were found.
                    If FlexibleMessageBox.Show(BladOpis, "Błąd sprawdzania poprawności wystawionych faktur", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        SprNumOK = True
                    Else
                        SprNumOK = False
                    End If
                End If
            End If
        End If
        Return SprNumOK
    End Function
    ''' <summary>
    ''' Checks the configuration and the chosen email template, then runs one send routine for each
    ''' checked radio button. Every routine is wrapped in TrwaInnaOperacja(False) before and (True)
    ''' after, and its exception is caught, so the form is always unlocked again. Invoice and KSeF
    ''' sends first run the numbering check; a No there returns before sending and before the grid
    ''' refresh.
    ''' </summary>
    Private Sub bt_wyslij_dok_Click(sender As Object, e As EventArgs) Handles bt_wyslij_dok.Click
        If Not CzyKonfiguracjaOK() Then
            blad("Program nie został skonfigurowany. Wysyłka maili nie jest możliwa. Bez poprawnej konfiguracji nie może działać prawidłowo.", Nothing, Nothing, Nothing)
            Return
        End If

        ' Only an id below -1 counts as no template chosen; -1 itself passes this guard.
        If CmbMFS_Wys.WybraneId < -1 Then
            TipShowUni(lk_wzorzec_wysylki, ToolTip1, "Wybierz wzorzec wysyłki E-mail", True, 1.5D)
            Return
        End If

        If rb_fs_kfs.Checked Then
            If Not SprawdzNumeryFakturyRALSAZA() Then Return
            TrwaInnaOperacja(False)
            Try
                WysylkaPowiadomien(False, IdWiadomosciEnum.InfoFS, dt_auto_dok.Value, -1)
            Catch ex As Exception
                blad("Bład wysyłki faktur", ex, Nothing, Nothing)
            End Try
            TrwaInnaOperacja(True)
        End If
        If rb_nal.Checked Then
            TrwaInnaOperacja(False)
            Try
                ' Receivables notices use the picker date only when ch_auto_nal_dzien is ticked,
                ' otherwise the current moment.
                WysylkaPowiadomien(False, IdWiadomosciEnum.InfoNal, If(ch_auto_nal_dzien.Checked, dt_auto_dok.Value, Date.Now), -1)
            Catch ex As Exception
                blad("Bład wysyłki informacji o należnościach", ex, Nothing, Nothing)
            End Try
            TrwaInnaOperacja(True)
        End If
        If rb_wez.Checked Then
            TrwaInnaOperacja(False)
            Try
                WysylkaPowiadomien(False, IdWiadomosciEnum.WezwanieEmail, dt_auto_dok.Value, -1)
            Catch ex As Exception
                blad("Bład wysyłki Wezwań do zapłaty", ex, Nothing, Nothing)
            End Try
            TrwaInnaOperacja(True)
        End If
        If rb_Mailing.Checked Then
            TrwaInnaOperacja(False)
            Try
                WysylkaPowiadomien(False, IdWiadomosciEnum.Mailing, dt_auto_dok.Value, -1)
            Catch ex As Exception
                blad("Bład wysyłki informacji do kontrahentów", ex, Nothing, Nothing)
            End Try
            TrwaInnaOperacja(True)
        End If

        If rb_KSeF.Checked Then
            If Not SprawdzNumeryFakturyRALSAZA() Then Return
            TrwaInnaOperacja(False)
            Try
                WysylkaKSeF(False)
            Catch ex As Exception
                blad("Bład wysyłki faktur", ex, Nothing, Nothing)
            End Try
            TrwaInnaOperacja(True)
        End If
        ' Reloads the grid after the send so the new statuses and log rows show.
        lb_odswiez_LinkClicked(Nothing, Nothing)

        ' Hiding the scroll bars and then showing them again, with message pumping in between,
        ' makes the grid lay out its scroll bars again for the reloaded rows.
        dgv_dok.ScrollBars = ScrollBars.None
        Application.DoEvents()
        dgv_dok.ScrollBars = ScrollBars.Both
        Me.Refresh()
        Application.DoEvents()
    End Sub
    Private Sub bt_F8_OK_Click(sender As Object, e As EventArgs) Handles bt_F8_OK.Click
        ' The same trimmed text is matched as a substring of the symbol, the name or the email
        ' address, and a row shows if any of them matches. The filter applies only to DTLog's
        ' default view, so clearing RowFilter restores every row.
        DTLog.DefaultView.RowFilter = "adr_Symbol Like '%" & str2sql(tx_F8.Text.Trim) & "%' OR adr_Nazwa LIKE '%" & str2sql(tx_F8.Text.Trim) & "%' OR eml_Email LIKE '%" & str2sql(tx_F8.Text.Trim) & "%'"
    End Sub
    Private Sub bt_F8_Czysc_Click(sender As Object, e As EventArgs) Handles bt_F8_Czysc.Click
        tx_F8.Text = ""
        DTLog.DefaultView.RowFilter = ""
    End Sub
    Private Sub bt_F8_Zamknij_Click(sender As Object, e As EventArgs) Handles bt_F8_Zamknij.Click
        DTLog.DefaultView.RowFilter = ""
        PanelLog_F8.Visible = False
        dgv_log.Focus()

    End Sub
    ''' <summary>
    ''' Enter applies the filter and Escape closes the panel. SuppressKeyPress keeps the key from
    ''' reaching the text box.
    ''' </summary>
    Private Sub tx_F8_TextChanged(sender As Object, e As KeyEventArgs) Handles tx_F8.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            bt_F8_OK_Click(Nothing, Nothing)
        End If
        If e.KeyCode = Keys.Escape Then
            e.SuppressKeyPress = True
            bt_F8_Zamknij_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub ch_auto_nal_dzien_CheckedChanged(sender As Object, e As EventArgs) Handles ch_auto_nal_dzien.CheckedChanged
        ' The date picker and its label follow the checkbox because the receivables send reads the
        ' picker only when the box is ticked.
        dt_auto_dok.Enabled = ch_auto_nal_dzien.Checked
        lb_auto_dok.Enabled = ch_auto_nal_dzien.Checked
        lk_auto_nal_dzien.Enabled = ch_auto_nal_dzien.Checked
    End Sub
    ''' <summary>
    ''' The Delete key in the document grid is routed to the delete button's handler.
    ''' </summary>
    Private Sub dgv_dok_CellContentClick(sender As Object, e As KeyEventArgs) Handles dgv_dok.KeyDown
        If e.KeyCode = Keys.Delete Then
            bt_usun_dok_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the KSeF format and status codes with icons and tooltips. The ranges 0–3 and 0–8
    ''' are the indexes the code accepts for bmKSeFFormaDok/KSeFFormaDok and
    ''' bmKSeFStatus/KSeFStatus. A null or out-of-range code leaves the cell value as it is.
    ''' </summary>
    Private Sub dgv_dok_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgv_dok.CellFormatting
        Dim id As Integer
        If e.ColumnIndex = dgv_dok.Columns("ksFD").Index Then
            If Not IsDBNull(dgv_dok.Rows(e.RowIndex).Cells("KSeFFormat").Value) Then
                id = dgv_dok.Rows(e.RowIndex).Cells("KSeFFormat").Value
                If id >= 0 AndAlso id < 4 Then
                    e.Value = bmKSeFFormaDok(id)
                    dgv_dok.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = KSeFFormaDok(id)
                End If
            End If
        End If
        If e.ColumnIndex = dgv_dok.Columns("ksST").Index Then
            If Not IsDBNull(dgv_dok.Rows(e.RowIndex).Cells("KSeFStatus").Value) Then
                id = dgv_dok.Rows(e.RowIndex).Cells("KSeFStatus").Value
                If id >= 0 AndAlso id < 9 Then
                    e.Value = bmKSeFStatus(id)
                    dgv_dok.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = KSeFStatus(id)
                End If
            End If
        End If
        ' An image cell with no picture is drawn empty (Mono cannot convert a null to an image).
        If TypeOf dgv_dok.Columns(e.ColumnIndex) Is DataGridViewImageColumn AndAlso (e.Value Is Nothing OrElse IsDBNull(e.Value)) Then e.Value = Nothing : e.FormattingApplied = True
    End Sub
    ''' <summary>
    ''' Shows the description stored in the selected log row. Mode 2 makes PodgladOpisuHTML
    ''' decompress it and hide the file panels.
    ''' </summary>
    Private Sub mnu_dg_log_pokazOpis_Click(sender As Object, e As EventArgs) Handles mnu_dg_log_pokazOpis.Click
        Dim dc As DataGridViewRow
        If dgv_log.SelectedRows.Count <> 1 Then
            TipShowUni(lb_log_wysylek, ToolTip1, "Wybierz pozycję do podglądu", True, 1.5D)
        Else
            dc = dgv_log.SelectedRows(0)
            ' The flag cell is used directly as a Boolean here. The inner condition also requires
            ' the flag to be True and the description bytes to be non-null before opening the
            ' viewer.
            If dc.Cells("eml_OpisJest").Value Then
                If Not IsDBNull(dc.Cells("eml_OpisJest").Value) AndAlso dc.Cells("eml_OpisJest").Value = True AndAlso Not IsDBNull(dc.Cells("eml_Opis").Value) Then PodgladOpisuHTML(dc, False, 2)
            Else
                TipShowUni(lb_log_wysylek, ToolTip1, "Brak opisu", True, 1.5D)
            End If

        End If
    End Sub
    Private Sub mnu_dg_log_KopiujGrid_Click(sender As Object, e As EventArgs) Handles mnu_dg_log_KopiujGrid.Click
        If Not kopiuj_grid_do_schowka(dgv_log, False) Then
            TipShowUni(dgv_log, ToolTip1, "Bład kopiowania", True, 1.5D)
        End If
    End Sub
    Private Sub mnu_dgv_dok_KopiujGrid_Click(sender As Object, e As EventArgs) Handles mnu_dgv_dok_KopiujGrid.Click
        If Not kopiuj_grid_do_schowka(dgv_dok, False) Then
            TipShowUni(dgv_dok, ToolTip1, "Bład kopiowania", True, 1.5D)
        End If
    End Sub
    ''' <summary>
    ''' Opens the editor for the one selected document. The result is copied to every DTDok row with
    ''' the same PlatnikId, so all documents of one payer share a single description. On cancel,
    ''' PodgladOpisuHTML returns the text the dialog started with, and that text is written back.
    ''' </summary>
    Private Sub mnu_dgv_dok_UstawOpis_Click(sender As Object, e As EventArgs) Handles mnu_dgv_dok_UstawOpis.Click
        Dim dc As DataGridViewRow
        Dim OpisHTML As String
        Dim DC_PlatnikID As Integer
        Dim k, c1, c2 As Integer
        If dgv_dok.SelectedRows.Count <> 1 Then
            TipShowUni(lb_wys, ToolTip1, "Wybierz 1 pozycję do ustawienia opisu", True, 1.5D)
            Return
        End If
        dc = dgv_dok.SelectedRows(0)
        DC_PlatnikID = dc.Cells("PlatnikId").Value
        OpisHTML = PodgladOpisuHTML(dc, True, 0)
        ' An editor result of only an empty paragraph is treated as no description, so the flag is
        ' cleared instead of saving blank HTML.
        If String.Compare(OpisHTML.Trim, "<P>&nbsp;</P>") = 0 Then OpisHTML = ""

        For Each dv As DataRow In DTDok.Rows
            If dv.Item("PlatnikId") = DC_PlatnikID Then
                If OpisHTML.Length > 0 Then
                    dv.Item("eml_Opis") = OpisHTML
                    dv.Item("eml_OpisJest") = True
                Else
                    dv.Item("eml_Opis") = DBNull.Value
                    dv.Item("eml_OpisJest") = False
                End If
            End If
        Next
        ' Every grid row is repainted, not just the selected one, because several rows of the same
        ' payer may have changed.
        c1 = dgv_dok.Columns("eml_OpisJest").Index
        c2 = dgv_dok.Columns("eml_PlikiJest").Index
        For k = 0 To dgv_dok.Rows.Count - 1
            dgv_dok.UpdateCellValue(c1, k)
            dgv_dok.UpdateCellValue(c2, k)
        Next
    End Sub
    ''' <summary>
    ''' Encodes the text as UTF-8 and writes it through a raw DeflateStream into memory. Any
    ''' exception yields an empty array instead of propagating.
    ''' </summary>
    Public Shared Function CompressOpisEmail(Opis As String) As Byte()
        Dim buffer As Byte() = New Byte(4096) {}

        Dim EmlOpisB As Byte()
        Dim EmlOpisN As Byte()
        Dim zds As System.IO.Compression.DeflateStream
        Dim ms As MemoryStream
        Try
            EmlOpisB = System.Text.Encoding.UTF8.GetBytes(Opis)
            ms = New MemoryStream
            ' leaveOpen True keeps the MemoryStream usable after the DeflateStream is closed.
            zds = New System.IO.Compression.DeflateStream(ms, CompressionMode.Compress, True)
            zds.Write(EmlOpisB, 0, EmlOpisB.Length)
            ' Closing the DeflateStream writes the final compressed block; reading the array
            ' before this would give truncated data.
            zds.Close()
            zds.Dispose()
            ms.Flush()
            ms.Position = 0
            EmlOpisN = ms.ToArray
            ms.Close()
            ms.Dispose()
        Catch ex As Exception
            ReDim EmlOpisN(-1)
        End Try
        Return EmlOpisN
    End Function
    ''' <summary>
    ''' Returns an empty string unless the row's flag is set and it holds description data.
    ''' </summary>
    Private Function PobierzOpisEmail(dv As DataGridViewRow) As String
        Dim Opis As String = ""
        If dv.Cells("eml_OpisJest").Value AndAlso Not IsDBNull(dv.Cells("eml_Opis").Value) Then
            ' The same raw Deflate and UTF-8 as the communication log's descriptions.
            Opis = GTLogDB.DeCompressOpisInfo(TryCast(dv.Cells("eml_Opis").Value, Byte()))
        End If
        Return Opis
    End Function
    ''' <summary>
    ''' Same preview as in the log, but in mode 0 for the document grid, so the file list is shown
    ''' alongside the description.
    ''' </summary>
    Private Sub mnu_dgv_dok_PokazOpis_Click(sender As Object, e As EventArgs) Handles mnu_dgv_dok_PokazOpis.Click
        Dim dc As DataGridViewRow
        If dgv_dok.SelectedRows.Count <> 1 Then
            TipShowUni(lb_wys, ToolTip1, "Wybierz 1 pozycję do podglądu", True, 1.5D)
            Return
        End If
        dc = dgv_dok.SelectedRows(0)
        If dc.Cells("eml_OpisJest").Value Then
            If Not IsDBNull(dc.Cells("eml_OpisJest").Value) AndAlso dc.Cells("eml_OpisJest").Value = True AndAlso Not IsDBNull(dc.Cells("eml_Opis").Value) Then PodgladOpisuHTML(dc, False, 0)
        Else
            TipShowUni(lb_wys, ToolTip1, "Brak opisu", True, 1.5D)
        End If

    End Sub
    ''' <summary>
    ''' Rodzaj picks the dialog mode: 0 for description and files, 1 for files only, 2 for a
    ''' description decompressed from the log with the file panels hidden. The function name is used
    ''' as the result variable. In view mode it returns the starting text; in edit mode it returns
    ''' the tag-stripped edited text after OK. Edited file lists are written straight into the grid
    ''' row's cells.
    ''' </summary>
    Private Function PodgladOpisuHTML(ByRef dv As DataGridViewRow, DoEdycji As Boolean, Rodzaj As Integer) As String
        Dim fHtml As New fm_PodgladHTML
        Dim Opis As String = ""
        Dim Pliki As String = ""
        If Not IsDBNull(dv.Cells("eml_OpisJest").Value) AndAlso dv.Cells("eml_OpisJest").Value = True AndAlso Not IsDBNull(dv.Cells("eml_Opis").Value) Then
            Opis = dv.Cells("eml_Opis").Value.ToString
        End If
        ' Mode 2 never loads files, because log rows are shown as description only.
        If Rodzaj <> 2 AndAlso Not IsDBNull(dv.Cells("eml_PlikiJest").Value) AndAlso dv.Cells("eml_PlikiJest").Value = True AndAlso Not IsDBNull(dv.Cells("eml_Pliki").Value) Then
            Pliki = dv.Cells("eml_Pliki").Value.ToString
        End If
        Select Case Rodzaj
            Case 0
                fHtml.Name = If(DoEdycji, "Edycja", "Podgląd") & " opisu/plików wiadomości"
                If rb_fs_kfs.Checked Then
                    ' For invoices with no description yet, the editor is seeded with a heading.
                    ' The result is first set to "", so a cancel still returns empty and the
                    ' heading is saved only when the user confirms.
                    If DoEdycji AndAlso Opis.Length = 0 AndAlso SprawdzNip(Myconn.SqlConn, "1234567890", False, Nothing) Then
                        PodgladOpisuHTML = ""
                        Opis = "<strong>Opis faktury:</strong><BR>"
                    End If
                End If
            Case 1
                fHtml.Name = If(DoEdycji, "Edycja", "Podgląd") & " plików wiadomości"
                fHtml.TylkoPliki = True
                Opis = ""
            Case 2
                fHtml.Name = If(DoEdycji, "Edycja", "Podgląd") & " opisu wiadomości"
                Opis = PobierzOpisEmail(dv)
                fHtml.PanelFile.Visible = False
                fHtml.PanelFileCh.Visible = False
                fHtml.ch_ZalczPliki.Checked = False
            Case Else
                fHtml.Name = If(DoEdycji, "Edycja", "Podgląd") & " opisu/plików wiadomości"
        End Select
        ' A String function result starts as Nothing; only the seeding branch above sets it
        ' earlier, so every other path returns the starting text unless OK replaces it.
        If PodgladOpisuHTML Is Nothing Then PodgladOpisuHTML = Opis
        fHtml.sOpis = Opis
        fHtml.DodajTagi = False
        fHtml.Edit = DoEdycji
        fHtml.sFileList = Pliki
        fHtml.ShowDialog()
        If DoEdycji AndAlso fHtml.OKWynik Then
            ' Tags are stripped before returning because fm_PodgladHTML.UsunTagi is applied to
            ' whatever the dialog holds. In mode 1 that is the empty description it was given.
            PodgladOpisuHTML = fm_PodgladHTML.UsunTagi(fHtml.sOpis)
            If Rodzaj <> 2 Then
                ' A blank file list clears the flag and the text, so the flag column never shows
                ' files that are not there.
                If String.IsNullOrEmpty(fHtml.sFileList.Trim) Then
                    dv.Cells("eml_PlikiJest").Value = False
                    dv.Cells("eml_Pliki").Value = ""
                Else
                    dv.Cells("eml_PlikiJest").Value = True
                    dv.Cells("eml_Pliki").Value = fHtml.sFileList
                End If
            End If
        End If
        ' The dialog is closed and disposed only after its sOpis, sFileList and OKWynik have been
        ' read.
        fHtml.Close()

        fHtml.Dispose()
    End Function
    ''' <summary>
    ''' Clears the description for every selected document and for all other documents of the same
    ''' payers. Only the description flag column needs repainting here.
    ''' </summary>
    Private Sub mnu_dgv_dok_UsunOpis_Click(sender As Object, e As EventArgs) Handles mnu_dgv_dok_UsunOpis.Click
        Dim dc As DataGridViewRow
        Dim DC_PlatnikID As Integer
        Dim k, c1 As Integer
        If dgv_dok.SelectedRows.Count > 0 Then
            c1 = dgv_dok.Columns("eml_OpisJest").Index
            For Each dc In dgv_dok.SelectedRows
                DC_PlatnikID = dc.Cells("PlatnikId").Value
                For Each dv As DataRow In DTDok.Rows
                    If dv.Item("PlatnikId") = DC_PlatnikID Then
                        dv.Item("eml_Opis") = DBNull.Value
                        dv.Item("eml_OpisJest") = False
                    End If
                Next
            Next
            For k = 0 To dgv_dok.Rows.Count - 1
                dgv_dok.UpdateCellValue(c1, k)
            Next
        Else
            TipShowUni(dgv_dok, ToolTip1, "Zaznacz pozycję do usunięcia opisu", True, 1.5D)
        End If
    End Sub
    ''' <summary>
    ''' Opens the editor in files-only mode for the one selected row. The file list is stored on
    ''' that row's cells alone, not copied to the payer's other documents.
    ''' </summary>
    Private Sub mnu_dgv_dok_DodajPliki_Click(sender As Object, e As EventArgs) Handles mnu_dgv_dok_DodajPliki.Click
        Dim dc As DataGridViewRow
        Dim DC_PlatnikID As Integer
        Dim c1, c2, k As Integer
        If dgv_dok.SelectedRows.Count <> 1 Then
            TipShowUni(lb_wys, ToolTip1, "Wybierz 1 pozycję do dodania plików", True, 1.5D)
            Return
        End If
        dc = dgv_dok.SelectedRows(0)
        DC_PlatnikID = dc.Cells("PlatnikId").Value
        PodgladOpisuHTML(dc, True, 1)
        c1 = dgv_dok.Columns("eml_OpisJest").Index
        c2 = dgv_dok.Columns("eml_PlikiJest").Index
        For k = 0 To dgv_dok.Rows.Count - 1
            dgv_dok.UpdateCellValue(c1, k)
            dgv_dok.UpdateCellValue(c2, k)
        Next
    End Sub
    Private Sub InstrukcjaObsługiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InstrukcjaObsługiToolStripMenuItem.Click
        ' The help PDF is looked for next to the executable, in the folder of the first
        ' command-line argument with any quotes removed. If that folder is empty, the current
        ' directory is used.
        Dim ZipTempPath As String = Path.GetDirectoryName(Environment.GetCommandLineArgs(0).Replace("""", "").Replace("""", "").Replace("""", "").Trim)
        Dim FileName As String
        If String.IsNullOrEmpty(ZipTempPath) Then ZipTempPath = Environment.CurrentDirectory
        FileName = ZipTempPath & "\Instrukcja do Wysyłka FS_WEZ_NAL.pdf"
        ' Paths of 250 characters or more are rejected with a message before any file access is
        ' attempted.
        If FileName.Length < 250 Then
            Try
                If File.Exists(FileName) Then
                    ' Starting the PDF by its file name hands it to the program the system
                    ' associates with that file type; any failure to start is caught and reported.
                    Process.Start(FileName)
                Else
                    blad("Brak pliku z pomocą", Nothing, Nothing, Nothing)
                End If
            Catch ex As Exception
                blad("Błąd uruchomienia opisu", ex, Nothing, Nothing)
            End Try
        Else
            blad("Zbyt długa ścieżka-katalog dostępu do pliku pomocy" & vbCrLf & FileName, Nothing, Nothing, Nothing)
        End If
    End Sub
End Class
