' Handles the events of the configuration form: editing, deleting and previewing message templates
' in three grids (Nal, Wez, Mail), switching dependent controls on and off from their checkboxes,
' managing e-mail accounts, and sending a test e-mail. After each template change, the grid's
' change helper runs first and then UstawDGVWzorec is called with the same grid, its DataTable and
' its message kind. Buttons, double-clicks and Delete/Insert keys all go through the same click
' handlers. The Save and Cancel buttons on the separate tabs all call the form-wide
' bt_zapisz_Click and bt_Ogolne_Anuluj_Click, so saving from any tab takes the same path.
Imports System.Data.SqlClient
Imports ObviRio.Form1

Partial Public Class fm_konfiguracja
    Inherits System.Windows.Forms.Form

#Region "GRID_SZABLONY_NALEZNOSCI  i WEZWANIA - .TEXT"

    ''' <summary>
    ''' Edits the selected template through the shared helper, which gets the tooltip and button so
    ''' it can show its message next to that button. Afterwards UstawDGVWzorec is called with this
    ''' grid, DTNalWzorzecEmail and InfoNal, the same three values used by the delete handler.
    ''' </summary>
    Private Sub bt_Nal_Popraw_Click(sender As Object, e As EventArgs) Handles bt_Nal_Popraw.Click
        PoprawWzorzecGrid(dgv_dok_Nal, ToolTip1, bt_Nal_Popraw)
        UstawDGVWzorec(dgv_dok_Nal, DTNalWzorzecEmail, Form1.IdWiadomosciEnum.InfoNal)
    End Sub
    ''' <summary>
    ''' The Wez grid uses its own edit helper, PoprawWzorzecGridWez, while the Nal and Mail grids
    ''' share PoprawWzorzecGrid. The follow-up UstawDGVWzorec call pairs the grid with
    ''' DTWezWzorzecEmail and WezwanieEmail.
    ''' </summary>
    Private Sub bt_Wez_Popraw_Click(sender As Object, e As EventArgs) Handles bt_Wez_Popraw.Click
        PoprawWzorzecGridWez(dgv_dok_Wez, ToolTip1, bt_Wez_Popraw)
        UstawDGVWzorec(dgv_dok_Wez, DTWezWzorzecEmail, Form1.IdWiadomosciEnum.WezwanieEmail)
    End Sub
    ''' <summary>
    ''' RowIndex is -1 when the column header is double-clicked, so the check opens the editor only
    ''' for data rows. Nothing is passed as sender and args because the click handler does not read
    ''' them.
    ''' </summary>
    Private Sub dgv_dok_Nal_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_dok_Nal.CellDoubleClick
        If e.RowIndex >= 0 Then bt_Nal_Popraw_Click(Nothing, Nothing)
    End Sub
    Private Sub dgv_dok_Wez_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_dok_Wez.CellDoubleClick
        If e.RowIndex >= 0 Then bt_Wez_Popraw_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Removes the selected template and then calls UstawDGVWzorec for the Nal grid, in the same
    ''' order the edit handler uses.
    ''' </summary>
    Private Sub bt_Nal_Usun_Click(sender As Object, e As EventArgs) Handles bt_Nal_Usun.Click
        UsunWzorzecZGrid(dgv_dok_Nal)
        UstawDGVWzorec(dgv_dok_Nal, DTNalWzorzecEmail, Form1.IdWiadomosciEnum.InfoNal)
    End Sub
    Private Sub bt_Wez_Usun_Click(sender As Object, e As EventArgs) Handles bt_Wez_Usun.Click
        UsunWzorzecZGrid(dgv_dok_Wez)
        UstawDGVWzorec(dgv_dok_Wez, DTWezWzorzecEmail, Form1.IdWiadomosciEnum.WezwanieEmail)
    End Sub

    ''' <summary>
    ''' Unlike edit and delete, the add helper gets only the message kind (Mailing) and not the
    ''' grid. The grid is set up afterwards through UstawDGVWzorec.
    ''' </summary>
    Private Sub bt_Mail_Dodaj_Click(sender As Object, e As EventArgs) Handles bt_Mail_Dodaj.Click
        DodajWzorzecGrid(Form1.IdWiadomosciEnum.Mailing)
        UstawDGVWzorec(dgv_dok_Mail, DTMailWzorzecEmail, Form1.IdWiadomosciEnum.Mailing)
    End Sub

    ''' <summary>
    ''' Same edit path as Nal, using PoprawWzorzecGrid, but for the Mail grid with
    ''' DTMailWzorzecEmail and Mailing.
    ''' </summary>
    Private Sub bt_Mail_Popraw_Click(sender As Object, e As EventArgs) Handles bt_Mail_Popraw.Click
        PoprawWzorzecGrid(dgv_dok_Mail, ToolTip1, bt_Mail_Popraw)
        UstawDGVWzorec(dgv_dok_Mail, DTMailWzorzecEmail, Form1.IdWiadomosciEnum.Mailing)
    End Sub
    Private Sub dgv_dok_Mail_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_dok_Mail.CellDoubleClick
        If e.RowIndex >= 0 Then bt_Mail_Popraw_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Delete for the Mail grid, followed by UstawDGVWzorec with the Mailing kind.
    ''' </summary>
    Private Sub bt_Mail_Usun_Click(sender As Object, e As EventArgs) Handles bt_Mail_Usun.Click
        UsunWzorzecZGrid(dgv_dok_Mail)
        UstawDGVWzorec(dgv_dok_Mail, DTMailWzorzecEmail, Form1.IdWiadomosciEnum.Mailing)
    End Sub


    ''' <summary>
    ''' Each selected row overwrites the three values, so with several rows selected the last row in
    ''' SelectedRows order wins. Htm_Id starts at -1 and stays there when no row is selected, which
    ''' triggers the tooltip and the return. Only the HTML body from htm_Dane goes to PodgladDokum.
    ''' </summary>
    Private Sub bt_WezPodgladHTML_Click(sender As Object, e As EventArgs) Handles bt_Wez_PodgladHTML.Click
        Dim DT_Pod As New DataTable
        Dim Htm_Id As Integer = -1
        Dim Html_Zrodlo As String = ""

        Dim html_tmp As String = ""
        Dim htm_temat As String
        For Each Row As DataGridViewRow In dgv_dok_Wez.SelectedRows
            Htm_Id = Row.Cells("htm_id").Value

            htm_temat = Row.Cells("htm_Temat").Value
            html_tmp = Row.Cells("htm_Dane").Value
            Html_Zrodlo = html_tmp
        Next
        If Htm_Id < 0 Then
            Wspolne_RALSAZA.TipShowUni(bt_Wez_PodgladHTML, ToolTip1, "Nie wybrano wzorca", True)
            Return
        End If

        PodgladDokum(Html_Zrodlo)

    End Sub

    ''' <summary>
    ''' Same selection rule as the Wez preview: the last selected row wins, and -1 means nothing is
    ''' selected. The HTML comes from htm_Dane of the Nal grid.
    ''' </summary>
    Private Sub bt_NalPodgladHTML_Click(sender As Object, e As EventArgs) Handles bt_Nal_PodgladHTML.Click
        Dim DT_Pod As New DataTable
        Dim Htm_Id As Integer = -1
        Dim Html_Zrodlo As String = ""
        For Each Row As DataGridViewRow In dgv_dok_Nal.SelectedRows
            Htm_Id = Row.Cells("htm_id").Value
            Html_Zrodlo = Row.Cells("htm_Dane").Value
        Next
        If Htm_Id < 0 Then
            Wspolne_RALSAZA.TipShowUni(bt_Nal_PodgladHTML, ToolTip1, "Nie wybrano wzorca", True)
            Return
        End If

        PodgladDokum(Html_Zrodlo)
    End Sub

    ''' <summary>
    ''' Preview for the FS grid, reading the same htm_id and htm_Dane columns with the same
    ''' last-row-wins rule.
    ''' </summary>
    Private Sub bt_FS_PodgladHTML_Click(sender As Object, e As EventArgs) Handles bt_FS_PodgladHTML.Click
        Dim Htm_Id As Integer = -1
        Dim Html_Zrodlo As String = ""
        For Each Row As DataGridViewRow In dgv_dok_FS.SelectedRows
            Htm_Id = Row.Cells("htm_id").Value
            Html_Zrodlo = Row.Cells("htm_Dane").Value
        Next
        If Htm_Id < 0 Then
            Wspolne_RALSAZA.TipShowUni(bt_FS_PodgladHTML, ToolTip1, "Nie wybrano wzorca", True)
            Return
        End If

        PodgladDokum(Html_Zrodlo)
    End Sub

    ''' <summary>
    ''' Previews the second HTML column, htm_Dane2, of the selected Wez template instead of
    ''' htm_Dane. The selection and empty-selection handling are the same as in the other preview
    ''' buttons.
    ''' </summary>
    Private Sub bt_WezPodgladHTML_PDF_Click(sender As Object, e As EventArgs) Handles bt_Wez_PodgladHTML_PDF.Click
        Dim DT_Pod As New DataTable
        Dim Htm_Id As Integer = -1
        Dim Html_Zrodlo As String = ""
        For Each Row As DataGridViewRow In dgv_dok_Wez.SelectedRows
            Htm_Id = Row.Cells("htm_id").Value
            Html_Zrodlo = Row.Cells("htm_Dane2").Value
        Next
        If Htm_Id < 0 Then
            Wspolne_RALSAZA.TipShowUni(bt_Wez_PodgladHTML_PDF, ToolTip1, "Nie wybrano wzorca", True)
            Return
        End If

        PodgladDokum(Html_Zrodlo)
    End Sub


#End Region

#Region "GRID_FS - zdarzenia"
    ''' <summary>
    ''' Delete maps to the remove button and Insert to the add button. A key event carries one key
    ''' code, so at most one of the two calls runs.
    ''' </summary>
    Private Sub dgv_dok_FS_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_dok_FS.KeyDown
        If e.KeyCode = Keys.Delete Then bt_FS_Usun_Click(Nothing, Nothing)
        If e.KeyCode = Keys.Insert Then bt_FS_dodaj_Click(Nothing, Nothing)
    End Sub
#End Region

#Region "FS - E-mail/zdarzenia"


    ''' <summary>
    ''' The category combo is usable only while its checkbox is ticked. The flag and category
    ''' handlers below follow the same one-to-one pattern.
    ''' </summary>
    Private Sub ch_FS_Kat_Wyslij_CheckedChanged(sender As Object, e As EventArgs) Handles ch_FS_Kat_Wyslij.CheckedChanged
        cmb_FS_Kat_Wyslij.Enabled = ch_FS_Kat_Wyslij.Checked
    End Sub
#End Region

#Region "KSEF - Zdarzenia"

    Private Sub ch_FS_Flaga_Wyslij_CheckedChanged(sender As Object, e As EventArgs) Handles ch_FS_Flaga_Wyslij.CheckedChanged
        cmb_FS_Flaga_Wyslij.Enabled = ch_FS_Flaga_Wyslij.Checked
    End Sub
    Private Sub ch_KSEF_Flaga_Wyslij_CheckedChanged(sender As Object, e As EventArgs) Handles ch_KSEF_Flaga_Wyslij.CheckedChanged
        cmb_KSEF_Flaga_Wyslij.Enabled = ch_KSEF_Flaga_Wyslij.Checked
    End Sub

    Private Sub ch_KSEF_Kat_Wyslij_CheckedChanged(sender As Object, e As EventArgs) Handles ch_KSEF_Kat_Wyslij.CheckedChanged
        cmb_KSEF_Kat_Wyslij.Enabled = ch_KSEF_Kat_Wyslij.Checked
    End Sub

#End Region

#Region "WEZWANIA - E-mail/zdarzenia"
    Private Sub ch_Wez_Wyslij_Flaga_CheckedChanged(sender As Object, e As EventArgs) Handles ch_Wez_Wyslij_Flaga.CheckedChanged
        cmb_Wez_Wyslij_Flaga.Enabled = ch_Wez_Wyslij_Flaga.Checked

    End Sub

    ''' <summary>
    ''' All seven watermark controls follow this checkbox alone. The handler ignores the parent
    ''' DolaczDokum box, so it relies on the watermark box being disabled whenever the parent is
    ''' unticked.
    ''' </summary>
    Private Sub ch_Nal_DolaczDokum_WaterMark_CheckedChanged(sender As Object, e As EventArgs) Handles ch_Nal_DolaczDokum_WaterMark.CheckedChanged
        tx_Nal_DolaczDokum_WaterMark.Enabled = ch_Nal_DolaczDokum_WaterMark.Checked
        lb_Nal_DolaczDokum_WaterMark_FontSize.Enabled = ch_Nal_DolaczDokum_WaterMark.Checked
        num_Nal_DolaczDokum_WaterMark_FontSize.Enabled = ch_Nal_DolaczDokum_WaterMark.Checked
        lb_Nal_DolaczDokum_WaterMark_Pochyl.Enabled = ch_Nal_DolaczDokum_WaterMark.Checked
        num_Nal_DolaczDokum_WaterMark_Pochyl.Enabled = ch_Nal_DolaczDokum_WaterMark.Checked
        lb_Nal_DolaczDokum_WaterMark_Color.Enabled = ch_Nal_DolaczDokum_WaterMark.Checked
        cmb_Nal_DolaczDokum_WaterMark_Color.Enabled = ch_Nal_DolaczDokum_WaterMark.Checked
    End Sub

    ''' <summary>
    ''' A watermark control is enabled only when both boxes are ticked, while the watermark checkbox
    ''' itself follows the parent. Example: with DolaczDokum off and WaterMark ticked, everything is
    ''' disabled; ticking DolaczDokum enables the watermark box and, because it is still ticked, all
    ''' seven controls.
    ''' </summary>
    Private Sub ch_Nal_DolaczDokum_CheckedChanged(sender As Object, e As EventArgs) Handles ch_Nal_DolaczDokum.CheckedChanged
        ch_Nal_DolaczDokum_WaterMark.Enabled = ch_Nal_DolaczDokum.Checked
        tx_Nal_DolaczDokum_WaterMark.Enabled = ch_Nal_DolaczDokum.Checked AndAlso ch_Nal_DolaczDokum_WaterMark.Checked
        lb_Nal_DolaczDokum_WaterMark_FontSize.Enabled = ch_Nal_DolaczDokum.Checked AndAlso ch_Nal_DolaczDokum_WaterMark.Checked
        num_Nal_DolaczDokum_WaterMark_FontSize.Enabled = ch_Nal_DolaczDokum.Checked AndAlso ch_Nal_DolaczDokum_WaterMark.Checked
        lb_Nal_DolaczDokum_WaterMark_Pochyl.Enabled = ch_Nal_DolaczDokum.Checked AndAlso ch_Nal_DolaczDokum_WaterMark.Checked
        num_Nal_DolaczDokum_WaterMark_Pochyl.Enabled = ch_Nal_DolaczDokum.Checked AndAlso ch_Nal_DolaczDokum_WaterMark.Checked
        lb_Nal_DolaczDokum_WaterMark_Color.Enabled = ch_Nal_DolaczDokum.Checked AndAlso ch_Nal_DolaczDokum_WaterMark.Checked
        cmb_Nal_DolaczDokum_WaterMark_Color.Enabled = ch_Nal_DolaczDokum.Checked AndAlso ch_Nal_DolaczDokum_WaterMark.Checked
    End Sub

    ''' <summary>
    ''' Same two-level rule as the Nal attachment: the watermark checkbox follows DolaczDokum, and
    ''' each watermark control needs both boxes ticked.
    ''' </summary>
    Private Sub ch_Wez_DolaczDokum_CheckedChanged(sender As Object, e As EventArgs) Handles ch_Wez_DolaczDokum.CheckedChanged
        ch_Wez_DolaczDokum_WaterMark.Enabled = ch_Wez_DolaczDokum.Checked
        tx_Wez_DolaczDokum_WaterMark.Enabled = ch_Wez_DolaczDokum.Checked AndAlso ch_Wez_DolaczDokum_WaterMark.Checked
        lb_Wez_DolaczDokum_WaterMark_FontSize.Enabled = ch_Wez_DolaczDokum.Checked AndAlso ch_Wez_DolaczDokum_WaterMark.Checked
        num_Wez_DolaczDokum_WaterMark_FontSize.Enabled = ch_Wez_DolaczDokum.Checked AndAlso ch_Wez_DolaczDokum_WaterMark.Checked
        lb_Wez_DolaczDokum_WaterMark_Pochyl.Enabled = ch_Wez_DolaczDokum.Checked AndAlso ch_Wez_DolaczDokum_WaterMark.Checked
        num_Wez_DolaczDokum_WaterMark_Pochyl.Enabled = ch_Wez_DolaczDokum.Checked AndAlso ch_Wez_DolaczDokum_WaterMark.Checked
        lb_Wez_DolaczDokum_WaterMark_Color.Enabled = ch_Wez_DolaczDokum.Checked AndAlso ch_Wez_DolaczDokum_WaterMark.Checked
        cmb_Wez_DolaczDokum_WaterMark_Color.Enabled = ch_Wez_DolaczDokum.Checked AndAlso ch_Wez_DolaczDokum_WaterMark.Checked
    End Sub

    ''' <summary>
    ''' The child handler for Wez sets the seven controls from its own state only, like its Nal
    ''' counterpart.
    ''' </summary>
    Private Sub ch_Wez_DolaczDokum_WaterMark_CheckedChanged(sender As Object, e As EventArgs) Handles ch_Wez_DolaczDokum_WaterMark.CheckedChanged
        tx_Wez_DolaczDokum_WaterMark.Enabled = ch_Wez_DolaczDokum_WaterMark.Checked
        lb_Wez_DolaczDokum_WaterMark_FontSize.Enabled = ch_Wez_DolaczDokum_WaterMark.Checked
        num_Wez_DolaczDokum_WaterMark_FontSize.Enabled = ch_Wez_DolaczDokum_WaterMark.Checked
        lb_Wez_DolaczDokum_WaterMark_Pochyl.Enabled = ch_Wez_DolaczDokum_WaterMark.Checked
        num_Wez_DolaczDokum_WaterMark_Pochyl.Enabled = ch_Wez_DolaczDokum_WaterMark.Checked
        lb_Wez_DolaczDokum_WaterMark_Color.Enabled = ch_Wez_DolaczDokum_WaterMark.Checked
        cmb_Wez_DolaczDokum_WaterMark_Color.Enabled = ch_Wez_DolaczDokum_WaterMark.Checked
    End Sub

    ''' <summary>
    ''' The amount threshold field can be edited only while the threshold option is ticked.
    ''' </summary>
    Private Sub ch_Wez_ProgKwota_CheckedChanged(sender As Object, e As EventArgs) Handles ch_Wez_ProgKwota.CheckedChanged
        num_Wez_ProgKwota.Enabled = ch_Wez_ProgKwota.Checked
    End Sub

#End Region

#Region "Mailing + Podgląd - wysyłka"
    ''' <summary>
    ''' The checks run in order: alert address, then accounts present, then account chosen, then
    ''' account configuration loaded. Next the selected Mail template is read, one sample row is
    ''' queried, and the message is sent to the alert address rather than to a customer. The cursor
    ''' and the status bar text are restored at the end.
    ''' </summary>
    Private Sub bt_Mail_email_testowy_Click(sender As Object, e As EventArgs) Handles bt_Mail_email_testowy.Click
        Dim Kfg As New KontoEmailKonfiguracja(Form1.Myconn.SqlConn, 42)

        ' The address is trimmed first, so an address of only spaces counts as missing. The tab
        ' switch brings the general tab, where the address field lives, into view before the
        ' tooltip appears.
        If tx_email_alert.Text.Trim.Length = 0 Then
            tbc.SelectTab(tb_Og)
            Wspolne_RALSAZA.TipShowUni(gr_email, ToolTip1, "Brak adresu Email do alertów", True)
            Return
        End If

        ' With the any-account option on, at least one row must exist in DTEmailKonfg, or there is
        ' no account to send through.
        If CmbMailEmail.WybranaOpcjaDowolny AndAlso DTEmailKonfg.Rows.Count = 0 Then
            tbc.SelectTab(tb_Og)
            Wspolne_RALSAZA.TipShowUni(gr_email, ToolTip1, "Dodaj konta e-mail", True)
            Return
        End If

        'Sprawdzenie czy wybrane konto Email muszę zmienić 
        If Not CmbMailEmail.WybranaOpcjaDowolny AndAlso CmbMailEmail.WybraneId < 0 Then
            ' A negative WybraneId means no specific account is selected in the combo.
            Wspolne_RALSAZA.TipShowUni(lk_Mail_Email, ToolTip1, "Wybierz konto E-mail", True)
            Return
        End If

        ' With the any-account option the configuration is loaded with -1; otherwise the selected
        ' account id is used. A False result stops the test before anything is sent.
        If CmbMailEmail.WybranaOpcjaDowolny Then
            If Not Kfg.ZaladujKonfiguracjeEmail(-1) Then
                Wspolne_RALSAZA.TipShowUni(lk_Mail_Email, ToolTip1, "Błąd ładowania konfiguracji domyślnego konta Email", True)
                Return
            End If
        Else
            If Not Kfg.ZaladujKonfiguracjeEmail(CmbMailEmail.WybraneId) Then
                Wspolne_RALSAZA.TipShowUni(lk_Mail_Email, ToolTip1, "Błąd ładowania konfiguracji konta Email", True)
                Return
            End If
        End If


        'Pobieranie reguły
        Dim htm_id = -1
        Dim htm_temat = ""
        Dim html_tmp = ""
        ' The last selected row wins, as in the preview buttons. With no row selected, htm_id
        ' stays -1 and both texts stay empty, and these values are passed on as they are.
        For Each Row As DataGridViewRow In dgv_dok_Mail.SelectedRows
            htm_id = Row.Cells("htm_id").Value
            htm_temat = Row.Cells("htm_Temat").Value
            html_tmp = Row.Cells("htm_Dane").Value
        Next

        ' The wait cursor is reset to the default right after the send and again at the end of the
        ' method, so every exit after this point restores the cursor.
        Me.Cursor = Cursors.WaitCursor

        ' The status bar text is saved here and put back after the send, however the send or the
        ' query ended.
        Dim oldStallusBar = Form1.lb_Status.Text
        ' Builds one sample row with no real document behind it. The row takes the name, symbol
        ' and town of the first address that has adr_TypAdresu 1 and belongs to a contractor, plus
        ' fixed values: zero amounts, PLN, today's date and a MaxKredyt of 20000. Because the join
        ' is LEFT and uses ON 1=1, a row still comes back when no such address exists; the address
        ' fields are then NULL.
        Dim sql = "SELECT TOP 1 A.adr_IdObiektu as dok_Id, A.adr_IdObiektu as PlatnikId, GETDATE() as Data, -1 as MagId, -1 as dok_Typ, 0 as Nr, " +
            "A.adr_Miejscowosc as Dokum, A.adr_Symbol as Symbol, A.adr_nazwa as Nazwa, " & Wspolne_RALSAZA.NewLine(1) &
                "0.00 as WartN, 0.0 as WartB, 'PLN' as Waluta, GETDATE () as Termin, 0 as DniSp, CAST (0.0 as money) as PozostaloPLN, " &
                "'' as Email, CAST (0 as money) as Ilosc, NULL as eml_Opis, CAST (20000 as money) as MaxKredyt, CAST (0 as bit) as eml_OpisJest, CAST ('' as nvarchar) as DokumZK " &
            "FROM dbo.pd__Podmiot LEFT JOIN (SELECT TOP 1 J.* FROM dbo.adr__Ewid J INNER JOIN dbo.kh__kontrahent K ON (J.adr_IdObiektu=K.kh_id AND J.adr_TypAdresu=1)) A ON 1=1"

        Dim DT As New DataTable
        ' When sql_Select returns False, the only thing that still happens is restoring the status
        ' bar and cursor.
        If Wspolne_RALSAZA.sql_Select(Myconn.SqlConn, True, DT, sql, "Bład odczytu dokumentu próbnego") Then
            ' No rows means pd__Podmiot returned nothing, so there is no base for a sample.
            If DT.Rows.Count > 0 Then
                ' DT.Select("1=1") returns every row as an array, which here is the single sample
                ' row. The SMTP password is passed through PassDeCode before it is handed over,
                ' and the recipient is the alert address. An empty or blank returned string means
                ' success; any other text is shown as the error.
                Dim RetBlad As String = Form1.WysylkaPotwierdzenia(False, "", DT.Select("1=1"), Form1.IdWiadomosciEnum.InfoNal, Date.Now, html_tmp, htm_temat, Kfg.EmailOd, Kfg.SMTPServer, Kfg.SMTPLogin, Wspolne_RALSAZA.PassDeCode(Kfg.SMTPHaslo), Kfg.SMTPPort, tx_email_alert.Text, True, "", Kfg.SMTPSSL, htm_id, True, -2, Nothing, Kfg.OAuth2)
                Me.Cursor = Cursors.Default
                ' The return value is trimmed, so a result of only spaces also counts as a
                ' successful send.
                If RetBlad.Trim.Length = 0 Then
                    Wspolne_RALSAZA.info("Wysłano powiadomienie poprawnie")
                Else
                    Wspolne_RALSAZA.blad("Bład wysyłki Email. Opis błędu: " & RetBlad)
                End If
            Else
                Wspolne_RALSAZA.blad("Nie ma żadnej należności na podstawie której można wysłac przykładowy e-mail")
            End If
        End If


        Form1.lb_Status.Text = oldStallusBar
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Previews the selected Mail template. Like the other preview buttons, it returns with a
    ''' tooltip when no row is selected.
    ''' </summary>
    Private Sub bt_Mail_PodgladHTML_Click(sender As Object, e As EventArgs) Handles bt_Mail_PodgladHTML.Click
        Dim DT_Pod As New DataTable
        Dim Htm_Id As Integer = -1
        Dim Html_Zrodlo As String = ""
        For Each Row As DataGridViewRow In dgv_dok_Mail.SelectedRows
            Htm_Id = Row.Cells("htm_id").Value
            Html_Zrodlo = Row.Cells("htm_Dane").Value
        Next
        If Htm_Id < 0 Then
            Wspolne_RALSAZA.TipShowUni(bt_Mail_PodgladHTML, ToolTip1, "Nie wybrano wzorca", True)
            Return
        End If

        PodgladDokum(Html_Zrodlo)
    End Sub
    ''' <summary>
    ''' Saving from the Mail tab runs the form-wide save, which covers every tab and not only the
    ''' Mail settings.
    ''' </summary>
    Private Sub bt_Mail_Zapisz_Click(sender As Object, e As EventArgs) Handles bt_Mail_Zapisz.Click
        bt_zapisz_Click(Nothing, Nothing)
    End Sub

#End Region

#Region "wz - FS + WEZ/ WZ-blokady"
    ''' <summary>
    ''' When the option is ticked, the combo is enabled and the label is hidden; the label shows
    ''' only while the option is off. The WZ, compensation and PAI handlers follow the same pattern.
    ''' </summary>
    Private Sub ch_FS_wz_WZV_CheckedChanged(sender As Object, e As EventArgs) Handles ch_FS_wz_WZV.CheckedChanged
        cmb_FS_wz_WZV.Enabled = ch_FS_wz_WZV.Checked
        lb_FS_wz_WZV.Visible = Not ch_FS_wz_WZV.Checked

    End Sub
#End Region

#Region "NAL + WEZ -wz - regółu"
    ''' <summary>
    ''' Opens the rules dialog in mode 2 for the Nal side, modal with this form as owner. Close and
    ''' Dispose run after ShowDialog returns.
    ''' </summary>
    Private Sub bt_Nal_wz_reguly_Click(sender As Object, e As EventArgs) Handles bt_Nal_wz_reguly.Click
        Dim fm As New fm_WzorceWydruku
        fm.RodzajWzorca = 2
        fm.ShowDialog(Me)
        fm.Close()
        fm.Dispose()


    End Sub
    ''' <summary>
    ''' Same dialog in mode 3 for the Wez side.
    ''' </summary>
    Private Sub bt_Wez_WZ_reguly_Click(sender As Object, e As EventArgs) Handles bt_Wez_WZ_reguly.Click
        Dim fm As New fm_WzorceWydruku
        fm.RodzajWzorca = 3
        fm.ShowDialog(Me)
        fm.Close()
        fm.Dispose()
    End Sub
    Private Sub bt_fs_wz_reguly_Click(sender As Object, e As EventArgs) Handles bt_fs_wz_reguly.Click
        Dim fm As New fm_WzorceWydruku
        ' 1 is the sales-document mode: the rules choose a print template as well.
        fm.RodzajWzorca = 1
        fm.ShowDialog(Me)
        fm.Close()
        fm.Dispose()
    End Sub

#End Region

#Region "Mail"

    ''' <summary>
    ''' Cancel on the Mail tab runs the form-wide cancel.
    ''' </summary>
    Private Sub bt_Mail_Anuluj_Click(sender As Object, e As EventArgs) Handles bt_Mail_Anuluj.Click
        bt_Ogolne_Anuluj_Click(Nothing, Nothing)
    End Sub

#End Region

#Region "FS - Schematy spiecia"
    Private Sub ch_FS_wz_WZ_CheckedChanged(sender As Object, e As EventArgs) Handles ch_FS_wz_WZ.CheckedChanged
        cmb_FS_wz_WZ.Enabled = ch_FS_wz_WZ.Checked
        lb_FS_wz_WZ.Visible = Not ch_FS_wz_WZ.Checked
    End Sub
#End Region

#Region "Ogólne - Email - zdarzenia"
    ''' <summary>
    ''' Runs on a cell double-click, as set in its Handles clause, and opens the account editor only
    ''' when a row is selected.
    ''' </summary>
    Private Sub dgvEmail_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvEmail.CellDoubleClick
        If dgvEmail.SelectedRows.Count > 0 Then
            bt_EmailPopraw_Click(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' The count field for asynchronous e-mails is editable only while the option is ticked.
    ''' </summary>
    Private Sub ch_MaileAsynchroniczne_CheckedChanged(sender As Object, e As EventArgs) Handles ch_MaileAsynchroniczne.CheckedChanged
        num_MaileAsynchroniczne.Enabled = ch_MaileAsynchroniczne.Checked

    End Sub

    ''' <summary>
    ''' Each of the three links passes its own number, 1 to 3, and the link itself to the same
    ''' helper, matching the three checkbox and combo pairs below.
    ''' </summary>
    Private Sub lk_Wez_FlagaPon1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_Wez_FlagaPon1.LinkClicked
        FlagaWlasnaRozrachunek(1, lk_Wez_FlagaPon1)
    End Sub
    Private Sub lk_Wez_FlagaPon2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_Wez_FlagaPon2.LinkClicked
        FlagaWlasnaRozrachunek(2, lk_Wez_FlagaPon2)
    End Sub
    Private Sub lk_Wez_FlagaPon3_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_Wez_FlagaPon3.LinkClicked
        FlagaWlasnaRozrachunek(3, lk_Wez_FlagaPon3)
    End Sub


#End Region

#Region "Ogólne - crystal - zdarzenia"
    ''' <summary>
    ''' The PDF quality value can be set only while its checkbox is ticked.
    ''' </summary>
    Private Sub ch_Ogolne_Crystal_JakoscPDF_CheckedChanged(sender As Object, e As EventArgs) Handles ch_Ogolne_Crystal_JakoscPDF.CheckedChanged
        num_Ogolne_Crystal_JakoscPDF.Enabled = ch_Ogolne_Crystal_JakoscPDF.Checked

    End Sub
#End Region


#Region "FS-zdarzenia"
    ''' <summary>
    ''' The domain list and its label are enabled together with the option.
    ''' </summary>
    Private Sub ch_FS_PominDomeny_CheckedChanged(sender As Object, e As EventArgs) Handles ch_FS_PominDomeny.CheckedChanged
        tx_FS_PominDomeny.Enabled = ch_FS_PominDomeny.Checked
        lb_FS_PominDomeny.Enabled = ch_FS_PominDomeny.Checked
    End Sub

#End Region


#Region "Wez - flagi wlasne - zdarzenia"

    ''' <summary>
    ''' Ticking a flag enables both its combo and its link. Flags 2 and 3 repeat this with their own
    ''' controls.
    ''' </summary>
    Private Sub ch_Wez_FlagaPon1_CheckedChanged(sender As Object, e As EventArgs) Handles ch_Wez_FlagaPon1.CheckedChanged
        cmb_Wez_FlagaPon1.Enabled = ch_Wez_FlagaPon1.Checked
        lk_Wez_FlagaPon1.Enabled = ch_Wez_FlagaPon1.Checked
    End Sub

    Private Sub ch_Wez_FlagaPon2_CheckedChanged(sender As Object, e As EventArgs) Handles ch_Wez_FlagaPon2.CheckedChanged
        cmb_Wez_FlagaPon2.Enabled = ch_Wez_FlagaPon2.Checked
        lk_Wez_FlagaPon2.Enabled = ch_Wez_FlagaPon2.Checked
    End Sub

    Private Sub ch_Wez_FlagaPon3_CheckedChanged(sender As Object, e As EventArgs) Handles ch_Wez_FlagaPon3.CheckedChanged
        cmb_Wez_FlagaPon3.Enabled = ch_Wez_FlagaPon3.Checked
        lk_Wez_FlagaPon3.Enabled = ch_Wez_FlagaPon3.Checked
    End Sub
#End Region


#Region "fs-wz - Kompensacja - zdarzenia"

    Private Sub ch_FS_wz_Komp_CheckedChanged(sender As Object, e As EventArgs) Handles ch_FS_wz_Komp.CheckedChanged
        cmb_FS_wz_Komp.Enabled = ch_FS_wz_Komp.Checked
        lb_FS_wz_Komp.Visible = Not ch_FS_wz_Komp.Checked
    End Sub


#End Region

#Region "NAL - WEZ - Zdafzenia"
    ''' <summary>
    ''' Passes the path text box to WybierzKatalog, which gets the box itself rather than a path
    ''' string.
    ''' </summary>
    Private Sub bt_Mail_zapisz_html_pdf_Click(sender As Object, e As EventArgs) Handles bt_Mail_zapisz_html_pdf.Click
        WybierzKatalog(tx_Mail_zapisz_html_pdf)
    End Sub


    ''' <summary>
    ''' A KonfiguracjaId of -1 opens the dialog for a new account. Both results are read before
    ''' Dispose, and the account list is reloaded only when WynikDodawaniaKonta is 1.
    ''' </summary>
    Private Sub bt_EmailDodaj_Click(sender As Object, e As EventArgs) Handles bt_EmailDodaj.Click
        Dim fm As New fm_KonfigEmail
        fm.tx_mail_alert = tx_email_alert.Text.Trim
        fm.KonfiguracjaId = -1
        fm.ShowDialog()
        Dim Wynik As Integer = fm.WynikDodawaniaKonta
        Dim NowyId As Integer = fm.KonfiguracjaId
        fm.Close()
        fm.Dispose()
        If Wynik = 1 Then
            ReloadKontaEmail()
        End If

    End Sub

    Private Sub bt_EmailUsun_Click(sender As Object, e As EventArgs) Handles bt_EmailUsun.Click
        If dgvEmail.SelectedRows.Count > 0 Then
            Dim IdEmailUsun As Integer = dgvEmail.SelectedRows(0).Cells("konf_id").Value
            Wspolne_RALSAZA.sql_Exec(Myconn.SqlConn, True, "DELETE FROM dbo.ralsaza_konfiguracja WHERE [konf_id]=@konf_id", "Błąd wykonania skryptu SQL.", Nothing, New SqlParameter() {New SqlParameter("@konf_id", IdEmailUsun)})
            ReloadKontaEmail()
        Else
            Wspolne_RALSAZA.TipShowUni(dgvEmail, ToolTip1, "Wybierz konto email", True)
        End If
    End Sub

    ''' <summary>
    ''' The dialog is opened with the id from the konf_konfId cell of the first selected row. The
    ''' list is reloaded only when the dialog reports 1, as when adding an account.
    ''' </summary>
    Private Sub bt_EmailPopraw_Click(sender As Object, e As EventArgs) Handles bt_EmailPopraw.Click
        If dgvEmail.SelectedRows.Count > 0 Then
            Dim IdEmailPopraw As Integer = dgvEmail.SelectedRows(0).Cells("konf_konfId").Value
            Dim fm As New fm_KonfigEmail
            fm.tx_mail_alert = tx_email_alert.Text.Trim
            fm.KonfiguracjaId = IdEmailPopraw
            fm.ShowDialog()
            Dim Wynik As Integer = fm.WynikDodawaniaKonta
            fm.Close()
            fm.Dispose()
            If Wynik = 1 Then
                ReloadKontaEmail()
            End If

        Else
            Wspolne_RALSAZA.TipShowUni(dgvEmail, ToolTip1, "Wybierz konto email", True)
        End If
    End Sub


    ''' <summary>
    ''' The path box, the browse button and the link all follow the save-to-HTML/PDF option.
    ''' </summary>
    Private Sub ch_Mail_zapisz_html_pdf_CheckedChanged(sender As Object, e As EventArgs) Handles ch_Mail_zapisz_html_pdf.CheckedChanged
        tx_Mail_zapisz_html_pdf.Enabled = ch_Mail_zapisz_html_pdf.Checked
        bt_Mail_zapisz_html_pdf.Enabled = ch_Mail_zapisz_html_pdf.Checked
        lk_Mail_zapisz_html_pdf.Enabled = ch_Mail_zapisz_html_pdf.Checked
    End Sub

    ''' <summary>
    ''' The copy address box can be edited only while the copy option is ticked.
    ''' </summary>
    Private Sub ch_Mail_Kopia_email_CheckedChanged(sender As Object, e As EventArgs) Handles ch_Mail_Kopia_email.CheckedChanged
        tx_Mail_Kopia_email.Enabled = ch_Mail_Kopia_email.Checked
    End Sub

    Private Sub ch_FS_OdbiorcaFS_CheckedChanged(sender As Object, e As EventArgs) Handles ch_FS_OdbiorcaFS.CheckedChanged
        'Przy pierwasym uruchomieniu oknie konfiguracji można dopiero
        'sprawdzić, czy wartoiść faktycznie mogła się zmienić
        If KonfInit Then
            ' The message only informs the user. It has only an OK button, so the box stays ticked
            ' whatever the user does.
            If ch_FS_OdbiorcaFS.Checked Then
                JR.Utils.GUI.Forms.FlexibleMessageBox.Show("<c><b>Uwaga !!!</b><cr></c>" &
                                                  "Funkcja służy do wysyłania faktur w przypadku, gdy<cr>" &
                                                  "Faktura jest wystawiona na centralę firmy, a faktury wysyłamy do oddziałów (odbiorca WZ).<cr><cr>" &
                                                  "Jeśli taka forma nie występuje prosze nie zaznaczać opcji.", "Informacja", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unticking the custom field disables the main-address checkbox and forces it ticked, so the
    ''' main address option is set whenever the custom field is off.
    ''' </summary>
    Private Sub ch_Mail_PoleWlasne_Email_CheckedChanged(sender As Object, e As EventArgs) Handles ch_Mail_PoleWlasne_Email.CheckedChanged
        cmb_Mail_PoleWlasne_Email.Enabled = ch_Mail_PoleWlasne_Email.Checked
        ch_Mail_EmailGlowny.Enabled = ch_Mail_PoleWlasne_Email.Checked
        If Not ch_Mail_PoleWlasne_Email.Checked Then ch_Mail_EmailGlowny.Checked = True
    End Sub

    Private Sub ch_FS_wz_PAI_CheckedChanged(sender As Object, e As EventArgs) Handles ch_FS_wz_PAI.CheckedChanged
        cmb_FS_wz_PAI.Enabled = ch_FS_wz_PAI.Checked
        lb_FS_wz_PAI.Visible = Not ch_FS_wz_PAI.Checked
    End Sub

    ''' <summary>
    ''' The label and link for the document edit lock follow the option.
    ''' </summary>
    Private Sub ch_upr_BlokadaPoprawyDok_CheckedChanged(sender As Object, e As EventArgs) Handles ch_upr_BlokadaPoprawyDok.CheckedChanged
        lb_upr_BlokadaPoprawyDok.Enabled = ch_upr_BlokadaPoprawyDok.Checked
        lk_upr_BlokadaPoprawyDok.Enabled = ch_upr_BlokadaPoprawyDok.Checked
    End Sub


    ''' <summary>
    ''' The permissions tab saves through the form-wide save as well.
    ''' </summary>
    Private Sub bt_upr_Zapisz_Click(sender As Object, e As EventArgs) Handles bt_upr_Zapisz.Click
        bt_zapisz_Click(Nothing, Nothing)
    End Sub

    Private Sub bt_upr_Anuluj_Click(sender As Object, e As EventArgs) Handles bt_upr_Anuluj.Click
        bt_Ogolne_Anuluj_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The KSEF tab's Save and Cancel call the same form-wide handlers as the other tabs.
    ''' </summary>
    Private Sub bt_KSEF_Zapisz_Click(sender As Object, e As EventArgs) Handles bt_KSEF_Zapisz.Click
        bt_zapisz_Click(Nothing, Nothing)
    End Sub

    Private Sub bt_KSEF_Anuluj_Click(sender As Object, e As EventArgs) Handles bt_KSEF_Anuluj.Click
        bt_Ogolne_Anuluj_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The warning label shows only while the do-not-send option is unticked.
    ''' </summary>
    Private Sub ch_KSEF_NieWysylaj_CheckedChanged(sender As Object, e As EventArgs) Handles ch_KSEF_NieWysylaj.CheckedChanged
        lb_KSEF_ostrzezenie.Visible = Not ch_KSEF_NieWysylaj.Checked
    End Sub

#End Region

    ''' <summary>
    ''' Delete and Insert on the Nal grid run the same handlers as its buttons, so the grid is set
    ''' up again after a removal.
    ''' </summary>
    Private Sub dgv_dok_Nal_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_dok_Nal.KeyDown
        If e.KeyCode = Keys.Delete Then bt_Nal_Usun_Click(Nothing, Nothing)
        If e.KeyCode = Keys.Insert Then bt_Nal_dodaj_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Keyboard shortcuts for the Wez grid, mapped to its delete and add handlers.
    ''' </summary>
    Private Sub dgv_dok_Wez_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_dok_Wez.KeyDown
        If e.KeyCode = Keys.Delete Then bt_Wez_Usun_Click(Nothing, Nothing)
        If e.KeyCode = Keys.Insert Then bt_Wez_Dodaj_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Keyboard shortcuts for the Mail grid. Insert goes through the add handler, which also sets
    ''' up the grid again afterwards.
    ''' </summary>
    Private Sub dgv_dok_Mail_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_dok_Mail.KeyDown
        If e.KeyCode = Keys.Delete Then bt_Mail_Usun_Click(Nothing, Nothing)
        If e.KeyCode = Keys.Insert Then bt_Mail_Dodaj_Click(Nothing, Nothing)
    End Sub

End Class
