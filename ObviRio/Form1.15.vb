' Prepares the document grid and the e-mail template list for whichever send mode is chosen by the
' radio buttons. UstawDGV turns the checked radio into a mode code, refills the template combo
' from DTWzorceEmail, and rebuilds the buttons, fonts and grid columns only when the mode differs
' from Poprzedni_Rb_Co. That field is the state shared between calls, so a repeated call in the
' same mode refreshes the combo and then stops. The grid columns come from an empty SQL query that
' fixes the shape of DTDok, and each mode then shows, labels and orders its own subset of them.
Imports System.ComponentModel
Imports ObviRio.Wspolne_RALSAZA
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Czysty asks for DTDok to be rebuilt from the schema query, and UstawCmbWzorce asks for the
    ''' template combo to be refilled. Czysty only takes effect when the mode has changed, because
    ''' an unchanged mode returns before the grid step.
    ''' </summary>
    Private Sub UstawDGV(Czysty As Boolean, UstawCmbWzorce As Boolean)
        ' Mode code: 1 invoices, 2 receivables, 3 payment demands, 5 mailing, 6 KSeF. It stays 0
        ' if no radio is checked, and the value 4 is never set here.
        Dim Co As Byte = 0
        Dim txt As String
        Dim cln As DataColumn
        Dim IsStr As String
        ' A Celid of -1 means there is no template to reselect. JestCelId records whether the
        ' remembered id was found among the templates of the current mode.
        Dim Celid As Integer = -1, JestCelId As Boolean = False

        ' Until PrgInit is set, the method does nothing at all, so no controls, state or grid are
        ' touched.
        If Not PrgInit Then Exit Sub
        ' The checks run in order and each one overwrites Co. If several radios were checked, the
        ' last one wins, for example KSeF over invoices.
        If rb_fs_kfs.Checked Then Co = 1
        If rb_nal.Checked Then Co = 2
        If rb_wez.Checked Then Co = 3
        If rb_Mailing.Checked Then Co = 5
        If rb_KSeF.Checked Then Co = 6

        If UstawCmbWzorce Then
            ' The combo's current selection is kept only when the mode has not changed. After a
            ' mode switch, the old template id belongs to another type and is dropped.
            If Poprzedni_Rb_Co = Co Then Celid = CmbMFS_Wys.WybraneId
            ' The rows are worked on in a copy, so the " (*)" marks added below never reach the
            ' shared DTWzorceEmail table. Without the copy, each call would append another mark to
            ' the same names.
            Dim DT As DataTable = DTWzorceEmail.Copy()
            For Each Srow As DataRow In DT.Rows
                If Celid > 0 Then
                    ' The remembered id counts only if a row of the current type carries it. For
                    ' example, Co=3 and Celid=12 keep 12 only when a row has htm_TypW=3 and
                    ' htm_id=12.
                    If Srow.Item("htm_TypW") = Co AndAlso Srow.Item("htm_id") = Celid Then
                        Celid = CInt(Srow.Item("htm_id")) : JestCelId = True
                    End If
                End If
                ' The default template of the current type gets " (*)" added to its name. For
                ' example, "Monit" would be shown as "Monit (*)".
                If CBool(Srow.Item("htm_TypW") = Co AndAlso Srow.Item("htm_Domyslny")) Then
                    Srow.Item("htm_nazwa") = Srow.Item("htm_nazwa") & " (*)"
                End If
            Next
            ' If the id was not found, or there was none, -1 is passed on, so no stale id from
            ' another mode is handed to the combo.
            If Celid < 0 Or Not JestCelId Then Celid = -1
            CmbMFS_Wys.Czysc()
            ' Only the copied rows whose htm_TypW equals the mode code are added, using htm_id as
            ' the value and htm_nazwa (with its mark) as the text.
            CmbMFS_Wys.Dodaj(DT.Select("htm_TypW=" & Co.ToString), "htm_id", "htm_nazwa", Celid, "")
        End If
        ' From here on the work is done once per mode change. Storing Co before the Select means a
        ' later call with the same radio returns at this point.
        If Poprzedni_Rb_Co = Co Then Exit Sub
        Poprzedni_Rb_Co = Co
        Select Case Co
            Case 1 'Faktury
                bt_dodaj_dok_automat.Visible = True
                ch_auto_nal_dzien.Visible = False
                lk_auto_nal_dzien.Visible = False
                dt_auto_dok.Visible = True
                lb_auto_dok.Visible = True
                dt_auto_dok.Enabled = True
                lb_auto_dok.Enabled = True
                lb_wzorzec_wysylki.Visible = True
                lk_wzorzec_wysylki.Visible = True
                ' Each mode bolds its own radio and sets the others to regular. Every assignment
                ' builds a new Font from the control's current name and size.
                rb_fs_kfs.Font = New Font(rb_fs_kfs.Font.Name, rb_fs_kfs.Font.Size, FontStyle.Bold)
                rb_nal.Font = New Font(rb_nal.Font.Name, rb_nal.Font.Size, FontStyle.Regular)
                rb_wez.Font = New Font(rb_wez.Font.Name, rb_wez.Font.Size, FontStyle.Regular)
                rb_Mailing.Font = New Font(rb_nal.Font.Name, rb_nal.Font.Size, FontStyle.Regular)
                rb_KSeF.Font = New Font(rb_KSeF.Font.Name, rb_KSeF.Font.Size, FontStyle.Regular)
                txt = ""
                ' The button caption lists document kinds according to the characters found in
                ' konfFS.VStr5, using substring checks. For example, a VStr5 holding "2" and "6"
                ' gives "FS, KFS", and the ", " separator is added only once txt is not empty.
                If konfFS.VStr5.Contains("2") Or konfFS.VStr5.Contains("3") Or konfFS.VStr5.Contains("4") Then txt = "FS"
                If konfFS.VStr5.Contains("6") Then txt &= If(txt.Length > 0, ", ", "") & "KFS"
                If konfFS.VStr5.Contains("7") Then txt &= If(txt.Length > 0, ", ", "") & "PAi"
                If konfFS.VStr5.Contains("8") Or konfFS.VStr5.Contains("9") Then txt &= If(txt.Length > 0, ", ", "") & "WZ"
                If konfFS.VStr5.Contains("10") Then txt &= If(txt.Length > 0, ", ", "") & "KM"
                bt_dodaj_dok_automat.Text = "Automatycznie dodaj" & Environment.NewLine & "dokumenty " & txt
                bt_wyslij_dok.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                bt_wyslij_dok.Text = "Wyślij dodane dokumenty"

            Case 2
                bt_dodaj_dok_automat.Visible = True
                ch_auto_nal_dzien.Visible = True
                lk_auto_nal_dzien.Visible = True
                dt_auto_dok.Visible = True
                lb_auto_dok.Visible = True
                ' In receivables mode, the date picker, its label and the link are usable only
                ' while ch_auto_nal_dzien is ticked.
                dt_auto_dok.Enabled = ch_auto_nal_dzien.Checked
                lb_auto_dok.Enabled = ch_auto_nal_dzien.Checked
                lk_auto_nal_dzien.Enabled = ch_auto_nal_dzien.Checked
                lb_wzorzec_wysylki.Visible = True
                lk_wzorzec_wysylki.Visible = True
                rb_fs_kfs.Font = New Font(rb_fs_kfs.Font.Name, rb_fs_kfs.Font.Size, FontStyle.Regular)
                rb_nal.Font = New Font(rb_nal.Font.Name, rb_nal.Font.Size, FontStyle.Bold)
                rb_wez.Font = New Font(rb_wez.Font.Name, rb_wez.Font.Size, FontStyle.Regular)
                rb_Mailing.Font = New Font(rb_nal.Font.Name, rb_nal.Font.Size, FontStyle.Regular)
                rb_KSeF.Font = New Font(rb_KSeF.Font.Name, rb_KSeF.Font.Size, FontStyle.Regular)
                bt_dodaj_dok_automat.Text = "Automatycznie dodaj należności"
                bt_wyslij_dok.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                bt_wyslij_dok.Text = "Wyślij info o" & Environment.NewLine & "należnościach"

            Case 3 'Wezwania do zapłaty
                bt_dodaj_dok_automat.Visible = True
                ch_auto_nal_dzien.Visible = False
                lk_auto_nal_dzien.Visible = False
                dt_auto_dok.Visible = True
                lb_auto_dok.Visible = True
                dt_auto_dok.Enabled = True
                lb_auto_dok.Enabled = True
                lb_wzorzec_wysylki.Visible = True
                lk_wzorzec_wysylki.Visible = True
                rb_fs_kfs.Font = New Font(rb_fs_kfs.Font.Name, rb_fs_kfs.Font.Size, FontStyle.Regular)
                rb_nal.Font = New Font(rb_nal.Font.Name, rb_nal.Font.Size, FontStyle.Regular)
                rb_wez.Font = New Font(rb_wez.Font.Name, rb_wez.Font.Size, FontStyle.Bold)
                rb_Mailing.Font = New Font(rb_nal.Font.Name, rb_nal.Font.Size, FontStyle.Regular)
                rb_KSeF.Font = New Font(rb_KSeF.Font.Name, rb_KSeF.Font.Size, FontStyle.Regular)
                bt_dodaj_dok_automat.Text = "Automatycznie dodaj należności do wezwań"
                bt_wyslij_dok.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                bt_wyslij_dok.Text = "Wyślij wezwania" & Environment.NewLine & "do zapłaty"

            Case 5
                ' Mailing mode hides the controls for adding documents automatically and for
                ' choosing a date, leaving only the template link and the send button.
                bt_dodaj_dok_automat.Visible = False
                ch_auto_nal_dzien.Visible = False
                lk_auto_nal_dzien.Visible = False
                dt_auto_dok.Visible = False
                lb_auto_dok.Visible = False
                dt_auto_dok.Enabled = ch_auto_nal_dzien.Checked
                lb_auto_dok.Enabled = ch_auto_nal_dzien.Checked
                lk_auto_nal_dzien.Enabled = ch_auto_nal_dzien.Checked
                lb_wzorzec_wysylki.Visible = True
                lk_wzorzec_wysylki.Visible = True
                rb_fs_kfs.Font = New Font(rb_fs_kfs.Font.Name, rb_fs_kfs.Font.Size, FontStyle.Regular)
                rb_nal.Font = New Font(rb_wez.Font.Name, rb_wez.Font.Size, FontStyle.Regular)
                rb_wez.Font = New Font(rb_wez.Font.Name, rb_wez.Font.Size, FontStyle.Regular)
                rb_Mailing.Font = New Font(rb_nal.Font.Name, rb_nal.Font.Size, FontStyle.Bold)
                rb_KSeF.Font = New Font(rb_KSeF.Font.Name, rb_KSeF.Font.Size, FontStyle.Regular)
                bt_dodaj_dok_automat.Text = "Automatycznie dodaj kontrahentów"
                bt_wyslij_dok.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                bt_wyslij_dok.Text = "Wyślij info do" & Environment.NewLine & "kontrahentów"

            Case 6
                bt_dodaj_dok_automat.Visible = True
                ch_auto_nal_dzien.Visible = False
                lk_auto_nal_dzien.Visible = False
                dt_auto_dok.Visible = True
                lb_auto_dok.Visible = True
                ' KSeF mode shows the date but disables it and hides the template link. Its longer
                ' send caption is right-aligned, while the other modes centre theirs.
                dt_auto_dok.Enabled = False
                lb_auto_dok.Enabled = False
                lb_wzorzec_wysylki.Visible = False
                lk_wzorzec_wysylki.Visible = False
                rb_fs_kfs.Font = New Font(rb_fs_kfs.Font.Name, rb_fs_kfs.Font.Size, FontStyle.Regular)
                rb_nal.Font = New Font(rb_nal.Font.Name, rb_nal.Font.Size, FontStyle.Regular)
                rb_wez.Font = New Font(rb_wez.Font.Name, rb_wez.Font.Size, FontStyle.Regular)
                rb_Mailing.Font = New Font(rb_nal.Font.Name, rb_nal.Font.Size, FontStyle.Regular)
                rb_KSeF.Font = New Font(rb_KSeF.Font.Name, rb_KSeF.Font.Size, FontStyle.Bold)
                bt_dodaj_dok_automat.Text = "Automatycznie dodaj" & Environment.NewLine & "dokumenty "
                bt_wyslij_dok.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                bt_wyslij_dok.Text = "Wyślij dodane dokumenty do KSeF"
        End Select
        ' WHERE 1=0 returns no rows, so the query only defines the columns of DTDok. The CASTs
        ' create typed placeholder columns, with the image casts giving binary fields, which other
        ' code can fill for each row later. Aliases such as Data, Dokum, WartN and Email are the
        ' names the grid setup below looks up.
        txt = "SELECT dok_id, dok_PlatnikId As PlatnikId, dok_DataWyst As Data, D.dok_MagId as MagId, D.dok_Typ, D.dok_Nr As nr, CAST ('' as nvarchar) As Dokum, A.adr_Symbol As Symbol, A.adr_nazwa As Nazwa, A.adr_NIP as NIP, " & NewLine(1) &
         "D.dok_WartNetto As WartN, D.dok_WartBrutto As WartB, D.dok_Waluta As Waluta, D.dok_DataWyst As Termin, CAST (0 as int) As DniSp, D.dok_WartBrutto As PozostaloPLN, D.dok_WartBrutto as NalPierwPLN, CAST ('' as nvarchar) As Email, CAST (0 as MONEY) as Ilosc, " & NewLine(1) &
             "D.dok_DataWyst As DataOstWys, dok_id As nzf_IdDokumentAuto, CAST ('' as nvarchar) As eml_Opis, CAST (0 as MONEY) as MaxKredyt, CAST (0 As bit) As eml_OpisJest, CAST ('' as nvarchar) as DokumZK, " & NewLine(1) &
             "CAST (0 as bit) As eml_PlikiJest, CAST ('' as nvarchar) As eml_Pliki, CAST (-1 as int) as eml_WzorzecId, CAST ('' as nvarchar) As eml_WzorzecNazwa, CAST (0 as int) as dok_PTyp, CAST (0 as int) as KatId, CAST (0 as int) as dok_Def, CAST (0 as int) as nzf_Typ, " & NewLine(1) &
             "CAST ('' as nvarchar) as KSeF_Nr, dok_DataWyst as KSeF_Dt, CAST (0 as int) as KseFStatus, CAST (0 as int) as KSeFFormat, dok_DataWyst as KSeFTermin, " & NewLine(1) &
             "CAST (null as image) as flw, CAST (null as image) as ksST, CAST (null as image) as ksFD, " & NewLine(1) &
             "CAST (-1 as int) as flg_Numer , CAST ('' as nvarchar) as flg_Text, CAST ('' as nvarchar) as flg_Komentarz " & NewLine(1) &
             "FROM dbo.dok__Dokument D LEFT JOIN dbo.adr__Ewid A On A.adr_idObiektu=dok_PlatnikId And A.adr_TypAdresu=1 WHERE 1=0"

        ' The grid is unbound first, then the rows and columns of DTDok are cleared, so the schema
        ' query rebuilds the table from nothing instead of adding to old columns.
        If Czysty Then
            dgv_dok.DataSource = Nothing
            DTDok.Clear() : DTDok.Rows.Clear()
            DTDok.Columns.Clear()
            sql_Select(Form1.Myconn.SqlConn, True, DTDok, txt, "Błąd przygotowania tabeli dokumentów", Nothing, 1500, Nothing)
        End If
        ' Unbinding and rebinding makes the grid regenerate its columns from the current DTDok
        ' columns before they are styled.
        dgv_dok.DataSource = Nothing
        If DTDok.Columns.Count > 0 Then
            dgv_dok.DataSource = DTDok
            For Each cln In DTDok.Columns
                ' Mono's grid makes no column for a Byte() field (.NET makes an image column)
                If dgv_dok.Columns(cln.ColumnName) Is Nothing Then dgv_dok.Columns.Add(New DataGridViewImageColumn With {.Name = cln.ColumnName, .DataPropertyName = cln.ColumnName})
                ' Every column starts hidden and read-only, and each mode then shows only the ones
                ' it needs. Columns not named below stay hidden, for example dok_id and PlatnikId.
                dgv_dok.Columns(cln.ColumnName).Visible = False
                dgv_dok.Columns(cln.ColumnName).ReadOnly = True
            Next
            dgv_dok.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            ' Mailing mode (5) lists contractors rather than documents, so the date and document
            ' number columns are not shown.
            If Co <> 5 Then
                dgv_dok.Columns("Data").Visible = True : dgv_dok.Columns("Data").HeaderText = "Data" : dgv_dok.Columns("Data").DisplayIndex = 0
                dgv_dok.Columns("Data").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                dgv_dok.Columns("Data").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgv_dok.Columns("Data").Resizable = DataGridViewTriState.NotSet
                dgv_dok.Columns("Data").Width = 75

                ' Dokum is reused: here it is the document column, and in mailing mode it is
                ' relabelled as the town column.
                dgv_dok.Columns("Dokum").Visible = True : dgv_dok.Columns("Dokum").HeaderText = "Dokumument" : dgv_dok.Columns("Dokum").FillWeight = 100 : dgv_dok.Columns("Dokum").DisplayIndex = 1
            End If

            dgv_dok.Columns("Symbol").Visible = True : dgv_dok.Columns("Symbol").HeaderText = "Symbol" : dgv_dok.Columns("Symbol").FillWeight = 100 : dgv_dok.Columns("Symbol").DisplayIndex = 2
            dgv_dok.Columns("Nazwa").Visible = True : dgv_dok.Columns("Nazwa").HeaderText = "Nazwa" : dgv_dok.Columns("Nazwa").FillWeight = 150 : dgv_dok.Columns("Nazwa").DisplayIndex = 3
            If Co <> 5 Then
                dgv_dok.Columns("WartN").Visible = True
                ' Invoices and KSeF show net and gross amounts, while receivables and demands use
                ' the same two columns for the original amount and the amount still to pay.
                If Co = 1 OrElse Co = 6 Then
                    dgv_dok.Columns("WartN").HeaderText = "Wart. Netto"
                Else
                    dgv_dok.Columns("WartN").HeaderText = "Wartość pierwotna"
                End If
                dgv_dok.Columns("WartN").DisplayIndex = 4
                ' With this format, 1234567.5 displays as 1,234,567.50, using the current
                ' culture's separators. Zero shows as 0.00 because of the trailing 0.00.
                dgv_dok.Columns("WartN").DefaultCellStyle.Format = "###,###,###,##0.00"
                dgv_dok.Columns("WartN").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                dgv_dok.Columns("WartN").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                dgv_dok.Columns("WartN").Resizable = DataGridViewTriState.NotSet
                dgv_dok.Columns("WartN").Width = 100

                dgv_dok.Columns("WartB").Visible = True
                If Co = 1 OrElse Co = 6 Then
                    dgv_dok.Columns("WartB").HeaderText = "Wart. Brutto"
                Else
                    dgv_dok.Columns("WartB").HeaderText = "Pozostało Do zapłaty"
                End If
                dgv_dok.Columns("WartB").DisplayIndex = 5
                dgv_dok.Columns("WartB").DefaultCellStyle.Format = "###,###,###,##0.00"
                dgv_dok.Columns("WartB").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                dgv_dok.Columns("WartB").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                dgv_dok.Columns("WartB").Resizable = DataGridViewTriState.NotSet
                dgv_dok.Columns("WartB").Width = 100

                dgv_dok.Columns("Waluta").DisplayIndex = 6 : dgv_dok.Columns("Waluta").Visible = True : dgv_dok.Columns("Waluta").HeaderText = "Waluta"
                dgv_dok.Columns("Waluta").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                dgv_dok.Columns("Waluta").Resizable = DataGridViewTriState.NotSet
                dgv_dok.Columns("Waluta").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgv_dok.Columns("Waluta").Width = 45

            Else
                ' For contractors, NIP and the town take display positions 4 and 5, which WartN
                ' and WartB hold in the other modes.
                dgv_dok.Columns("NIP").Visible = True : dgv_dok.Columns("NIP").HeaderText = "NIP" : dgv_dok.Columns("NIP").FillWeight = 100 : dgv_dok.Columns("NIP").DisplayIndex = 4
                dgv_dok.Columns("Dokum").Visible = True : dgv_dok.Columns("Dokum").HeaderText = "Miejscowość" : dgv_dok.Columns("Dokum").FillWeight = 150 : dgv_dok.Columns("Dokum").DisplayIndex = 5
            End If
            ' The due date and days-overdue columns appear for modes 2, 3 and 6, with days overdue
            ' hidden in KSeF. The sent counter also appears for mailing but not for KSeF.
            If Co > 1 Then
                If Co <> 5 Then
                    dgv_dok.Columns("Termin").Visible = True : dgv_dok.Columns("Termin").HeaderText = "Termin płatności" : dgv_dok.Columns("Termin").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                    dgv_dok.Columns("Termin").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("Termin").Resizable = DataGridViewTriState.NotSet : dgv_dok.Columns("Termin").DisplayIndex = 7 : dgv_dok.Columns("Termin").Width = 75
                    dgv_dok.Columns("DniSp").Visible = Co <> 6 : dgv_dok.Columns("DniSp").HeaderText = "Dni sp." : dgv_dok.Columns("DniSp").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                    dgv_dok.Columns("DniSp").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("DniSp").Resizable = DataGridViewTriState.NotSet : dgv_dok.Columns("DniSp").DisplayIndex = 8 : dgv_dok.Columns("DniSp").Width = 75
                End If
                dgv_dok.Columns("Ilosc").Visible = Co <> 6 : dgv_dok.Columns("Ilosc").HeaderText = "Wysłano" : dgv_dok.Columns("Ilosc").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                dgv_dok.Columns("Ilosc").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("Ilosc").Resizable = DataGridViewTriState.NotSet : dgv_dok.Columns("Ilosc").DisplayIndex = 9 : dgv_dok.Columns("Ilosc").Width = 60
            End If
            ' E-mail is shown in every mode. The description, attachment and template flags that
            ' follow are hidden only in KSeF mode.
            dgv_dok.Columns("Email").Visible = True : dgv_dok.Columns("Email").HeaderText = "E-mail" : dgv_dok.Columns("Email").FillWeight = 120 : dgv_dok.Columns("Email").DisplayIndex = 10
            dgv_dok.Columns("eml_OpisJest").Visible = Co <> 6 : dgv_dok.Columns("eml_OpisJest").HeaderText = "Opis" : dgv_dok.Columns("eml_OpisJest").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            dgv_dok.Columns("eml_OpisJest").Resizable = DataGridViewTriState.NotSet : dgv_dok.Columns("eml_OpisJest").Width = 40 : dgv_dok.Columns("eml_OpisJest").DisplayIndex = 11 : dgv_dok.Columns("eml_OpisJest").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_dok.Columns("eml_PlikiJest").Visible = Co <> 6 : dgv_dok.Columns("eml_PlikiJest").HeaderText = "Pliki" : dgv_dok.Columns("eml_PlikiJest").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            dgv_dok.Columns("eml_PlikiJest").Resizable = DataGridViewTriState.NotSet : dgv_dok.Columns("eml_PlikiJest").Width = 40 : dgv_dok.Columns("eml_PlikiJest").DisplayIndex = 12 : dgv_dok.Columns("eml_PlikiJest").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_dok.Columns("eml_WzorzecNazwa").Visible = Co <> 6 : dgv_dok.Columns("eml_WzorzecNazwa").HeaderText = "Wzorzec" : dgv_dok.Columns("eml_WzorzecNazwa").FillWeight = 90 : dgv_dok.Columns("eml_WzorzecNazwa").DisplayIndex = 13

            ' The KSeF status and document-form image columns appear in every mode except mailing.
            ' An empty ksFD cell shows no placeholder image because NullValue is Nothing.
            If Co <> 5 Then
                dgv_dok.Columns("ksST").Visible = True : dgv_dok.Columns("ksST").HeaderText = "KSeF Stat." : dgv_dok.Columns("ksST").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                dgv_dok.Columns("ksST").Resizable = DataGridViewTriState.NotSet : dgv_dok.Columns("ksST").Width = 40 : dgv_dok.Columns("ksST").DisplayIndex = 14 : dgv_dok.Columns("ksST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgv_dok.Columns("ksFD").Visible = True : dgv_dok.Columns("ksFD").HeaderText = "Forma dok." : dgv_dok.Columns("ksFD").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                dgv_dok.Columns("ksFD").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgv_dok.Columns("ksFD").DefaultCellStyle.NullValue = Nothing
                dgv_dok.Columns("ksFD").Resizable = DataGridViewTriState.NotSet : dgv_dok.Columns("ksFD").DisplayIndex = 15 : dgv_dok.Columns("ksFD").Width = 70
            End If
            ' The KSeF deadline column is shown only in KSeF mode, in the last display position.
            If Co = 6 Then
                dgv_dok.Columns("KSeFTermin").Visible = True : dgv_dok.Columns("KSeFTermin").HeaderText = "KSEF Termin" : dgv_dok.Columns("KSeFTermin").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                dgv_dok.Columns("KSeFTermin").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : dgv_dok.Columns("KSeFTermin").Resizable = DataGridViewTriState.NotSet : dgv_dok.Columns("KSeFTermin").DisplayIndex = 16 : dgv_dok.Columns("KSeFTermin").Width = 75
            End If
        Else
            ' If DTDok has no columns, for example because the schema query never filled it, the
            ' grid stays unbound and only the rows are cleared.
            DTDok.Rows.Clear()
        End If
    End Sub

End Class
