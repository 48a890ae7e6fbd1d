' Turns a WinForms LinkLabel into a multi-select option picker. Init loads the options from an
' array, a list, a DataTable or a SQL query into an internal table with id, name and link-text
' columns. That table can start with an "any" row with id -1 and a "(brak)" row with id 0. The
' chosen ids are kept in LrWybraneId, and each programmatic select or deselect method rewrites
' that list, filters it through SprawdzIstnienieId and redraws the link through ZrobTekstLinka.
' Clicking the link opens fm_wybor_opcji with the table and the current ids, takes back the ids it
' returns and raises PoZmianieWyboruOpcji. Ids are exchanged as strings joined by Chr(253) or as
' comma lists for SQL, and shared helpers parse them; Init must succeed before most members do
' anything.
Imports System.IO.Path
Imports System.Data.SqlClient

Public Class Wybor_Opcji
    ''' <summary>
    ''' The LinkLabel being driven, set by Init; the drawing code and Visible read it, so they need
    ''' Init to have run first.
    ''' </summary>
    Private lnk As LinkLabel = Nothing
    ''' <summary>
    ''' After Init its columns are id, name and link text, with any enabled pseudo rows (-1, then 0)
    ''' placed first.
    ''' </summary>
    Private DTDaneOpcji As New DataTable
    ''' <summary>
    ''' Gate checked by most public members; set only when Init finishes loading and cleared by
    ''' Zakoncz.
    ''' </summary>
    Private LInited As Boolean = False
    Private StrNazwaOkna As String
    ''' <summary>
    ''' Column names used to read DTDaneOpcji: "ID" and "Nazwa" after the in-memory Init, or the
    ''' query's first two column names after the SQL Init.
    ''' </summary>
    Private StrIDPole As String
    Private StrNazwaPole As String
    Private StrLinkTekst As String
    Private LBOpcjaDowolny As Boolean
    Private LBOpcjaBrak As Boolean
    ''' <summary>
    ''' Selected ids; -1 marks the "any" row and 0 marks the "(brak)" row.
    ''' </summary>
    Private LrWybraneId As New List(Of Integer)
    Private TTTip As ToolTip
    ''' <summary>
    ''' Column whose text is shown on the link; both Init paths leave it at "TekstLinka".
    ''' </summary>
    Private StrPoleNazwyLink As String = Nothing
    ''' <summary>
    ''' Link text from before Init, restored by Zakoncz.
    ''' </summary>
    Private PierwotnyTekstLinka As String = ""
    Private ProcToRunAfterClick As EventHandler = Nothing
    ''' <summary>
    ''' Font size copied from the link when CzcionkaLinku is requested, otherwise -1; it is handed
    ''' to the dialog either way.
    ''' </summary>
    Private LCzcionkaLinku As Single = -1
    ''' <summary>
    ''' When True, joined link texts are separated by "," with no following space.
    ''' </summary>
    Public TekstLinkaBezSpacji As Boolean = False
    ''' <summary>
    ''' Factory for one option item; an empty link name makes Init fall back to the option name.
    ''' </summary>
    Public Shared Function PozycjaOpcji(ByVal OpcjaId As Integer, ByVal OpcjaNazwa As String, Optional ByVal OpcjaNazwaDoLinka As String = "") As StrDaneOpcjiPozycje
        Dim strT = New StrDaneOpcjiPozycje(OpcjaId, OpcjaNazwa, OpcjaNazwaDoLinka)
        Return strT
    End Function
    ''' <summary>
    ''' Raised only at the end of a link click, never by the programmatic Zaznacz or OdZnacz
    ''' methods.
    ''' </summary>
    Event PoZmianieWyboruOpcji()
    ''' <summary>
    ''' Copies each row's id and name columns into option items and delegates to the array overload,
    ''' so the link text equals the name. A missing column or an id that cannot convert to Integer
    ''' throws inside the loop; the error goes to Wspolne_RALSAZA.blad and False is returned.
    ''' </summary>
    Public Function Init(ByVal LinkLabelWinForm As LinkLabel, ByVal NazwaOkna As String, ByVal DtOpcjeWyboru As DataTable,
                         ByVal NazwaPolaId As String, ByVal NazwaPolaOpcji As String,
                         Optional ByVal OpcjaDowolna As Boolean = False, Optional ByVal NazwaOpcjiDowolna As String = "dowolna",
                         Optional ByVal OpcjaBrak As Boolean = False, Optional ByVal TTToolTip As ToolTip = Nothing,
                         Optional ByVal CzcionkaLinku As Boolean = False) As Boolean
        Dim i As Integer
        Dim ArrOpcje() As StrDaneOpcjiPozycje = {}
        Try
            For i = 0 To DtOpcjeWyboru.Rows.Count - 1
                ' The array grows by one slot per row, so its length always matches Rows.Count.
                ReDim Preserve ArrOpcje(i)
                ArrOpcje(i) = New StrDaneOpcjiPozycje(DtOpcjeWyboru.Rows(i).Item(NazwaPolaId), DtOpcjeWyboru.Rows(i).Item(NazwaPolaOpcji))
            Next
            Init = Init(LinkLabelWinForm, NazwaOkna, ArrOpcje, OpcjaDowolna, NazwaOpcjiDowolna, OpcjaBrak, TTToolTip, CzcionkaLinku)
        Catch ex As Exception
            Wspolne_RALSAZA.blad("Błąd inicjalizacji " & LinkLabelWinForm.Name, ex, Nothing, Nothing)
            Init = False
        End Try
    End Function
    Public Function Init(ByVal LinkLabelWinForm As LinkLabel, ByVal NazwaOkna As String, ByVal OpcjeWyboru As List(Of StrDaneOpcjiPozycje),
                         Optional ByVal OpcjaDowolna As Boolean = False, Optional ByVal NazwaOpcjiDowolna As String = "dowolna",
                         Optional ByVal OpcjaBrak As Boolean = False, Optional ByVal TTToolTip As ToolTip = Nothing,
                         Optional ByVal CzcionkaLinku As Boolean = False) As Boolean
        ' Delegates to the array overload after converting the list to an array.
        Return Init(LinkLabelWinForm, NazwaOkna, OpcjeWyboru.ToArray, OpcjaDowolna, NazwaOpcjiDowolna, OpcjaBrak, TTToolTip, CzcionkaLinku)
    End Function
    ''' <summary>
    ''' Builds DTDaneOpcji directly from the items, wires the click handler, sets the initial
    ''' selection, draws the link and sets LInited to True.
    ''' </summary>
    Public Function Init(ByVal LinkLabelWinForm As LinkLabel, ByVal NazwaOkna As String, ByVal OpcjeWyboru() As StrDaneOpcjiPozycje,
                         Optional ByVal OpcjaDowolna As Boolean = False, Optional ByVal NazwaOpcjiDowolna As String = "dowolna",
                         Optional ByVal OpcjaBrak As Boolean = False, Optional ByVal TTToolTip As ToolTip = Nothing,
                         Optional ByVal CzcionkaLinku As Boolean = False) As Boolean
        Dim LB As Boolean = False
        Dim StrSql As String = Nothing
        '--
        If CzcionkaLinku Then LCzcionkaLinku = LinkLabelWinForm.Font.Size
        LBOpcjaDowolny = OpcjaDowolna
        LBOpcjaBrak = OpcjaBrak
        StrNazwaOkna = NazwaOkna
        If TTToolTip IsNot Nothing Then TTTip = TTToolTip
        PierwotnyTekstLinka = LinkLabelWinForm.Text

        ' Clearing rows and columns lets Init run again on the same instance without adding
        ' duplicate columns.
        DTDaneOpcji.Clear()
        DTDaneOpcji.Rows.Clear()
        DTDaneOpcji.Columns.Clear()
        DTDaneOpcji.Columns.Add("Id", Type.GetType("System.Int32"))
        DTDaneOpcji.Columns.Add("Nazwa", Type.GetType("System.String"))
        DTDaneOpcji.Columns.Add("TekstLinka", Type.GetType("System.String"))

        ' "ID" finds the "Id" column because DataTable column lookup ignores case when only one
        ' column matches.
        StrIDPole = "ID"
        StrNazwaPole = "Nazwa"
        StrPoleNazwyLink = "TekstLinka"
        If LBOpcjaBrak Then LBOpcjaBrak = LBOpcjaBrak


        Dim myRow As DataRow
        Dim Opcja As StrDaneOpcjiPozycje

        ' The pseudo rows are added before the real options, so they lead the table order that the
        ' captions and name lists follow.
        If OpcjaDowolna Then
            myRow = DTDaneOpcji.NewRow
            myRow("ID") = -1
            myRow("Nazwa") = "(" & NazwaOpcjiDowolna & ")"
            myRow("TekstLinka") = "(" & NazwaOpcjiDowolna & ")"
            DTDaneOpcji.Rows.Add(myRow)
        End If
        If OpcjaBrak Then
            myRow = DTDaneOpcji.NewRow
            myRow("ID") = 0
            myRow("Nazwa") = "(brak)"
            myRow("TekstLinka") = "(brak)"
            DTDaneOpcji.Rows.Add(myRow)
        End If

        For Each Opcja In OpcjeWyboru
            myRow = DTDaneOpcji.NewRow
            myRow("ID") = Opcja.OpcId
            myRow("Nazwa") = Opcja.OpcNazwa
            ' A blank or whitespace-only link name falls back to the full name; for example, item
            ' (5, "Steel", "") shows "Steel" on the link.
            If String.IsNullOrEmpty(Opcja.OpcLinkNazwa.Trim) Then
                myRow("TekstLinka") = Opcja.OpcNazwa
            Else
                myRow("TekstLinka") = Opcja.OpcLinkNazwa
            End If
            DTDaneOpcji.Rows.Add(myRow)
        Next

        '-----------------------------------

        lnk = LinkLabelWinForm
        ' Removing the handler before adding it keeps a single subscription when Init runs again
        ' on the same link.
        RemoveHandler lnk.LinkClicked, AddressOf lnk_click
        AddHandler lnk.LinkClicked, AddressOf lnk_click
        ' The initial selection is the "any" row when it is offered; otherwise it is empty, which
        ' ZrobTekstLinka shows as "Wybierz".
        If OpcjaDowolna Then
            LrWybraneId.Clear()
            LrWybraneId.Add(-1)
        Else
            LrWybraneId.Clear()
        End If
        ' The text is drawn before UstawLinka sets MaximumSize, so on a link that has no width cap
        ' yet, the overflow check in ZrobTekstLinka is skipped on this first pass.
        ZrobTekstLinka()
        LB = True
        UstawLinka()
        Init = LB
        LInited = LB
    End Function
    ''' <summary>
    ''' Runs SqlString once only to learn its column names (the first is the id, the second the
    ''' name). It then runs a wrapping query that adds the pseudo rows and the ordering, and stores
    ''' that result in DTDaneOpcji.
    ''' </summary>
    Public Function Init(ByVal LinkLabelWinForm As LinkLabel, ByVal NazwaOkna As String, ByVal SqlConn As SqlConnection, ByVal SqlString As String,
                    Optional ByVal SqlNameSort As Boolean = False,
                    Optional ByVal OpcjaDowolna As Boolean = False, Optional ByVal NazwaOpcjiDowolna As String = "dowolna",
                    Optional ByVal OpcjaBrak As Boolean = False, Optional ByVal TTToolTip As ToolTip = Nothing,
                    Optional ByVal PoleNazwyDoLinka As String = Nothing,
                    Optional ByVal CzcionkaLinku As Boolean = False) As Boolean

        Dim LB As Boolean = False
        Dim StrSql As String
        Dim MyData As New DataTable
        '--
        If CzcionkaLinku Then LCzcionkaLinku = LinkLabelWinForm.Font.Size
        '--
        StrNazwaOkna = NazwaOkna
        LBOpcjaDowolny = OpcjaDowolna
        LBOpcjaBrak = OpcjaBrak
        If TTToolTip IsNot Nothing Then TTTip = TTToolTip
        '--
        Try
            ' If the connection cannot be opened, the call returns False with no message, and
            ' LInited keeps its previous value.
            If SqlConn.State <> ConnectionState.Open Then SqlConn.Open()
        Catch ex As Exception
            Init = False
            Exit Function
        End Try
        PierwotnyTekstLinka = LinkLabelWinForm.Text
        If Wspolne_RALSAZA.sql_Select(SqlConn, True, MyData, SqlString, "Błąd odczytu danych dla opcji " & NazwaOkna, Nothing, 1500, Nothing) Then
            StrIDPole = MyData.Columns(0).ColumnName
            StrNazwaPole = MyData.Columns(1).ColumnName
            ' The link-text column is PoleNazwyDoLinka when given, otherwise the name column;
            ' either name is spliced into the SQL as written.
            StrPoleNazwyLink = If(String.IsNullOrEmpty(PoleNazwyDoLinka), StrNazwaPole.Trim, PoleNazwyDoLinka.Trim)
            '----------------
            StrSql = "SELECT * FROM (" &
                     "SELECT " & StrIDPole & "," & StrNazwaPole & ", " & StrPoleNazwyLink & " as TekstLinka FROM (" & SqlString & ") AS GTMP"
            ' Quotes in the "any" label are doubled so it stays a single SQL string literal; UNION
            ' also removes duplicate rows from the result.
            If OpcjaDowolna Then StrSql = StrSql & " UNION SELECT -1, '(" & NazwaOpcjiDowolna.Trim.Replace("'", "''") & ")', '(" & NazwaOpcjiDowolna.Trim.Replace("'", "''") & ")'"
            If OpcjaBrak Then StrSql = StrSql & "  UNION SELECT 0, '(brak)', '(brak)' "
            ' This sort key puts ids <= 0 first, by value, and gives all positive ids the same
            ' key. For example, ids 7, -1, 3, 0 get keys 1, -1, 1, 0 and come out as -1, 0, then 7
            ' and 3 in no set order, unless SqlNameSort adds the name as a tie-breaker.
            StrSql = StrSql & ") GT ORDER BY CASE WHEN " & StrIDPole & "<=0 THEN " & StrIDPole & " ELSE 1 END"
            If SqlNameSort Then StrSql = StrSql & ", " & StrNazwaPole
            '------------------------
            If Wspolne_RALSAZA.sql_Select(SqlConn, True, DTDaneOpcji, StrSql, "Błąd odczytu danych dla opcji: " & NazwaOkna, Nothing, 1500, Nothing) Then
                lnk = LinkLabelWinForm
                RemoveHandler lnk.LinkClicked, AddressOf lnk_click
                AddHandler lnk.LinkClicked, AddressOf lnk_click
                If OpcjaDowolna Then
                    LrWybraneId.Clear()
                    LrWybraneId.Add(-1)
                Else
                    LrWybraneId.Clear()
                End If
                ' After the wrapping query, the link text sits under the TekstLinka alias, so
                ' later reads use that column.
                StrPoleNazwyLink = "TekstLinka"
                ZrobTekstLinka()
                LB = True
                UstawLinka()
            End If
        End If
        ' MyData only served to find the column names.
        MyData.Dispose()
        Init = LB
        LInited = LB
        ' Reset here too, so the field holds "TekstLinka" even when a query failed.
        StrPoleNazwyLink = "TekstLinka"
    End Function
    ''' <summary>
    ''' Styles the link and, if it has no width cap yet, caps its width; lnk.Parent must be set.
    ''' </summary>
    Private Sub UstawLinka()
        lnk.ActiveLinkColor = System.Drawing.SystemColors.Highlight
        lnk.AutoSize = True
        lnk.LinkBehavior = LinkBehavior.AlwaysUnderline
        lnk.LinkColor = System.Drawing.SystemColors.WindowText
        lnk.MinimumSize = New System.Drawing.Size(0, 20)
        If lnk.MaximumSize.Width = 0 Then
            ' The cap leaves 20 pixels to the parent's right edge; for example, parent width 400
            ' and X 100 give 280. The height stays at the current height.
            lnk.MaximumSize = New System.Drawing.Size(lnk.Parent.Width - lnk.Location.X - 20, lnk.Size.Height)
            ' The cap never goes below the link's current width, so a link that is already wide is
            ' not clipped.
            If lnk.MaximumSize.Width < lnk.Size.Width Then lnk.MaximumSize = New System.Drawing.Size(lnk.Size.Width, lnk.Size.Height)
        End If
    End Sub

    ''' <summary>
    ''' Reverses Init: restores the text, detaches the click handler and disposes the table. Members
    ''' gated by LInited then return their defaults until Init runs again.
    ''' </summary>
    Public Sub Zakoncz()
        If LInited Then
            lnk.Text = PierwotnyTekstLinka
            RemoveHandler lnk.LinkClicked, AddressOf lnk_click
            DTDaneOpcji.Dispose()
            LInited = False
        End If
    End Sub
    '------------------------------------------------------------------------
    Public Function ZaznaczNazwy(ByVal NazwySplitString As String, Optional ByVal WedlugNazwyDoLinka As Boolean = False) As Boolean
        Dim StrT As String
        Dim ArrIdWyboru() As String
        Dim i As Integer
        Dim StrPole As String

        If LInited Then
            StrPole = If(WedlugNazwyDoLinka = True, StrPoleNazwyLink, StrNazwaPole)
            StrT = NazwySplitString
            ArrIdWyboru = StrT.Split(Chr(253))
            '--
            LrWybraneId.Clear()
            '-
            For i = 0 To ArrIdWyboru.Length - 1
                If Not String.IsNullOrEmpty(ArrIdWyboru(i)) Then
                    For Each dr As DataRow In DTDaneOpcji.Rows
                        ' StrComp returns 0 only when the two strings compare equal.
                        If StrComp(dr(StrPole), ArrIdWyboru(i)) = 0 Then
                            LrWybraneId.Add(dr(StrIDPole))
                        End If
                    Next
                End If
            Next
            ' Here this mainly removes repeats, for example when the same name is listed twice.
            SprawdzIstnienieId()

            ZrobTekstLinka()
        End If
        Return True
    End Function
    '------------------------------------------------------------------------
    Public Function OdZnaczID(ByVal IDSplitString As String) As Boolean
        Dim i As Integer
        Dim ArrIDWyboru() As Integer = {}
        Dim IntID As Integer

        If LInited Then
            ArrIDWyboru = Str2Id(IDSplitString)
            For i = 0 To ArrIDWyboru.Length - 1
                IntID = ArrIDWyboru(i)
                LrWybraneId.Remove(IntID)
            Next

            SprawdzIstnienieId()

            ZrobTekstLinka()
        End If
        Return True
    End Function
    Public Function OdZnaczID(ByVal WybraneId() As Integer) As Boolean
        If LInited Then
            For Each IntID In WybraneId
                LrWybraneId.Remove(IntID)
            Next
            SprawdzIstnienieId()
            ZrobTekstLinka()
        End If
        Return True
    End Function
    '------------------------------------------------------------------------
    Public Function OdZnaczID(ByVal WybraneId As Integer) As Boolean
        If LInited Then
            LrWybraneId.Remove(WybraneId)
            SprawdzIstnienieId()
            ZrobTekstLinka()
        End If
        Return True
    End Function
    '------------------------------------------------------------------------
    Public Function OdZnaczWszystkie() As Boolean
        If LInited Then
            LrWybraneId.Clear()
            SprawdzIstnienieId()
            ZrobTekstLinka()
        End If
        Return True
    End Function
    '------------------------------------------------------------------------
    Public Function ZaznaczID(ByVal IDSplitString As String) As Boolean
        Dim ArrIDWyboru() As Integer = {}
        Dim IntID As Integer

        If LInited Then
            LrWybraneId.Clear()
            ArrIDWyboru = Str2Id(IDSplitString)
            For Each IntID In ArrIDWyboru
                LrWybraneId.Add(IntID)
            Next
            SprawdzIstnienieId()
            ZrobTekstLinka()
        End If
        Return True
    End Function
    '------------------------------------------------------------------------
    Public Function ZaznaczID(ByVal WybraneId() As Integer) As Boolean
        If LInited Then
            LrWybraneId.Clear()
            For Each IntID In WybraneId
                LrWybraneId.Add(IntID)
            Next
            SprawdzIstnienieId()
            ZrobTekstLinka()
        End If
        Return True
    End Function
    '------------------------------------------------------------------------
    Public Function ZaznaczID(ByVal WybraneId As Integer, Optional ByVal WyczyscWczesniejWybrane As Boolean = True) As Boolean
        If LInited Then
            If WyczyscWczesniejWybrane Then LrWybraneId.Clear()
            LrWybraneId.Add(WybraneId)
            SprawdzIstnienieId()
            ZrobTekstLinka()
        End If
        Return True
    End Function
    ''' <summary>
    ''' Replaces the selection with the first column of each row the query returns. It returns
    ''' False, leaving the selection untouched, when the instance is not initialised or the query
    ''' reports failure.
    ''' </summary>
    Public Function ZaznaczID(ByVal SqlConn As SqlConnection, ByVal SqlString As String) As Boolean
        Dim MyData As New DataTable
        Dim retVal As Boolean = False

        If LInited Then
            If Wspolne_RALSAZA.sql_Select(SqlConn, True, MyData, SqlString, "Błąd odczytu danych dla zaznaczonych pozycji." & Environment.NewLine & "Dla: " & StrNazwaOkna, Nothing, 1500, Nothing) Then
                LrWybraneId.Clear()
                For Each mydr As DataRow In MyData.Rows
                    LrWybraneId.Add(mydr(0))
                Next
                SprawdzIstnienieId()
                ZrobTekstLinka()
                retVal = True
            End If
        End If
        Return retVal
    End Function
    '------------------------------------------------------------------------
    Private Sub SprawdzIstnienieId()
        Dim NewListaWybranych As New List(Of Integer)
        '-
        Dim NumerID As Integer
        Dim LB As Boolean

        For Each NumerID In LrWybraneId
            LB = NewListaWybranych.Contains(NumerID)
            If Not LB Then
                For Each dr As DataRow In DTDaneOpcji.Rows
                    If dr(StrIDPole) = NumerID Then LB = True
                Next
                If LB Then NewListaWybranych.Add(NumerID)
            End If
        Next

        LrWybraneId = NewListaWybranych
    End Sub
    '------------------------------------------------------------------------
    Public Sub DodajUruchomienieProceduryPoKliknieciu(ByVal AddressOfProcedure As EventHandler)
        ProcToRunAfterClick = AddressOfProcedure
    End Sub
    ''' <summary>
    ''' Builds the caption from the selected rows in table order, joining link texts with ", " (or
    ''' "," with TekstLinkaBezSpacji); the tooltip lists the full names, one per line. For example,
    ''' selected "Steel" and "Wood" give "Steel, Wood ▼".
    ''' </summary>
    Private Sub ZrobTekstLinka()
        Dim Strtmp As String = ""
        Dim StrTmpTip As String = ""
        Dim oldSize As System.Drawing.Size

        For Each myRow As DataRow In DTDaneOpcji.Rows
            If LrWybraneId.Contains(myRow.Item(StrIDPole)) Then
                Strtmp = Strtmp & If(Strtmp.Length > 0, "," & If(TekstLinkaBezSpacji, "", " "), "") & myRow.Item(StrPoleNazwyLink).ToString.Trim
                StrTmpTip = StrTmpTip & If(StrTmpTip.Length > 0, Environment.NewLine, "") & myRow.Item(StrNazwaPole).ToString.Trim
            End If
        Next
        ' With no selection the caption is the "Wybierz" placeholder and the tooltip is empty.
        If LrWybraneId.Count = 0 Then
            Strtmp = "Wybierz"
            StrTmpTip = ""
        End If
        ' With a width cap, the cap is lifted so AutoSize measures the full text, and a caption
        ' that would overflow is swapped for a count before the cap is restored. For example,
        ' three long names that do not fit show "Wybrano: 3 ▼".
        If lnk.MaximumSize.Width > 0 Then
            oldSize = lnk.MaximumSize
            lnk.MaximumSize = New System.Drawing.Size(0, 0)
            lnk.Text = Strtmp & " ▼"
            If lnk.Width > oldSize.Width Then
                Strtmp = "Wybrano: " & LrWybraneId.Count.ToString
            End If
            lnk.MaximumSize = oldSize
        End If
        If TTTip IsNot Nothing Then TTTip.SetToolTip(lnk, StrTmpTip)
        '---
        StrLinkTekst = Strtmp
        ' The arrow is added only to the displayed text; StrLinkTekst, and so LinkTekst, holds the
        ' caption without it.
        lnk.Text = Strtmp & " ▼"
    End Sub

    Public ReadOnly Property Zainicjowany As Boolean
        Get
            Return LInited
        End Get
    End Property


    ''' <summary>
    ''' Passed to the dialog as LMaxIloscPozycji; defaults to 0.
    ''' </summary>
    Public Property MaxIloscPozycji As Integer = 0
    '-----
    Private Sub lnk_click(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
        Dim frm As New fm_wybor_opcji
        Dim LBWszystkie As Boolean = False
        Dim LBChanged As Boolean
        '-----
        frm.LMaxIloscPozycji = MaxIloscPozycji
        frm.InitForm(StrNazwaOkna, DTDaneOpcji, StrIDPole, StrNazwaPole, LrWybraneId.ToArray, LCzcionkaLinku)
        frm.ShowDialog()
        LrWybraneId.Clear()
        For Each StrNr As Integer In frm.ArPolaWybrane
            LrWybraneId.Add(StrNr)
        Next
        StrLinkTekst = frm.StrPolaWybrane
        frm.Close()
        frm.Dispose()

        ' Collapses a full selection into "any": when -1 is not chosen but every row id >= 0 is,
        ' the selection becomes [-1]. The 0 row counts too: with table ids -1, 0, 3, 4, the choice
        ' {0, 3, 4} becomes [-1], while {3, 4} stays as it is.
        If LBOpcjaDowolny Then
            LBChanged = LrWybraneId.Contains(-1)
            If Not LBChanged Then
                LBChanged = True
                For Each dr As DataRow In DTDaneOpcji.Rows
                    If dr(StrIDPole) >= 0 Then
                        LBWszystkie = LrWybraneId.Contains(dr(StrIDPole))
                        ' A single missing id ends the scan, because the selection cannot be full.
                        If Not LBWszystkie Then LBChanged = False : Exit For
                    End If
                Next
                If LBChanged Then
                    LrWybraneId.Clear()
                    LrWybraneId.Add(-1)
                End If
            End If
        End If
        ZrobTekstLinka()
        If ProcToRunAfterClick IsNot Nothing Then ProcToRunAfterClick.Invoke(Me, Nothing)
        RaiseEvent PoZmianieWyboruOpcji()
    End Sub
    '------------------------------------------------------------------------
    Public Shared Function Str2Id(ByVal IDSplitString As String) As Integer()
        Dim ArIDWyboru() As Integer = {}
        Dim ArrIDWyboru() As String = IDSplitString.Split(Chr(253))
        Dim i As Integer
        Dim IntC As Integer

        For i = 0 To ArrIDWyboru.Length - 1
            If Integer.TryParse(ArrIDWyboru(i), IntC) Then
                ' Grows the array by one slot for each value that parses.
                ReDim Preserve ArIDWyboru(ArIDWyboru.Length)
                ArIDWyboru(ArIDWyboru.Length - 1) = IntC
            End If
        Next
        Return ArIDWyboru
    End Function
    '------------------------------------------------------------------------
    Public Shared Function Str2LId(ByVal IDSplitString As String) As List(Of Integer)
        Dim LrID As New List(Of Integer)
        Dim ArrIDWyboru() As String = IDSplitString.Split(Chr(253))
        Dim i As Integer
        Dim IntC As Integer

        For i = 0 To ArrIDWyboru.Length - 1
            If Integer.TryParse(ArrIDWyboru(i), IntC) Then
                LrID.Add(IntC)
            End If
        Next
        Return LrID
    End Function
    '------------------------------------------------------------------------
    Public Shared Function Str2IdSQL(ByVal IDSplitString As String) As String
        Dim StrT As String = ""
        Dim ArrIDWyboru() As String = IDSplitString.Split(Chr(253))
        Dim i As Integer
        Dim IntC As Integer

        For i = 0 To ArrIDWyboru.Length - 1
            If IsNumeric(ArrIDWyboru(i)) Then
                Try
                    IntC = Val(ArrIDWyboru(i))
                    If StrT.Length > 0 Then
                        StrT = StrT & ", " & IntC.ToString
                    Else
                        StrT = StrT & IntC.ToString
                    End If
                Catch ex As Exception
                End Try
            End If
        Next
        Return StrT
    End Function
    '------------------------------------------------------------------------
    Public Class StrDaneOpcjiPozycje
        Public OpcId As Integer
        Public OpcNazwa As String
        Public OpcLinkNazwa As String
        Public Sub New(Optional ByVal IdNazwy As Integer = -9999999, Optional ByVal Nazwa As String = "", Optional ByVal NazwaDoLinka As String = "")
            OpcId = IdNazwy
            OpcNazwa = Nazwa
            OpcLinkNazwa = NazwaDoLinka
        End Sub
    End Class
    '------------------------------------------------------------------------
    Friend Shared Function ReplaceCharFileName(ByVal Tekst As String) As String
        Dim cTmp As Char
        '--
        Tekst = Tekst.Replace("""", "_")
        For Each cTmp In GetInvalidFileNameChars()
            Tekst = Tekst.Replace(cTmp, "_")
        Next
        '--
        Return Tekst

    End Function
    '------------------------------------------------------------------------
    ReadOnly Property IsDowolneChecked As Boolean
        Get
            Dim LB As Boolean = False
            If LInited Then LB = LrWybraneId.Contains(-1)
            '-
            Return LB
        End Get
    End Property
    ''' <summary>
    ''' True when the 0 "(brak)" row is selected; always False before Init.
    ''' </summary>
    ReadOnly Property IsBrakChecked As Boolean
        Get
            Dim LB As Boolean = False

            If LInited Then LB = LrWybraneId.Contains(0)
            Return LB
        End Get
    End Property
    ''' <summary>
    ''' Default indexed property, so instance(5) tests whether id 5 is selected.
    ''' </summary>
    Default ReadOnly Property CzyJestWybraneId(ByVal Id As Integer) As Boolean
        Get
            Return If(LInited, LrWybraneId.Contains(Id), False)
        End Get
    End Property

    '------------------------------------------------------------------------
    ReadOnly Property ZaznaczoneID() As Integer()
        Get
            Return If(LInited, LrWybraneId.ToArray, Nothing)
        End Get
    End Property
    '------------------------------------------------------------------------
    ReadOnly Property ZaznaczoneNazwy() As String()
        Get
            Dim ls As New List(Of String)
            If LInited Then
                For Each dr As DataRow In DTDaneOpcji.Rows
                    If LrWybraneId.Contains(dr.Item(StrIDPole)) Then
                        ls.Add(dr.Item(StrNazwaPole).ToString)
                    End If
                Next
                Return ls.ToArray
            Else
                Return Nothing
            End If
        End Get
    End Property
    '------------------------------------------------------------------------
    ReadOnly Property ZaznaczoneIdSQLStr() As String
        Get
            Dim Strtmp As String = ""
            For Each Id As Integer In LrWybraneId
                Strtmp = Strtmp & If(Strtmp.Length = 0, "", ", ") & Id.ToString
            Next
            Return Strtmp
        End Get
    End Property
    '------------------------------------------------------------------------
    ReadOnly Property WszystkieIdSQLStr() As String
        Get
            Dim Strtmp As String = ""
            If LInited Then
                For I = 0 To DTDaneOpcji.Rows.Count - 1
                    Strtmp = Strtmp & If(Strtmp.Length = 0, "", ", ") & DTDaneOpcji.Rows(I).Item(StrIDPole).ToString
                Next
            End If
            Return Strtmp
        End Get
    End Property
    '------------------------------------------------------------------------
    ReadOnly Property WszystkieID() As Integer()
        Get
            Dim i As Integer
            Dim MyRet() As Integer = {}

            If LInited Then
                For i = 0 To DTDaneOpcji.Rows.Count - 1
                    ReDim Preserve MyRet(i)
                    MyRet(i) = DTDaneOpcji.Rows(i).Item(StrIDPole)
                Next
            End If
            Return MyRet
        End Get
    End Property
    '------------------------------------------------------------------------
    ReadOnly Property WszystkieIdStrToSplit() As String
        Get
            Dim i As Integer
            Dim myRet As String = ""

            For i = 0 To DTDaneOpcji.Rows.Count - 1
                myRet = myRet & If(myRet.Length = 0, "", Chr(253)) & DTDaneOpcji.Rows(i).Item(StrIDPole).ToString
            Next
            Return myRet
        End Get
    End Property
    '------------------------------------------------------------------------
    ReadOnly Property ZaznaczoneIdStrToSplit() As String
        Get
            Dim StrTmp As String = ""
            For Each Id As Integer In LrWybraneId
                StrTmp = StrTmp & If(StrTmp.Length = 0, "", Chr(253)) & Id.ToString
            Next
            Return StrTmp
        End Get
    End Property
    '------------------------------------------------------------------------
    ReadOnly Property ZaznaczoneNazwyStrToSplit(Optional ByVal WedlugNazwyDoLinka As Boolean = False) As String
        Get
            Dim StrTmp As String = ""
            Dim StrDoPol As String = If(WedlugNazwyDoLinka, StrPoleNazwyLink, StrNazwaPole)
            '-
            For Each dr As DataRow In DTDaneOpcji.Rows
                If LrWybraneId.Contains(dr.Item(StrIDPole)) Then
                    StrTmp = StrTmp & If(StrTmp.Length > 0, Chr(253), "") & dr.Item(StrDoPol).ToString.Trim
                End If
            Next
            '-
            Return StrTmp
        End Get
    End Property
    '------------------------------------------------------------------------
    ReadOnly Property LinkTekst() As String
        Get
            Return If(LInited, StrLinkTekst, "")
        End Get
    End Property
    '------------------------------------------------------------------------
    ReadOnly Property DT_DaneOpcji() As DataTable
        Get
            Return If(LInited, DTDaneOpcji, Nothing)
        End Get
    End Property
    '------------------------------------------------------------------------
    Public Property Visible() As Boolean
        Get
            Return lnk.Visible
        End Get
        Set(ByVal value As Boolean)
            lnk.Visible = value
        End Set
    End Property
End Class
'------------------------------------------------------------------------
