''' <summary>
''' Turns a WinForms LinkLabel into a date-range picker: clicking the link drops down a context menu
''' of preset periods (today, this week, month, quarter, year, last N days), custom choices that
''' open modal dialogs, and an unbounded option. Every path writes the range into LDataOd/LDataDo
''' and the LDataNieokreslona flag, then passes through MenuCheck. These paths are a menu click, the
''' start period given to Init, or a ZmienOkresWyswietlany call. MenuCheck moves the check mark,
''' rewrites the link text, records the period kind and notifies listeners through PoZmianieDaty and
''' the optional callback. Init must run before anything else, because it builds the menu and binds
''' the link; Zakoncz undoes that binding. Callers read the result through the DataOd/DataDo
''' properties, which normalise the stored bounds to whole days.
''' </summary>
Public Class GT_WyborDaty
    ''' <summary>
    ''' The LinkLabel supplied to Init; it stays Nothing until then, so Visible and every handler
    ''' need Init to have run first.
    ''' </summary>
    Private Llnk As LinkLabel = Nothing
    ''' <summary>
    ''' The drop-down menu; its Tag holds the currently checked item, which MenuCheck uses to
    ''' uncheck it on the next selection.
    ''' </summary>
    Private LMnu As ContextMenuStrip = Nothing
    ''' <summary>
    ''' Stored range start; whether it carries a time of day depends on which setter wrote it, so
    ''' callers should read the normalising properties instead.
    ''' </summary>
    Private LDataOd As Date
    Private LDataDo As Date
    ''' <summary>
    ''' True only after the unbounded choice; the custom dialogs then open without preset dates, and
    ''' the month/year dialogs fall back to today.
    ''' </summary>
    Private LDataNieokreslona As Boolean = False
    ''' <summary>
    ''' Set only by a successful Init; Zakoncz does nothing while it is False.
    ''' </summary>
    Private LInited As Boolean = False
    ''' <summary>
    ''' Link text as it was before Init replaced it, so that Zakoncz can put it back.
    ''' </summary>
    Private LPierwotnyTekstLinka As String = ""

    Private MnuNieokreslony As ToolStripMenuItem

    Private MnuBiezDzien As ToolStripMenuItem
    Private MnuBiezTyg As ToolStripMenuItem
    Private MnuBiezMc As ToolStripMenuItem
    Private MnuPoprzMc As ToolStripMenuItem
    Private MnuBiezRok As ToolStripMenuItem
    Private MnuBiezKw As ToolStripMenuItem

    Private MnuOst7dni As ToolStripMenuItem
    Private MnuOst30dni As ToolStripMenuItem
    Private MnuOst60dni As ToolStripMenuItem

    Private MnuDownDz As ToolStripMenuItem
    Private MnuDownMc As ToolStripMenuItem
    Private MnuDownRok As ToolStripMenuItem
    Private MnuDownOkres As ToolStripMenuItem

    Private ToolStripSeparator1 As ToolStripSeparator
    Private ToolStripSeparator2 As ToolStripSeparator
    Private ToolStripSeparator3 As ToolStripSeparator

    ''' <summary>
    ''' Starts as BrakWyboru and is overwritten by MenuCheck from the chosen item's Tag on every
    ''' selection.
    ''' </summary>
    Private AktualnyWybor As enumWyborDatyOkresy = enumWyborDatyOkresy.BrakWyboru
    ''' <summary>
    ''' A single caller-supplied handler, invoked by MenuCheck after the PoZmianieDaty event.
    ''' </summary>
    Private ProcToRunAfterClick As EventHandler = Nothing

    Public ReadOnly Property DataOd() As DateTime
        Get
            ' Drops any time part, so the range starts at midnight; the result is the same value
            ' that DataOdBezCzas returns.
            DataOd = New DateTime(LDataOd.Year, LDataOd.Month, LDataOd.Day, 0, 0, 0)
        End Get
    End Property
    Public ReadOnly Property DataOdBezCzas() As Date
        Get
            DataOdBezCzas = New DateTime(LDataOd.Year, LDataOd.Month, LDataOd.Day)
        End Get
    End Property
    Public ReadOnly Property DataDo() As DateTime
        Get
            ' Forces the end to 23:59:59 of the last day, so a range filter on the end date still
            ' includes that whole day to the last full second, whatever time the stored value
            ' carried.
            DataDo = New DateTime(LDataDo.Year, LDataDo.Month, LDataDo.Day, 23, 59, 59)
        End Get
    End Property
    Public ReadOnly Property DataDoBezCzas() As Date
        Get
            ' Midnight of the last day, for callers that compare whole dates and treat the end as
            ' inclusive themselves.
            DataDoBezCzas = New DateTime(LDataDo.Year, LDataDo.Month, LDataDo.Day)
        End Get
    End Property

    Public ReadOnly Property WybranyRodzajOkresu() As enumWyborDatyOkresy
        Get
            WybranyRodzajOkresu = AktualnyWybor
        End Get
    End Property

    Public ReadOnly Property DataDowolna() As Boolean
        Get
            DataDowolna = LDataNieokreslona
        End Get
    End Property
    Public Property Visible() As Boolean
        Get
            ' Delegates to the link itself, so it throws if read or set before Init has assigned
            ' Llnk.
            Visible = Llnk.Visible
        End Get
        Set(ByVal value As Boolean)
            Llnk.Visible = value
        End Set
    End Property
    Public Sub DodajUruchomienieProceduryPoZmianieDaty(ByVal AddressOfProcedure As EventHandler)
        ' Replaces any earlier handler rather than adding to it. If this is registered before
        ' Init, the start period chosen in Init already triggers it.
        ProcToRunAfterClick = AddressOfProcedure
    End Sub

    Public Event PoZmianieDaty()

    ''' <summary>
    ''' Builds a fresh menu, wires all handlers and applies the start period, returning False when
    ''' that period is not one of the preset choices.
    ''' </summary>
    Public Function Init(ByVal LinkLabelWinForm As LinkLabel, ByVal OkresStartowy As enumWyborDatyOkresy) As Boolean
        Dim OK As Boolean = True
        ' A repeated Init disposes the previous menu before building a new one.
        If LMnu IsNot Nothing Then LMnu.Dispose()
        LMnu = New ContextMenuStrip
        Llnk = LinkLabelWinForm
        ' Captured before any selection rewrites the text, so Zakoncz can restore it.
        LPierwotnyTekstLinka = Llnk.Text
        Llnk.LinkBehavior = System.Windows.Forms.LinkBehavior.AlwaysUnderline
        MnuNieokreslony = New ToolStripMenuItem
        ToolStripSeparator1 = New ToolStripSeparator
        MnuBiezDzien = New ToolStripMenuItem
        MnuBiezTyg = New ToolStripMenuItem
        MnuBiezMc = New ToolStripMenuItem
        MnuPoprzMc = New ToolStripMenuItem
        MnuBiezRok = New ToolStripMenuItem
        MnuBiezKw = New ToolStripMenuItem
        ToolStripSeparator2 = New ToolStripSeparator
        MnuOst7dni = New ToolStripMenuItem
        MnuOst30dni = New ToolStripMenuItem
        MnuOst60dni = New ToolStripMenuItem
        ToolStripSeparator3 = New ToolStripSeparator
        MnuDownDz = New ToolStripMenuItem
        MnuDownMc = New ToolStripMenuItem
        MnuDownRok = New ToolStripMenuItem
        MnuDownOkres = New ToolStripMenuItem
        '
        'Llnk
        '
        Llnk.ActiveLinkColor = System.Drawing.SystemColors.Highlight
        Llnk.AutoSize = True
        Llnk.LinkBehavior = System.Windows.Forms.LinkBehavior.AlwaysUnderline
        Llnk.LinkColor = System.Drawing.SystemColors.WindowText
        Llnk.MinimumSize = New System.Drawing.Size(0, 20)

        '
        'LMnu
        '
        LMnu.SuspendLayout()
        LMnu.Items.Clear()
        ' The display order places the quarter before the year, which differs from the field
        ' order; separators split the unbounded, calendar, rolling and custom groups.
        LMnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuNieokreslony, Me.ToolStripSeparator1, Me.MnuBiezDzien, Me.MnuBiezTyg, Me.MnuBiezMc, Me.MnuPoprzMc, Me.MnuBiezKw, Me.MnuBiezRok, Me.ToolStripSeparator2, Me.MnuOst7dni, Me.MnuOst30dni, Me.MnuOst60dni, Me.ToolStripSeparator3, Me.MnuDownDz, Me.MnuDownMc, Me.MnuDownRok, Me.MnuDownOkres})
        LMnu.Name = "LMnu"
        LMnu.Size = New System.Drawing.Size(164, 286)
        '
        'MnuNieokreslony
        '
        MnuNieokreslony.Name = "MnuNieokreslony"
        MnuNieokreslony.Size = New System.Drawing.Size(163, 22)
        MnuNieokreslony.Text = "(nieokreślony)"
        ' Each item's Tag carries its period kind; MenuCheck copies it into AktualnyWybor, so the
        ' Tag must match the handler attached below.
        MnuNieokreslony.Tag = enumWyborDatyOkresy.Nieokreslony
        '
        'ToolStripSeparator1
        '
        ToolStripSeparator1.Name = "ToolStripSeparator1"
        ToolStripSeparator1.Size = New System.Drawing.Size(160, 6)
        '
        'MnuBiezDzien
        '
        MnuBiezDzien.Name = "MnuBiezDzien"
        MnuBiezDzien.Size = New System.Drawing.Size(163, 22)
        MnuBiezDzien.Text = "bieżący dzień"
        MnuBiezDzien.Tag = enumWyborDatyOkresy.BiezacyDzien
        '
        'MnuBiezTyg
        '
        MnuBiezTyg.Name = "MnuBiezTyg"
        MnuBiezTyg.Size = New System.Drawing.Size(163, 22)
        MnuBiezTyg.Text = "bieżący tydzień"
        MnuBiezTyg.Tag = enumWyborDatyOkresy.BiezacyTydzien
        '
        'MnuBiezMc
        '
        MnuBiezMc.Name = "MnuBiezMc"
        MnuBiezMc.Size = New System.Drawing.Size(163, 22)
        MnuBiezMc.Text = "bieżący miesiąc"
        MnuBiezMc.Tag = enumWyborDatyOkresy.BiezacyMiesiac
        '
        'MnuPoprzMc
        '
        MnuPoprzMc.Name = "MnuPoprzMc"
        MnuPoprzMc.Size = New System.Drawing.Size(163, 22)
        MnuPoprzMc.Text = "poprzedni miesiąc"
        MnuPoprzMc.Tag = enumWyborDatyOkresy.PoprzedniMiesiac
        '
        'MnuBiezRok
        '
        MnuBiezRok.Name = "MnuBiezRok"
        MnuBiezRok.Size = New System.Drawing.Size(163, 22)
        MnuBiezRok.Text = "bieżący rok"
        MnuBiezRok.Tag = enumWyborDatyOkresy.BiezacyRok
        '
        'MnuBiezKw
        '
        MnuBiezKw.Name = "MnuBiezKw"
        MnuBiezKw.Size = New System.Drawing.Size(163, 22)
        MnuBiezKw.Text = "bieżący kwartał"
        MnuBiezKw.Tag = enumWyborDatyOkresy.BiezacyKwartal
        '
        'ToolStripSeparator2
        '
        ToolStripSeparator2.Name = "ToolStripSeparator2"
        ToolStripSeparator2.Size = New System.Drawing.Size(160, 6)
        '
        'MnuOst7dni
        '
        MnuOst7dni.Name = "MnuOst7dni"
        MnuOst7dni.Size = New System.Drawing.Size(163, 22)
        MnuOst7dni.Text = "ostatnie 7 dni"
        MnuOst7dni.Tag = enumWyborDatyOkresy.Ostatnie7Dni
        '
        'MnuOst30dni
        '
        MnuOst30dni.Name = "MnuOst30dni"
        MnuOst30dni.Size = New System.Drawing.Size(163, 22)
        MnuOst30dni.Text = "ostatnie 30 dni"
        MnuOst30dni.Tag = enumWyborDatyOkresy.Ostatnie30Dni
        '
        'MnuOst60dni
        '
        MnuOst60dni.Name = "MnuOst60dni"
        MnuOst60dni.Size = New System.Drawing.Size(163, 22)
        MnuOst60dni.Text = "ostatnie 60 dni"
        MnuOst60dni.Tag = enumWyborDatyOkresy.Ostatnie60Dni
        '
        'ToolStripSeparator3
        '
        ToolStripSeparator3.Name = "ToolStripSeparator3"
        ToolStripSeparator3.Size = New System.Drawing.Size(160, 6)
        '
        'MnuDownDz
        '
        MnuDownDz.Name = "MnuDownDz"
        MnuDownDz.Size = New System.Drawing.Size(163, 22)
        MnuDownDz.Text = "dowolny dzień"
        MnuDownDz.Tag = enumWyborDatyOkresy.DowolnyDzien
        '
        'MnuDownMc
        '
        MnuDownMc.Name = "MnuDownMc"
        MnuDownMc.Size = New System.Drawing.Size(163, 22)
        MnuDownMc.Text = "dowolny miesiąc"
        MnuDownMc.Tag = enumWyborDatyOkresy.DowolnyMiesiac
        '
        'MnuDownRok
        '
        MnuDownRok.Name = "MnuDownRok"
        MnuDownRok.Size = New System.Drawing.Size(163, 22)
        MnuDownRok.Text = "dowolny rok"
        MnuDownRok.Tag = enumWyborDatyOkresy.DowolnyRok
        '
        'MnuDownOkres
        '
        MnuDownOkres.Name = "MnuDownOkres"
        MnuDownOkres.Size = New System.Drawing.Size(163, 22)
        MnuDownOkres.Text = "dowolny okres"
        MnuDownOkres.Tag = enumWyborDatyOkresy.DowolnyOkres

        LMnu.ResumeLayout(False)
        ' Starting with no checked item lets the first MenuCheck skip the uncheck step.
        LMnu.Tag = Nothing

        ' Removing before adding leaves exactly one subscription per event when Init is called
        ' again with the same LinkLabel.
        RemoveHandler MnuBiezDzien.Click, AddressOf MnuBiezDzien_Click
        AddHandler MnuBiezDzien.Click, AddressOf MnuBiezDzien_Click
        RemoveHandler MnuBiezTyg.Click, AddressOf MnuBiezTyg_Click
        AddHandler MnuBiezTyg.Click, AddressOf MnuBiezTyg_Click
        RemoveHandler MnuBiezMc.Click, AddressOf MnuBiezMc_Click
        AddHandler MnuBiezMc.Click, AddressOf MnuBiezMc_Click
        RemoveHandler MnuPoprzMc.Click, AddressOf MnuPoprzMc_Click
        AddHandler MnuPoprzMc.Click, AddressOf MnuPoprzMc_Click
        RemoveHandler MnuBiezKw.Click, AddressOf MnuBiezKw_Click
        AddHandler MnuBiezKw.Click, AddressOf MnuBiezKw_Click
        RemoveHandler MnuBiezRok.Click, AddressOf MnuBiezRok_Click
        AddHandler MnuBiezRok.Click, AddressOf MnuBiezRok_Click
        RemoveHandler MnuNieokreslony.Click, AddressOf MnuNieokreslony_Click
        AddHandler MnuNieokreslony.Click, AddressOf MnuNieokreslony_Click
        RemoveHandler MnuOst7dni.Click, AddressOf MnuOst7dni_Click
        AddHandler MnuOst7dni.Click, AddressOf MnuOst7dni_Click
        RemoveHandler MnuOst30dni.Click, AddressOf MnuOst30dni_Click
        AddHandler MnuOst30dni.Click, AddressOf MnuOst30dni_Click
        RemoveHandler MnuOst60dni.Click, AddressOf MnuOst60dni_Click
        AddHandler MnuOst60dni.Click, AddressOf MnuOst60dni_Click
        RemoveHandler Llnk.LinkClicked, AddressOf lnk_click
        AddHandler Llnk.LinkClicked, AddressOf lnk_click
        RemoveHandler MnuDownDz.Click, AddressOf MnuDownDz_Click
        AddHandler MnuDownDz.Click, AddressOf MnuDownDz_Click
        RemoveHandler MnuDownMc.Click, AddressOf MnuDownMc_Click
        AddHandler MnuDownMc.Click, AddressOf MnuDownMc_Click
        RemoveHandler MnuDownRok.Click, AddressOf MnuDownRok_Click
        AddHandler MnuDownRok.Click, AddressOf MnuDownRok_Click
        RemoveHandler MnuDownOkres.Click, AddressOf MnuDownOkres_Click
        AddHandler MnuDownOkres.Click, AddressOf MnuDownOkres_Click

        ' The start period is applied by calling the matching click handler directly, which also
        ' sets the link text and raises PoZmianieDaty during Init.
        Select Case OkresStartowy
            Case enumWyborDatyOkresy.Nieokreslony
                MnuNieokreslony_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.BiezacyDzien
                MnuBiezDzien_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.BiezacyTydzien
                MnuBiezTyg_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.BiezacyMiesiac
                MnuBiezMc_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.PoprzedniMiesiac
                MnuPoprzMc_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.BiezacyKwartal
                MnuBiezKw_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.BiezacyRok
                MnuBiezRok_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.Ostatnie30Dni
                MnuOst30dni_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.Ostatnie60Dni
                MnuOst60dni_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.Ostatnie7Dni
                MnuOst7dni_Click(Nothing, Nothing)
            ' Any other value fails here, including the custom Dowolny choices, since they need
            ' dates or a dialog.
            Case Else
                blad("Błedny okres startowy", Nothing, Nothing, Nothing)
                OK = False
        End Select

        If OK Then
            ' Repeats what MenuCheck already stored from the item's Tag; on failure the previous
            ' AktualnyWybor stays.
            AktualnyWybor = OkresStartowy
        End If

        Init = OK
        LInited = OK
    End Function
    ''' <summary>
    ''' Sets the period from code; preset kinds ignore the dates, and custom kinds validate them.
    ''' Returns False with the state unchanged on bad input, and shows an error only when
    ''' WyswietlBlad is True. An omitted Date argument is Date.MinValue, below the 1900 floor, so
    ''' only DowolnyDzien accepts it.
    ''' </summary>
    Public Function ZmienOkresWyswietlany(ByVal Okres As enumWyborDatyOkresy, Optional ByVal DataOd As Date = Nothing, Optional ByVal DataDo As Date = Nothing, Optional ByVal WyswietlBlad As Boolean = True) As Boolean
        ZmienOkresWyswietlany = True
        ' Current-culture names are used so the month label follows the user's locale.
        Dim DateTimeFormat As System.Globalization.DateTimeFormatInfo = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat

        Select Case Okres
            Case enumWyborDatyOkresy.Nieokreslony
                MnuNieokreslony_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.BiezacyDzien
                MnuBiezDzien_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.BiezacyTydzien
                MnuBiezTyg_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.BiezacyMiesiac
                MnuBiezMc_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.PoprzedniMiesiac
                MnuPoprzMc_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.BiezacyKwartal
                MnuBiezKw_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.BiezacyRok
                MnuBiezRok_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.Ostatnie30Dni
                MnuOst30dni_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.Ostatnie60Dni
                MnuOst60dni_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.Ostatnie7Dni
                MnuOst7dni_Click(Nothing, Nothing)
            Case enumWyborDatyOkresy.DowolnyDzien
                ' Unlike the other custom kinds, a missing or too-early day falls back to today
                ' instead of failing.
                If DataOd < New Date(1900, 1, 1) Then
                    DataOd = Date.Today
                End If
                LDataOd = New DateTime(DataOd.Year, DataOd.Month, DataOd.Day, 0, 0, 0)
                ' Both bounds are the same midnight; the DataDo property stretches the end to
                ' 23:59:59 of that day.
                LDataDo = LDataOd
                LDataNieokreslona = False
                MenuCheck(MnuDownDz, dt2str(DataOd, Daty2StrEnum.Dt2StrPolska))
            Case enumWyborDatyOkresy.DowolnyMiesiac
                If DataOd >= New Date(1900, 1, 1) Then
                    LDataOd = New Date(DataOd.Year, DataOd.Month, 1, 0, 0, 0)
                    ' Building from the 1st, adding a month and stepping back a day yields the
                    ' month's last day at 23:59:59; for a mid-February date in a leap year the
                    ' result runs from the 1st to the 29th.
                    LDataDo = (New Date(DataOd.Year, DataOd.Month, 1, 23, 59, 59)).AddMonths(1).AddDays(-1)
                    LDataNieokreslona = False
                    MenuCheck(MnuDownMc, DateTimeFormat.GetMonthName(LDataOd.Month) & " " & LDataOd.Year.ToString)
                Else
                    If WyswietlBlad Then
                        blad("Błędne daty okresu: " & dt2str(DataOd, Daty2StrEnum.Dt2StrPolska) & " - " & dt2str(DataDo, Daty2StrEnum.Dt2StrPolska), Nothing, Nothing, Nothing)
                    End If
                    ZmienOkresWyswietlany = False
                End If

            Case enumWyborDatyOkresy.DowolnyOkres
                ' Needs DataOd on or after the floor and not after DataDo; equal dates give a
                ' single-day range.
                If (DataOd >= New Date(1900, 1, 1)) AndAlso (DataOd <= DataDo) Then
                    LDataOd = New DateTime(DataOd.Year, DataOd.Month, DataOd.Day, 0, 0, 0)
                    LDataDo = New DateTime(DataDo.Year, DataDo.Month, DataDo.Day, 23, 59, 59)
                    LDataNieokreslona = False
                    MenuCheck(MnuDownOkres, dt2str(DataOd, Daty2StrEnum.Dt2StrPolska) & " - " & dt2str(DataDo, Daty2StrEnum.Dt2StrPolska))
                Else
                    If WyswietlBlad Then
                        blad("Błędne daty do ustawienia okresu: " & dt2str(DataOd, Daty2StrEnum.Dt2StrPolska) & " - " & dt2str(DataDo, Daty2StrEnum.Dt2StrPolska), Nothing, Nothing, Nothing)
                    End If
                    ZmienOkresWyswietlany = False
                End If

            Case enumWyborDatyOkresy.DowolnyRok
                If (DataOd >= New Date(1900, 1, 1)) Then
                    LDataOd = New Date(DataOd.Year, 1, 1, 0, 0, 0)
                    ' January 1st plus a year minus a day is December 31st of the same year, at
                    ' midnight; DataDo adds the end-of-day time.
                    LDataDo = LDataOd.AddYears(1).AddDays(-1)
                    LDataNieokreslona = False
                    MenuCheck(MnuDownRok, "Rok: " & LDataOd.Year.ToString)
                Else
                    If WyswietlBlad Then
                        blad("Błędne daty okresu: " & dt2str(DataOd, Daty2StrEnum.Dt2StrPolska) & " - " & dt2str(DataDo, Daty2StrEnum.Dt2StrPolska), Nothing, Nothing, Nothing)
                    End If
                    ZmienOkresWyswietlany = False
                End If

            ' Kinds with no branch here, such as BrakWyboru, are rejected.
            Case Else
                If WyswietlBlad Then
                    blad("Błedny parametr: okres startowy", Nothing, Nothing, Nothing)
                End If
                ZmienOkresWyswietlany = False
        End Select

    End Function
    ''' <summary>
    ''' Restores the original link text, detaches every handler and disposes the menu, but only
    ''' after a successful Init.
    ''' </summary>
    Public Sub Zakoncz()
        'zdjecie zdarzen
        If LInited Then

            ' przywracnaie pierwotnego tekstu klina
            Llnk.Text = LPierwotnyTekstLinka

            RemoveHandler MnuBiezDzien.Click, AddressOf MnuBiezDzien_Click
            RemoveHandler MnuBiezTyg.Click, AddressOf MnuBiezTyg_Click
            RemoveHandler MnuBiezMc.Click, AddressOf MnuBiezMc_Click
            RemoveHandler MnuPoprzMc.Click, AddressOf MnuPoprzMc_Click
            RemoveHandler MnuBiezKw.Click, AddressOf MnuBiezKw_Click
            RemoveHandler MnuBiezRok.Click, AddressOf MnuBiezRok_Click
            RemoveHandler MnuNieokreslony.Click, AddressOf MnuNieokreslony_Click
            RemoveHandler MnuOst7dni.Click, AddressOf MnuOst7dni_Click
            RemoveHandler MnuOst30dni.Click, AddressOf MnuOst30dni_Click
            RemoveHandler MnuOst60dni.Click, AddressOf MnuOst60dni_Click
            RemoveHandler Llnk.LinkClicked, AddressOf lnk_click
            RemoveHandler MnuDownDz.Click, AddressOf MnuDownDz_Click
            RemoveHandler MnuDownMc.Click, AddressOf MnuDownMc_Click
            RemoveHandler MnuDownRok.Click, AddressOf MnuDownRok_Click
            RemoveHandler MnuDownOkres.Click, AddressOf MnuDownOkres_Click

            LMnu.Dispose()
        End If
    End Sub
    Private Sub lnk_click(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Dim lnk As LinkLabel = DirectCast(sender, LinkLabel)
        ' Opens the menu at the link's left edge, directly below it.
        LMnu.Show(lnk, 0, lnk.Height)
    End Sub
    ''' <summary>
    ''' Common tail of every selection. It checks MenuPoz and unchecks the previous item via the
    ''' menu's Tag, so at most one item is checked. It then sets the link text with a ▼ marker,
    ''' records the period kind and notifies listeners.
    ''' </summary>
    Private Sub MenuCheck(ByVal MenuPoz As ToolStripMenuItem, ByVal text As String)
        Try
            If MenuPoz Is Nothing Then
                Exit Sub
            End If
            ' The item's owner is LMnu because Init added every item to it.
            With DirectCast(MenuPoz.Owner, ContextMenuStrip)
                If Not (.Tag Is Nothing) Then
                    DirectCast(.Tag, ToolStripMenuItem).Checked = False
                End If
                MenuPoz.Checked = True
                .Tag = MenuPoz
            End With
            ' Custom choices pass a label describing the chosen dates; presets pass Nothing and
            ' fall back to the item's own caption.
            If (Not (text Is Nothing)) AndAlso (Not (String.IsNullOrEmpty(text))) Then
                Llnk.Text = text & " ▼"
            Else
                Llnk.Text = MenuPoz.Text & " ▼"
            End If
            AktualnyWybor = CType(MenuPoz.Tag, enumWyborDatyOkresy)
            RaiseEvent PoZmianieDaty()
            If Not (ProcToRunAfterClick Is Nothing) Then
                ' Called with this picker as sender and no event arguments, after the
                ' PoZmianieDaty event.
                Call ProcToRunAfterClick(Me, Nothing)
            End If
        Catch ex As Exception
        End Try


    End Sub

    Private Sub MnuNieokreslony_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Fixed wide bounds stand in for "no limit", and the flag lets callers tell this apart
        ' from a real range through DataDowolna.
        LDataOd = New Date(1901, 1, 1)
        LDataDo = New Date(2099, 12, 31)
        LDataNieokreslona = True
        MenuCheck(MnuNieokreslony, Nothing)
    End Sub
    ''' <summary>
    ''' Opens the range dialog restricted to a single day, preset to the current start unless the
    ''' range is unbounded.
    ''' </summary>
    Private Sub MnuDownDz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New fm_FormFiltrDowolnyOkres

        If Not LDataNieokreslona Then
            frm.DataOd = LDataOd
            frm.DataDo = LDataOd
        End If
        frm.TylkoWyborDnia = True

        frm.InitForm()
        frm.ShowDialog()

        ' Only a confirmed dialog changes the range; cancelling leaves the state untouched and
        ' raises nothing.
        If frm.CzyOK Then
            LDataOd = frm.DataOd
            ' Only the dialog's start date is read, so both bounds are the chosen day.
            LDataDo = frm.DataOd
            LDataNieokreslona = False
            MenuCheck(MnuDownDz, frm.NazwaLink)
        End If

        ' The form is closed and disposed on every path, whether or not the choice was confirmed.
        frm.Close()
        frm.Dispose()

    End Sub
    ''' <summary>
    ''' Opens the month/year dialog in month mode, preselecting the month of the current range end,
    ''' or today's month when unbounded.
    ''' </summary>
    Private Sub MnuDownMc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New fm_FormFiltrDowolnyMiesiacRok
        If LDataNieokreslona Then
            frm.WybranyMiesiac = Date.Today
        Else
            frm.WybranyMiesiac = LDataDo
        End If
        frm.InitForm(True)
        frm.ShowDialog()
        If frm.CzyOK Then
            LDataOd = New Date(frm.WybranyMiesiac.Year, frm.WybranyMiesiac.Month, 1)
            ' First of the chosen month plus one month minus one day gives its last day, for
            ' example the 30th for a 30-day month.
            LDataDo = LDataOd.AddMonths(1).AddDays(-1)
            LDataNieokreslona = False
            MenuCheck(MnuDownMc, frm.NazwaLink)
        End If
        frm.Close()
        frm.Dispose()
    End Sub
    ''' <summary>
    ''' Same dialog as the month choice, opened with False; only the year of the result is used,
    ''' spanning January 1st to December 31st.
    ''' </summary>
    Private Sub MnuDownRok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New fm_FormFiltrDowolnyMiesiacRok
        If LDataNieokreslona Then
            frm.WybranyMiesiac = Date.Today
        Else
            frm.WybranyMiesiac = LDataDo
        End If
        frm.InitForm(False)
        frm.ShowDialog()
        If frm.CzyOK Then
            LDataOd = New Date(frm.WybranyMiesiac.Year, 1, 1)
            LDataDo = New Date(frm.WybranyMiesiac.Year, 12, 31)
            LDataNieokreslona = False
            MenuCheck(MnuDownRok, frm.NazwaLink)
        End If
        frm.Close()
        frm.Dispose()
    End Sub
    ''' <summary>
    ''' Opens the free-range dialog preset with both current bounds unless unbounded, and stores
    ''' both confirmed bounds as returned.
    ''' </summary>
    Private Sub MnuDownOkres_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New fm_FormFiltrDowolnyOkres
        If Not LDataNieokreslona Then
            frm.DataOd = LDataOd
            frm.DataDo = LDataDo
        End If
        frm.InitForm()
        frm.ShowDialog()
        If frm.CzyOK Then
            LDataOd = frm.DataOd
            LDataDo = frm.DataDo
            LDataNieokreslona = False
            MenuCheck(MnuDownOkres, frm.NazwaLink)
        End If
        frm.Close()
        frm.Dispose()
    End Sub

    Private Sub MnuOst30dni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Today back 30 days through today inclusive covers 31 calendar days; the 7- and 60-day
        ' variants below follow the same pattern.
        LDataOd = Date.Today.AddDays(-30)
        LDataDo = Date.Today
        LDataNieokreslona = False
        MenuCheck(MnuOst30dni, Nothing)
    End Sub
    Private Sub MnuOst60dni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LDataOd = Date.Today.AddDays(-60)
        LDataDo = Date.Today
        LDataNieokreslona = False
        MenuCheck(MnuOst60dni, Nothing)
    End Sub
    Private Sub MnuOst7dni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LDataOd = Date.Today.AddDays(-7)
        LDataDo = Date.Today
        LDataNieokreslona = False
        MenuCheck(MnuOst7dni, Nothing)
    End Sub

    Private Sub MnuBiezDzien_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LDataOd = Date.Today
        LDataDo = Date.Today
        LDataNieokreslona = False
        MenuCheck(MnuBiezDzien, Nothing)
    End Sub
    Private Sub MnuBiezTyg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Days elapsed since the culture's first weekday. With Monday as the first day, a
        ' Wednesday gives 3−1=2, and a Sunday gives 0−1=−1, which wraps to 6.
        Dim delta As Int32 = Date.Today.DayOfWeek - System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
        If delta < 0 Then
            delta += 7
        End If
        LDataOd = Date.Today.AddDays(-1 * delta)
        ' The week runs seven days from that start, so it may end after today.
        LDataDo = LDataOd.AddDays(6)
        LDataNieokreslona = False
        MenuCheck(MnuBiezTyg, Nothing)
    End Sub
    Private Sub MnuPoprzMc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Stepping back a month first keeps the year right in January, and AddMonths clamps the
        ' day (the 31st of March lands on the last day of February) before the start is forced to
        ' the 1st.
        Dim odlicz As Date = Date.Today.AddMonths(-1)
        LDataOd = New Date(odlicz.Year, odlicz.Month, 1)
        LDataDo = LDataOd.AddMonths(1).AddDays(-1)
        LDataNieokreslona = False
        MenuCheck(MnuPoprzMc, Nothing)
    End Sub
    Private Sub MnuBiezMc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LDataOd = New Date(Date.Today.Year, Date.Today.Month, 1)
        LDataDo = LDataOd.AddMonths(1).AddDays(-1)
        LDataNieokreslona = False
        MenuCheck(MnuBiezMc, Nothing)
    End Sub
    Private Sub MnuBiezKw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Month 1–3 gives quarter 1, and so on; month 8 gives 7\3+1=3, so the quarter starts in
        ' month 3*3−2=7 and ends the day before month 10 begins.
        Dim Kwartal As Int32 = (Date.Today.Month - 1) \ 3 + 1
        LDataOd = New Date(Date.Today.Year, Kwartal * 3 - 2, 1)
        LDataDo = LDataOd.AddMonths(3).AddDays(-1)
        LDataNieokreslona = False
        MenuCheck(MnuBiezKw, Nothing)
    End Sub
    Private Sub MnuBiezRok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Both bounds are midnight; the DataDo property extends December 31st to its last second.
        LDataOd = New Date(Date.Today.Year, 1, 1)
        LDataDo = New Date(Date.Today.Year, 12, 31)
        LDataNieokreslona = False
        MenuCheck(MnuBiezRok, Nothing)
    End Sub

End Class
