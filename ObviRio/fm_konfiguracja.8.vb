' Manages the e-mail sending settings on the configuration form. Checkboxes enable their dependent
' inputs, every tab's save and cancel button is routed to the shared handlers, and folder buttons
' fill path boxes through WybierzKatalog. The flag routines find free flag numbers or missing flag
' groups in dbo.fl__Flagi and insert the new rows in one transaction. They then reload the cached
' flag table, store the new id in konfFS or konfMailing, and refill the dictionary combos while
' keeping their earlier selections. The template grids are rebuilt by UstawDGVWzorec after each
' add, edit or delete button shown here, so they always show the freshly reloaded template table.
Imports ObviRio.Form1
Partial Public Class fm_konfiguracja
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enables the combo and the link label only while the checkbox is ticked; the other
    ''' CheckedChanged handlers below follow the same pattern for their own controls.
    ''' </summary>
    Private Sub ch_Nal_Cecha_Wysji_Nal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ch_Nal_Cecha_Wysji_Nal.CheckedChanged
        cmb_Nal_Cecha_Wysji_Nal.Enabled = ch_Nal_Cecha_Wysji_Nal.Checked
        lk_Nal_Cecha_Wysji_Nal_Tekst.Enabled = ch_Nal_Cecha_Wysji_Nal.Checked
    End Sub

    Private Sub ch_FS_Cecha_Wysji_FS_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ch_FS_Cecha_Wysji_FS.CheckedChanged
        cmb_FS_Cecha_Wysji_FS.Enabled = ch_FS_Cecha_Wysji_FS.Checked
    End Sub

    ''' <summary>
    ''' Lets the user pick a folder into this tab's path text box through WybierzKatalog; the FS and
    ''' Wez tabs have matching handlers for their own boxes.
    ''' </summary>
    Private Sub bt_Nal_zpisz_html_pdf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_Nal_zapisz_html_pdf.Click
        Call WybierzKatalog(tx_Nal_zapisz_html_pdf)
    End Sub

    ''' <summary>
    ''' Each tab's save button calls the one shared bt_zapisz_Click, passing Nothing for sender and
    ''' args, so any change to saving belongs in that handler and not in these wrappers.
    ''' </summary>
    Private Sub bt_Nal_Zapisz_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_Nal_Zapisz.Click
        Call bt_zapisz_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Each tab's cancel button delegates in the same way to bt_Ogolne_Anuluj_Click.
    ''' </summary>
    Private Sub bt_Nal_Anuluj_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_Nal_Anuluj.Click
        Call bt_Ogolne_Anuluj_Click(Nothing, Nothing)
    End Sub

    Private Sub bt_FS_zpisz_html_pdf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_FS_zapisz_html_pdf.Click
        Call WybierzKatalog(tx_FS_zapisz_html_pdf)
    End Sub

    ''' <summary>
    ''' The custom-field combo and the main-email checkbox are usable only while the custom field is
    ''' chosen.
    ''' </summary>
    Private Sub ch_Wez_PoleWlasne_Email_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ch_Wez_PoleWlasne_Email.CheckedChanged
        cmb_Wez_PoleWlasne_Email.Enabled = ch_Wez_PoleWlasne_Email.Checked
        ch_Wez_EmailGlowny.Enabled = ch_Wez_PoleWlasne_Email.Checked
        ' When the custom field is turned off, the main-email checkbox is forced on while
        ' disabled, so the user cannot leave it unchecked.
        If ch_Wez_PoleWlasne_Email.Checked = False Then
            ch_Wez_EmailGlowny.Checked = True
        End If
    End Sub

    Private Sub bt_Wez_zpisz_html_pdf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_Wez_zapisz_html_pdf.Click
        Call WybierzKatalog(tx_Wez_zapisz_html_pdf)
    End Sub

    Private Sub ch_Wezl_Kopia_email_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ch_Wez_Kopia_email.CheckedChanged
        tx_Wez_Kopia_email.Enabled = ch_Wez_Kopia_email.Checked
    End Sub

    Private Sub ch_FS_Kopia_email_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ch_FS_Kopia_email.CheckedChanged
        tx_FS_Kopia_email.Enabled = ch_FS_Kopia_email.Checked
    End Sub

    Private Sub ch_Wez_Cecha_Wysji_Wez_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ch_Wez_Cecha_Wysji_Wez.CheckedChanged
        cmb_Wez_Cecha_Wysji_Wez.Enabled = ch_Wez_Cecha_Wysji_Wez.Checked
        lk_Wez_Cecha_Wysji_Wez_Tekst.Enabled = ch_Wez_Cecha_Wysji_Wez.Checked
    End Sub

    Private Sub bt_fs_Zapisz_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_fs_Zapisz.Click
        Call bt_zapisz_Click(Nothing, Nothing)
    End Sub

    Private Sub bt_fs2_Zapisz_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_fs2_Zapisz.Click
        Call bt_zapisz_Click(Nothing, Nothing)
    End Sub

    Private Sub bt_wez_Anuluj_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_wez_Anuluj.Click
        Call bt_Ogolne_Anuluj_Click(Nothing, Nothing)
    End Sub

    Private Sub bt_wez_Zapisz_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_wez_Zapisz.Click
        Call bt_zapisz_Click(Nothing, Nothing)
    End Sub


    ''' <summary>
    ''' Runs three blocks in turn: documents to send, documents to send to KSeF, and documents sent.
    ''' Each block runs only when its checkbox is ticked and a flag is selected. The block asks
    ''' cIdFlag which flag groups still lack the chosen flag number and, once the user agrees,
    ''' inserts the missing rows in its own transaction.
    ''' </summary>
    Private Sub SprawdzFlagiDokumenty()
        Dim Transakacja As SqlClient.SqlTransaction = Nothing

        If ch_FS_Flaga_Wyslij.Checked = True AndAlso DicFSFlagaWys.SelectedId > 0 Then
            Try
                Dim zapSQL As String = ""

                Dim FlagaNR As New cIdFlag()
                ' The same Boolean is passed to UzupelnijFlagi and to FlagiDoUzupelnienia; only
                ' the KSeF block passes True to both.
                FlagaNR.UzupelnijFlagi(Myconn.SqlConn, DicFSFlagaWys.SelectedId, False)

                Dim FlagiUstawiane As List(Of Integer) = FlagaNR.FlagiDoUzupelnienia(False)

                ' Nothing is created when the flag number is not resolved (zero or less) or when
                ' no group lacks the flag.
                If FlagaNR.FlagaNumer > 0 AndAlso FlagiUstawiane.Count > 0 Then
                    If MsgBox("Nie sa przygtowane flagi do oznaczania dokumentów DO WYSYŁKI dla" & NewLine(1) & "wszystkich typów dokumentów (FS,KFS,PAi,WZ,KM)." & NewLine(1) & NewLine(1) & "Stworzyć brakujce flagi ?", vbYesNo, "Pytanie") = vbYes Then
                        Transakacja = Myconn.SqlConn.BeginTransaction()

                        ' The returned value is used as the first of Count consecutive ids. With
                        ' 120 returned and three groups missing, the rows get flg_Id 120, 121 and
                        ' 122, all with the same flg_Numer and text.
                        Dim IDFlag As Integer = tbl_insIdent_max_id(Myconn.SqlConn, "fl__Flagi", FlagiUstawiane.Count, Transakacja)
                        For Each FlagaID As Integer In FlagiUstawiane
                            ' All INSERT statements are gathered into one batch, separated by
                            ' NewLine, so a single sql_Exec runs them inside the transaction.
                            zapSQL = zapSQL & "INSERT INTO [dbo].[fl__Flagi] (flg_Id,flg_Numer,flg_Text,flg_IdGrupy,flg_Domyslna,flg_DomyslnyKomentarz) " &
                                    "VALUES (" & IDFlag.ToString & "," & FlagaNR.FlagaNumer.ToString & "," & str2sqlQuot(FlagaNR.FlagaFSNazwa, False) & "," & FlagaID.ToString & ",0,'')" & NewLine(1)
                            IDFlag += 1
                        Next

                        If sql_Exec(Myconn.SqlConn, True, zapSQL, "Błąd dodawania flag dokumentów do wyslania", Transakacja, Nothing, 1500) = True Then
                            Transakacja.Commit()
                        Else
                            ' The exception carries no message, so the catch below rolls back the
                            ' transaction but skips the blad call.
                            Throw New Exception("")
                        End If
                    End If

                End If

            Catch ex As Exception
                ' Transakacja is still Nothing when the failure came before BeginTransaction, so a
                ' rollback is tried only on a transaction that was started.
                If Transakacja IsNot Nothing Then
                    Transakacja.Rollback()
                End If
                If Not String.IsNullOrEmpty(ex.Message) Then
                    Call blad("Błąd dodawania flag dokumentów do wyslania. " & ex.Message, Nothing, Nothing, Nothing)
                End If
            End Try
        End If

        If ch_KSEF_Flaga_Wyslij.Checked = True AndAlso DicKsefFlagaWys.SelectedId > 0 Then
            Try
                ' Reset so that a failure here cannot roll back the previous block's transaction,
                ' which was already committed.
                Transakacja = Nothing
                Dim zapSQL As String = ""

                Dim FlagaNR As New cIdFlag()
                FlagaNR.UzupelnijFlagi(Myconn.SqlConn, DicKsefFlagaWys.SelectedId, True)

                Dim FlagiUstawiane As List(Of Integer) = FlagaNR.FlagiDoUzupelnienia(True)

                If FlagaNR.FlagaNumer > 0 AndAlso FlagiUstawiane.Count > 0 Then
                    If MsgBox("Nie sa przygtowane flagi do oznaczania dokumentów DO WYSYŁKI KSeF dla" & NewLine(1) & "typów dokumentów wysyłanych do KSeF (FS,KFS)." & NewLine(1) & NewLine(1) & "Stworzyć brakujce flagi ?", vbYesNo, "Pytanie") = vbYes Then
                        Transakacja = Myconn.SqlConn.BeginTransaction()

                        Dim IDFlag As Integer = tbl_insIdent_max_id(Myconn.SqlConn, "fl__Flagi", FlagiUstawiane.Count, Transakacja)
                        For Each FlagaID As Integer In FlagiUstawiane
                            zapSQL = zapSQL & "INSERT INTO [dbo].[fl__Flagi] (flg_Id,flg_Numer,flg_Text,flg_IdGrupy,flg_Domyslna,flg_DomyslnyKomentarz) " &
                                    "VALUES (" & IDFlag.ToString & "," & FlagaNR.FlagaNumer.ToString & "," & str2sqlQuot(FlagaNR.FlagaFSNazwa, False) & "," & FlagaID.ToString & ",0,'')" & NewLine(1)
                            IDFlag += 1
                        Next

                        If sql_Exec(Myconn.SqlConn, True, zapSQL, "Błąd dodawania flag dokumentów do wyslania KSeF", Transakacja, Nothing, 1500) = True Then
                            Transakacja.Commit()
                        Else
                            Throw New Exception("")
                        End If
                    End If

                End If

            Catch ex As Exception
                If Transakacja IsNot Nothing Then
                    Transakacja.Rollback()
                End If
                If Not String.IsNullOrEmpty(ex.Message) Then
                    Call blad("Błąd dodawania flag dokumentów do wyslania KSeF. " & ex.Message, Nothing, Nothing, Nothing)
                End If
            End Try
        End If


        If ch_FS_Flaga.Checked = True AndAlso DicFSFlaga.SelectedId > 0 Then
            Try
                ' Reset for the same reason as in the KSeF block.
                Transakacja = Nothing
                Dim zapSQL As String = ""

                Dim FlagaNR As New cIdFlag()
                FlagaNR.UzupelnijFlagi(Myconn.SqlConn, DicFSFlaga.SelectedId, False)

                Dim FlagiUstawiane As List(Of Integer) = FlagaNR.FlagiDoUzupelnienia(False)

                If FlagaNR.FlagaNumer > 0 AndAlso FlagiUstawiane.Count > 0 Then
                    If MsgBox("Nie sa przygtowane flagi do oznaczania dokumentów WYSŁANYCH dla" & NewLine(1) & "wszystkich typów dokumentów (FS,KFS,PAi,WZ,KM)." & NewLine(1) & NewLine(1) & "Stworzyć brakujce flagi ?", vbYesNo, "Pytanie") = vbYes Then
                        Transakacja = Myconn.SqlConn.BeginTransaction()

                        Dim IDFlag As Integer = tbl_insIdent_max_id(Myconn.SqlConn, "fl__Flagi", FlagiUstawiane.Count, Transakacja)
                        For Each FlagaID As Integer In FlagiUstawiane
                            zapSQL = zapSQL & "INSERT INTO [dbo].[fl__Flagi] (flg_Id,flg_Numer,flg_Text,flg_IdGrupy,flg_Domyslna,flg_DomyslnyKomentarz) " &
                                                        "VALUES (" & IDFlag.ToString & "," & FlagaNR.FlagaNumer.ToString & "," & str2sqlQuot(FlagaNR.FlagaFSNazwa, False) & "," & FlagaID.ToString & ",0,'')" & NewLine(1)
                            IDFlag += 1
                        Next

                        If sql_Exec(Myconn.SqlConn, True, zapSQL, "Błąd dodawania flag dokumentów wysłanych", Transakacja, Nothing, 1500) = True Then
                            Transakacja.Commit()
                        Else
                            Throw New Exception("")
                        End If
                    End If

                End If

            Catch ex As Exception
                If Transakacja IsNot Nothing Then
                    Transakacja.Rollback()
                End If
                If Not String.IsNullOrEmpty(ex.Message) Then
                    Call blad("Błąd dodawania flag dokumentów wysłanych. " & ex.Message, Nothing, Nothing, Nothing)
                End If
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Creates the group-1 flag whose text names the given reminder number (1 to 3). It lets the
    ''' user pick a free flag number, inserts the row, stores its id in konfMailing and refreshes
    ''' the four reminder flag combos. On success it shows a tooltip on lkLink.
    ''' </summary>
    Private Sub FlagaWlasnaRozrachunek(ByVal NrPonaglenia As Integer, ByVal lkLink As LinkLabel)
        Dim dtable As New DataTable
        Dim Komenda, KomendaI As String
        Dim frFlaga As fm_WybierzFlage
        Dim IDFlaga, NrFlagi As Integer
        Dim Transakcja As SqlClient.SqlTransaction

        ' The duplicate check is case-insensitive and runs against the loaded DTFlagiRoz, so a
        ' flag added by others since the last load is not seen here.
        For Each rowF As DataRow In DTFlagiRoz.Rows
            If rowF("flg_Text").ToString.ToUpper.Equals("Wysłano ponaglenie " + NrPonaglenia.ToString, StringComparison.OrdinalIgnoreCase) = True Then
                Call blad("Flaga: Wysłano ponaglenie " + NrPonaglenia.ToString + " jest już założona !!!", Nothing, Nothing, Nothing)
                Exit Sub
            End If
        Next

        ' Builds the numbers 1 to 10, each with a null image column FLW, and keeps those not yet
        ' used in group 1. If numbers 1, 2 and 5 are taken, the picker offers 3, 4 and 6 to 10.
        Komenda = "SELECT ID, FLW FROM (SELECT 1 As ID, CAST(null As image) As flw UNION ALL Select 2, CAST(null As image) As flw UNION ALL Select 3, CAST(null As image) As flw UNION ALL Select 4, CAST(null As image) As flw "
        Komenda = Komenda & "UNION ALL Select 5, CAST(null As image) As flw UNION ALL Select 6, CAST(null As image) As flw UNION ALL Select 7, CAST(null As image) As flw UNION ALL Select 8, CAST(null As image) As flw UNION ALL Select 9, CAST(null As image) As flw "
        Komenda = Komenda & "UNION ALL Select 10, CAST(null As image) As flw) FLID WHERE ID NOT IN (SELECT flg_Numer FROM dbo.fl__Flagi WHERE flg_IdGrupy In (1))"

        If sql_Select(Myconn.SqlConn, True, dtable, Komenda, "Błąd odczytu wolnych flag", Nothing, 1500, Nothing) = True Then
            If dtable.Rows.Count > 0 Then
                frFlaga = New fm_WybierzFlage
                frFlaga.dgv.DataSource = dtable

                ' The picker is modal. A WybranaFlagaId above zero is taken as a choice; anything
                ' else ends the method without touching the database.
                frFlaga.ShowDialog(Me)
                NrFlagi = frFlaga.WybranaFlagaId
                frFlaga.Close()
                frFlaga.Dispose()

                If NrFlagi > 0 Then
                    Transakcja = Myconn.SqlConn.BeginTransaction()

                    ' Reserves one id; a result of zero or less skips the insert and leads to the
                    ' rollback below.
                    IDFlaga = tbl_insIdent_max_id(Myconn.SqlConn, "fl__Flagi", 1, Transakcja)
                    If IDFlaga > 0 Then
                        KomendaI = "INSERT INTO dbo.fl__Flagi (flg_Id,flg_Numer,flg_Text,flg_IdGrupy,flg_Domyslna,flg_DomyslnyKomentarz) " &
                      "VALUES (" & IDFlaga.ToString & "," & NrFlagi.ToString & ",'Wysłano ponaglenie " + NrPonaglenia.ToString + "',1,0,'')"
                        ' A failed insert sets IDFlaga to -1, which sends the flow to the rollback
                        ' branch.
                        If sql_Exec(Myconn.SqlConn, True, KomendaI, "Bład dodania flag własnych", Transakcja, Nothing, 1500) = False Then
                            IDFlaga = -1
                        End If
                        If IDFlaga > 0 Then
                            ' Reloaded inside the open transaction, before the commit, so the new
                            ' row is already part of DTFlagiRoz when the combos are refilled.
                            sql_Select(Myconn.SqlConn, True, DTFlagiRoz, "SELECT flg_Id, flg_Text FROM dbo.fl__Flagi WHERE flg_IdGrupy=1 ORDER BY flg_Text", Nothing, Transakcja, 1500, Nothing)
                        End If
                    End If

                    If IDFlaga > 0 Then
                        Transakcja.Commit()

                        ' The current selections are saved before the combos are cleared, so they
                        ' can be restored after the refill.
                        Dim EmailPon1Flag As Integer = DicWezFlagaPon1.SelectedId
                        Dim EmailPon2Flag As Integer = DicWezFlagaPon2.SelectedId
                        Dim EmailPon3Flag As Integer = DicWezFlagaPon3.SelectedId
                        Dim EmailWysFlag As Integer = DicWezFlagaWys.SelectedId
                        ' Example: with NrPonaglenia = 2 the new id goes to VInt7,
                        ' ch_Wez_FlagaPon2 is ticked and the second combo selects the new flag.
                        ' Any other number changes no setting, but the config is still written.
                        Select Case NrPonaglenia
                            Case 1
                                konfMailing.VInt6 = IDFlaga
                                ch_Wez_FlagaPon1.Checked = True
                                EmailPon1Flag = IDFlaga
                            Case 2
                                konfMailing.VInt7 = IDFlaga
                                ch_Wez_FlagaPon2.Checked = True
                                EmailPon2Flag = IDFlaga
                            Case 3
                                konfMailing.VInt8 = IDFlaga
                                ch_Wez_FlagaPon3.Checked = True
                                EmailPon3Flag = IDFlaga
                        End Select

                        ' Saves konfMailing at once, so the new flag id is stored even if the form
                        ' is later cancelled.
                        konfMailing.WriteConfig(Nothing, Nothing)

                        ' All four combos share DTFlagiRoz, so each is rebuilt to list the new
                        ' flag and then gets its saved selection back.
                        DicWezFlagaPon1.Clear()
                        DicWezFlagaPon1.Add(DTFlagiRoz, "flg_Id", "flg_Text", "")
                        DicWezFlagaPon1.SetSelectedID(EmailPon1Flag)

                        DicWezFlagaPon2.Clear()
                        DicWezFlagaPon2.Add(DTFlagiRoz, "flg_Id", "flg_Text", "")
                        DicWezFlagaPon2.SetSelectedID(EmailPon2Flag)

                        DicWezFlagaPon3.Clear()
                        DicWezFlagaPon3.Add(DTFlagiRoz, "flg_Id", "flg_Text", "")
                        DicWezFlagaPon3.SetSelectedID(EmailPon3Flag)

                        DicWezFlagaWys.Clear()
                        DicWezFlagaWys.Add(DTFlagiRoz, "flg_Id", "flg_Text", "")
                        DicWezFlagaWys.SetSelectedID(EmailWysFlag)

                        TipShowUni(lkLink, ToolTip1, "Gotowe", True, 1.5)

                    Else
                        Transakcja.Rollback()
                    End If

                End If

            Else
                Call blad("Nie udało się znaleźć wolnych flag", Nothing, Nothing, Nothing)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the flag 'Wysłany dokument E-mailem' under one chosen number in five groups (4, 5,
    ''' 6, 12 and 16) within one transaction. It stores the group-4 row's id in konfFS, ticks the FS
    ''' flag options and refreshes both FS flag combos.
    ''' </summary>
    Private Sub bt_FlagiWlasne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_FlagiWlasne.Click
        Dim dtable As New DataTable
        Dim Komenda() As String = New String(4) {}
        Dim frFlaga As fm_WybierzFlage
        Dim IDFlaga, NrFlagi As Integer
        Dim Transakcja As SqlClient.SqlTransaction

        ' If the flag text already exists among the loaded group-4 flags, the whole set is taken
        ' as created and nothing is added.
        For Each rowF As DataRow In DTFlagiFS.Rows
            If rowF("flg_Text").ToString.ToUpper.Equals("Wysłany dokument E-mailem", StringComparison.OrdinalIgnoreCase) = True Then
                Call blad("Flagi Do wysyłki automatycznej są już założone !!!", Nothing, Nothing, Nothing)
                Exit Sub
            End If
        Next

        ' A number is offered only when it is free in all five groups, because one flg_Numer is
        ' used for each of the five rows.
        Dim Zapytanie As String = "SELECT ID, FLW FROM (SELECT 1 As ID, CAST(null As image) As flw UNION ALL Select 2, CAST(null As image) As flw UNION ALL Select 3, CAST(null As image) As flw UNION ALL Select 4, CAST(null As image) As flw "
        Zapytanie = Zapytanie & "UNION ALL Select 5, CAST(null As image) As flw UNION ALL Select 6, CAST(null As image) As flw UNION ALL Select 7, CAST(null As image) As flw UNION ALL Select 8, CAST(null As image) As flw UNION ALL Select 9, CAST(null As image) As flw "
        Zapytanie = Zapytanie & "UNION ALL Select 10, CAST(null As image) As flw) FLID WHERE ID NOT IN (SELECT flg_Numer FROM dbo.fl__Flagi WHERE flg_IdGrupy In (4, 5, 6, 12, 16))"
        If sql_Select(Myconn.SqlConn, True, dtable, Zapytanie, "Błąd odczytu wolnych flag", Nothing, 1500, Nothing) = True Then
            If dtable.Rows.Count > 0 Then
                frFlaga = New fm_WybierzFlage
                frFlaga.dgv.DataSource = dtable

                frFlaga.ShowDialog(Me)
                NrFlagi = frFlaga.WybranaFlagaId
                frFlaga.Close()
                frFlaga.Dispose()

                If NrFlagi > 0 Then
                    Transakcja = Myconn.SqlConn.BeginTransaction()

                    ' Reserves five consecutive ids. With 200 returned, groups 4, 5, 6, 12 and 16
                    ' get flg_Id 200 to 204.
                    IDFlaga = tbl_insIdent_max_id(Myconn.SqlConn, "fl__Flagi", 5, Transakcja)
                    If IDFlaga > 0 Then
                        Komenda(0) = "INSERT INTO dbo.fl__Flagi (flg_Id,flg_Numer,flg_Text,flg_IdGrupy,flg_Domyslna,flg_DomyslnyKomentarz) " &
                      "VALUES (" & IDFlaga.ToString & "," & NrFlagi.ToString & ",'Wysłany dokument E-mailem',4,0,'')"
                        Komenda(1) = "INSERT INTO dbo.fl__Flagi (flg_Id,flg_Numer,flg_Text,flg_IdGrupy,flg_Domyslna,flg_DomyslnyKomentarz) " &
                      "VALUES (" & (IDFlaga + 1).ToString & "," & NrFlagi.ToString & ",'Wysłany dokument E-mailem',5,0,'')"
                        Komenda(2) = "INSERT INTO dbo.fl__Flagi (flg_Id,flg_Numer,flg_Text,flg_IdGrupy,flg_Domyslna,flg_DomyslnyKomentarz) " &
                     "VALUES (" & (IDFlaga + 2).ToString & "," & NrFlagi.ToString & ",'Wysłany dokument E-mailem',6,0,'')"
                        Komenda(3) = "INSERT INTO dbo.fl__Flagi (flg_Id,flg_Numer,flg_Text,flg_IdGrupy,flg_Domyslna,flg_DomyslnyKomentarz) " &
                     "VALUES (" & (IDFlaga + 3).ToString & "," & NrFlagi.ToString & ",'Wysłany dokument E-mailem',12,0,'')"
                        Komenda(4) = "INSERT INTO dbo.fl__Flagi (flg_Id,flg_Numer,flg_Text,flg_IdGrupy,flg_Domyslna,flg_DomyslnyKomentarz) " &
                     "VALUES (" & (IDFlaga + 4).ToString & "," & NrFlagi.ToString & ",'Wysłany dokument E-mailem',16,0,'')"
                        ' All five statements run through one sql_Exec call on the same
                        ' transaction, so either all rows are committed or the rollback below
                        ' removes them all.
                        If sql_Exec(Myconn.SqlConn, True, Komenda, "Bład dodania flag własnych", Transakcja, Nothing, 1500) = False Then
                            IDFlaga = -1
                        End If
                        If IDFlaga > 0 Then
                            ' Only group 4 is reloaded, because DTFlagiFS feeds the FS combos and
                            ' holds only group-4 flags.
                            sql_Select(Myconn.SqlConn, True, DTFlagiFS, "SELECT flg_Id, flg_Text FROM dbo.fl__Flagi WHERE flg_IdGrupy=4 ORDER BY flg_Text", Nothing, Transakcja, 1500, Nothing)
                        End If
                    End If

                    If IDFlaga > 0 Then
                        Transakcja.Commit()

                        ' VInt7 gets IDFlaga, the group-4 row id, which matches the row DicFSFlaga
                        ' selects below. VBool3 is switched on, and the config is written at once.
                        konfFS.VInt7 = IDFlaga
                        konfFS.VBool3 = True
                        konfFS.WriteConfig(Nothing, Nothing)

                        ' Ticks the flag options to match the settings just written to konfFS.
                        ch_FS_Flaga.Checked = True
                        ch_FS_FlagaKomentarz.Checked = True

                        DicFSFlaga.Clear()
                        DicFSFlaga.Add(DTFlagiFS, "flg_Id", "flg_Text", "")
                        DicFSFlaga.SetSelectedID(IDFlaga)
                        ' DicFSFlagaWys shares DTFlagiFS, so it is refilled to list the new flag.
                        ' Its previous selection is restored.
                        Dim FSWysFlag As Integer = DicFSFlagaWys.SelectedId
                        DicFSFlagaWys.Clear()
                        DicFSFlagaWys.Add(DTFlagiFS, "flg_Id", "flg_Text", "")
                        DicFSFlagaWys.SetSelectedID(FSWysFlag)
                        TipShowUni(bt_FlagiWlasne, ToolTip1, "Gotowe", True, 1.5)
                    Else
                        Transakcja.Rollback()
                    End If

                End If

            Else
                Call blad("Nie udało się znaleźć wolnych flag", Nothing, Nothing, Nothing)
            End If
        End If

    End Sub

    Private Sub ch_Personel_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ch_Personel.CheckedChanged
        cmb_Personel.Enabled = ch_Personel.Checked
    End Sub

    Private Sub ch_Ogolne_PoleWlasneKh_Brak_Zgody_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ch_Ogolne_PoleWlasneKh_Brak_Zgody.CheckedChanged
        cmb_Ogolne_PoleWlasneKh_Brak_Zgody.Enabled = ch_Ogolne_PoleWlasneKh_Brak_Zgody.Checked
        cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc.Enabled = ch_Ogolne_PoleWlasneKh_Brak_Zgody.Checked
        lb_Ogolne_PoleWlasneKh_Brak_Zgody.Enabled = ch_Ogolne_PoleWlasneKh_Brak_Zgody.Checked
    End Sub

    Private Sub ch_Wez_RachBank_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ch_Wez_RachBank.CheckedChanged
        cmb_Wez_RachBank.Enabled = ch_Wez_RachBank.Checked
    End Sub


    ''' <summary>
    ''' Opens the editor for the selected template, then rebuilds the grid so any changes show.
    ''' </summary>
    Private Sub bt_FS_Popraw_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_FS_Popraw.Click
        Call PoprawWzorzecGrid(dgv_dok_FS, ToolTip1, bt_FS_Popraw)
        Call UstawDGVWzorec(dgv_dok_FS, DTFSWzorzecEmail, IdWiadomosciEnum.InfoFS)
    End Sub

    ''' <summary>
    ''' A RowIndex of -1 is the header row, so a double click there does not open the editor.
    ''' </summary>
    Private Sub dgv_dok_FS_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgv_dok_FS.CellDoubleClick
        If e.RowIndex >= 0 Then bt_FS_Popraw_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Opens the template editor on the grid's selected template with DTEmailKonfg. A negative id
    ''' from ZaznaczonyWzorzecId counts as no selection and only shows a tooltip on BtControl. The
    ''' caller refreshes the grid afterwards.
    ''' </summary>
    Private Sub PoprawWzorzecGrid(ByVal Grid As DataGridView, ByVal TipForm As ToolTip, ByVal BtControl As Button)
        Dim frEW As New fm_EdytorWzorow
        Dim idwzo As Integer = ZaznaczonyWzorzecId(Grid)

        If idwzo < 0 Then
            Call TipShowUni(BtControl, TipForm, "Nie wybrano wzorca", True, 1.5)
        Else
            frEW.IdWzorca = idwzo
            frEW.DtEmail = DTEmailKonfg

            frEW.ShowDialog()
            frEW.Close()
            frEW.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Same flow as PoprawWzorzecGrid, but it opens the editor form for the Wez templates.
    ''' </summary>
    Private Sub PoprawWzorzecGridWez(ByVal Grid As DataGridView, ByVal TipForm As ToolTip, ByVal BtControl As Button)
        Dim frEW As New fm_EdytorWzorowWez
        Dim idwzo As Integer = ZaznaczonyWzorzecId(Grid)

        If idwzo < 0 Then
            Call TipShowUni(BtControl, TipForm, "Nie wybrano wzorca", True, 1.5)
        Else
            frEW.IdWzorca = idwzo
            frEW.DtEmail = DTEmailKonfg

            frEW.ShowDialog()
            frEW.Close()
            frEW.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' An IdWzorca of -1 opens the editor for a new template of the kind given by Rodzaj.
    ''' </summary>
    Private Sub DodajWzorzecGrid(ByVal Rodzaj As IdWiadomosciEnum)
        Dim frEW As New fm_EdytorWzorow

        frEW.IdWzorca = -1
        frEW.TypWzorca = Rodzaj
        frEW.DtEmail = DTEmailKonfg

        frEW.ShowDialog()
        frEW.Close()
        frEW.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the Wez editor for a new template; unlike DodajWzorzecGrid, no template type is set
    ''' here.
    ''' </summary>
    Private Sub DodajWzorzecGridWez()
        Dim frEW As New fm_EdytorWzorowWez

        frEW.IdWzorca = -1
        frEW.DtEmail = DTEmailKonfg

        frEW.ShowDialog()
        frEW.Close()
        frEW.Dispose()
    End Sub

    ''' <summary>
    ''' After one confirmation, deletes every selected template row except the default ones, which
    ''' are reported through blad and left in place.
    ''' </summary>
    Private Function UsunWzorzecZGrid(ByVal Grid As DataGridView) As Boolean
        UsunWzorzecZGrid = False

        Dim idwzo As Integer

        If MsgBox("Czy na pewno chcesz usunąć tę pozycję", vbYesNo + vbDefaultButton2, "Pytanie") = vbYes Then
            For Each rowDat As DataGridViewRow In Grid.SelectedRows
                ' A DBNull htm_Domyslny counts as not default, so such a row can be deleted.
                If IsDBNull(rowDat.Cells("htm_Domyslny").Value) = False AndAlso CType(rowDat.Cells("htm_Domyslny").Value, Boolean) = True Then
                    Call blad("Nie można usunąć wzorca domyślnego", Nothing, Nothing, Nothing)
                Else
                    idwzo = CType(rowDat.Cells("htm_Id").Value, Integer)
                    ' The result is overwritten for each row, so the function returns the outcome
                    ' of the last delete tried. It returns False when the user declines or when
                    ' every selected row is a default one.
                    UsunWzorzecZGrid = sql_Exec(Myconn.SqlConn, True, "DELETE FROM dbo.ralsaza_EmailHTMLNal WHERE htm_Id=" & idwzo.ToString, "Błąd usunięcia pozycji", Nothing, Nothing, 1500)
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Reloads the templates, copies them into the caller's table field (DTTable is ByRef) and
    ''' binds the grid to that copy. It hides all columns, then shows and formats only the name,
    ''' default and account columns, plus the days column for WezwanieEmail.
    ''' </summary>
    Private Sub UstawDGVWzorec(ByRef dgv_dok As Windows.Forms.DataGridView, ByRef DTTable As DataTable, ByVal Rodzaj As IdWiadomosciEnum)
        Dim lid As Integer = CType(Rodzaj, Integer)

        ' If the reload fails, the grid and DTTable are left as they were.
        If ReloadWzorceWysylkiEmail(CType(Rodzaj, Integer)) Then
            ' Filtering a copy leaves DTWzorceEmail itself unfiltered for the other grids.
            DTTable = DTWzorceEmail.Copy

            ' The filter compares with the enum's integer value, so each grid shows only templates
            ' whose htm_TypW equals that value.
            DTTable.DefaultView.RowFilter = "htm_TypW=" + lid.ToString()

            ' The grid is unbound first so the rebinding below builds its columns from the new
            ' table.
            dgv_dok.DataSource = Nothing
            If (DTWzorceWydr.Columns.Count > 0) Then
                ' Mono binds anew, remaking the columns, when the grid's handle is made (for a grid
                ' on a hidden tab: when the tab is first shown), so the handle is made first
                Dim UchwytSiatki As IntPtr = dgv_dok.Handle
                dgv_dok.DataSource = DTTable
                ' Every column is hidden and made read-only first; the lines below then show just
                ' the columns meant for the user.
                For Each col As DataColumn In DTTable.Columns
                    dgv_dok.Columns(col.ColumnName).Visible = False
                    dgv_dok.Columns(col.ColumnName).[ReadOnly] = True
                Next

                ' Fill mode spreads the width left over by the fixed-width columns across the
                ' visible fill columns.
                dgv_dok.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

                dgv_dok.Columns("htm_Domyslny").Visible = True
                dgv_dok.Columns("htm_Domyslny").HeaderText = "Domyślny"
                dgv_dok.Columns("htm_Domyslny").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                dgv_dok.Columns("htm_Domyslny").Resizable = DataGridViewTriState.[NotSet]
                dgv_dok.Columns("htm_Domyslny").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' With AutoSizeMode None, the default column keeps its width of 75 and takes no
                ' part in the fill share.
                dgv_dok.Columns("htm_Domyslny").Width = 75

                dgv_dok.Columns("htm_Nazwa").Visible = True
                dgv_dok.Columns("htm_Nazwa").HeaderText = "Nazwa"
                ' Against the weight of 80 given to KontoEmNazwa, a weight of 120 gives the name
                ' column 60 percent of the fill width and the account column 40 percent.
                dgv_dok.Columns("htm_Nazwa").FillWeight = 120

                ' The days column appears only in the WezwanieEmail grid; the other template grids
                ' keep it hidden.
                If Rodzaj = IdWiadomosciEnum.WezwanieEmail Then
                    dgv_dok.Columns("htm_WezwanieDni").Visible = True
                    dgv_dok.Columns("htm_WezwanieDni").HeaderText = "Wezwanie po dniach"
                    dgv_dok.Columns("htm_WezwanieDni").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                    dgv_dok.Columns("htm_WezwanieDni").Resizable = DataGridViewTriState.[NotSet]
                    dgv_dok.Columns("htm_WezwanieDni").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    dgv_dok.Columns("htm_WezwanieDni").Width = 80
                End If

                dgv_dok.Columns("KontoEmNazwa").Visible = True
                dgv_dok.Columns("KontoEmNazwa").HeaderText = "Konto Email"
                dgv_dok.Columns("KontoEmNazwa").FillWeight = 80
            End If
        End If

    End Sub


    ''' <summary>
    ''' The grid is rebuilt even when nothing was deleted, so it also picks up changes made
    ''' elsewhere.
    ''' </summary>
    Private Sub bt_FS_Usun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_FS_Usun.Click
        Call UsunWzorzecZGrid(dgv_dok_FS)
        Call UstawDGVWzorec(dgv_dok_FS, DTFSWzorzecEmail, IdWiadomosciEnum.InfoFS)
    End Sub

    ''' <summary>
    ''' The grid is reloaded after the editor closes, so a new template shows without reopening the
    ''' form.
    ''' </summary>
    Private Sub bt_FS_dodaj_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_FS_Dodaj.Click
        Call DodajWzorzecGrid(IdWiadomosciEnum.InfoFS)
        Call UstawDGVWzorec(dgv_dok_FS, DTFSWzorzecEmail, IdWiadomosciEnum.InfoFS)
    End Sub

    ''' <summary>
    ''' Same flow for the Nal grid, with templates of type InfoNal.
    ''' </summary>
    Private Sub bt_Nal_dodaj_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_Nal_dodaj.Click
        Call DodajWzorzecGrid(IdWiadomosciEnum.InfoNal)
        Call UstawDGVWzorec(dgv_dok_Nal, DTNalWzorzecEmail, IdWiadomosciEnum.InfoNal)
    End Sub

    ''' <summary>
    ''' Same flow for the Wez grid, using the Wez editor and templates of type WezwanieEmail.
    ''' </summary>
    Private Sub bt_Wez_Dodaj_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_Wez_Dodaj.Click
        Call DodajWzorzecGridWez()
        Call UstawDGVWzorec(dgv_dok_Wez, DTWezWzorzecEmail, IdWiadomosciEnum.WezwanieEmail)
    End Sub

End Class
