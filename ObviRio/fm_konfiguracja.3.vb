' Builds a context menu from the shared TagLista and inserts the chosen tag name into the TextBox
' that opened the menu. It also checks the confirmation addresses of mail accounts before settings
' are accepted. LoadTagMnu stores each item's position in TagLista in its Tag. MnuPoz_Click reads
' that position back, so TagLista must keep its order between loading the menu and a click.
Partial Public Class fm_konfiguracja
    Inherits System.Windows.Forms.Form

    Friend Shared Function NewTag(Nazwa As String, Opis As String) As STag
        Return New STag With {
            .Nazwa = Nazwa,
            .Opis = Opis
        }
    End Function
    Friend Shared Sub LoadTagMnu(ByRef MenuDoTag As ContextMenuStrip, ByRef ListaMenuTagPozycja As List(Of ToolStripMenuItem))
        ' Running index into TagLista, saved in each item's Tag so the click handler can find the
        ' entry again.
        Dim wsp As Integer = 0
        ' Both collections are emptied first, so reloading the menu rebuilds it rather than adding
        ' duplicate items.
        MenuDoTag.Items.Clear()
        ListaMenuTagPozycja.Clear()
        For Each ItemTag As STag In TagLista
            Dim mnu_pozycja As New ToolStripMenuItem With {
                .Name = ItemTag.Nazwa,
                .Size = New Size(163, 22),
                .Text = ItemTag.Nazwa & " - " & ItemTag.Opis,
                .Tag = wsp
            }
            MenuDoTag.Items.AddRange(New ToolStripItem() {mnu_pozycja})
            Call ListaMenuTagPozycja.Add(mnu_pozycja)
            RemoveHandler mnu_pozycja.Click, AddressOf MnuPoz_Click
            AddHandler mnu_pozycja.Click, AddressOf MnuPoz_Click
            wsp += 1
        Next
    End Sub

    Friend Shared Sub MnuPoz_Click(sender As Object, e As EventArgs)
        Dim mnu_Item As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim MnuTag As ContextMenuStrip = CType(mnu_Item.GetCurrentParent(), ContextMenuStrip)

        ' Only a TextBox source gets text, and any other control leaves the click with no effect.
        If TypeOf MnuTag.SourceControl Is TextBox Then
            Dim Txt_Obj As TextBox = CType(MnuTag.SourceControl, TextBox)
            Dim LastPosition As Integer = Txt_Obj.SelectionStart
            ' Paste replaces the current selection with the tag name. For example, with
            ' SelectionStart at 5 the caret goes back to 5, just before the inserted tag.
            Txt_Obj.Paste(fm_konfiguracja.TagLista.Item(CInt(mnu_Item.Tag)).Nazwa)
            Txt_Obj.SelectionStart = LastPosition
        End If
    End Sub

    ''' <summary>
    ''' Returns False only when the box is checked and the query finds rows, that is, accounts of
    ''' this Rodzaj or the DefEmail account whose konf_str5 is blank. A failed query or no rows
    ''' returns True.
    ''' </summary>
    Private Function SprawdzAdresDoPotwierdzen(ch_Obj As CheckBox, tab As TabPage, DefEmail As Integer, Rodzaj As Integer) As Boolean
        Dim Status As Boolean = True

        If ch_Obj.Checked Then
            Dim adres As String = ""
            Dim sql2 As String = "SELECT konf_str1 FROM dbo.ralsaza_konfiguracja WHERE konf_prgId=" & CByte(42).ToString() & " AND konf_int1=1974 AND konf_konfId>99 AND konf_konfId IN ("
            sql2 &= "SELECT htm_KontoId FROM dbo.ralsaza_EmailHTMLNal WHERE htm_TypW=" & Rodzaj.ToString & " UNION SELECT " & DefEmail.ToString & " as htm_KontoId) AND LEN(LTRIM(RTRIM(konf_str5)))=0"
            Dim dt As New DataTable
            If Wspolne_RALSAZA.sql_Select(Form1.Myconn.SqlConn, True, dt, sql2, "Błąd sprawdzania wypełnienia adresu do potwierdzeń", Nothing, 1500, Nothing) Then
                If dt.Rows.Count > 0 Then
                    Dim Konto As DataRow
                    For Each Konto In dt.Rows
                        ' Joins every listed konf_str1 value, each followed by a line break, for
                        ' the tooltip text.
                        adres += Konto("konf_str1") & Wspolne_RALSAZA.NewLine(1)
                    Next
                    tbc.SelectTab(tab)
                    Call Wspolne_RALSAZA.TipShowUni(ch_Obj, ToolTip1, "Brak adresu do potwierdzeń dla kont:" & Wspolne_RALSAZA.NewLine(1) & adres, True, CDec(1.5))
                    Status = False
                End If
            End If
        End If
        Return Status
    End Function

End Class
