''' <summary>
''' Lets the user tick rows of a DataTable in a checked list, shown by name, and returns the ticked
''' IDs in ArPolaWybrane and their names joined with commas in StrPolaWybrane. InitForm copies the
''' input twice. DTDaneOrg keeps every row, and DTDane holds the rows the list shows now, so list
''' index i always matches DTDane row i. The F8 search panel filters DTDaneOrg into DTDane and
''' rebuilds the list, while LZaznaczone carries ticks on rows the filter hides so they still reach
''' the result. InitOK is cleared during each rebuild so chl_opcje_ItemCheck and the bulk menu items
''' leave the list alone while it is filled. A row whose ID is -1 is exclusive: ticking it clears
''' all others, and ticking any other clears it.
''' </summary>
Public Class fm_wybor_opcji
    Private Sub fm_WyborPozycjiDodanie_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' F8 opens or closes the search panel, and the numpad plus and minus keys tick or clear
        ' every row.
        If e.KeyCode = Keys.F8 Then
            MnuPF8_Click(Nothing, Nothing)
        End If

        If e.KeyCode = Keys.Add Then
            MnuPZaznacz_Click(Nothing, Nothing)
        End If

        If e.KeyCode = Keys.Subtract Then
            MnuPOdznacz_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub tx_F8_TextChanged(sender As Object, e As KeyEventArgs) Handles tx_F8.KeyDown
        If e.KeyCode = Keys.Return Then
            ' SuppressKeyPress marks Enter and Escape as handled here, so they are not passed on
            ' to the text box as key presses.
            e.SuppressKeyPress = True
            bt_F8_OK_Click(Nothing, Nothing)
        End If

        If e.KeyCode = Keys.Escape Then
            e.SuppressKeyPress = True
            bt_F8_Zamknij_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub bt_F8_OK_Click(sender As Object, e As EventArgs) Handles bt_F8_OK.Click
        ' Checked rows are saved by ID, not index, because rebuilding from the filtered table
        ' changes the indexes. IDs checked on rows not in DTDane are kept from LZaznaczone.
        Dim il_LI As List(Of Integer) = ZrobListeZaznaczonych()

        Dim i As Integer
        For i = 0 To DTDane.Rows.Count - 1
            If chl_opcje.GetItemChecked(i) = True Then
                il_LI.Add(DTDane.Rows(i)(IDPole))
            End If
        Next

        LZaznaczone = il_LI

        ' With InitOK false, the ticks set while the list is rebuilt do not run the -1 rule in
        ' chl_opcje_ItemCheck.
        InitOK = False

        ' Typing "ab" gives a filter of NazwaPole Like '%ab%', which matches names containing ab
        ' anywhere; DTDaneOrg keeps all rows, so each search starts from the full table.
        DTDaneOrg.DefaultView.RowFilter = NazwaPole & " Like '%" & Wspolne_RALSAZA.str2sql(tx_F8.Text.Trim) & "%'"

        DTDane = DTDaneOrg.DefaultView.ToTable.Copy

        ' ZrobOpcjeZDanych ticks rows from the ArPolaWybrane given to InitForm and resizes the
        ' form to the filtered count; the loop below then sets every row's state from il_LI.
        ZrobOpcjeZDanych()

        InitOK = True

        ' InitOK is true again here, so ticks restored by this loop pass through the -1 rule.
        For i = 0 To DTDane.Rows.Count - 1
            If il_LI.Contains(DTDane.Rows(i)(IDPole)) = True Then
                chl_opcje.SetItemChecked(i, True)
            Else
                chl_opcje.SetItemChecked(i, False)
            End If
        Next
    End Sub

    Private Sub bt_F8_Zamknij_Click(sender As Object, e As EventArgs) Handles bt_F8_Zamknij.Click
        Dim il_LI As List(Of Integer) = ZrobListeZaznaczonych()

        Dim i As Integer
        For i = 0 To DTDane.Rows.Count - 1
            If chl_opcje.GetItemChecked(i) = True Then
                il_LI.Add(DTDane.Rows(i)(IDPole))
            End If
        Next

        LZaznaczone = il_LI

        InitOK = False

        ' Clearing the filter and copying DTDaneOrg brings back every row, so list indexes follow
        ' the full table again.
        DTDaneOrg.DefaultView.RowFilter = ""

        DTDane = DTDaneOrg.Copy

        ZrobOpcjeZDanych()

        Panel_F8.Visible = False
        chl_opcje.Focus()
        ' Escape goes back to bt_Anuluj, which MnuPF8_Click removed while the panel was open.
        CancelButton = bt_Anuluj
        InitOK = True


        For i = 0 To DTDane.Rows.Count - 1
            If il_LI.Contains(DTDane.Rows(i)(IDPole)) = True Then
                chl_opcje.SetItemChecked(i, True)
            Else
                chl_opcje.SetItemChecked(i, False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copy of LZaznaczone without the IDs of rows now in DTDane, whose state is read from the list.
    ''' </summary>
    Private Function ZrobListeZaznaczonych() As List(Of Integer)
        ' Example: LZaznaczone {2,5,9} with rows 5 and 9 shown gives {2}. Callers then add
        ' whichever of 5 and 9 are ticked, so a shown ID left unticked drops out, and RemoveAll
        ' also drops any repeats of it.
        Dim il_LI As List(Of Integer) = New List(Of Integer)(LZaznaczone)
        For Each row As DataRow In DTDane.Rows
            Dim id As Integer = row(IDPole)
            il_LI.RemoveAll(Function(x) x = id)
        Next
        Return il_LI
    End Function

    Private Sub lk_Zaznaczenie_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_Zaznaczenie.LinkClicked
        Dim lb_Wsk As LinkLabel = sender
        ' The menu opens just below the link label.
        MnuZaznacz.Show(lb_Wsk, 0, lb_Wsk.Height)
    End Sub

    'Zaznaczenie wszystkich pozycji
    Private Sub MnuPZaznacz_Click(sender As Object, e As EventArgs) Handles MnuPZaznacz.Click
        If InitOK Then
            Dim i As Integer
            For i = 0 To DTDane.Rows.Count - 1
                ' The -1 row is left unticked, so select-all ticks only the ordinary rows.
                If DTDane.Rows(i)(IDPole) = -1 Then
                    chl_opcje.SetItemChecked(i, False)
                Else
                    chl_opcje.SetItemChecked(i, True)
                End If
            Next
        End If
    End Sub

    'Odznaczenie wszystkich pozycji
    Private Sub MnuPOdznacz_Click(sender As Object, e As EventArgs) Handles MnuPOdznacz.Click
        If InitOK Then
            Dim i As Integer
            For i = 0 To DTDane.Rows.Count - 1
                chl_opcje.SetItemChecked(i, False)
            Next
        End If
    End Sub

    'Odwrócenie zaznaczenia wszystkich pozycji
    Private Sub MnuPOdwroc_Click(sender As Object, e As EventArgs) Handles MnuPOdwroc.Click
        If InitOK Then
            Dim i As Integer
            For i = 0 To DTDane.Rows.Count - 1
                ' Inverting never ticks the -1 row, so its exclusive rule is not triggered.
                If DTDane.Rows(i)(IDPole) = -1 Then
                    chl_opcje.SetItemChecked(i, False)
                Else
                    If chl_opcje.GetItemChecked(i) Then
                        chl_opcje.SetItemChecked(i, False)
                    Else
                        chl_opcje.SetItemChecked(i, True)
                    End If
                End If

            Next
        End If
    End Sub

    Private Sub MnuPF8_Click(sender As Object, e As EventArgs) Handles MnuPF8.Click
        If Panel_F8.Visible Then
            bt_F8_Zamknij_Click(Nothing, Nothing)
        Else
            Panel_F8.Visible = True
            tx_F8.Focus()
            tx_F8.SelectAll()
            ' With no CancelButton, Escape is handled by tx_F8's KeyDown handler, which closes the
            ' panel instead of the form.
            CancelButton = Nothing
        End If
    End Sub

    Private Sub bt_ok_Click(sender As Object, e As EventArgs) Handles bt_OK.Click
        ' Starting from the IDs checked on rows hidden by the filter, an array that is empty when
        ' there are none, means nothing checked gives zero length, not Nothing.
        ArPolaWybrane = ZrobListeZaznaczonych().ToArray
        Dim i, ii As Integer
        For i = 0 To DTDane.Rows.Count - 1
            If chl_opcje.GetItemChecked(i) = True Then
                ii = ArPolaWybrane.Length
                ' The array grows by one for each ticked row. Example: hidden ticks {7} with rows
                ' 3 and 5 ticked give {7,3,5}.
                ReDim Preserve ArPolaWybrane(ii)
                ArPolaWybrane(ii) = DTDane.Rows(i)(IDPole)
            End If
        Next

        ' ZrobString reads ArPolaWybrane, so it has to run after the array is filled.
        StrPolaWybrane = ZrobString()

        ' CloseOK tells the FormClosing handler to keep the string just built.
        CloseOK = True
        Close()
    End Sub

    ''' <summary>
    ''' Names are looked up in the full DTDaneOrg, so an ID with no row there adds no name, and an
    ''' ID on two rows adds its name twice. An empty result gives "Wybierz".
    ''' </summary>
    Private Function ZrobString() As String
        Dim sl As String = ""
        'Tworzenie danych do wyświetlenia
        Dim i As Integer
        For i = 0 To ArPolaWybrane.Length - 1
            For Each row As DataRow In DTDaneOrg.Rows
                If row(IDPole) = ArPolaWybrane(i) Then
                    sl += If(sl.Length > 0, ", ", "") + row(NazwaPole)
                End If
            Next
        Next
        ' Wybierz is shown when no ID matched a row.
        If sl.Length = 0 Then sl = "Wybierz"
        Return sl
    End Function

    ''' <summary>
    ''' ItemCheck fires before the state changes, so e.NewValue is the coming state. The nested
    ''' SetItemChecked calls only untick rows, so when the handler runs again it sees Unchecked and
    ''' changes nothing.
    ''' </summary>
    Private Sub chl_opcje_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles chl_opcje.ItemCheck
        If InitOK Then
            Dim i As Integer
            If DTDane.Rows(e.Index)(IDPole) = -1 Then
                If e.NewValue = CheckState.Checked Then
                    For i = 0 To DTDane.Rows.Count - 1
                        If DTDane.Rows(i)(IDPole) <> -1 Then
                            chl_opcje.SetItemChecked(i, False)
                        End If
                    Next
                End If
            Else
                If e.NewValue = CheckState.Checked Then
                    ' Items.Count equals DTDane's row count, because the list is built one item
                    ' per row.
                    For i = 0 To chl_opcje.Items.Count - 1
                        If DTDane.Rows(i)(IDPole) = -1 And chl_opcje.GetItemChecked(i) Then
                            chl_opcje.SetItemChecked(i, False)
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    Private Sub bt_Anuluj_Click(sender As Object, e As EventArgs) Handles bt_Anuluj.Click
        CloseOK = False
        Close()
    End Sub

    Private Sub fm_wybor_opcji_close(sender As Object, e As EventArgs) Handles Me.FormClosing
        ' On cancel or any other close, ArPolaWybrane still holds the array from InitForm, so the
        ' string shows the selection as it was passed in.
        If Not CloseOK Then StrPolaWybrane = ZrobString()
    End Sub

    Public DTDane As DataTable
    Public DTDaneOrg As DataTable
    Public IDPole As String
    Public NazwaPole As String
    Public ArPolaWybrane() As Integer
    Public PolaTMP() As Integer
    ''' <summary>
    ''' Ticked IDs saved before each search, including rows the filter hides.
    ''' </summary>
    Private LZaznaczone As List(Of Integer)
    ''' <summary>
    ''' Blocks the ItemCheck rule and the bulk menu actions while false.
    ''' </summary>
    Public InitOK As Boolean = False
    Public CloseOK As Boolean = False
    Public StrPolaWybrane As String

    ''' <summary>
    ''' When above 0 and below the row count, it limits how many rows set the list height; 0 means
    ''' no limit.
    ''' </summary>
    Public LMaxIloscPozycji As Integer = 0

    Public Sub InitForm(ByVal Nazwa_Formy As String, _
                        ByVal DT_TabelaWejsciowaDanych As DataTable, _
                        ByVal DT_NazwaPolaID As String, _
                        ByVal DT_NazwaPolaName As String, _
                        ByVal LR_ListaZaznaczonychID As List(Of Integer), _
                        ByVal CzcionkaLinku As Single)

        ' Turns the list into an array and passes it to the array overload.
        InitForm(Nazwa_Formy, _
                 DT_TabelaWejsciowaDanych, _
                 DT_NazwaPolaID, _
                 DT_NazwaPolaName, _
                 LR_ListaZaznaczonychID.ToArray, _
                 CzcionkaLinku)
    End Sub

    Private Sub ZrobOpcjeZDanych()
        Dim i, ii, iii As Integer

        chl_opcje.Items.Clear()

        ' Items are added in DTDane order, so item i is row i.
        For i = 0 To DTDane.Rows.Count - 1
            chl_opcje.Items.Add(DTDane.Rows(i)(NazwaPole).ToString.Trim)

            ii = DTDane.Rows(i)(IDPole)
            For Each iii In ArPolaWybrane
                If iii = ii Then
                    chl_opcje.SetItemChecked(i, True)
                End If
            Next
        Next

        Dim WysokoscForm As Integer


        If DTDane.Rows.Count > 0 Then

            ' Example: item height 16, 20 rows and no limit gives (16+1)*20+16 = 356; with 10 rows
            ' it gives 16*10 = 160.
            WysokoscForm = chl_opcje.GetItemHeight(0)              'Wysokosc pojednyczej pozycji
            If DTDane.Rows.Count > LMaxIloscPozycji And LMaxIloscPozycji > 0 Then
                If LMaxIloscPozycji > 15 Then
                    WysokoscForm += 1
                    WysokoscForm *= LMaxIloscPozycji
                    WysokoscForm += chl_opcje.GetItemHeight(0)          'Dodatkowa pozycja ze wzgledu na scrollowanie
                Else
                    WysokoscForm *= LMaxIloscPozycji
                End If
            Else
                If DTDane.Rows.Count > 15 Then
                    WysokoscForm += 1
                    WysokoscForm *= DTDane.Rows.Count              'Mnozenie przez ilosc pozycji
                    WysokoscForm += chl_opcje.GetItemHeight(0)          'Dodatkowa pozycja ze wzgledu na scrollowanie
                Else
                    WysokoscForm *= DTDane.Rows.Count              'Mnozenie przez ilosc pozycji
                End If
            End If

            ' The form is kept within 80% of the primary screen height. On a 1080-pixel screen,
            ' the list is capped at 1080-131-216 = 733.
            If WysokoscForm + 131 > Screen.PrimaryScreen.Bounds.Height - 0.2 * Screen.PrimaryScreen.Bounds.Height Then
                WysokoscForm = Screen.PrimaryScreen.Bounds.Height - 131 - 0.2 * Screen.PrimaryScreen.Bounds.Height
            End If

        Else
            ' An empty table uses the link label's height.
            WysokoscForm = lk_Zaznaczenie.Height
        End If

        ' Lists of five rows or fewer get 10 extra pixels.
        If Not DTDane.Rows.Count > 5 Then WysokoscForm += 10

        Me.ClientSize = New System.Drawing.Size(420, WysokoscForm + 131)
    End Sub

    Public Sub InitForm(ByVal Nazwa_Formy As String, _
                        ByVal DT_TabelaWejsciowaDanych As DataTable, _
                        ByVal DT_NazwaPolaID As String, _
                        ByVal DT_NazwaPolaName As String, _
                        ByVal AR_TabelaZaznaczonychID() As Integer, _
                        ByVal CzcionkaLinku As Single)

        ' InitOK stays false until the list is filled, so the initial ticks skip the ItemCheck
        ' rule.
        InitOK = False

        InitializeComponent()

        Me.Text = Nazwa_Formy

        If CzcionkaLinku > 0 Then
            chl_opcje.Font = New System.Drawing.Font(chl_opcje.Font.Name, CzcionkaLinku, System.Drawing.FontStyle.Regular)
        End If

        ' There are two separate copies. The caller's table is not changed, and filtering
        ' DTDaneOrg's view does not touch DTDane.
        DTDane = DT_TabelaWejsciowaDanych.Copy()
        DTDaneOrg = DT_TabelaWejsciowaDanych.Copy
        IDPole = DT_NazwaPolaID
        NazwaPole = DT_NazwaPolaName
        ArPolaWybrane = AR_TabelaZaznaczonychID
        ' A Nothing array becomes an empty list here, so the search and OK paths always start from
        ' a list.
        LZaznaczone = New List(Of Integer)(If(ArPolaWybrane, New Integer() {}))

        ZrobOpcjeZDanych()

        InitOK = True
    End Sub

End Class
