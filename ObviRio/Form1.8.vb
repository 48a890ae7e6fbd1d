' Builds an XML invoice file for one sales document and saves it to the given path. It reads the
' issuer's address, bank account and the document's custom fields with one SQL query, and loads
' the counterparty through the InsERT manager that Myconn.Navireo selects. It then appends fixed
' header segments, one ZZ1EFAPOZ segment per document item, one ZZ1EFAVAT segment per VAT row and
' a closing ZZ1EFASUM segment under a single root element. Many elements are created empty so that
' every segment keeps its full element order. The result is an empty string on success or a Polish
' error message, and the counterparty and goods COM objects are closed and released before
' returning.
Imports System.Xml
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns "" when the file was saved; any other value is an error text, either from an early
    ''' check or from the catch around the whole build.
    ''' </summary>
    Private Function GenerujZalacznikDokTORVADOR(ByVal sNazwaPliku As String, ByVal oDok As InsERT.SuDokument) As String
        ' Only the catch block changes this value, so reaching the final Return without an
        ' exception means success.
        Dim sWynik As String = ""
        Dim oPoz As InsERT.SuPozycja
        Dim oKntr As InsERT.Kontrahent = Nothing
        Dim oTw As InsERT.Towar = Nothing
        Dim iDokId As Integer
        Dim dtDokSQL As New DataTable
        Dim oDokSQL As DataRow
        Dim dDataDok, dDataWystDupl As Date
        Dim iIlePozycji As Integer
        Dim xmlDoc As XmlDocument
        Dim xmlDeclar As XmlDeclaration = Nothing
        Dim ilerate As Integer
        Dim oXmlElemGlowny As XmlElement = Nothing
        Dim oXmlElemZaglowek As XmlElement = Nothing
        Dim oXmlElemPozycja As XmlElement = Nothing
        Dim oXmlElemVat As XmlElement = Nothing
        Dim oXmlElemSum As XmlElement = Nothing
        Dim sNazwa As String
        Dim sNazwa1, sNazwa2, sRateSymbol As String
        Dim sNazwaTow, sOpisTow As String
        Dim sVer As String
        Dim sNrRef As String
        Dim xmlProc As XmlProcessingInstruction
        Dim sKodOdbiorcySapTORVADOR, sTechOpis As String
        Dim sBDO As String
        Dim decTmp As Decimal

        Dim iPozTmp As Integer
        Dim sZamk, sNrTransportu As String

        xmlDoc = New XmlDocument()
        ' A DBNull identifier stops the method before any query runs or any COM object is loaded.
        If Not IsDBNull(oDok.Identyfikator) Then
            iDokId = oDok.Identyfikator
        Else
            Return "Błąd przekazanego dokumentu wygląda na pusty"
        End If


        ' One row joins the issuer address (adr_TypAdresu 8), the subject row with id 1, and its
        ' primary bank account. It also joins the custom-field view row for this document, the
        ' payer address history and the dictionary entry referenced by pwd_Fk01 (exposed as
        ' PoleTech). The CASE columns prefer the bank account chosen on the document and fall back
        ' to the primary account when the document has none.
        Dim sSqlOdbiDok As String = "SELECT adr_NazwaPelna, adr_Telefon, adr_faks, adr_Adres, Adr_kod, adr_Miejscowosc, adr_NIP, pd_Regon, pd_Email, pd_WWW, pd_NrKRS As KRS, pd_NrBDO As BDO, CASE WHEN RD.rb_id IS NULL THEN RP.rb_Numer ELSE RD.rb_Numer END as DokBankNr,
                                                                CASE WHEN RD.rb_id IS NULL THEN RP.rb_Bank ELSE RD.rb_Bank END as DokBankBank, H.adrh_Adres, SW.sw_nazwa as PoleTech, D.*
                                                                FROM dbo.adr__Ewid A WITH (NOLOCK) INNER JOIN pd__Podmiot P On P.pd_id=1 INNER JOIN dbo.rb__RachBankowy RP ON (RP.rb_TypObiektu=0 And RP.rb_podstawowy=1)
                                                                INNER JOIN dbo.vwPolaWlasne_Dokument D WITH (NOLOCK) ON D.dok_id=" & iDokId.ToString & " LEFT JOIN dbo.rb__RachBankowy RD ON (D.dok_NrRachunkuBankowegoPdm=RD.rb_id) 
                                                                LEFT JOIN dbo.adr_Historia H WITH (NOLOCK) ON H.adrh_id=D.dok_PlatnikAdreshId
                                                                LEFT JOIN dbo.sl_Wlasny SW WITH (NOLOCK) ON SW.sw_id=D.pwd_Fk01
                                                                WHERE adr_TypAdresu=8"
        ' A failed select and an empty result are both reported the same way; all later reads use
        ' only the first row.
        If Not Wspolne_RALSAZA.sql_Select(Myconn.SqlConn, True, dtDokSQL, sSqlOdbiDok, Nothing, Nothing, 1500, Nothing) OrElse dtDokSQL.Rows.Count = 0 Then
            Return "Błąd odczytu danych podmiotu/banku z dokumentu"
        End If

        Try
            oDokSQL = dtDokSQL.Rows(0)

            ' The BDO number ends up in POLE_TECH2 of the header; null and empty both become "".
            If oDokSQL IsNot Nothing AndAlso Not IsDBNull(oDokSQL("BDO")) AndAlso Not String.IsNullOrEmpty(oDokSQL("BDO").ToString) Then
                sBDO = oDokSQL("BDO").ToString
            Else
                sBDO = ""
            End If


            'dane kontrahenta/płatnika z dokumentu
            If Not IsDBNull(oDok.KontrahentId) Then
                If Myconn.Navireo Then
                    oKntr = oNav.KontrahenciManager.WczytajKontrahentaWg(oDok.KontrahentId, InsERT.KontrahentParamWyszukEnum.gtaKontrahentWgIdentyfikatora)
                Else
                    oKntr = oSGT.KontrahenciManager.WczytajKontrahentaWg(oDok.KontrahentId, InsERT.KontrahentParamWyszukEnum.gtaKontrahentWgIdentyfikatora)
                End If
            Else
                Return "Brak danych kontrahenta na dokumencie"
            End If
            'numer dokumentu
            sNrRef = oDok.NumerPelny



            ' Order of these steps matters: the stylesheet instruction is prepended first, then
            ' the declaration is inserted before it, so the declaration is the document's first
            ' node as XML requires, and the root element appended next follows both.
            xmlDeclar = xmlDoc.CreateXmlDeclaration("1.0", "utf-8", "no")
            xmlProc = xmlDoc.CreateProcessingInstruction("xml-stylesheet", "type=""text/xsl"" href=""xsl.xsl""")
            xmlProc = xmlDoc.PrependChild(xmlProc)
            xmlDoc.InsertBefore(xmlDeclar, xmlProc)
            'Dokument_Edi
            oXmlElemGlowny = xmlDoc.CreateElement("ns0:ZEFAKT01", "http://bonair.eInvoice.1")
            xmlDoc.AppendChild(oXmlElemGlowny)

            Dim dDataDokDupl As Date


            ' A missing duplicate date becomes 1900-01-01, which is below the 2010 threshold used
            ' for TYP_FK and DATA_WYST_DUPL, so such a document is typed "O" and gets an empty
            ' duplicate date.
            If IsDBNull(oDokSQL("pwd_Data01")) Then
                dDataDokDupl = New Date(1900, 1, 1)
            Else
                dDataDokDupl = oDokSQL("pwd_Data01")
            End If


            Dim sNrZam, sOpisZam As String
            Dim strCurArr() As String


            ' Backslashes are treated as slashes, and the second segment becomes the order
            ' description. For example, "ZAM/ABC/1" gives sOpisZam "ABC" while sNrZam keeps the
            ' whole trimmed text; a value without a slash gives "".
            If IsDBNull(oDokSQL("pwd_Tekst03")) Then
                sNrZam = "" : sOpisZam = ""
            Else
                sNrZam = oDokSQL("pwd_Tekst03").ToString.Trim
                strCurArr = sNrZam.Replace("\", "/").Split("/"c)
                sOpisZam = If(strCurArr.Length > 1, strCurArr(1), "")
            End If


            Dim sNrUmowa, sNrUmowa2 As String

            ' The second value needs at least three segments and joins the second and third. For
            ' example, "U/12/7" gives "12/7", "U/12" gives "", and segments after the third are
            ' dropped.
            If IsDBNull(oDokSQL("pwd_Tekst01")) Then
                sNrUmowa = "" : sNrUmowa2 = ""
            Else
                sNrUmowa = oDokSQL("pwd_Tekst01").ToString.Trim
                strCurArr = sNrUmowa.Replace("\", "/").Split("/"c)
                sNrUmowa2 = If(strCurArr.Length > 2, strCurArr(1) & "/" & strCurArr(2), "")
            End If


            If IsDBNull(oDokSQL("PoleTech")) Then
                sTechOpis = ""
            Else
                sTechOpis = oDokSQL("PoleTech").ToString.Trim
            End If

            If IsDBNull(oDokSQL("pwd_Tekst04")) Then
                sNrTransportu = ""
            Else
                sNrTransportu = oDokSQL("pwd_Tekst04").ToString.Trim
            End If

            If IsDBNull(oDokSQL("pwd_Tekst05")) Then
                sZamk = ""
            Else
                sZamk = oDokSQL("pwd_Tekst05").ToString.Trim
            End If


            ' Counterparty attribute read by its display name; a null value becomes "" and is
            ' later cut to 10 characters for O_ZAKLAD.
            If IsDBNull(oKntr.Item("1.KOD ODBIORCY SAP TORVADOR")) Then
                sKodOdbiorcySapTORVADOR = ""
            Else
                sKodOdbiorcySapTORVADOR = oKntr.Item("1.KOD ODBIORCY SAP TORVADOR").ToString.Trim
            End If

            'nagłówek dokumentu
            oXmlElemZaglowek = oXmlElemGlowny.AppendChild(xmlDoc.CreateElement("EDI_DC40"))


            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("MANDT"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("DOCNUM"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("DOCREL"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("STATUS"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("DIRECT"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("OUTMOD"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("IDOCTYP"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("MESTYP"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("STDMES"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("SNDPOR"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("SNDPRT"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("SNDPRN"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("RCVPOR"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("RCVPRT"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("RCVPRN"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("CREDAT"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("CRETIM"))

            'nagłówek dodatkowy
            oXmlElemZaglowek = oXmlElemGlowny.AppendChild(xmlDoc.CreateElement("ZZ1EFACTRL"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("STAT_FK"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("REC_ID"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("IDOC_ID"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("DATA_OTRZYM_FK"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("CZAS_OTRZYM_FK"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("DATA_WYSL_FK")).AppendChild(xmlDoc.CreateTextNode(Date.Now.ToString("yyyyMMdd")))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("CZAS_WYSL_FK")).AppendChild(xmlDoc.CreateTextNode(Date.Now.ToString("HHmmss")))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("STR_KOD_WYST")).AppendChild(xmlDoc.CreateTextNode("1250"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("STR_KOD_ODB")).AppendChild(xmlDoc.CreateTextNode("1404"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("ILOSC_POZ_FK")).AppendChild(xmlDoc.CreateTextNode(oDok.Pozycje.Liczba.ToString))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("ILOSC_VAT_FK")).AppendChild(xmlDoc.CreateTextNode(oDok.PozycjeVat.Liczba.ToString))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("CTRL_SUM_1"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("CTRL_SUM_2"))

            'Dane_naglowkowe_FK //U
            oXmlElemZaglowek = oXmlElemGlowny.AppendChild(xmlDoc.CreateElement("ZZ1EFANAGL"))
            ' "KFS" is removed before "FS", so "KFS 7" becomes "7"; in the other order it would
            ' leave "K7". Spaces are dropped last, so "FS 123/A" gives "123/A".
            sVer = sNrRef.Replace("KFS", "").Replace("FS", "").Replace(" ", "")

            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("NR_FK")).AppendChild(xmlDoc.CreateTextNode(sVer)) ' Nr_Faktury  //U
            ' "O" is written when the duplicate date is before 2010, including the 1900 value used
            ' for a missing date; any later date gives "D".
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("TYP_FK")).AppendChild(xmlDoc.CreateTextNode(If(dDataDokDupl < New Date(2010, 1, 1), "O", "D"))) 'Typ_FK  //U
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("WALUTA")).AppendChild(xmlDoc.CreateTextNode(oDok.WalutaSymbol)) 'Waluta  //U
            dDataDok = oDok.DataWystawienia
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("DATA_WYST")).AppendChild(xmlDoc.CreateTextNode(dDataDok.ToString("yyyyMMdd"))) 'Data_wyst  //U
            ' dDataDok is reused: it held the issue date above and now holds the delivery end date
            ' written as DATA_SPRZED.
            dDataDok = oDok.DataZakonczeniaDostawy
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("DATA_SPRZED")).AppendChild(xmlDoc.CreateTextNode(dDataDok.ToString("yyyyMMdd"))) 'Data_Sprzed  //U
            ' The duplicate date is written only when it is after 2010-01-01; otherwise the
            ' element stays empty so the element order is unchanged.
            If dDataDokDupl > New Date(2010, 1, 1) Then
                oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("DATA_WYST_DUPL")).AppendChild(xmlDoc.CreateTextNode(dDataDokDupl.ToString("yyyyMMdd"))) 'Data_wyst_dupl  //U
            Else
                oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("DATA_WYST_DUPL")) 'Data_wyst_dupl  //U
            End If


            ' Supplier code comes from configuration, not from the document; Strings.Left returns
            ' the whole text when it is shorter than the limit.
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("S_KOD_DOST")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(konfMailing.VStr5.Trim, 15)))

            ' CR is removed and LF becomes a space, so a CRLF line break turns into one space. The
            ' later Replace of double spaces is a single pass, so a run of four spaces still
            ' leaves two.
            sNazwa = If(IsDBNull(oDokSQL("adr_NazwaPelna")), "", oDokSQL("adr_NazwaPelna").ToString.Replace(vbCr, "").Replace(vbLf, " ").Trim)
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("S_NAZWA_1")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa.Replace("  ", " "), 150)))
            sNazwa = If(IsDBNull(oDokSQL("adr_Adres")), "", oDokSQL("adr_Adres").ToString.Trim)
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("S_ULICA")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa, 50)))
            sNazwa = If(IsDBNull(oDokSQL("Adr_kod")), "", oDokSQL("Adr_kod").ToString.Trim)
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("S_KOD_POCZT")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa, 10)))
            sNazwa = If(IsDBNull(oDokSQL("adr_Miejscowosc")), "", oDokSQL("adr_Miejscowosc").ToString.Trim)
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("S_MIEJSC")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa, 50)))
            sNazwa = If(IsDBNull(oDokSQL("adr_NIP")), "", oDokSQL("adr_NIP").ToString.Trim)
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("S_NIP")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa, 15)))
            sNazwa = If(IsDBNull(oDokSQL("adr_Telefon")), "", oDokSQL("adr_Telefon").ToString.Trim)
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("S_TEL")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa, 20)))
            sNazwa = If(IsDBNull(oDokSQL("adr_faks")), "", oDokSQL("adr_faks").ToString.Trim)
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("S_FAX")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa, 20)))

            sNazwa = If(IsDBNull(oDokSQL("DokBankBank")), "", oDokSQL("DokBankBank").ToString.Trim)
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("S_BANK_NAZWA")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa, 50)))
            ' Spaces are removed from the account number before it is cut to 30 characters, so
            ' grouped digits are not lost to the limit.
            sNazwa = If(IsDBNull(oDokSQL("DokBankNr")), "", oDokSQL("DokBankNr").ToString.Trim.Replace(" ", ""))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("S_BANK_KONTO")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa, 30)))
            ' The split-payment bank fields, the warehouse and the attachment elements are always
            ' empty.
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("S_BANK_NAZWA_MPP"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("S_BANK_KONTO_MPP"))

            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("S_MAGAZYN"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("S_ZALACZNIK"))

            ' The issuer name is written here as S_BRANZ_IN and again in the totals segment as
            ' WYSTAWIL_IN.
            sNazwa = If(IsDBNull(oDok.Wystawil), "", oDok.Wystawil)
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("S_BRANZ_IN")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa, 50)))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("S_ZAMOWIENIE")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sZamk, 10)))

            ' The counterparty symbol, cut to 15 characters, becomes the receiver code.
            sNazwa = If(IsDBNull(oKntr.Symbol), "", oKntr.Symbol)
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("O_KOD_ODBIORCY")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa, 15)))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("O_ZAKLAD")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sKodOdbiorcySapTORVADOR, 10)))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("O_GR_ZAOP")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sOpisZam, 10)))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("O_ZAM_IN")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNrZam, 50)))

            ' Both parts are reset before the split helper runs and are read after it; each part
            ' is cut to 110 characters.
            sNazwa = If(IsDBNull(oKntr.NazwaPelna), "", oKntr.NazwaPelna)
            sNazwa1 = ""
            sNazwa2 = ""
            PodzielNazweTORVADOR(sNazwa1, sNazwa2, sNazwa)
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("O_NAZWA_1")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa1, 110)))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("O_NAZWA_2")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa2, 110)))

            ' The street comes from the payer address history row of the query, while postcode,
            ' city and NIP come from the loaded counterparty object.
            sNazwa = If(IsDBNull(oDokSQL("adrh_Adres")), "", oDokSQL("adrh_Adres").ToString.Trim)
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("O_ULICA")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa, 50)))
            sNazwa = If(IsDBNull(oKntr.KodPocztowy), "", oKntr.KodPocztowy)
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("O_KOD_POCZT")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa, 10)))
            sNazwa = If(IsDBNull(oKntr.Miejscowosc), "", oKntr.Miejscowosc)
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("O_MIEJSC")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa, 50)))
            sNazwa = If(IsDBNull(oKntr.NIP), "", oKntr.NIP)
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("O_NIP")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa, 15)))

            ' NR_PROTOKOLU gets the whole contract text, and KOMORA gets only the second and third
            ' segments derived earlier.
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("NR_PROTOKOLU")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNrUmowa, 30)))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("KOMORA")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNrUmowa2, 20)))

            ' POLE_TECH1 holds the dictionary name joined through pwd_Fk01, and POLE_TECH2 holds
            ' the BDO number; the other two are empty.
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("POLE_TECH1")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sTechOpis, 20)))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("POLE_TECH2")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sBDO, 20)))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("POLE_TECH3"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("POLE_TECH4"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("CTRL_SUM_1"))
            oXmlElemZaglowek.AppendChild(xmlDoc.CreateElement("CTRL_SUM_2"))


            'pozycje dokumentu
            iIlePozycji = oDok.Pozycje.Liczba
            ' Items are read by a 1-based index up to Pozycje.Liczba; a document with no items
            ' produces no item segments and the loop body never runs.
            For ilerate = 1 To iIlePozycji
                oXmlElemPozycja = oXmlElemGlowny.AppendChild(xmlDoc.CreateElement("ZZ1EFAPOZ"))
                oPoz = oDok.Pozycje.Element(ilerate)
                sNazwa = If(IsDBNull(oPoz.Lp), "", oPoz.Lp.ToString)
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("NR_POZ")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa, 50)))
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("IND_TOWAR_AX"))
                Dim sOpisJM As String = ""
                Dim Kom_AX As String = ""
                oTw = Nothing
                ' One-off services and lines without a goods id take their name, description and
                ' PKWiU from the one-off service fields. Only goods lines put the line comment
                ' into Kom_AX and load the goods object.
                If oPoz.UslugaJednorazowa OrElse IsDBNull(oPoz.TowarId) Then
                    sNazwaTow = If(IsDBNull(oPoz.UslJednNazwa), "", oPoz.UslJednNazwa)
                    sOpisTow = If(IsDBNull(oPoz.Opis), "", oPoz.Opis)
                    sRateSymbol = If(IsDBNull(oPoz.UslJednPKWiU), "", oPoz.UslJednPKWiU)
                Else    'towar !!!
                    sNazwaTow = If(IsDBNull(oPoz.TowarNazwa), "", oPoz.TowarNazwa)
                    sOpisTow = If(IsDBNull(oPoz.TowarOpis), "", oPoz.TowarOpis)
                    sRateSymbol = If(IsDBNull(oPoz.TowarPKWiU), "", oPoz.TowarPKWiU)
                    Kom_AX = If(IsDBNull(oPoz.Opis), "", oPoz.Opis.ToString.Trim)

                    ' The goods object is loaded only to read the unit description attribute. Any
                    ' failure during the load or the read is swallowed and leaves sOpisJM empty,
                    ' so JM_OPIS falls back to the unit symbol.
                    Try


                        If Not IsDBNull(oPoz.TowarId) Then
                            If Myconn.Navireo Then
                                oTw = oNav.TowaryManager.WczytajTowarWg(oPoz.TowarId, InsERT.TowarParamWyszukEnum.gtaTowarWgIdentyfikatora)
                            Else
                                oTw = oSGT.TowaryManager.WczytajTowarWg(oPoz.TowarId, InsERT.TowarParamWyszukEnum.gtaTowarWgIdentyfikatora)
                            End If

                            If Not IsDBNull(oTw.Item("OPIS JM TORVADOR")) Then
                                sOpisJM = oTw.Item("OPIS JM TORVADOR").ToString.Trim
                            End If
                        End If

                    Catch ex As Exception
                        sOpisJM = ""
                    End Try
                End If
                ' Name and description are joined with one space and then split into two parts of
                ' at most 130 characters. A split result of zero or less makes the code fall back
                ' to the name and the description as the two parts.
                sVer = sNazwaTow & " " & sOpisTow


                sNazwa2 = "" : sNazwa1 = ""
                If Wspolne_RALSAZA.PodzielStringSlowazTrim(sVer.Trim, sNazwa1, sNazwa2, 130) <= 0 Then
                    sNazwa1 = sNazwaTow
                    sNazwa2 = sOpisTow
                End If

                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("NAZWA_TOWAR_AX_1")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa1.Trim, 130)))
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("NAZWA_TOWAR_AX_2")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa2.Trim, 130)))

                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("IND_MAT_SAP"))
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("OPIS_MAT_SAP"))
                ' The transport number is document-level data, so every item segment repeats the
                ' same NR_ZAM.
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("NR_ZAM")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNrTransportu, 20)))

                ' The line comment goes into POZ_ZAM only when the configuration flag VBool6 is
                ' set and the comment is not empty; otherwise an empty element keeps the order.
                If konfMailing.VBool6 AndAlso Not String.IsNullOrEmpty(Kom_AX) Then
                    oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("POZ_ZAM")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(Kom_AX.Trim, 20)))
                Else
                    oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("POZ_ZAM"))
                End If

                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("NR_DP"))
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("POZ_DP"))

                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("JM_SAP"))
                sNazwa = If(IsDBNull(oPoz.Jm), "", oPoz.Jm)
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("JM_AX")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sNazwa, 10)))
                ' The unit description prefers the goods attribute; when it is empty, the unit
                ' symbol from JM_AX is repeated, cut to 15 characters.
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("JM_OPIS")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(If(String.IsNullOrEmpty(sOpisJM), sNazwa, sOpisJM), 15)))
                ' A missing quantity counts as 1. The four-decimal format follows the current
                ' culture, and replacing a comma with a dot makes 2,5 come out as "2.5000" on a
                ' comma-decimal system.
                decTmp = If(IsDBNull(oPoz.IloscJm), 1, oPoz.IloscJm)
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("ILOSC")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(decTmp.ToString("0.0000").Replace(",", "."), 20)))
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("PKWIU")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sRateSymbol, 15)))


                decTmp = If(IsDBNull(oPoz.CenaNettoPrzedRabatem), 0, oPoz.CenaNettoPrzedRabatem)
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("CENA_NETTO_PRZED_RABAT")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(decTmp.ToString("0.0000").Replace(",", "."), 15)))


                ' The discount uses the default number text without fixed decimals, cut to 5
                ' characters; for example, 12.5 becomes "12.5".
                decTmp = If(IsDBNull(oPoz.RabatProcent), 0, oPoz.RabatProcent)
                sVer = decTmp.ToString.Replace(",", ".")
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("RABAT_PROC")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sVer, 5)))
                decTmp = If(IsDBNull(oPoz.CenaNettoPoRabacie), 0, oPoz.CenaNettoPoRabacie)
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("CENA_NETTO_PO_RABAT")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(decTmp.ToString("0.0000").Replace(",", "."), 15)))
                decTmp = If(IsDBNull(oPoz.WartoscNettoPoRabacie), 0, oPoz.WartoscNettoPoRabacie)
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("WART_NETTO")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(decTmp.ToString("0.0000").Replace(",", "."), 15)))
                decTmp = If(IsDBNull(oPoz.WartoscVatPoRabacie), 0, oPoz.WartoscVatPoRabacie)
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("VAT_KWOTA")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(decTmp.ToString("0.0000").Replace(",", "."), 15)))
                ' The rate gets a percent sign and is cut to 3 characters; for example, a rate
                ' whose text is "23" gives "23%", and "8" gives "8%".
                decTmp = If(IsDBNull(oPoz.VatProcent), 0, oPoz.VatProcent)
                sVer = decTmp.ToString.Replace(",", ".") & "%"
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("VAT_PROC")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sVer, 3)))
                decTmp = If(IsDBNull(oPoz.WartoscBruttoPoRabacie), 0, oPoz.WartoscBruttoPoRabacie)
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("WART_BRUTTO")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(decTmp.ToString("0.0000").Replace(",", "."), 15)))
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("NR_WZ"))
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("POLE_TECH1"))
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("POLE_TECH2"))
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("CTRL_SUM_1"))
                oXmlElemPozycja.AppendChild(xmlDoc.CreateElement("CTRL_SUM_2"))

                ' The goods object is closed and released after each item and set to Nothing, so
                ' the final cleanup only sees it when an exception left the loop after a load.
                If oTw IsNot Nothing Then
                    Try
                        oTw.Zamknij()
                        Runtime.InteropServices.Marshal.ReleaseComObject(oTw)
                        oTw = Nothing
                    Catch ex As Exception
                    End Try
                End If
            Next

            'info o Vatach
            For Each oSuVat As InsERT.SuVat In oDok.PozycjeVat
                ' VAT_PROC here holds the bare rate cut to 3 characters, while VAT_KOD holds the
                ' same rate with "%" cut to 10, so a rate whose text is "23" gives "23" and "23%".
                oXmlElemVat = oXmlElemGlowny.AppendChild(xmlDoc.CreateElement("ZZ1EFAVAT"))
                decTmp = If(IsDBNull(oSuVat.VatProcent), 0, oSuVat.VatProcent)
                sVer = decTmp.ToString.Replace(",", ".") & "%"
                oXmlElemVat.AppendChild(xmlDoc.CreateElement("VAT_PROC")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(decTmp.ToString.Replace(",", "."), 3)))
                oXmlElemVat.AppendChild(xmlDoc.CreateElement("VAT_KOD")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sVer, 10)))
                decTmp = If(IsDBNull(oSuVat.WartoscNetto), 0, oSuVat.WartoscNetto)
                oXmlElemVat.AppendChild(xmlDoc.CreateElement("VAT_NETTO")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(decTmp.ToString("0.0000").Replace(",", "."), 15)))
                decTmp = If(IsDBNull(oSuVat.WartoscVat), 0, oSuVat.WartoscVat)
                oXmlElemVat.AppendChild(xmlDoc.CreateElement("VAT_KWOTA")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(decTmp.ToString("0.0000").Replace(",", "."), 15)))

                decTmp = If(IsDBNull(oSuVat.WartoscBrutto), 0, oSuVat.WartoscBrutto)
                oXmlElemVat.AppendChild(xmlDoc.CreateElement("VAT_BRUTTO")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(decTmp.ToString("0.0000").Replace(",", "."), 15)))

                oXmlElemVat.AppendChild(xmlDoc.CreateElement("VAT_W_PLN"))

                oXmlElemVat.AppendChild(xmlDoc.CreateElement("CTRL_SUM_1"))
                oXmlElemVat.AppendChild(xmlDoc.CreateElement("CTRL_SUM_2"))
            Next


            'sumy
            oXmlElemSum = oXmlElemGlowny.AppendChild(xmlDoc.CreateElement("ZZ1EFASUM"))

            ' Document totals are written with the same four-decimal, dot-separated format as the
            ' item amounts, and a missing value becomes 0.
            decTmp = If(IsDBNull(oDok.WartoscNetto), 0, oDok.WartoscNetto)
            oXmlElemSum.AppendChild(xmlDoc.CreateElement("WART_NETTO")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(decTmp.ToString("0.0000").Replace(",", "."), 15)))
            decTmp = If(IsDBNull(oDok.WartoscVat), 0, oDok.WartoscVat)
            oXmlElemSum.AppendChild(xmlDoc.CreateElement("VAT_KWOTA")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(decTmp.ToString("0.0000").Replace(",", "."), 15)))
            decTmp = If(IsDBNull(oDok.WartoscBrutto), 0, oDok.WartoscBrutto)
            oXmlElemSum.AppendChild(xmlDoc.CreateElement("WART_BRUTTO")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(decTmp.ToString("0.0000").Replace(",", "."), 15)))

            oXmlElemSum.AppendChild(xmlDoc.CreateElement("KURS_WALUTY"))
            oXmlElemSum.AppendChild(xmlDoc.CreateElement("DATA_PRZEL_KURSU"))

            oXmlElemSum.AppendChild(xmlDoc.CreateElement("VAT_W_PLN"))

            ' The document-level discount is always written as "0.0000".
            oXmlElemSum.AppendChild(xmlDoc.CreateElement("RABAT_KON")).AppendChild(xmlDoc.CreateTextNode("0.0000"))
            sRateSymbol = ""
            sVer = ""
            ' The amount due, with 0 when missing, controls the payment terms below and is also
            ' the amount written in words.
            decTmp = If(IsDBNull(oDok.KwotaDoZaplaty), 0, oDok.KwotaDoZaplaty)

            ' Payment terms are written only when a credit amount is positive, a credit term is
            ' set and something is still due. The day count is the whole-day difference between
            ' term and issue date; a term 14 days after issue gives "Przelewem, 14 dni od daty
            ' otrzymania faktury" and DATA_PLAT in yyyyMMdd. Otherwise both elements stay empty.
            If oDok.PlatnoscKredytKwota > 0 AndAlso Not IsDBNull(oDok.PlatnoscKredytTermin) AndAlso decTmp > 0 Then
                dDataDok = oDok.PlatnoscKredytTermin
                dDataWystDupl = oDok.DataWystawienia
                iPozTmp = dDataDok.Subtract(dDataWystDupl).Days
                sRateSymbol = "Przelewem, " & iPozTmp.ToString & " dni od daty otrzymania faktury"
                sVer = dDataDok.ToString("yyyyMMdd")
            End If
            oXmlElemSum.AppendChild(xmlDoc.CreateElement("WARUNEK_PLAT")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sRateSymbol, 50)))
            ' sRateSymbol is cleared after use because the next step reuses it for the amount in
            ' words.
            sRateSymbol = ""
            oXmlElemSum.AppendChild(xmlDoc.CreateElement("DATA_PLAT")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sVer, 10)))

            ' The integer part goes to Formatowanie.LiczbaSlownie, and the fraction is appended as
            ' truncated hundredths. For example, 123.45 gives that call's text for 123 followed by
            ' " 45/100", while 123.00 gets no suffix. An amount beyond the Integer range makes
            ' CInt throw, which ends in the catch with an error message.
            sRateSymbol = Formatowanie.LiczbaSlownie(CInt(Int(decTmp))) & If(decTmp - Int(decTmp) > 0, " " & Int((decTmp - Int(decTmp)) * 100).ToString & "/100", "")
            oXmlElemSum.AppendChild(xmlDoc.CreateElement("KWOTA_SLOWNIE")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sRateSymbol, 100)))

            ' Remarks are cut to 150 characters, and the issuer name is cut to 50.
            sVer = If(IsDBNull(oDok.Uwagi), "", oDok.Uwagi)
            oXmlElemSum.AppendChild(xmlDoc.CreateElement("ADNOTACJE")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sVer, 150)))

            sVer = If(IsDBNull(oDok.Wystawil), "", oDok.Wystawil)
            oXmlElemSum.AppendChild(xmlDoc.CreateElement("WYSTAWIL_IN")).AppendChild(xmlDoc.CreateTextNode(Strings.Left(sVer, 50)))

            oXmlElemSum.AppendChild(xmlDoc.CreateElement("CTRL_SUM_1"))
            oXmlElemSum.AppendChild(xmlDoc.CreateElement("CTRL_SUM_2"))

            ' The file is written only after every segment is built, so an exception anywhere
            ' above leaves no new file from this run.
            xmlDoc.Save(sNazwaPliku)

        Catch ex As Exception
            ' Any exception from reading the query row, the InsERT objects or the XML building is
            ' turned into one error text with the exception message.
            sWynik = "Błąd generowania załącznika do dokumentu: " & ex.Message
        End Try

        ' Cleanup runs after both success and a caught exception. Errors from closing or releasing
        ' the COM objects are ignored so that they never replace the result text.
        If oKntr IsNot Nothing Then
            Try
                oKntr.Zamknij()
                Runtime.InteropServices.Marshal.ReleaseComObject(oKntr)
                oKntr = Nothing
            Catch ex As Exception
            End Try
        End If
        ' The goods object is normally already released inside the item loop; it is still set here
        ' only when an exception stopped that loop after a goods load.
        If oTw IsNot Nothing Then
            Try
                oTw.Zamknij()
                Runtime.InteropServices.Marshal.ReleaseComObject(oTw)
                oTw = Nothing
            Catch ex As Exception
            End Try
        End If

        Return sWynik
    End Function

End Class
