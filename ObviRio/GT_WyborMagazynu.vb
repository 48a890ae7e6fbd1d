''' <summary>
''' Turns a LinkLabel into a drop-down picker of active warehouses read from dbo.sl_Magazyn. Init
''' loads the rows into LDTMagazyn and builds one context-menu item per row, optionally preceded by
''' a "(dowolny)" item and a separator. It then wires the link click to show the menu and selects a
''' starting entry. Every selection, whether made by a click, by Init or by WybierzMagazyn, first
''' sets the MagazynId/Nazwa/Dowolny/Glowny fields and then goes through MenuCheck. MenuCheck moves
''' the check mark, rewrites the link text, raises PoZmianieMagazynu and calls the registered
''' delegate. WybierzMagazyn works only after Init has filled the table and menu, and Zakoncz undoes
''' Init's wiring.
''' </summary>
Public Class GT_WyborMagazynu
    ''' <summary>
    ''' Rebuilt by each Init; its Tag holds the currently checked item so MenuCheck can uncheck it
    ''' on the next selection.
    ''' </summary>
    Private LMnu As ContextMenuStrip = Nothing
    Private Llnk As LinkLabel = Nothing

    ''' <summary>
    ''' -1 is both the value before any selection and the value meaning "(dowolny)", as set by
    ''' MnuDowolny_Click.
    ''' </summary>
    Private LMagazynId As Integer = -1
    Private LMagazynNazwa As String = ""
    Private LMagazynDowolny As Boolean = False
    Private LMagazynGlowny As Boolean = False

    Private LInited As Boolean = False
    ''' <summary>
    ''' Link text captured in Init and written back by Zakoncz.
    ''' </summary>
    Private LPierwotnyTekstLinka As String = ""
    Private MnuDowolny As ToolStripMenuItem = Nothing
    ''' <summary>
    ''' Parallel to the rows of LDTMagazyn: item j is built from row j and carries j in its Tag.
    ''' </summary>
    Private MnuMag(-1) As ToolStripMenuItem
    Private ToolStripSeparator1 As ToolStripSeparator = Nothing
    ''' <summary>
    ''' Holds a single delegate, so each registration replaces the previous one rather than adding
    ''' to it.
    ''' </summary>
    Private ProcToRunAfterClick As EventHandler = Nothing

    ''' <summary>
    ''' Columns come from the query in Init; mag_Nazwa there is the combined "symbol - name" text.
    ''' </summary>
    private LDTMagazyn As New DataTable
    ''' <summary>
    ''' Lets Zakoncz detach the "(dowolny)" handler only when that item was actually built.
    ''' </summary>
    Private LCzyJestOpcjaDowolny As Boolean = False

    Public ReadOnly Property MagazynId() As Integer
        Get
            MagazynId = LMagazynId
        End Get
    End Property

    Public ReadOnly Property Zainicjowany() As Boolean
        Get
            Zainicjowany = LInited
        End Get
    End Property

    ''' <summary>
    ''' Forwards to the link label, which is assigned only inside a successful Init, so reading or
    ''' setting it earlier fails on Nothing.
    ''' </summary>
    Public Property Visible() As Boolean
        Get
            Visible = Llnk.Visible
        End Get
        Set(ByVal value As Boolean)
            Llnk.Visible = value
        End Set
    End Property

    Public ReadOnly Property MagazynNazwa() As String
        Get
            MagazynNazwa = LMagazynNazwa
        End Get
    End Property
    Public ReadOnly Property MagazynDowolny() As Boolean
        Get
            MagazynDowolny = LMagazynDowolny
        End Get
    End Property
    Public ReadOnly Property MagazynGlowny() As Boolean
        Get
            MagazynGlowny = LMagazynGlowny
        End Get
    End Property

    ''' <summary>
    ''' Raised by MenuCheck after the selection fields and link text are updated, before the
    ''' registered delegate runs.
    ''' </summary>
    Public Event PoZmianieMagazynu()
    ''' <summary>
    ''' Both registration methods write the same field, so the last call of either one wins.
    ''' </summary>
    Public Sub DodajUruchomienieProceduryPoZmianieRachunku(ByVal AddressOfProcedure As EventHandler)
        ProcToRunAfterClick = AddressOfProcedure
    End Sub
    Public Sub DodajUruchomienieProceduryPoZmianieMagazynu(ByVal AddressOfProcedure As EventHandler)
        ProcToRunAfterClick = AddressOfProcedure
    End Sub

    ''' <summary>
    ''' Returns False when the query reports failure or a positive start id matches no row; in the
    ''' latter case nothing is selected. Throws when there are no warehouses or when a negative
    ''' start is requested without the "(dowolny)" option.
    ''' </summary>
    Public Function Init(ByVal LinkLabelWinForm As LinkLabel, ByVal GTSqlConnection As SqlClient.SqlConnection, ByVal MagazynWybranyStartowy As Integer, ByVal CzyJestOpcjaDowolny As Boolean) As Boolean
        ' MagazynWybranyStartowy: 
        ' - wartość 0 => zaznaczy magazyn główny ; 
        ' - wartość mniejsza od 0 => zaznaczy (dowolny)
        ' - wartość >0 => zaznaczy magazyn o danym ID

        Init = True

        ' Checked before querying because a negative start selects the "(dowolny)" item, which is
        ' only built when the option is on.
        If MagazynWybranyStartowy < 0 AndAlso Not CzyJestOpcjaDowolny Then
            Throw New Exception("Wybrano magazyn dowolny jako startowy, a wyłączona opcja magazynu dowolnego.")
        End If

        Dim vRow As DataRow

        ' When sql_Select reports failure, the link and menu are left untouched and Init returns
        ' False.
        If sql_Select(GTSqlConnection, True, LDTMagazyn, "Select mag_Id, mag_symbol, mag_symbol +' - '+mag_Nazwa as mag_Nazwa, mag_Opis, mag_Glowny FROM dbo.sl_Magazyn WHERE mag_Status=1 ORDER BY mag_Symbol", "Błąd odczytu listy magazynów", Nothing, 1500, Nothing) Then

            If LDTMagazyn.Rows.Count = 0 Then
                Throw New Exception("Brak magazynów w Subiekcie GT")
            End If

            ' A repeated Init disposes the previous menu before building a new one.
            If LMnu IsNot Nothing Then
                LMnu.Dispose()
            End If
            LMnu = New ContextMenuStrip
            Llnk = LinkLabelWinForm
            LPierwotnyTekstLinka = Llnk.Text
            Llnk.LinkBehavior = LinkBehavior.AlwaysUnderline
            Llnk.ActiveLinkColor = SystemColors.Highlight
            Llnk.AutoSize = True
            Llnk.LinkBehavior = LinkBehavior.AlwaysUnderline
            Llnk.LinkColor = SystemColors.WindowText
            Llnk.MinimumSize = New System.Drawing.Size(0, 20)


            ' Layout is suspended while items are added and resumed after the loop.
            LMnu.SuspendLayout()
            LMnu.Items.Clear()
            If CzyJestOpcjaDowolny Then
                MnuDowolny = New ToolStripMenuItem
                ToolStripSeparator1 = New ToolStripSeparator
                LMnu.Items.AddRange(New ToolStripItem() {MnuDowolny, ToolStripSeparator1})
                ' MnuDowolny
                MnuDowolny.Name = "MnuDowolny"
                MnuDowolny.Size = New Size(163, 22)
                MnuDowolny.Text = "(dowolny)"
                ' ToolStripSeparator1
                ToolStripSeparator1.Name = "ToolStripSeparator1"
                ToolStripSeparator1.Size = New Size(160, 6)
                LCzyJestOpcjaDowolny = True
                ' Removing before adding keeps at most one subscription of this handler on the
                ' item.
                RemoveHandler MnuDowolny.Click, AddressOf MnuDowolny_Click
                AddHandler MnuDowolny.Click, AddressOf MnuDowolny_Click
            End If
            ' Index of the item to select at start; stays -1 while no row matches.
            Dim r As Integer = -1
            For j As Integer = 0 To LDTMagazyn.Rows.Count - 1
                vRow = LDTMagazyn.Rows(j)
                ' Growing the array one slot per row keeps MnuMag(j) aligned with row j, and the
                ' Tag of j lets MnuMag_Click find that row.
                Array.Resize(MnuMag, j + 1)
                MnuMag(j) = New ToolStripMenuItem
                LMnu.Items.AddRange(New ToolStripItem() {MnuMag(j)})
                MnuMag(j).Name = vRow("mag_symbol")
                MnuMag(j).Size = New Size(163, 22)
                MnuMag(j).Text = vRow("mag_nazwa")
                MnuMag(j).Tag = j

                RemoveHandler MnuMag(j).Click, AddressOf MnuMag_Click
                AddHandler MnuMag(j).Click, AddressOf MnuMag_Click

                ' Later matches overwrite earlier ones, so the last matching row wins. For
                ' example, with start 5 and rows holding ids 3, 5 and 8, r ends as 1.
                If MagazynWybranyStartowy = 0 AndAlso vRow("mag_Glowny") Then
                    ' Wartość 0 => zaznaczy magazyn główny (i tu go wyszukuję)
                    r = j
                End If
                If MagazynWybranyStartowy > 0 AndAlso vRow("mag_Id") = MagazynWybranyStartowy Then
                    r = j
                End If
            Next


            RemoveHandler Llnk.LinkClicked, AddressOf lnk_click
            AddHandler Llnk.LinkClicked, AddressOf lnk_click

            LMnu.Size = New Size(164, 286)
            LMnu.ResumeLayout(False)
            ' Cleared so that the first MenuCheck has no previous item to uncheck.
            LMnu.Tag = Nothing

            ' Wartość 0 => zaznaczy magazyn główny (ale to powyżej mamy zrobione, tu kontynuacja)
            If MagazynWybranyStartowy < 0 Then
                MnuDowolny_Click(MnuDowolny, Nothing)
            Else
                ' With no match, start 0 falls back to the first row in mag_Symbol order, while a
                ' positive id returns False and selects nothing.
                If r < 0 Then
                    If MagazynWybranyStartowy = 0 Then
                        r = 0
                    Else
                        Init = False
                    End If
                End If

                If r > -1 Then
                    MnuMag_Click(MnuMag(r), Nothing)
                End If
            End If
        Else
            Init = False
        End If

        ' Zakoncz acts only when this flag is True.
        LInited = Init

    End Function

    ''' <summary>
    ''' Applies the same selection rules as the end of Init, but to the table and menu Init already
    ''' built.
    ''' </summary>
    Public Function WybierzMagazyn(ByVal MagId As Integer) As Boolean
        ' Rozbicie linii powyżej, aby funkcję wykorzystać nie tylko dla startu programu ale też w jakimś przycisku, klawiszu, itp.
        ' do wyboru magazynu, np. ostatnio wybranego przed wyjściem z programu
        WybierzMagazyn = True
        Dim r As Integer = -1
        For j As Integer = 0 To LDTMagazyn.Rows.Count - 1
            Dim vRow As DataRow = LDTMagazyn.Rows(j)

            If MagId = 0 AndAlso vRow("mag_Glowny") Then
                ' Wartość 0 => zaznaczy magazyn główny (i tu go wyszukuję)
                r = j
            End If
            If MagId > 0 AndAlso vRow("mag_Id") = MagId Then
                r = j
            End If
        Next

        ' Wartość 0 => zaznaczy magazyn główny (ale to powyżej mamy zrobione, tu kontynuacja)
        If MagId < 0 Then
            MnuDowolny_Click(MnuDowolny, Nothing)
        Else
            If r < 0 Then
                If MagId = 0 Then
                    r = 0
                Else
                    WybierzMagazyn = False
                End If
            End If

            If r > -1 Then
                MnuMag_Click(MnuMag(r), Nothing)
            End If
        End If

    End Function


    ''' <summary>
    ''' Puts back the original link text, detaches every handler Init attached and disposes the
    ''' menu.
    ''' </summary>
    Public Sub Zakoncz()
        If LInited Then
            Llnk.Text = LPierwotnyTekstLinka
            For Each mmm As ToolStripMenuItem In MnuMag
                RemoveHandler mmm.Click, AddressOf MnuMag_Click
            Next
            If LCzyJestOpcjaDowolny Then
                RemoveHandler MnuDowolny.Click, AddressOf MnuDowolny_Click
            End If
            RemoveHandler Llnk.LinkClicked, AddressOf lnk_click
            LMnu.Dispose()
        End If
    End Sub

    Private Sub lnk_click(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Dim b As LinkLabel = sender
        ' Opens the menu just below the link, aligned to its left edge.
        LMnu.Show(b, 0, b.Height)
    End Sub


    ''' <summary>
    ''' Shared final step of every selection: it keeps exactly one item checked by using the owning
    ''' menu's Tag as the previous selection.
    ''' </summary>
    Private Sub MenuCheck(ByVal MenuPoz As ToolStripMenuItem, ByVal text As String)
        ' Any exception in here, including ones thrown by PoZmianieMagazynu subscribers or the
        ' registered delegate, is swallowed, so callers never see it.
        Try
            If MenuPoz Is Nothing Then
            Else
                Dim cms As ContextMenuStrip = MenuPoz.Owner
                If Not cms.Tag Is Nothing Then
                    DirectCast(cms.Tag, ToolStripMenuItem).Checked = False
                End If
                MenuPoz.Checked = True
                cms.Tag = MenuPoz
                ' Both callers pass Nothing, so the link shows the item's own text followed by "
                ' ▼".
                If Not (text Is Nothing) AndAlso Not String.IsNullOrEmpty(text) Then
                    Llnk.Text = text & " ▼"
                Else
                    Llnk.Text = MenuPoz.Text & " ▼"
                End If
                RaiseEvent PoZmianieMagazynu()

                If Not ProcToRunAfterClick Is Nothing Then
                    ProcToRunAfterClick(Me, Nothing)
                End If
            End If
        Catch ex As Exception
            ' brak
            ' dlatego bo dupi przy zamykaniu
        End Try
    End Sub

    Private Sub MnuDowolny_Click(sender As Object, e As EventArgs)
        ' -1 matches the negative-start convention used by Init and WybierzMagazyn.
        LMagazynId = -1
        LMagazynNazwa = "(dowolny)"
        LMagazynDowolny = True
        ' Cleared before MenuCheck, so handlers run from it read the new MagazynGlowny.
        LMagazynGlowny = False
        MenuCheck(MnuDowolny, Nothing)
    End Sub

    Private Sub MnuMag_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim mi As ToolStripMenuItem = sender
        LMagazynDowolny = False
        ' The Tag set in Init is the row index. The fields are filled from that row before
        ' MenuCheck, so subscribers read the new values.
        Dim x As Integer = DirectCast(mi.Tag, Integer)
        LMagazynId = LDTMagazyn.Rows(x)("mag_id")
        LMagazynGlowny = LDTMagazyn.Rows(x)("mag_Glowny")
        LMagazynNazwa = LDTMagazyn.Rows(x)("mag_Nazwa")

        MenuCheck(sender, Nothing)
    End Sub

End Class
