' Records e-mail collection notices in the database. Each of the two private functions takes
' receivable rows for one payer and, inside one SQL transaction, writes a collection task with its
' participant, an HTML description, a creation history entry and links to receivables. The
' reminder variant first writes a collection event with one settlement row per receivable, then
' points the task at that event. Both follow the same order: find the current user's staff address
' in DTPersonel, read the payer, read the task table's columns so DodajJakWystepujePole can add
' optional columns only where they exist, get ids from tbl_insIdent_max_id, run the inserts behind
' a success flag, and then commit or roll back. cDokumWysylka is a plain field holder.
Partial Public Class Form1
    Inherits Form

    Partial Public Class cWyslijEmail

        ''' <summary>
        ''' Logs an informational e-mail about receivables as a task linked to the payer. It returns
        ''' an empty string when no step reports an error; otherwise it returns the Polish message
        ''' of the failing step, with any exception message appended.
        ''' </summary>
        Private Function DodajInfoWindykacjaEmail(ByVal NalPoz() As System.Data.DataRow, ByVal AdrEmail As String, ByVal NazwaWzorcaInfoNal As String, ByVal LSqlConn As SqlClient.SqlConnection) As String
            DodajInfoWindykacjaEmail = ""
            Dim Ret As Boolean = True
            Dim sqlTran As System.Data.SqlClient.SqlTransaction = Nothing
            Dim NewWerId As Integer
            Dim NewZadId As Integer
            Dim NewUczId As Integer
            Dim NewOpisId As Integer
            Dim NewHisId As Integer
            Dim NewRozrchId As Integer
            Dim FormaDzialaniaWindykacyjnegoID As Integer = -1
            Dim FormaDzialaniaWindykacyjnegoNazwa As String = "Informacje o należnościach wysłane E-mailem"
            Dim NazwaKontrahenta As String
            Dim DtRozr As New DataTable
            Dim tmpSQL As String
            Dim tmpObjKod() As String = {"zd_DokumentUwagi", "zd_DokumentPrzepisuj", "zd_LiczbaUczestnikowBezPersonelu", "zd_LiczbaUczestnikowWszystkich"}
            Dim rwPrac As DataRow

            ' An empty array returns before any database access, so nothing is written.
            If NalPoz.Length = 0 Then Return ""
            Dim PracId As Integer = -1
            Dim PlatId As Integer

            NewZadId = -1
            NewUczId = -1
            NewOpisId = -1
            NewHisId = -1
            NewRozrchId = -1

            ' Every staff row is scanned and the last row whose uz_id matches the logged-in user
            ' wins. PracId stays -1 when there is no match, and that -1 is then written as
            ' zd_Personel.
            For Each rwPrac In DTPersonel.Rows
                If rwPrac.Item("uz_id") = Myconn.GTUserId Then
                    PracId = CType(rwPrac.Item("adr_Id"), Integer)
                End If
            Next

            ' Only the first row's PlatnikId is read, so all receivables are recorded against that
            ' one payer.
            PlatId = NalPoz(0).Item("PlatnikId")

            'sprawdź dane płatnika
            If Not sql_Select(LSqlConn, True, DtRozr, "SELECT adr_id, adr_nazwa, adr_symbol FROM dbo.adr__Ewid WHERE adr_TypAdresu=1 AND adr_IdObiektu=" & PlatId.ToString) OrElse DtRozr.Rows.Count = 0 Then
                Return "Bład odczytu płatnika do należności"
            End If
            ' Both the address id and the name must be taken here, because DtRozr is overwritten
            ' by the next query that fills it.
            NewWerId = CType(DtRozr.Rows(0).Item("adr_id"), Integer)
            If Not IsDBNull(DtRozr.Rows(0).Item("adr_nazwa")) Then NazwaKontrahenta = DtRozr.Rows(0).Item("adr_nazwa").ToString Else NazwaKontrahenta = ""


            ' The lookup writes into FormaDzialaniaWindykacyjnegoID, which starts at -1. If the id
            ' is still below zero afterwards, the entry is created inside the transaction below.
            If Not sql_Select_Value(LSqlConn, True, FormaDzialaniaWindykacyjnegoID, "SELECT fdw_Id FROM dbo.sl_FormaDzialaniaWindykacyjnego WHERE fdw_Nazwa=" & str2sqlQuot(FormaDzialaniaWindykacyjnegoNazwa), "fdw_id") Then
                Return "Bład sprawdzenia istnienia formy działania windykacyjnego"
            End If
            ' DtRozr now serves only as a schema sample. DodajJakWystepujePole reads its column
            ' names, and the columns are present even when the table has no rows.
            If Not sql_Select(LSqlConn, True, DtRozr, "SELECT TOP 1 * FROM [dbo].[zd__Zadanie]") Then Return "Bład odczytu struktury tabeli zadań"
            Try
                sqlTran = LSqlConn.BeginTransaction

                If FormaDzialaniaWindykacyjnegoID < 0 Then
                    ' The new dictionary entry is inserted inside the same transaction as the
                    ' task. A rollback therefore removes it as well.
                    FormaDzialaniaWindykacyjnegoID = tbl_insIdent_max_id(LSqlConn, "sl_FormaDzialaniaWindykacyjnego", 1, sqlTran)
                    If FormaDzialaniaWindykacyjnegoID > 0 Then
                        If Not sql_Exec(LSqlConn, True, "INSERT INTO dbo.sl_FormaDzialaniaWindykacyjnego (fdw_Id,fdw_Nazwa) VALUES (" & FormaDzialaniaWindykacyjnegoID.ToString & "," & str2sqlQuot(FormaDzialaniaWindykacyjnegoNazwa) & ")", , sqlTran) Then
                            DodajInfoWindykacjaEmail = "Bład dodania nowej formy działa windykacyjnego"
                            Ret = False
                        End If
                    Else
                        DodajInfoWindykacjaEmail = "Bład uzyskania ID dla nowej formy działania windykacyjnego"
                        Ret = False
                    End If
                End If

                If Ret Then
                    NewZadId = tbl_insIdent_max_id(LSqlConn, "zd__Zadanie", 1, sqlTran)
                    NewUczId = tbl_insIdent_max_id(LSqlConn, "zd_Uczestnik", 1, sqlTran)
                    NewOpisId = tbl_insIdent_max_id(LSqlConn, "zd_Opis", 1, sqlTran)
                    NewHisId = tbl_insIdent_max_id(LSqlConn, "zd_Historia", 1, sqlTran)
                    ' zd_Rozrachunek gets a block sized to the number of rows, and the loop below
                    ' uses it as consecutive ids starting from this value.
                    NewRozrchId = tbl_insIdent_max_id(LSqlConn, "zd_Rozrachunek", NalPoz.Length, sqlTran)
                End If
                ' A negative id from any table skips every insert and leads to a rollback.
                If NewZadId < 0 Or NewUczId < 0 Or NewOpisId < 0 Or NewHisId < 0 Or NewRozrchId < 0 Then Ret = False

                If Ret Then
                    'dodawanie zadania windykacyjnego
                    tmpSQL = "INSERT INTO [zd__Zadanie] (zd_Id,zd_Rodzaj,zd_Personel,zd_CalyDzien,zd_Poczatek,zd_Koniec,zd_Temat,zd_Priorytet,zd_Kolor,zd_Interwal,zd_RodzajPowtorzen,zd_IlePowtorzen,zd_Status,zd_Rezultat,zd_PokazujWKalendarzu,zd_Kierunek,"
                    tmpSQL += "zd_Przypomniane,zd_Uwagi,zd_Uczestnicy,zd_Prywatne,zd_FormaDzialaniaWindykacyjnego,zd_Klasa"
                    ' Each optional column name is appended only if zd__Zadanie has it. The values
                    ' are appended further down in the same order, so the two lists stay the same
                    ' length.
                    For Each tEle As String In tmpObjKod
                        tmpSQL += DodajJakWystepujePole(DtRozr, tEle)
                    Next
                    ' Values follow the column list one for one. For example, zd_Rodzaj gets 6,
                    ' zd_Kolor gets '128,255,128', zd_Status gets 1, zd_Rezultat gets 9,
                    ' zd_Kierunek gets 2 and zd_Uczestnicy gets the payer name. Strings.Left caps
                    ' the note at 255 characters, counting its opening quote, and the closing
                    ' quote is appended after the cut.
                    tmpSQL += ") VALUES (" & NewZadId.ToString _
                        & ",6," & PracId.ToString & ",0," & dt2str(Date.Now, Daty2StrEnum.Dt2StrSQLCzas) & "," & dt2str(Date.Now, Daty2StrEnum.Dt2StrSQLCzas) & "," & str2sqlQuot(FormaDzialaniaWindykacyjnegoNazwa) _
                        & ",1,'128,255,128',0,1,1,1,9," _
                        & "0,2,0," & Strings.Left("'Wysłano na E-mail: " & str2sql(AdrEmail) & " data wysyłki: " & dt2str(Date.Now, Daty2StrEnum.DT2StrPolskaCzas) & " Nazwa wzorca E-mail: " & str2sql(NazwaWzorcaInfoNal), 255) & "'," & str2sqlQuot(NazwaKontrahenta) & ",0," _
                        & FormaDzialaniaWindykacyjnegoID.ToString & ",1"
                    ' The non-empty literals '' and 0 make DodajJakWystepujePole emit a value here
                    ' instead of the column name.
                    tmpSQL += DodajJakWystepujePole(DtRozr, "zd_DokumentUwagi", "''")
                    tmpSQL += DodajJakWystepujePole(DtRozr, "zd_DokumentPrzepisuj", "0")
                    tmpSQL += DodajJakWystepujePole(DtRozr, "zd_LiczbaUczestnikowBezPersonelu", "1")
                    tmpSQL += DodajJakWystepujePole(DtRozr, "zd_LiczbaUczestnikowWszystkich", "1")
                    tmpSQL += ")"

                    ' Each later step runs only while Ret is still True. The message therefore
                    ' always names the first step that failed.
                    Ret = sql_Exec(LSqlConn, Ret, tmpSQL, , sqlTran)
                    If Not Ret Then DodajInfoWindykacjaEmail = "Bład dodania zadania windykacyjnego"
                End If
                If Ret Then
                    'dodawanie uczestnika windykacyjnego
                    tmpSQL = "INSERT INTO [dbo].[zd_Uczestnik] " _
                        & "(zdk_Id,zdk_IdZadania,zdk_IdKlienta,zdk_Rodzaj) VALUES " _
                        & "(" & NewUczId.ToString & "," & NewZadId.ToString & "," & NewWerId.ToString & ",0)"
                    Ret = sql_Exec(LSqlConn, Ret, tmpSQL, , sqlTran)
                    If Not Ret Then DodajInfoWindykacjaEmail = "Bład dodania uczestnika zadania windykacyjnego"
                End If

                If Ret Then
                    'dodawanie opisu wezwania
                    tmpSQL = "INSERT INTO [dbo].[zd_Opis] " _
                    & "(zdo_Id,zdo_IdZadania,zdo_Opis) VALUES (" _
                    & NewOpisId.ToString & "," & NewZadId.ToString & ",'"
                    ' The description holds only an HTML skeleton with an empty body. Each
                    ' fragment is passed through str2sql before it goes inside the quoted literal.
                    tmpSQL &= str2sql("<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.0 Transitional//EN"">") & NewLine(1)
                    tmpSQL &= str2sql("<HTML><HEAD>") & NewLine(1)
                    tmpSQL &= str2sql("<META content=""text/html; charset=windows-1250"" http-equiv=content-type>") & NewLine(1)
                    tmpSQL &= str2sql("<STYLE type=text/css>body{ font-family: Arial, MS Sans Serif, Trebuchet MS, Helvetica, sans-serif; font-size:14px; margin-top:4px; margin-left:6px;} td{ font-family: Arial, MS Sans Serif, Trebuchet MS, Helvetica, sans-serif; font-size:14px; }p { margin-top: 0px; margin-bottom:0px; border:0px; font-family: Arial, MS Sans Serif, Trebuchet MS, Helvetica, sans-serif; font-size:14px; } </STYLE>") & NewLine(1)
                    tmpSQL &= str2sql("<META name=GENERATOR content=""MSHTML 11.00.9600.18231""></HEAD>") & NewLine(1)
                    tmpSQL &= str2sql("<BODY></BODY></HTML>") & "')"
                    Ret = sql_Exec(LSqlConn, Ret, tmpSQL, , sqlTran)
                    If Not Ret Then DodajInfoWindykacjaEmail = "Bład dodania opisu zadania windykacyjnego"
                End If
                If Ret Then
                    'dodawanie powstania opisu powstania windykacji
                    tmpSQL = "INSERT INTO [dbo].[zd_Historia] " _
                    & "(zdh_Id,zdh_IdZadania,zdh_Operator,zdh_Opis,zdh_Data) VALUES (" _
                    & NewHisId.ToString & "," & NewZadId.ToString & "," & Myconn.GTUserId.ToString & ",'Utworzono obiekt'," & dt2str(DateTime.Now, Daty2StrEnum.Dt2StrSQLCzas) & ")"
                    Ret = sql_Exec(LSqlConn, Ret, tmpSQL, , sqlTran)
                    If Not Ret Then DodajInfoWindykacjaEmail = "Bład dodania opisu zadania windykacyjnego"
                End If
                If Ret Then
                    tmpSQL = ""
                    ' Only rows whose nzf_Typ equals 39 are linked. Reserved ids for rows that
                    ' fail the test are left unused. All the INSERTs are joined with NewLine and
                    ' sent in one call.
                    For Each FakRow As System.Data.DataRow In NalPoz
                        If FakRow.Item("nzf_Typ") = 39 Then
                            tmpSQL &= "INSERT INTO [dbo].[zd_Rozrachunek] (zdr_Id,zdr_IdZadania,zdr_IdRozrachunku) VALUES (" & NewRozrchId.ToString & "," & NewZadId.ToString & "," & FakRow.Item("dok_Id").ToString & ")" & NewLine(1)
                            NewRozrchId += 1
                        End If
                    Next
                    Ret = sql_Exec(LSqlConn, Ret, tmpSQL, , sqlTran)
                    If Not Ret Then DodajInfoWindykacjaEmail = "Bład dodania rozrachunku zadania windykacyjnego"
                End If
                ' After a commit or rollback the transaction is cleared, so the rollback below
                ' only runs when an exception escaped before this point.
                If Ret Then
                    sqlTran.Commit()
                Else
                    sqlTran.Rollback()
                End If
                sqlTran = Nothing
            Catch ex As Exception
                ' The exception text is appended, which keeps any step message that was already
                ' set.
                DodajInfoWindykacjaEmail &= " BŁĄD. Opis błędu: " & ex.Message
            End Try
            Try
                ' A failing rollback is swallowed so that the collected message is still returned.
                If Not sqlTran Is Nothing Then sqlTran.Rollback()
            Catch ex As Exception
            End Try
            Return DodajInfoWindykacjaEmail
        End Function

        ''' <summary>
        ''' Logs a payment reminder sent by e-mail. It writes a collection event with a settlement
        ''' row for every receivable, then a task that references the event, its participant,
        ''' description, history and receivable links. The return convention matches
        ''' DodajInfoWindykacjaEmail.
        ''' </summary>
        Private Function DodajInfoWindykacjaWezwanie(ByVal NalPoz() As System.Data.DataRow, ByVal AdrEmail As String, ByVal DataWysylki As DateTime, ByVal RodzajPonaglenia As Integer, ByVal NazwaWzorcaPonaglenia As String, ByVal LSqlConn As SqlClient.SqlConnection) As String
            DodajInfoWindykacjaWezwanie = ""
            Dim Ret As Boolean = True
            Dim sqlTran As System.Data.SqlClient.SqlTransaction = Nothing
            Dim NewId As Integer
            Dim NewWerId As Integer
            Dim NewWerDokRozId As Integer
            Dim NewZadId As Integer
            Dim NewUczId As Integer
            Dim NewOpisId As Integer
            Dim NewHisId As Integer
            Dim NewRozrchId As Integer
            Dim PracId As Integer
            Dim PlatId As Integer
            Dim BankId As Integer
            Dim DtRozr As New DataTable
            Dim tmpSQL As String
            Dim NazwaKontrahenta As String
            Dim WartoscNaleznosci As Decimal
            Dim NalPierwPLN As Decimal
            Dim PozostaloPLN As Decimal
            Dim tmpObjKod() As String = {"zd_LiczbaUczestnikowBezPersonelu", "zd_LiczbaUczestnikowWszystkich"}

            ' The reminder kind is clamped and shifted into the range 2..4. For example, 0 and 5
            ' both become 2, and 3 becomes 4. The result is written to both zwz_TypWezwania and
            ' zd_FormaDzialaniaWindykacyjnego.
            If RodzajPonaglenia < 1 Then RodzajPonaglenia = 1
            If RodzajPonaglenia > 3 Then RodzajPonaglenia = 1
            RodzajPonaglenia += 1

            Dim rwPrac As DataRow
            If NalPoz.Length = 0 Then Return ""

            PracId = -1
            For Each rwPrac In DTPersonel.Rows
                If rwPrac.Item("uz_id") = Myconn.GTUserId Then
                    PracId = CType(rwPrac.Item("adr_Id"), Integer)
                End If
            Next

            Dim AdresId As Integer

            PlatId = CType(NalPoz(0).Item("PlatnikId"), Integer)
            'sprawdź dane płatnika
            If Not (sql_Select(LSqlConn, True, DtRozr, "SELECT max(Ah.adrh_Id) as mAdrhid, Ad.adr_id, Ad.adr_nazwa, Ad.adr_symbol, rb_id FROM dbo.adr_Historia Ah " _
                            & "LEFT JOIN dbo.adr__Ewid Ad ON Ah.adrh_IdAdresu = Ad.adr_Id " _
                            & "LEFT JOIN dbo.rb__RachBankowy On rb_TypObiektu=0 And rb_podstawowy=1 WHERE " _
                            & "Ad.adr_TypAdresu=1 AND adr_IdObiektu=" & PlatId.ToString _
                            & " GROUP BY Ad.adr_id, Ad.adr_nazwa, Ad.adr_symbol, rb_id")) OrElse DtRozr.Rows.Count = 0 Then
                Return "Bład odczytu płatnika do należności"
            End If
            NewId = CType(DtRozr.Rows(0).Item("adr_id"), Integer)
            ' AdresId carries the history id into zwz_IdHistAdr, and NewId carries the address id
            ' into the task participant.
            AdresId = CType(DtRozr.Rows(0).Item("mAdrhid"), Integer)
            If Not IsDBNull(DtRozr.Rows(0).Item("rb_id")) Then BankId = DtRozr.Rows(0).Item("rb_id")
            If Not IsDBNull(DtRozr.Rows(0).Item("adr_nazwa")) Then NazwaKontrahenta = DtRozr.Rows(0).Item("adr_nazwa").ToString Else NazwaKontrahenta = ""

            ' When the configured account id in konfNal.VInt7 is positive and appears in
            ' DTRachBank, it replaces the account found by the query.
            If konfNal.VInt7 > 0 Then
                For Each rwB As DataRow In DTRachBank.Rows
                    If rwB.Item("rb_id") = konfNal.VInt7 Then
                        BankId = konfNal.VInt7
                        Exit For
                    End If
                Next
            End If
            ' BankId keeps its default of 0 only if neither source supplied an account, and then
            ' nothing is written.
            If BankId = 0 Then Return "Bład odczytu rachunku bankowego"

            ' DtRozr is reused as a schema sample of zd__Zadanie after the payer fields have been
            ' copied out.
            If Not sql_Select(LSqlConn, True, DtRozr, "SELECT TOP 1 * FROM [dbo].[zd__Zadanie]", "Błąd odczytu danych z bazy SQL.") Then Return "Bład odczytu struktury tabeli zadań"

            WartoscNaleznosci = 0
            ' The total is the sum of PozostaloPLN over all rows. For example, 100 and 250.5 give
            ' 350.5, which is written as $350.5000.
            For Each rwF In NalPoz
                WartoscNaleznosci += rwF.Item("PozostaloPLN")
            Next

            Try
                sqlTran = LSqlConn.BeginTransaction

                ' zw_Rozrachunek gets a block sized to the row count because every row gets a
                ' settlement, whatever its type.
                NewWerId = tbl_insIdent_max_id(LSqlConn, "zw__ZdarzenieWindykacyjne", 1, sqlTran)
                NewWerDokRozId = tbl_insIdent_max_id(LSqlConn, "zw_Rozrachunek", NalPoz.Length, sqlTran)
                NewZadId = tbl_insIdent_max_id(LSqlConn, "zd__Zadanie", 1, sqlTran)
                NewUczId = tbl_insIdent_max_id(LSqlConn, "zd_Uczestnik", 1, sqlTran)
                NewOpisId = tbl_insIdent_max_id(LSqlConn, "zd_Opis", 1, sqlTran)
                NewHisId = tbl_insIdent_max_id(LSqlConn, "zd_Historia", 1, sqlTran)
                NewRozrchId = tbl_insIdent_max_id(LSqlConn, "zd_Rozrachunek", NalPoz.Length, sqlTran)

                If NewWerId < 0 Or NewWerDokRozId < 0 Or NewZadId < 0 Or NewUczId < 0 Or NewOpisId < 0 Or NewHisId < 0 Or NewRozrchId < 0 Then Ret = False

                If Ret Then
                    'dodawanie zdarzenia windykacyjnego
                    tmpSQL = "INSERT INTO [zw__ZdarzenieWindykacyjne] (zwz_Id,zwz_IdDluznika,zwz_TypDluznika,zwz_OdsetkiNaDzien,zwz_WartoscNaleznosci,zwz_WartoscOdsetek,zwz_OpisWezwania,zwz_TypWezwania,zwz_DataWystawieniaWezwania,zwz_TerminPlatnosci,zwz_IdRachunekBankowy,zwz_IdWystawil,zwz_Waluta,zwz_IdHistAdr) "
                    tmpSQL &= "VALUES (" _
                                & NewWerId.ToString & "," _
                                & PlatId.ToString & ",1," _
                                & dt2str(Date.Now, Daty2StrEnum.Dt2StrSQLCast) & ",$" _
                                & WartoscNaleznosci.ToString("0.0000").Replace(",", ".") & ",$0.0000,'',"
                    tmpSQL &= RodzajPonaglenia.ToString & "," _
                                & dt2str(DataWysylki, Daty2StrEnum.Dt2StrSQLCast)
                    ' The send date fills both the issue date and the payment term of the event.
                    tmpSQL &= "," & dt2str(DataWysylki, Daty2StrEnum.Dt2StrSQLCast) _
                              & "," & BankId.ToString _
                              & "," & Myconn.GTUserId.ToString _
                              & ",'PLN'," & AdresId.ToString & ")"

                    Ret = sql_Exec(LSqlConn, Ret, tmpSQL, , sqlTran)
                    If Not Ret Then DodajInfoWindykacjaWezwanie = "Bład dodania zdarzenia windykacyjnego"
                End If

                If Ret Then
                    'dodawanie rozrachunku windykacyjnego
                    tmpSQL = ""
                    ' One INSERT per row is concatenated into a single batch, and NewWerDokRozId
                    ' advances once per row across the reserved block.
                    For Each rwF As DataRow In NalPoz
                        NalPierwPLN = rwF.Item("WartN")
                        PozostaloPLN = rwF.Item("WartB")
                        Dim DniSp As Integer
                        ' A null delay is stored as 0 days.
                        DniSp = If(IsDBNull(rwF.Item("DniSp")), 0, rwF.Item("DniSp"))
                        tmpSQL &= "INSERT INTO [dbo].[zw_Rozrachunek] " _
                                 & "(zwr_Id,zwr_idZW,zwr_idRoz,zwr_Odsetki,zwr_TypOdsetek,zwr_StopaOdsetek,zwr_Status,zwr_DataPowstania,zwr_NumerPelny,zwr_TerminPlatnosci,zwr_Spoznienie,zwr_NalPierwotnaWaluta,zwr_NalWaluta,zwr_TxtWaluta,zwr_NalPierwotna,zwr_Naleznosc) " _
                                 & "VALUES ("
                        tmpSQL &= NewWerDokRozId.ToString & "," _
                                 & NewWerId.ToString & "," _
                                 & rwF.Item("dok_Id").ToString & ",$0.0000,1,$0.0000,1," _
                                 & dt2str(rwF.Item("Data"), Daty2StrEnum.Dt2StrSQLCast) & "," _
                                 & str2sqlQuot(rwF.Item("Dokum").ToString) & ","
                        tmpSQL &= dt2str(rwF.Item("Termin"), Daty2StrEnum.Dt2StrSQLCast) & "," _
                                 & DniSp.ToString & ",$" _
                                 & NalPierwPLN.ToString("0.0000").Replace(",", ".") & ",$" _
                                 & PozostaloPLN.ToString("0.0000").Replace(",", ".") & "," _
                                 & str2sqlQuot(rwF.Item("Waluta").ToString)
                        ' The same two Decimal variables first carry WartN and WartB for the
                        ' ...Waluta columns. They are then reloaded with NalPierwPLN and
                        ' PozostaloPLN for the final two columns.
                        NalPierwPLN = rwF.Item("NalPierwPLN")
                        PozostaloPLN = rwF.Item("PozostaloPLN")
                        tmpSQL &= ",$" & NalPierwPLN.ToString("0.0000").Replace(",", ".") & ",$" _
                                 & PozostaloPLN.ToString("0.0000").Replace(",", ".") & ")" & NewLine(1)
                        NewWerDokRozId += 1
                    Next
                    Ret = sql_Exec(LSqlConn, Ret, tmpSQL, , sqlTran)
                    If Not Ret Then DodajInfoWindykacjaWezwanie = "Bład dodania rozrachunku zdarzenia windykacyjnego"
                End If

                If Ret Then
                    'dodawanie zadania windykacyjnego
                    tmpSQL = "INSERT INTO [zd__Zadanie] (zd_Id,zd_Rodzaj,zd_Personel,zd_CalyDzien,zd_Poczatek,zd_Koniec,zd_Temat,zd_Priorytet,zd_Kolor,zd_Interwal,zd_RodzajPowtorzen,zd_IlePowtorzen,zd_PokazujWKalendarzu,"
                    tmpSQL &= "zd_Przypomniane,zd_Uczestnicy,zd_FormaDzialaniaWindykacyjnego,zd_Klasa,zd_WezwanieDoZaplaty" _
                        & DodajJakWystepujePole(DtRozr, "zd_LiczbaUczestnikowBezPersonelu") _
                        & DodajJakWystepujePole(DtRozr, "zd_LiczbaUczestnikowWszystkich")
                    ' The fields map in order: zd_Rodzaj gets 4, zd_PokazujWKalendarzu gets 0,
                    ' zd_Uczestnicy gets the payer name, zd_FormaDzialaniaWindykacyjnego gets the
                    ' shifted reminder kind, zd_Klasa gets 1, and zd_WezwanieDoZaplaty gets
                    ' NewWerId, which links the task to the event inserted above.
                    tmpSQL &= ") VALUES (" & NewZadId.ToString & ",4," & PracId.ToString _
                        & ",0," & dt2str(Date.Now, Daty2StrEnum.Dt2StrSQLCast) & "," & dt2str(Date.Now, Daty2StrEnum.Dt2StrSQLCast) & ",'Wezwanie do zapłaty automatyczne E-mail',1,'128,255,128',0,1,1,0," _
                        & "0," & str2sqlQuot(NazwaKontrahenta) & "," & RodzajPonaglenia.ToString & ",1," & NewWerId.ToString
                    tmpSQL += DodajJakWystepujePole(DtRozr, "zd_LiczbaUczestnikowBezPersonelu", "1")
                    tmpSQL += DodajJakWystepujePole(DtRozr, "zd_LiczbaUczestnikowWszystkich", "1")
                    tmpSQL += ")"
                    Ret = sql_Exec(LSqlConn, Ret, tmpSQL, , sqlTran)
                    If Not Ret Then DodajInfoWindykacjaWezwanie = "Bład dodania zadania windykacyjnego"
                End If


                If Ret Then
                    'dodawanie uczestnika windykacyjnego
                    tmpSQL = "INSERT INTO [dbo].[zd_Uczestnik] " _
                        & "(zdk_Id,zdk_IdZadania,zdk_IdKlienta,zdk_Rodzaj) VALUES " _
                        & "(" & NewUczId.ToString & "," & NewZadId.ToString & "," & NewId.ToString & ",0)"
                    Ret = sql_Exec(LSqlConn, Ret, tmpSQL, , sqlTran)
                    If Not Ret Then DodajInfoWindykacjaWezwanie = "Bład dodania uczestnika zadania windykacyjnego"
                End If

                If Ret Then
                    'dodawanie opisu wezwania
                    tmpSQL = "INSERT INTO [dbo].[zd_Opis] " _
                    & "(zdo_Id,zdo_IdZadania,zdo_Opis) VALUES (" _
                    & NewOpisId.ToString & "," & NewZadId.ToString & ",'"

                    tmpSQL &= str2sql("<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.0 Transitional//EN"">") & NewLine(1)
                    tmpSQL &= str2sql("<HTML><HEAD>") & NewLine(1)
                    tmpSQL &= str2sql("<META content=""text/html; charset=windows-1250"" http-equiv=content-type>") & NewLine(1)
                    tmpSQL &= str2sql("<META name=GENERATOR content=""MSHTML 11.00.9600.18231""></HEAD>") & NewLine(1)
                    ' Unlike the informational variant, the body records the recipient address,
                    ' the local send time and the template name.
                    tmpSQL &= str2sql("<BODY>" & "Wysłano na E-mail: " & str2sql(AdrEmail) & " data wysyłki: " & dt2str(Date.Now, Daty2StrEnum.DT2StrPolskaCzas) & "<BR/>" & "Nazwa wzorca E-mail: " & NazwaWzorcaPonaglenia & "</BODY></HTML>") & "')"
                    Ret = sql_Exec(LSqlConn, Ret, tmpSQL, , sqlTran)
                    If Not Ret Then DodajInfoWindykacjaWezwanie = "Bład dodania opisu zadania windykacyjnego"
                End If
                If Ret Then
                    'dodawanie powstania opisu powstania windykacji
                    tmpSQL = "INSERT INTO [dbo].[zd_Historia] " _
                    & "(zdh_Id,zdh_IdZadania,zdh_Operator,zdh_Opis,zdh_Data) VALUES (" _
                    & NewHisId.ToString & "," & NewZadId.ToString & "," & Myconn.GTUserId.ToString & ",'Utworzono obiekt'," & dt2str(DateTime.Now, Daty2StrEnum.Dt2StrSQLCzas) & ")"
                    Ret = sql_Exec(LSqlConn, Ret, tmpSQL, , sqlTran)
                    If Not Ret Then DodajInfoWindykacjaWezwanie = "Bład dodania opisu zadania windykacyjnego"
                End If
                If Ret Then
                    tmpSQL = ""
                    For Each FakRow As System.Data.DataRow In NalPoz
                        ' As in the informational variant, only rows with nzf_Typ 39 get a task
                        ' link, while the event's settlements cover every row.
                        If FakRow.Item("nzf_Typ") = 39 Then
                            tmpSQL &= "INSERT INTO [dbo].[zd_Rozrachunek] (zdr_Id,zdr_IdZadania,zdr_IdRozrachunku) VALUES (" & NewRozrchId.ToString & "," & NewZadId.ToString & "," & FakRow.Item("dok_Id").ToString & ")" & NewLine(1)
                            NewRozrchId += 1
                        End If
                    Next
                    Ret = sql_Exec(LSqlConn, Ret, tmpSQL, , sqlTran)
                    If Not Ret Then DodajInfoWindykacjaWezwanie = "Bład dodania rozrachunku zadania windykacyjnego"
                End If
                ' Cleared after commit or rollback, so the following Try block rolls back only
                ' after an exception.
                If Ret Then
                    sqlTran.Commit()
                Else
                    sqlTran.Rollback()
                End If
                sqlTran = Nothing
            Catch ex As Exception
                DodajInfoWindykacjaWezwanie &= " BŁĄD. Opis błędu: " & ex.Message
            End Try
            Try
                If Not sqlTran Is Nothing Then sqlTran.Rollback()
            Catch ex As Exception
            End Try
            Return DodajInfoWindykacjaWezwanie
        End Function

        ''' <summary>
        ''' Returns a comma-prefixed fragment only when Dt has a column matching Pole, compared
        ''' case-insensitively under the current culture, and an empty string otherwise. With no
        ''' Wartosc it returns the column name; otherwise it returns Wartosc. A caller asks once for
        ''' the name and once for the value, so a column missing from the table drops out of both
        ''' lists together.
        ''' </summary>
        Private Function DodajJakWystepujePole(ByVal Dt As DataTable, ByVal Pole As String, Optional Wartosc As String = "") As String
            DodajJakWystepujePole = ""
            Dim Wyst As Boolean = False
            For Each kol As DataColumn In Dt.Columns
                If kol.ColumnName.Equals(Pole, StringComparison.CurrentCultureIgnoreCase) Then
                    Wyst = True
                    Exit For
                End If
            Next
            If Wyst Then
                ' An empty Wartosc cannot be emitted as a value. In that case the column name is
                ' returned instead.
                If String.IsNullOrEmpty(Wartosc) Then
                    DodajJakWystepujePole = "," & Pole
                Else
                    DodajJakWystepujePole = "," & Wartosc
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' A field holder whose ids default to -1 and whose DokumentId list is created with each
    ''' instance, so it is never Nothing. MoznaLaczyc starts as True.
    ''' </summary>
    Friend Class cDokumWysylka
        Public KhId As Integer = -1
        Public WzorzecHtmlId As Integer = -1
        Public DokumentId As New List(Of Integer)
        Public KontoEmailId As Integer = -1
        Public MoznaLaczyc As Boolean = True
    End Class
End Class
