''' <summary>
''' Turns a WinForms LinkLabel into a drop-down picker. Init restyles the link and builds a
''' ContextMenuStrip that opens when the link is clicked. The menu can start with an "any" item (id
''' -1) and a "none" item (id 0), followed by a separator. The Dodaj overloads append items with
''' unique ids from SQL, data rows, name lists or single calls, keeping LPoz and LDodane in step
''' with the menu. Every selection, clicked or made through the Wybierz methods, passes through one
''' of three click handlers that store the id and name and then call MenuCheck, which moves the
''' check mark, rewrites the link text, raises PoZmianieWyboru and runs the registered callback.
''' Init must run first, since the menu and link used by adding and selecting exist only after it;
''' Zakoncz detaches the handlers and clears LInited again.
''' </summary>
Public Class ComboMenuBox
    Public Delegate Sub PoZmianieWyboruEventHandler()
    Public Event PoZmianieWyboru As PoZmianieWyboruEventHandler
    Private Llnk As LinkLabel = Nothing
    Private LMnu As ContextMenuStrip = Nothing
    ''' <summary>
    ''' -2 marks no selection, -1 the any option and 0 the none option; CzyscWybor sets it back to
    ''' -2.
    ''' </summary>
    Private LWybranyId As Integer = -2
    Private LWybranaNazwa As String = ""
    ''' <summary>
    ''' True until a selection has passed through MenuCheck; CzyscWybor sets it back to True.
    ''' </summary>
    Private LCzekaNaWybor As Boolean = True
    ''' <summary>
    ''' LOpcjaDowolny and LOpcjaBrak say which special option is currently selected, and each click
    ''' handler sets at most one of them.
    ''' </summary>
    Private LOpcjaDowolny As Boolean = False
    Private LOpcjaDowolnyNazwa As String = "(dowolny)"
    Private LOpcjaBrak As Boolean = False
    Private LOpcjaBrakNazwa As String = "(brak)"
    ''' <summary>
    ''' LCzyJestOpcjaDowolny and LCzyJestOpcjaBrak record whether Init created the special items,
    ''' and they decide whether ids -1 and 0 are reserved.
    ''' </summary>
    Private LCzyJestOpcjaDowolny As Boolean = False
    Private LCzyJestOpcjaBrak As Boolean = False
    Private LInited As Boolean = False
    ''' <summary>
    ''' Link text captured by Init before any selection rewrites it, so CzyscWybor can restore it.
    ''' </summary>
    Private LPierwotnyTekstLinka As String = ""
    Private MnuDowolny As ToolStripMenuItem = Nothing
    Private MnuBrak As ToolStripMenuItem = Nothing
    Private ToolStripSeparator1 As ToolStripSeparator = Nothing
    ''' <summary>
    ''' Holds a single procedure: each call to DodajUruchomienieProceduryPoZmianieWyboru replaces
    ''' the previous one rather than adding another.
    ''' </summary>
    Private ProcToRunAfterClick As EventHandler = Nothing
    ''' <summary>
    ''' Ordinary items in the order added, excluding the special options. Because SMenuIitem is a
    ''' structure, indexing yields copies, but MnuPoz still refers to the same menu item.
    ''' </summary>
    ReadOnly LPoz As New List(Of SMenuIitem)
    ''' <summary>
    ''' Holds exactly the ids in LPoz for constant-time duplicate checks; every path that adds to or
    ''' clears LPoz does the same here.
    ''' </summary>
    ReadOnly LDodane As New HashSet(Of Integer)
    ''' <summary>
    ''' -1 keeps each item's default font size; Init copies the link's font size here when asked,
    ''' and each new item then gets that size.
    ''' </summary>
    Private LCzcionkaLinku As Single = -1

    Private Structure SMenuIitem
        Dim Id As Integer
        Dim Nazwa As String
        Dim Skrot As String
        Dim MnuPoz As ToolStripMenuItem
    End Structure
    Public Class cMenuItemPoz

        ''' <summary>
        ''' Sentinel: the list overload of Dodaj skips any item whose Id is still this value or
        ''' lower, so an unset Id never reaches the menu.
        ''' </summary>
        Public Id As Integer = -1999999999
        Public Nazwa As String = ""
        Public Skrot As String = ""
        Public Sub New(IdNazwy As Integer, sNazwa As String, Optional sSkrot As String = "")
            Me.Id = IdNazwy
            Me.Nazwa = sNazwa
            Me.Skrot = sSkrot
        End Sub
    End Class
    Public ReadOnly Property Zainicjowany As Boolean
        Get
            Return LInited
        End Get
    End Property
    Public ReadOnly Property CzekaNaWybor As Boolean
        Get
            Return LCzekaNaWybor
        End Get
    End Property
    Public Property Enabled As Boolean
        Get
            ' Returns False before Init instead of touching the link.
            Return LInited AndAlso Llnk.Enabled
        End Get
        Set(value As Boolean)
            If LInited Then
                Llnk.Enabled = value
            End If
        End Set
    End Property
    Public ReadOnly Property WybraneId As Integer
        Get
            Return LWybranyId
        End Get
    End Property
    Public ReadOnly Property WybranaNazwa As String
        Get
            Return LWybranaNazwa
        End Get
    End Property
    Public ReadOnly Property WybranaOpcjaDowolny As Boolean
        Get
            Return LOpcjaDowolny
        End Get
    End Property
    Public ReadOnly Property WybranaOpcjaBrak As Boolean
        Get
            Return LOpcjaBrak
        End Get
    End Property
    ''' <summary>
    ''' Joins the ids of ordinary items with ", ", so ids 3, 7 and 12 give "3, 7, 12". The special
    ''' options are not included, and the result is empty with no items or before Init.
    ''' </summary>
    Public ReadOnly Property WszystkieIdSQLStr As String
        Get
            Dim iLDodane As String = ""
            If LInited Then
                For I = 0 To LPoz.Count - 1
                    iLDodane &= If(iLDodane.Length = 0, "", ", ") & LPoz(I).Id.ToString
                Next
            End If
            Return iLDodane
        End Get
    End Property
    Public ReadOnly Property WszystkieID As Integer()
        Get
            ' ReDim to -1 gives a zero-length array, which is returned as is when there are no
            ' items; the loop then grows it by one element per item.
            ReDim WszystkieID(-1)
            If LInited Then
                For I = 0 To LPoz.Count - 1
                    ReDim Preserve WszystkieID(I)
                    WszystkieID(I) = LPoz(I).Id
                Next
            End If
            Return WszystkieID
        End Get
    End Property
    Public ReadOnly Property WszystkieIdStrToSplit As String
        Get
            Dim iLDodane As String = ""
            Dim I As Integer
            For I = 0 To LPoz.Count - 1
                ' Same ids as WszystkieIdSQLStr but joined with Chr(253), a character
                ' Integer.ToString never produces, so splitting on it recovers the ids.
                iLDodane &= If(iLDodane.Length = 0, "", Chr(253)) & LPoz(I).Id.ToString
            Next
            Return iLDodane
        End Get
    End Property
    Public Property Visible As Boolean
        Get
            Return Llnk.Visible
        End Get
        Set(value As Boolean)
            Llnk.Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Dodaje uruchomienie procedury po kliknięcia opcji.
    ''' </summary>
    ''' <param name="AddressOfProcedure">Wskazuje na procedure, która jest wywoływana: AddressOf nazwa_procedury</param>
    Public Sub DodajUruchomienieProceduryPoZmianieWyboru(AddressOfProcedure As EventHandler)
        ProcToRunAfterClick = AddressOfProcedure
    End Sub
    ''' <summary>
    ''' Dodaje pozycje pobierane na podstawie wyenkapsulowanego zapytania SQL, parametry PoleId i PoleNazwa, to nazwy pól z SQL
    ''' </summary>
    ''' <param name="SqlString">zapytanie SQL zwracające listę id i nazw</param>
    ''' <param name="PoleId">nazwa pola kolumny id</param>
    ''' <param name="PoleNazwa">nazwa pola kolumny nazwa</param>
    ''' <param name="WybierzPozycje">wybiera pozycje id podaną w parametrze, lub MniejszeOd0==brak wyboru</param>
    Public Function Dodaj(SqlConn As SqlClient.SqlConnection, SqlString As String, PoleId As String, PoleNazwa As String, Optional WybierzPozycje As Integer = -2, Optional trans As SqlClient.SqlTransaction = Nothing, Optional PoleSkrotu As String = "") As Boolean
        Dim DT As New DataTable
        Dim ok As Boolean
        ' Returns False without querying before Init; otherwise the rows reach the DataTable
        ' overload only when sql_Select reports success.
        If Not LInited Then
            Return False
        Else
            ok = Wspolne_RALSAZA.sql_Select(SqlConn, True, DT, SqlString, "Błąd odczytu danych z SQL do wypełnienia ComboMenuBox", trans, 1500, Nothing)
            If ok Then
                ok = Dodaj(DT, PoleId, PoleNazwa, WybierzPozycje, PoleSkrotu)
            End If
        End If
        Return ok
    End Function
    ''' <summary>
    ''' Dodaje pozycje pobierane z datarow i przetwarza wyłapuje parametry PoleId i PoleNazwa to nazwy pól
    ''' </summary>
    Public Function Dodaj(DataRows As DataRow(), PoleId As String, PoleNazwa As String, Optional WybierzPozycje As Integer = -2, Optional PoleSkrotu As String = "") As Boolean
        Dim ok As Boolean = True
        Dim DaneDodajListy As New List(Of cMenuItemPoz)
        If Not LInited Then
            Return False
        Else
            Try
                ' All rows are converted before anything is added. A missing column, or a null
                ' that CInt or CStr cannot convert, makes the catch set ok to False and drops the
                ' whole batch.
                For Each row As DataRow In DataRows
                    ' With PoleSkrotu empty, every item gets an empty short name and MenuCheck
                    ' never shortens its text.
                    DaneDodajListy.Add(New cMenuItemPoz(CInt(row(PoleId)), CStr(row(PoleNazwa)), CStr(If(String.IsNullOrEmpty(PoleSkrotu), "", row(PoleSkrotu)))))
                Next
            Catch ex As Exception
                ok = False
            End Try
            If ok Then
                ok = Dodaj(DaneDodajListy, WybierzPozycje)
            End If
            ' Ids 0 and -1 are never added as ordinary items while the matching option exists, so
            ' the list overload finds nothing for them; these checks select the none or any option
            ' instead.
            If ok AndAlso WybierzPozycje = 0 AndAlso LCzyJestOpcjaBrak Then
                WybierzBrak()
            End If
            If ok AndAlso WybierzPozycje = -1 AndAlso LCzyJestOpcjaDowolny Then
                WybierzDowolny()
            End If
        End If
        Return ok
    End Function
    Public Function Dodaj(DT As DataTable, PoleId As String, PoleNazwa As String, Optional WybierzPozycje As Integer = -2, Optional PoleSkrotu As String = "") As Boolean
        ' DataTable.Select with no filter returns all rows.
        Return Dodaj(DT.Select, PoleId, PoleNazwa, WybierzPozycje, PoleSkrotu)
    End Function
    ''' <summary>
    ''' dodaj pozycje bez id z kolejnymi numerami id, jeżeli został zapytany
    ''' </summary>
    Public Function Dodaj(Nazwy As List(Of String), Optional StartoweId As Integer = 1, Optional WybierzPozycje As Integer = -2) As Boolean
        Return Dodaj(Nazwy.ToArray, StartoweId, WybierzPozycje)
    End Function
    ''' <summary>
    ''' dodaje pozycje bez id z kolejnymi numerami id Jeżeli został zapytany
    ''' </summary>
    Public Function Dodaj(Nazwa As String(), Optional StartoweId As Integer = 1, Optional WybierzPozycje As Integer = -2) As Boolean
        Dim DaneDodajListy As New List(Of cMenuItemPoz)
        ' StartoweId below 1 is rejected so that generated ids never hit 0 or -1.
        If Not LInited OrElse StartoweId < 1 Then
            Return False
        Else
            For Each nazwEl In Nazwa
                ' Names A, B and C with StartoweId 5 get ids 5, 6 and 7.
                DaneDodajListy.Add(New cMenuItemPoz(StartoweId, nazwEl))
                StartoweId += 1
            Next
            Return Dodaj(DaneDodajListy, WybierzPozycje)
        End If
    End Function

    Public Function Dodaj(lPozycjeMenu As List(Of cMenuItemPoz), Optional WybierzPozycje As Integer = -2) As Boolean
        Dim ok As Boolean = True
        Dim DodajDoDzis As List(Of ToolStripMenuItem) = New List(Of ToolStripMenuItem)
        Dim nItemPost As SMenuIitem
        ' An entry is skipped when its id is reserved for an existing option, already present, or
        ' at or below the sentinel. A duplicate within the same list is skipped too, because
        ' LDodane is updated inside the loop.
        For Each Pozycja In lPozycjeMenu
            If (Pozycja.Id = 0 AndAlso LCzyJestOpcjaBrak) Or (Pozycja.Id = -1 AndAlso LCzyJestOpcjaDowolny) Then
                Continue For
            End If
            If LDodane.Contains(Pozycja.Id) Then
                Continue For
            End If

            If Pozycja.Id <= -1999999999 Then
                Continue For
            End If
            nItemPost = New SMenuIitem With {.Id = Pozycja.Id, .Nazwa = Pozycja.Nazwa, .Skrot = Pozycja.Skrot, .MnuPoz = New ToolStripMenuItem}
            If LCzcionkaLinku > 0 Then
                nItemPost.MnuPoz.Font = New Font(nItemPost.MnuPoz.Font.Name, LCzcionkaLinku, FontStyle.Regular)
            End If

            ' Name and Text both take the name and Tag takes the id; MnuPoz_Click later reads the
            ' id back from Tag and the selected name from Text.
            nItemPost.MnuPoz.Name = Pozycja.Nazwa
            nItemPost.MnuPoz.Size = New System.Drawing.Size(163, 22)
            nItemPost.MnuPoz.Text = Pozycja.Nazwa
            nItemPost.MnuPoz.Tag = Pozycja.Id
            LDodane.Add(Pozycja.Id)
            LPoz.Add(nItemPost)
            DodajDoDzis.Add(nItemPost.MnuPoz)
        Next
        ' New items go after everything already in the menu, so they follow the special options,
        ' the separator and earlier items.
        LMnu.Items.AddRange(DodajDoDzis.ToArray)
        ' This loop covers every item in LPoz, not only the new ones. Removing before adding keeps
        ' one Click subscription per item, and an earlier item whose id equals WybierzPozycje is
        ' selected as well.
        For Each PozycjaMenu In LPoz
            RemoveHandler PozycjaMenu.MnuPoz.Click, AddressOf MnuPoz_Click
            AddHandler PozycjaMenu.MnuPoz.Click, AddressOf MnuPoz_Click
            ' Selection runs the click handler directly, so the change event and callback fire
            ' just as for a user click.
            If PozycjaMenu.Id = WybierzPozycje Then
                MnuPoz_Click(PozycjaMenu.MnuPoz, Nothing)
            End If
        Next
        Return ok
    End Function
    ''' <summary>
    ''' Adds one item, with an optional icon. Returns False before Init, for an id reserved by an
    ''' existing option, or for an id already present, and True once the item is added.
    ''' </summary>
    Public Function Dodaj(Nazwa As String, IdNazwy As Integer, Optional WybierzNazwe As Boolean = False, Optional IkonaNazwy As Bitmap = Nothing, Optional SkrotNazwy As String = "") As Boolean
        Dim NewMenuItemPoz As New SMenuIitem
        If Not LInited Then
            Return False
        ElseIf (IdNazwy = 0 AndAlso LCzyJestOpcjaBrak) Or (IdNazwy = -1 AndAlso LCzyJestOpcjaDowolny) Then
            Return False
        ElseIf LDodane.Contains(IdNazwy) Then
            Return False
        End If
        NewMenuItemPoz.Id = IdNazwy
        NewMenuItemPoz.Nazwa = Nazwa
        NewMenuItemPoz.Skrot = SkrotNazwy
        NewMenuItemPoz.MnuPoz = New ToolStripMenuItem
        If LCzcionkaLinku > 0 Then
            NewMenuItemPoz.MnuPoz.Font = New Font(NewMenuItemPoz.MnuPoz.Font.Name, LCzcionkaLinku, FontStyle.Regular)
        End If

        NewMenuItemPoz.MnuPoz.Name = Nazwa
        NewMenuItemPoz.MnuPoz.Size = New System.Drawing.Size(163, 22)
        NewMenuItemPoz.MnuPoz.Text = Nazwa
        NewMenuItemPoz.MnuPoz.Tag = IdNazwy
        LDodane.Add(IdNazwy)
        LMnu.Items.AddRange(New ToolStripItem() {NewMenuItemPoz.MnuPoz})
        If IkonaNazwy IsNot Nothing Then
            NewMenuItemPoz.MnuPoz.Image = IkonaNazwy
        End If
        RemoveHandler NewMenuItemPoz.MnuPoz.Click, AddressOf MnuPoz_Click
        AddHandler NewMenuItemPoz.MnuPoz.Click, AddressOf MnuPoz_Click
        LPoz.Add(NewMenuItemPoz)
        If WybierzNazwe Then
            MnuPoz_Click(NewMenuItemPoz.MnuPoz, Nothing)
        End If
        Return True
    End Function
    Public Sub Czysc()
        Try
            ' Layout calls are wrapped so Czysc still completes when LMnu is Nothing before Init;
            ' LPoz is then empty and the loop does nothing.
            LMnu.SuspendLayout()
        Catch ex As Exception
            'nic
        End Try
        For Each Pozycja In LPoz
            Try
                RemoveHandler Pozycja.MnuPoz.Click, AddressOf MnuPoz_Click
                LMnu.Items.Remove(Pozycja.MnuPoz)
                ' Removed items are disposed, and the same ids can be added again because LDodane
                ' is cleared below.
                Pozycja.MnuPoz.Dispose()
            Catch ex As Exception
            End Try
        Next
        Try
            LMnu.ResumeLayout(False)
        Catch ex As Exception
            'nic
        End Try
        LDodane.Clear()
        LPoz.Clear()
        ' After clearing, the selection falls back to the any option, else the none option, else
        ' no selection. The first two fire the change event and callback like a click.
        If LCzyJestOpcjaDowolny Then
            WybierzDowolny()
        ElseIf LCzyJestOpcjaBrak Then
            WybierzBrak()
        Else
            CzyscWybor()
        End If
    End Sub
    ''' <summary>
    ''' czyści wybór bez zmiany wartości id nazwa
    ''' </summary>
    Public Sub CzyscWybor()
        ' Sets the id to -2 and the name to empty and restores the link text from Init. The
        ' WybranaOpcja flags and the check mark in the menu are left as they were, and no event is
        ' raised.
        If Llnk IsNot Nothing Then
            Llnk.Text = LPierwotnyTekstLinka
        End If
        Me.LWybranyId = -2
        Me.LWybranaNazwa = ""
        Me.LCzekaNaWybor = True
    End Sub
    ''' <summary>
    ''' Builds the any item with Tag -1; Init calls it before DodajOpcjaBrak, so this item sits at
    ''' the top.
    ''' </summary>
    Private Sub DodajOpcjaDowolny()
        If LCzyJestOpcjaDowolny Then
            MnuDowolny = New ToolStripMenuItem
            If LCzcionkaLinku > 0 Then
                MnuDowolny.Font = New Font(MnuDowolny.Font.Name, LCzcionkaLinku, FontStyle.Regular)
            End If
            LMnu.Items.AddRange(New ToolStripItem() {MnuDowolny})
            MnuDowolny.Name = "MnuDowolny"
            MnuDowolny.Size = New System.Drawing.Size(163, 22)
            MnuDowolny.Text = LOpcjaDowolnyNazwa
            MnuDowolny.Tag = -1
            RemoveHandler MnuDowolny.Click, AddressOf MnuDowolny_Click
            AddHandler MnuDowolny.Click, AddressOf MnuDowolny_Click
        End If
    End Sub
    ''' <summary>
    ''' Same construction for the none item with Tag 0, placed below the any item.
    ''' </summary>
    Private Sub DodajOpcjaBrak()
        If LCzyJestOpcjaBrak Then
            MnuBrak = New ToolStripMenuItem
            If LCzcionkaLinku > 0 Then
                MnuBrak.Font = New Font(MnuBrak.Font.Name, LCzcionkaLinku, FontStyle.Regular)
            End If
            LMnu.Items.AddRange(New ToolStripItem() {MnuBrak})
            MnuBrak.Name = "MnuBrak"
            MnuBrak.Size = New System.Drawing.Size(163, 22)
            MnuBrak.Text = LOpcjaBrakNazwa
            MnuBrak.Tag = 0
            RemoveHandler MnuBrak.Click, AddressOf MnuBrak_Click
            AddHandler MnuBrak.Click, AddressOf MnuBrak_Click
        End If
    End Sub
    ''' <summary>
    ''' Can be called again: the previous menu is disposed and a fresh one is built, so all items
    ''' must be added again. It always returns True.
    ''' </summary>
    Public Function Init(LinkLabelWinForm As LinkLabel, Optional CzyJestOpcjaDowolny As Boolean = False, Optional NazwaOpcjiDowolny As String = "(dowolny)", Optional CzyJestOpcjaBrak As Boolean = False, Optional NazwaOpcjiBrak As String = "(brak)", Optional CzcionkaLinku As Boolean = False) As Boolean
        Dim zainicjowano As Boolean = True
        If CzcionkaLinku Then
            ' Only the size is taken; each item keeps its own font name, in regular style.
            LCzcionkaLinku = LinkLabelWinForm.Font.Size
        End If
        If LMnu IsNot Nothing Then LMnu.Dispose()
        LMnu = New System.Windows.Forms.ContextMenuStrip
        Llnk = LinkLabelWinForm
        LPierwotnyTekstLinka = Llnk.Text
        Llnk.LinkBehavior = System.Windows.Forms.LinkBehavior.AlwaysUnderline
        Llnk.ActiveLinkColor = System.Drawing.SystemColors.Highlight
        Llnk.AutoSize = True
        Llnk.LinkBehavior = System.Windows.Forms.LinkBehavior.AlwaysUnderline
        Llnk.LinkColor = System.Drawing.SystemColors.WindowText
        Llnk.MinimumSize = New System.Drawing.Size(0, 20)
        LMnu.SuspendLayout()
        LMnu.Items.Clear()
        ' The items of an earlier menu are gone, so their ids may be added again.
        LDodane.Clear()
        LPoz.Clear()
        If CzyJestOpcjaDowolny Then
            LOpcjaDowolnyNazwa = NazwaOpcjiDowolny
            LCzyJestOpcjaDowolny = True
            DodajOpcjaDowolny()
        End If
        If CzyJestOpcjaBrak Then
            LOpcjaBrakNazwa = NazwaOpcjiBrak
            LCzyJestOpcjaBrak = True
            DodajOpcjaBrak()
        End If
        ' The separator is added only when at least one special option exists, so ordinary items
        ' from Dodaj always start below it.
        If CzyJestOpcjaBrak Or CzyJestOpcjaDowolny Then
            ToolStripSeparator1 = New ToolStripSeparator
            LMnu.Items.AddRange(New ToolStripItem() {ToolStripSeparator1})
            ToolStripSeparator1.Name = "ToolStripSeparator1"
            ToolStripSeparator1.Size = New System.Drawing.Size(160, 6)
        End If
        ' Removing before adding keeps a single LinkClicked subscription when Init runs again on
        ' the same link.
        RemoveHandler Llnk.LinkClicked, AddressOf lnk_click
        AddHandler Llnk.LinkClicked, AddressOf lnk_click
        LMnu.Size = New System.Drawing.Size(164, 286)
        LMnu.ResumeLayout(False)
        ' MenuCheck uses Tag to track the checked item, and a fresh menu starts with none.
        LMnu.Tag = Nothing

        Init = zainicjowano
        LInited = zainicjowano
    End Function
    ''' <summary>
    ''' Uruchamia wybór za pomocą zmiany i kliknięcia 
    ''' (chociaż to nie jest poprawna implementacja, ale robi to co trzeba)
    ''' </summary>
    Public Function WybierzDowolny() As Boolean
        Return WybierzOpcjeID(-1)
    End Function
    ''' <summary>
    ''' Uruchamia wybór za pomocą zmiany i kliknięcia 
    ''' (chociaż to nie jest poprawna implementacja, ale robi to co trzeba)
    ''' </summary>
    Public Function WybierzBrak() As Boolean
        Return WybierzOpcjeID(0)
    End Function
    ''' <summary>
    ''' Uruchamia wybór za pomocą zmiany i kliknięcia 
    ''' (chociaż to nie jest poprawna implementacja, ale robi to co trzeba)
    ''' </summary>
    Public Function WybierzOpcjeID(IdNazwy As Integer) As Boolean
        Dim wybrano As Boolean = True
        If LInited Then
            ' -1 and 0 go to the special options only when those exist; otherwise they are looked
            ' up among ordinary items like any other id. Returns True only when something was
            ' selected; an id that is not found leaves the selection unchanged.
            If IdNazwy = -1 AndAlso LCzyJestOpcjaDowolny Then
                MnuDowolny_Click(MnuDowolny, Nothing)
            ElseIf IdNazwy = 0 AndAlso LCzyJestOpcjaBrak Then
                MnuBrak_Click(MnuBrak, Nothing)
            Else
                wybrano = False
                For Each PozycjaMenu In LPoz
                    If PozycjaMenu.Id = IdNazwy Then
                        MnuPoz_Click(PozycjaMenu.MnuPoz, Nothing)
                        wybrano = True
                        Exit For
                    End If
                Next
            End If
        Else
            wybrano = False
        End If
        Return wybrano
    End Function
    ''' <summary>
    ''' Uruchamia wybór za pomocą zmiany i kliknięcia 
    ''' (chociaż to nie jest poprawna implementacja, ale robi to co trzeba)
    ''' </summary>
    Public Function WybierzOpcjeNazwa(Nazwa As String) As Boolean
        Dim wybrano As Boolean = True
        If LInited AndAlso Not String.IsNullOrEmpty(Nazwa) Then
            ' Special options are matched by exact, case-sensitive text and are checked first, so
            ' an item named like an option is never reached. Ordinary items match ignoring case
            ' under the current culture, and the first match wins.
            If Nazwa.Equals(LOpcjaDowolnyNazwa) AndAlso LCzyJestOpcjaDowolny Then
                MnuDowolny_Click(MnuDowolny, Nothing)
            ElseIf Nazwa.Equals(LOpcjaBrakNazwa) AndAlso LCzyJestOpcjaBrak Then
                MnuBrak_Click(MnuBrak, Nothing)
            Else
                wybrano = False
                For Each PozycjaMenu In LPoz
                    If PozycjaMenu.Nazwa.Equals(Nazwa, StringComparison.CurrentCultureIgnoreCase) Then
                        MnuPoz_Click(PozycjaMenu.MnuPoz, Nothing)
                        wybrano = True
                        Exit For
                    End If
                Next
            End If
        Else
            wybrano = False
        End If
        Return wybrano
    End Function

    Public Sub Zakoncz()
        If LInited Then
            ' Cleared before Czysc, so the fallback selection made there raises PoZmianieWyboru
            ' but no longer runs the callback.
            ProcToRunAfterClick = Nothing
            Czysc()
            If LCzyJestOpcjaDowolny Then
                RemoveHandler MnuDowolny.Click, AddressOf MnuDowolny_Click
            End If
            If LCzyJestOpcjaBrak Then
                RemoveHandler MnuBrak.Click, AddressOf MnuBrak_Click
            End If
            RemoveHandler Llnk.LinkClicked, AddressOf lnk_click
            ' The menu and link are kept, and Init must run again before the control is used.
            LInited = False
        End If
    End Sub


    Private Sub lnk_click(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Dim LbLnk As LinkLabel = sender
        ' Opens the menu with its top-left corner at the link's bottom-left.
        LMnu.Show(LbLnk, 0, LbLnk.Height)
    End Sub

    Private Sub MenuCheck(MenuPoz As ToolStripMenuItem, text As String)
        Try
            If MenuPoz IsNot Nothing Then
                Dim ownerMenu As ContextMenuStrip = MenuPoz.Owner
                Dim maxW As Integer
                ' Tag holds the last checked item, so only one item shows a check at a time.
                If ownerMenu.Tag IsNot Nothing Then
                    CType(ownerMenu.Tag, ToolStripMenuItem).Checked = False
                End If
                MenuPoz.Checked = True
                ownerMenu.Tag = MenuPoz
                Dim nText As String = If(text Is Nothing OrElse String.IsNullOrEmpty(text), MenuPoz.Text, text)
                ' Sets the width limit for the text: the link's own MaximumSize width when set,
                ' else the space from the link to the parent's right edge less 20 (never below the
                ' current width), or 999999 without a parent.
                Dim maxS As Drawing.Size = Llnk.MaximumSize
                If Llnk.MaximumSize.Width > 0 Then
                    maxW = maxS.Width
                Else
                    maxW = If(Llnk.Parent IsNot Nothing, Llnk.Parent.Width - Llnk.Location.X - 20, 999999)
                    If maxW < Llnk.Size.Width Then
                        maxW = Llnk.Size.Width
                    End If
                End If
                ' MaximumSize is cleared so AutoSize measures the full text, then restored. With a
                ' parent 300 wide and the link at X 100, the limit is 180; if the full name makes
                ' the link 220 wide, the short name is shown when the item has one.
                Llnk.MaximumSize = New System.Drawing.Size(0, 0)
                Llnk.Text = nText & " ▼"
                If Llnk.Width > maxW Then
                    Dim iMenuPozId As Integer = DirectCast(MenuPoz.Tag, Integer)
                    For Each itm In LPoz
                        If itm.Id = iMenuPozId AndAlso Not String.IsNullOrEmpty(itm.Skrot) Then
                            ' LPoz holds no entry for the special options, so they always keep
                            ' their full text.
                            nText = itm.Skrot
                        End If
                    Next
                End If
                Llnk.Text = nText & " ▼"
                Llnk.MaximumSize = maxS
            End If
            ' Any exception, including one from an event handler or the callback, is swallowed; if
            ' it happens before this line, LCzekaNaWybor stays True.
            LCzekaNaWybor = False
            ' Subscribers run before the callback and already see the new WybraneId and
            ' WybranaNazwa stored by the click handler.
            RaiseEvent PoZmianieWyboru()
            If ProcToRunAfterClick IsNot Nothing Then
                ProcToRunAfterClick.Invoke(Me, Nothing)
            End If
        Catch ex As Exception
            'nic
        End Try
    End Sub
    ''' <summary>
    ''' Like the other two handlers, this stores the selection before MenuCheck, so everything
    ''' MenuCheck triggers reads current values.
    ''' </summary>
    Private Sub MnuDowolny_Click(sender As Object, e As EventArgs)
        Me.LWybranyId = -1
        Me.LWybranaNazwa = LOpcjaDowolnyNazwa
        Me.LOpcjaDowolny = True
        Me.LOpcjaBrak = False
        MenuCheck(MnuDowolny, Nothing)
    End Sub
    Private Sub MnuBrak_Click(sender As Object, e As EventArgs)
        Me.LWybranyId = 0
        Me.LWybranaNazwa = LOpcjaBrakNazwa
        Me.LOpcjaBrak = True
        Me.LOpcjaDowolny = False
        MenuCheck(MnuBrak, Nothing)
    End Sub
    ''' <summary>
    ''' Serves both real clicks and direct calls with e set to Nothing, since only sender is used.
    ''' </summary>
    Private Sub MnuPoz_Click(sender As Object, e As EventArgs)
        Dim MenuPoz As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Me.LOpcjaDowolny = False
        Me.LOpcjaBrak = False
        Dim iNumer As Integer = DirectCast(MenuPoz.Tag, Integer)
        Me.LWybranyId = iNumer
        Me.LWybranaNazwa = MenuPoz.Text
        MenuCheck(CType(sender, ToolStripMenuItem), Nothing)
    End Sub
End Class
