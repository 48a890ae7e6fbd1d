' Renders a set of receivable document rows as an HTML fragment, creates contractor e-mail custom
' fields and saves their IDs in configuration, reads start dates from configuration, and guards
' two send buttons. NalTabela walks the rows once, filling running sums and two row buffers, then
' assembles headed tables in Polish, English or German. ZalozPolaWlasne saves to konfFS first and
' then to konfNal, whose fallback reuses the ID already saved in konfFS, and it finishes by
' setting and saving konf.VBool3. The four date readers share one pattern: parse a stored string,
' or fall back to 1 January 1980. Both button handlers run the same checks and end in a log
' refresh.
Imports Microsoft.Win32
Imports ObviRio.Wspolne_RALSAZA

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns "" when DTPoz is empty. With PodzieloneNaleznosci False, all rows go into one table
    ''' under a grand total. With it True, rows with DniSp &gt; 0 get their own table and subtotal,
    ''' and the second table holds only the remaining rows. Each row must supply WartB, Dokum,
    ''' KSeF_Nr, waluta, DniSp, PozostaloPLN, Data and Termin.
    ''' </summary>
    Private Function NalTabela(ByVal DTPoz() As DataRow, ByVal Jezyk As IdTabelkiJezyk, ByVal PodzieloneNaleznosci As Boolean) As String
        NalTabela = ""
        Dim Waluta1 As String = ""
        Dim Separacja As String
        Dim Wartosc As Decimal
        ' Becomes True as soon as a row's currency differs from the first row's currency. The
        ' comparison is binary, so it is case-sensitive. Once set, Sum1 and Sum2 stop
        ' accumulating.
        Dim MAWaluty As Boolean = False
        ' Sum and SumPop total PozostaloPLN for rows that are not overdue and overdue. Sum1 and
        ' Sum2 total WartB in the document currency for the same two groups. Only one pair is used
        ' once the loop ends.
        Dim Sum As Decimal
        Sum = 0
        Dim SumPop As Decimal
        SumPop = 0
        Dim Sum2 As Decimal
        Sum2 = 0
        Dim Sum1 As Decimal
        Sum1 = 0
        Dim TabelaNieprzeterminowane As String
        TabelaNieprzeterminowane = ""
        Dim TabelaPrzeterminowane As String
        TabelaPrzeterminowane = ""
        ' LPozycji counts rows written to the overdue buffer and LWszystkich counts rows in the
        ' second buffer. These counts decide which sections are emitted.
        Dim LPozycji As Decimal = 0
        Dim LWszystkich As Decimal = 0
        Dim LiczbaDniPoTerminie As Integer
        Dim DataPlatnosciDokumentu As Date

        For Each Dok In DTPoz
            Wartosc = CDec(Dok.Item("WartB"))
            ' The document number, followed by the KSeF number on an indented second line when
            ' that number is present and non-empty.
            Separacja = If(IsDBNull(Dok.Item("Dokum")), "", Dok.Item("Dokum").ToString) & If(IsDBNull(Dok.Item("KSeF_Nr")) OrElse String.IsNullOrEmpty(Dok.Item("KSeF_Nr").ToString), "", "<br>&nbsp;&nbsp;" & Dok.Item("KSeF_Nr").ToString)
            ' The row that first shows a second currency has already entered this block, so its
            ' value is still added. This does not matter, because the WartB sums are discarded
            ' once currencies are mixed.
            If Not MAWaluty Then
                If String.IsNullOrEmpty(Waluta1) Then
                    Waluta1 = Dok.Item("waluta").ToString
                Else
                    If StrComp(Dok.Item("waluta").ToString, Waluta1, CompareMethod.Binary) <> 0 Then MAWaluty = True
                End If
                ' A null DniSp counts as not overdue. The same test is repeated below, so each row
                ' lands in the same group for the sums and for the tables.
                If IsDBNull(Dok.Item("DniSp")) OrElse Dok.Item("DniSp") <= 0 Then
                    Sum1 += Wartosc
                Else
                    Sum2 += Wartosc
                End If
            End If
            ' The PLN sums are gathered for every row, whatever its currency, so a comparable
            ' total exists if the currencies turn out to be mixed.
            If IsDBNull(Dok.Item("DniSp")) OrElse Dok.Item("DniSp") <= 0 Then
                Sum += Dok.Item("PozostaloPLN")
            Else
                SumPop += Dok.Item("PozostaloPLN")
            End If
            If Not IsDBNull(Dok.Item("DniSp")) AndAlso Dok.Item("DniSp") > 0 Then
                Wartosc = CDec(Dok.Item("WartB"))
                ' Overdue rows show DniSp exactly as stored, in red. This buffer is only emitted
                ' when PodzieloneNaleznosci is True.
                TabelaPrzeterminowane = TabelaPrzeterminowane & "<TR><TD width=""42%"" align=Left><FONT size=2 face=Tahoma>" & Separacja &
                        "</FONT></TD><TD width=""12%"" align=Center><FONT size=2 face=Tahoma>" & dt2str(Dok.Item("Data"), Daty2StrEnum.Dt2StrPolska) &
                        "</FONT></TD><TD width=""11%"" align=Center><FONT size=2 face=Tahoma>" & dt2str(Dok.Item("Termin"), Daty2StrEnum.Dt2StrPolska) &
                        "</FONT></TD><TD width=""20%"" align=Right><FONT size=2 face=Tahoma>" & Wartosc.ToString("### ### ### ##0.00") & "&nbsp;" & Dok.Item("waluta").ToString &
                        "</FONT></TD><TD width=""15%"" align=Right><FONT size=3 face=Tahoma color=red>" & Dok.Item("DniSp").ToString & "</FONT></TD></TR>" & NewLine(1)
                LPozycji += 1
            End If
            ' When the list is split, only rows that are not overdue go here; otherwise every row
            ' does, so an unsplit list shows overdue rows in this one table.
            If Not PodzieloneNaleznosci OrElse (PodzieloneNaleznosci And (IsDBNull(Dok.Item("DniSp")) OrElse Dok.Item("DniSp") <= 0)) Then
                Wartosc = CDec(Dok.Item("WartB"))
                DataPlatnosciDokumentu = Dok.Item("Termin")
                ' Days from today's midnight to the due date. For example, a Termin five days
                ' ahead gives 5, today gives 0, and two days ago gives -2.
                LiczbaDniPoTerminie = DataPlatnosciDokumentu.Subtract(New Date(Now.Year, Now.Month, Now.Day)).Days
                ' A negative day count turns red only in the unsplit list. In the split list,
                ' overdue rows never reach this table.
                TabelaNieprzeterminowane = TabelaNieprzeterminowane & "<TR><TD width=""42%"" align=Left><FONT size=2 face=Tahoma>" & Separacja &
                        "</FONT></TD><TD width=""12%"" align=Center><FONT size=2 face=Tahoma>" & dt2str(Dok.Item("Data"), Daty2StrEnum.Dt2StrPolska) &
                        "</FONT></TD><TD width=""11%"" align=Center><FONT size=2 face=Tahoma>" & dt2str(Dok.Item("Termin"), Daty2StrEnum.Dt2StrPolska) &
                        "</FONT></TD><TD width=""20%"" align=Right><FONT size=2 face=Tahoma>" & Wartosc.ToString("### ### ### ##0.00") & "&nbsp;" & Dok.Item("waluta").ToString &
                        "</FONT></TD><TD width=""15%"" align=Right><FONT " &
                        If(LiczbaDniPoTerminie >= 0 Or PodzieloneNaleznosci, "size=2 face=Tahoma", "size=3 face=Tahoma color=red") &
                        ">" & LiczbaDniPoTerminie.ToString & "</FONT></TD></TR>" & NewLine(1)
                LWszystkich += 1
            End If
        Next
        ' With mixed currencies the totals fall back to the PLN remaining amounts, labelled PLN.
        ' Otherwise they are replaced by the WartB sums in the shared currency. Example: EUR rows
        ' of 100 (DniSp 5) and 50 (DniSp null) give SumPop 100, Sum 50 and a grand total of 150.00
        ' EUR.
        If MAWaluty Then
            Waluta1 = "PLN"
        Else
            SumPop = Sum2
            Sum = Sum1
        End If
        ' This check runs after the loop, so an empty array still returns the initial "".
        If DTPoz.Length <= 0 Then Exit Function
        ' The grand total appears in the unsplit list, or in a split list that has both overdue
        ' and current rows. A split list with only one group shows just that group's subtotal.
        If Not PodzieloneNaleznosci OrElse (PodzieloneNaleznosci AndAlso LPozycji > 0 AndAlso LWszystkich > 0) Then
            Select Case Jezyk
                Case IdTabelkiJezyk.Polski
                    NalTabela = "<DIV><STRONG><FONT size=4 face=Tahoma>Razem do zapłaty&nbsp;suma: " & (SumPop + Sum).ToString("### ### ### ##0.00") & "&nbsp;" & Waluta1 & "</FONT></STRONG></DIV>" & NewLine(1)
                Case IdTabelkiJezyk.Angielski
                    NalTabela = "<DIV><STRONG><FONT size=4 face=Tahoma>Total to pay&nbsp;sum: " & (SumPop + Sum).ToString("### ### ### ##0.00") & "&nbsp;" & Waluta1 & "</FONT></STRONG></DIV>" & NewLine(1)
                Case IdTabelkiJezyk.Niemiecki
                    NalTabela = "<DIV><STRONG><FONT size=4 face=Tahoma>Insgesamt zu bezahlen&nbsp;Summe: " & (SumPop + Sum).ToString("### ### ### ##0.00") & "&nbsp;" & Waluta1 & "</FONT></STRONG></DIV>" & NewLine(1)
            End Select
        End If
        ' This separator follows the total block even when the grand total was skipped.
        NalTabela &= "<DIV><HR style=""text-align:left;margin-left:0;height:1px; width: 850px; color: blue; background-color: blue""></DIV><BR>" & NewLine(1)
        ' The overdue section, with its subtotal from SumPop, header row and buffered rows,
        ' appears only in split mode when at least one row was overdue.
        If PodzieloneNaleznosci AndAlso LPozycji > 0 Then
            Select Case Jezyk
                Case IdTabelkiJezyk.Polski
                    NalTabela &= "<DIV><STRONG><FONT size=4 face=Tahoma>Dokumenty przeterminowane&nbsp;suma: " & SumPop.ToString("### ### ### ##0.00") & "&nbsp;" & Waluta1 & "</FONT></STRONG></DIV><BR>" & NewLine(1)
                Case IdTabelkiJezyk.Angielski
                    NalTabela &= "<DIV><STRONG><FONT size=4 face=Tahoma>Overdue documents&nbsp;sum: " & SumPop.ToString("### ### ### ##0.00") & "&nbsp;" & Waluta1 & "</FONT></STRONG></DIV><BR>" & NewLine(1)
                Case IdTabelkiJezyk.Niemiecki
                    NalTabela &= "<DIV><STRONG><FONT size=4 face=Tahoma>Überfällige Dokumente&nbsp;Summe: " & SumPop.ToString("### ### ### ##0.00") & "&nbsp;" & Waluta1 & "</FONT></STRONG></DIV><BR>" & NewLine(1)
            End Select
            NalTabela &= "<DIV><TABLE id=HTMLTable1 cellSpacing=1 cols=5 cellPadding=1 width=""850"" border=0><TBODY>" & NewLine(1)
            Select Case Jezyk
                Case IdTabelkiJezyk.Polski
                    NalTabela &= "<TR><TD width=""42%"" align=left><FONT size=2 face=Tahoma><B>Numer Dokumentu</B></FONT></TD><TD width=""12%"" align=center><FONT size=2 face=Tahoma><B>Data wystawienia</B></FONT></TD>" &
                                 "<TD width=""11%"" align=center><FONT size=2 face=Tahoma><B>Termin płatności</B></FONT></TD><TD width=""20%"" align=right><FONT size=2 face=Tahoma><B>Wartość brutto</B></FONT></TD>" &
                                 "<TD width=""15%"" align=right><FONT size=2 face=Tahoma><B>Dni po terminie</B></FONT></TD></TR>" & NewLine(1)
                Case IdTabelkiJezyk.Angielski
                    NalTabela &= "<TR><TD width=""42%"" align=left><FONT size=2 face=Tahoma><B>Source document</B></FONT></TD><TD width=""12%"" align=center><FONT size=2 face=Tahoma><B>Issue date</B></FONT></TD>" &
                                 "<TD width=""11%"" align=center><FONT size=2 face=Tahoma><B>Due date</B></FONT></TD><TD width=""20%"" align=right><FONT size=2 face=Tahoma><B>Value from document</B></FONT></TD>" &
                                 "<TD width=""15%"" align=right><FONT size=2 face=Tahoma><B>Days after due date</B></FONT></TD></TR>" & NewLine(1)
                Case IdTabelkiJezyk.Niemiecki
                    NalTabela &= "<TR><TD width=""42%"" align=left><FONT size=2 face=Tahoma><B>Dokumentnummer</B></FONT></TD><TD width=""12%"" align=center><FONT size=2 face=Tahoma><B>Ausstellungsdatum</B></FONT></TD>" &
                                 "<TD width=""11%"" align=center><FONT size=2 face=Tahoma><B>Fälligkeitsdatum</B></FONT></TD><TD width=""20%"" align=right><FONT size=2 face=Tahoma><B>Bruttowert</B></FONT></TD>" &
                                 "<TD width=""15%"" align=right><FONT size=2 face=Tahoma><B>Tage nach Fälligkeit</B></FONT></TD></TR>" & NewLine(1)
            End Select
            NalTabela &= TabelaPrzeterminowane
            NalTabela &= "</TBODY></TABLE></DIV>" & NewLine(1)
            NalTabela &= "<BR><DIV><HR style=""text-align:left;margin-left:0;height:1px; width: 850px; color: blue; background-color: blue""></DIV><BR>" & NewLine(1)
        End If
        ' The second table appears whenever it has rows. Its subtitle with Sum is added only in
        ' split mode, because in the unsplit list the grand total already covers it.
        If LWszystkich > 0 Then
            If PodzieloneNaleznosci Then
                Select Case Jezyk
                    Case IdTabelkiJezyk.Polski
                        NalTabela &= "<DIV><STRONG><FONT size=4 face=Tahoma>Dokumenty nieprzeterminowane&nbsp;suma: " & Sum.ToString("### ### ### ##0.00") & "&nbsp;" & Waluta1 & "</FONT></STRONG></DIV><BR>" & NewLine(1)
                    Case IdTabelkiJezyk.Angielski
                        NalTabela &= "<DIV><STRONG><FONT size=4 face=Tahoma>Documents not overdue&nbsp;sum: " & Sum.ToString("### ### ### ##0.00") & "&nbsp;" & Waluta1 & "</FONT></STRONG></DIV><BR>" & NewLine(1)
                    Case IdTabelkiJezyk.Niemiecki
                        NalTabela &= "<DIV><STRONG><FONT size=4 face=Tahoma>Nicht überfällige Dokumente&nbsp;Summe: " & Sum.ToString("### ### ### ##0.00") & "&nbsp;" & Waluta1 & "</FONT></STRONG></DIV><BR>" & NewLine(1)
                End Select
            End If
            ' The last column header reads as days to payment, which matches the signed day count
            ' computed in the loop.
            NalTabela &= "<DIV><TABLE id=HTMLTable2 cellSpacing=1 cols=5 cellPadding=1 width=""850"" border=0><TBODY>" & NewLine(1)
            Select Case Jezyk
                Case IdTabelkiJezyk.Polski
                    NalTabela &= "<TR><TD width=""42%"" align=left><FONT size=2 face=Tahoma><B>Numer Dokumentu</B></FONT></TD><TD width=""12%"" align=center><FONT size=2 face=Tahoma><B>Data wystawienia</B></FONT></TD>" &
                                 "<TD width=""11%"" align=center><FONT size=2 face=Tahoma><B>Termin płatności</B></FONT></TD><TD width=""20%"" align=right><FONT size=2 face=Tahoma><B>Wartość brutto</B></FONT></TD>" &
                                 "<TD width=""15%"" align=right><FONT size=2 face=Tahoma><B>Płatność za dni</B></FONT></TD></TR>" & NewLine(1)
                Case IdTabelkiJezyk.Angielski
                    NalTabela &= "<TR><TD width=""42%"" align=left><FONT size=2 face=Tahoma><B>Source document</B></FONT></TD><TD width=""12%"" align=center><FONT size=2 face=Tahoma><B>Issue date</B></FONT></TD>" &
                                 "<TD width=""11%"" align=center><FONT size=2 face=Tahoma><B>Due date</B></FONT></TD><TD width=""20%"" align=right><FONT size=2 face=Tahoma><B>Value from document</B></FONT></TD>" &
                                 "<TD width=""15%"" align=right><FONT size=2 face=Tahoma><B>Payment in days</B></FONT></TD></TR>" & NewLine(1)
                Case IdTabelkiJezyk.Niemiecki
                    NalTabela &= "<TR><TD width=""42%"" align=left><FONT size=2 face=Tahoma><B>Dokumentnummer</B></FONT></TD><TD width=""12%"" align=center><FONT size=2 face=Tahoma><B>Ausstellungsdatum</B></FONT></TD>" &
                                 "<TD width=""11%"" align=center><FONT size=2 face=Tahoma><B>Fälligkeitsdatum</B></FONT></TD><TD width=""20%"" align=right><FONT size=2 face=Tahoma><B>Bruttowert</B></FONT></TD>" &
                                 "<TD width=""15%"" align=right><FONT size=2 face=Tahoma><B>Zahlbar in Tagen</B></FONT></TD></TR>" & NewLine(1)
            End Select
            NalTabela &= TabelaNieprzeterminowane
            ' Unlike the earlier blocks, the closing tags and separator get no trailing NewLine,
            ' so the fragment ends right after the final HR.
            NalTabela &= "</TBODY></TABLE></DIV>"
            NalTabela &= "<BR><DIV><HR style=""text-align:left;margin-left:0;height:1px; width: 850px; color: blue; background-color: blue""></DIV>"
        End If
    End Function

    ''' <summary>
    ''' Creates two contractor custom fields, one for e-invoice e-mail and one for notification
    ''' e-mail. It records the first field in konfFS and the second in konfNal, then marks
    ''' konf.VBool3 and saves it, whether or not the fields were created.
    ''' </summary>
    Friend Shared Sub ZalozPolaWlasne()
        Dim plus As Boolean
        Dim jest_pole As Boolean = False
        ' With Myconn.Navireo the licence question is skipped and the plus path is taken.
        ' Otherwise the user's Yes answer selects it.
        If Myconn.Navireo OrElse MsgBox("Czy posiadasz licencję na Czerwony lub Zielony lub Niebieski Plus dla Insert GT",
                                        MsgBoxStyle.YesNo, "Pytanie o licencje Insert GT") = MsgBoxResult.Yes Then
            plus = True
        Else
            plus = False
        End If
        Dim IDPola As Integer
        If plus Then
            ' Plus path: a text field is created, and a positive returned ID is saved as is, with
            ' VBool1 switched on. The custom field list is reloaded afterwards.
            IDPola = ZalozPoleWlasne(Myconn.SqlConn, PolaWlasneTypEnum.Tekst, "Adres E-mail e-Faktura", "Kontrahenta", {-12}, False, False, True, 0, -1, "", Nothing)
            If IDPola > 0 Then
                konfFS.VInt6 = IDPola
                konfFS.VBool1 = True
                konfFS.WriteConfig(Nothing, Nothing)
                jest_pole = True
                ReloadPolaWlasne()
            End If
        Else
            ' Non-plus path: a standard contractor field is created and the field list is
            ' reloaded. The loaded field whose PoleSQL equals "kh_Pole" plus the returned ID
            ' supplies the IDPola that is saved. Nothing is saved if the reload returns False.
            IDPola = ZalozPoleWlasne(Myconn.SqlConn, PolaWlasneTypEnum.StandardoweKontrahenci, "E-mail e-Faktura", "Kontrahenta", {-12}, False, False, True, 0, -1, "", Nothing)
            If IDPola > 0 AndAlso ReloadPolaWlasne() Then
                For Each xp As PolaWlasne In KhPolaWlasne
                    If xp.PoleSQL = "kh_Pole" & IDPola.ToString Then
                        konfFS.VInt6 = xp.IDPola
                        konfFS.VBool1 = True
                        jest_pole = True
                        konfFS.WriteConfig(Nothing, Nothing)
                        Exit For
                    End If
                Next
            End If
        End If
        If plus Then
            IDPola = ZalozPoleWlasne(Myconn.SqlConn, PolaWlasneTypEnum.Tekst, "Adres E-mail Powiadomienia", "Kontrahenta", {-12}, False, False, True, 0, -1, "", Nothing)
            ' If the notification field was not created but the e-invoice field was, the
            ' notification settings reuse the ID saved in konfFS.VInt6.
            If IDPola < 1 AndAlso jest_pole Then
                IDPola = konfFS.VInt6
            End If
            If IDPola > 0 Then
                ' The same ID goes to both VInt2 and VInt6 of konfNal, and both of its flags are
                ' switched on.
                konfNal.VInt2 = IDPola
                konfNal.VInt6 = IDPola
                konfNal.VBool1 = True
                konfNal.VBool2 = True
                konfNal.WriteConfig(Nothing, Nothing)
                ReloadPolaWlasne()
            End If
        Else
            IDPola = ZalozPoleWlasne(Myconn.SqlConn, PolaWlasneTypEnum.StandardoweKontrahenci, "E-mail Powiadomienia", "Kontrahenta", {-12}, False, False, True, 0, -1, "", Nothing)
            If IDPola < 1 AndAlso jest_pole Then
                ' Same fallback as the plus path, but the absolute value of the saved ID is taken
                ' before the lookup.
                IDPola = Math.Abs(konfFS.VInt6)
            End If
            If IDPola > 0 AndAlso ReloadPolaWlasne() Then
                For Each xp As PolaWlasne In KhPolaWlasne
                    ' The field is matched through its PoleSQL name, as for the first field, so
                    ' konfNal receives the loaded field's IDPola.
                    If xp.PoleSQL = "kh_Pole" & IDPola.ToString Then
                        konfNal.VInt2 = xp.IDPola
                        konfNal.VInt6 = xp.IDPola
                        konfNal.VBool1 = True
                        konfNal.VBool2 = True
                        konfNal.WriteConfig(Nothing, Nothing)
                        Exit For
                    End If
                Next
            End If
        End If
        ' This flag is saved after both attempts, even when neither field was created.
        konf.VBool3 = True
        konf.WriteConfig(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Reads konfFS.VStr4 as a date and returns 1 January 1980 when it is empty or unparseable.
    ''' </summary>
    Friend Shared Function PodajDateFSStart() As Date
        Dim ddate As Date = New Date(1980, 1, 1)
        ' The empty Then branch keeps the parsed value. The Else branch is needed because a failed
        ' TryParse overwrites ddate with Date.MinValue.
        If Not String.IsNullOrEmpty(konfFS.VStr4) AndAlso konfFS.VStr4.Length > 0 AndAlso IsDate(konfFS.VStr4) AndAlso Date.TryParse(konfFS.VStr4, ddate) Then
        Else
            ddate = New Date(1980, 1, 1)
        End If
        Return ddate
    End Function

    ''' <summary>
    ''' Same pattern as PodajDateFSStart, reading konfKsef.VStr4.
    ''' </summary>
    Friend Shared Function PodajDateKSeFStart() As Date
        Dim ddate As Date = New Date(1980, 1, 1)
        If Not String.IsNullOrEmpty(konfKsef.VStr4) AndAlso konfKsef.VStr4.Length > 0 AndAlso IsDate(konfKsef.VStr4) AndAlso Date.TryParse(konfKsef.VStr4, ddate) Then
        Else
            ddate = New Date(1980, 1, 1)
        End If
        Return ddate
    End Function

    ''' <summary>
    ''' Same pattern, reading konfNal.VStr7.
    ''' </summary>
    Friend Shared Function PodajDateWezStart() As Date
        Dim ddate As Date = New Date(1980, 1, 1)
        If Not String.IsNullOrEmpty(konfNal.VStr7) AndAlso konfNal.VStr7.Length > 0 AndAlso IsDate(konfNal.VStr7) AndAlso Date.TryParse(konfNal.VStr7, ddate) Then
        Else
            ddate = New Date(1980, 1, 1)
        End If
        Return ddate
    End Function

    ''' <summary>
    ''' Same pattern, reading konfMailing.VStr7, but a parsed date earlier than 1 January 1980 is
    ''' raised to that date. For example, 1975-05-01 returns 1980-01-01.
    ''' </summary>
    Friend Shared Function PodajDateMailingStart() As Date
        Dim ddate As Date = New Date(1980, 1, 1)
        If Not String.IsNullOrEmpty(konfMailing.VStr7) AndAlso konfMailing.VStr7.Length > 0 AndAlso IsDate(konfMailing.VStr7) AndAlso Date.TryParse(konfMailing.VStr7, ddate) Then
            If ddate < New Date(1980, 1, 1) Then ddate = New Date(1980, 1, 1)
        Else
            ddate = New Date(1980, 1, 1)
        End If
        Return ddate
    End Function

    ''' <summary>
    ''' The checks run in order: the konf.VBool1 switch, then a complete configuration, then a
    ''' single running instance. The first failure shows its message and stops. Passing all three
    ''' only reloads the log.
    ''' </summary>
    Private Sub bt_Nal_Click(sender As Object, e As EventArgs)
        If Not konf.VBool1 Then
            blad("Wysyłka potwierdzeń realizacji jest wyłączona w konfiguracji programu", Nothing, Nothing, Nothing)
            Exit Sub
        End If
        If Not CzyKonfiguracjaOK() Then
            blad("Program nie został skonfigurowany. Wysyłka maili nie jest możliwa. Bez poprawnej konfiguracji nie może działać prawidłowo.", Nothing, Nothing, Nothing)
            Exit Sub
        End If
        ' More than one running process of the program on this machine blocks sending.
        If IloscProcesowProgramu() > 1 Then
            blad("Pracuje więcej kopii programu na tym stanowisku. Wysyłka nie jest możliwa.", Nothing, Nothing, Nothing)
            Exit Sub
        End If
        lb_odswiez_LinkClicked(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Same checks as bt_Nal_Click, except that the first one tests konf.VBool2.
    ''' </summary>
    Private Sub bt_Wezwania_Click(sender As Object, e As EventArgs)
        If Not konf.VBool2 Then
            blad("Wysyłka potwierdzeń o wydaniu towaru jest wyłączona w konfiguracji programu", Nothing, Nothing, Nothing)
            Exit Sub
        End If
        If Not CzyKonfiguracjaOK() Then
            blad("Program nie został skonfigurowany. Wysyłka maili nie jest możliwa. Bez poprawnej konfiguracji nie może działać prawidłowo.", Nothing, Nothing, Nothing)
            Exit Sub
        End If
        If IloscProcesowProgramu() > 1 Then
            blad("Pracuje więcej kopii programu na tym stanowisku. Wysyłka nie jest możliwa.", Nothing, Nothing, Nothing)
            Exit Sub
        End If
        lb_odswiez_LinkClicked(Nothing, Nothing)
    End Sub

    Private Sub lb_odswiez_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lk_odswiez.LinkClicked
        ' Clicks that arrive before PrgInit is set are ignored, including calls from the button
        ' handlers, so the log is only reloaded after initialisation.
        If Not PrgInit Then Exit Sub
        reload_log()
    End Sub

End Class
