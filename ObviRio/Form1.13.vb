' Builds the SQL queries that pick which receivables and which invoices are due for automatic
' sending, and reports any KSeF outage periods active now. The two Shared builders fill a
' cZapytanieSQL with separate select, from, where and order parts, each assembled from
' configuration flags, and return it without running it. Both builders produce the same column
' list and aliases, so their rows share one shape. Custom field lookups through PodajNazwePola and
' flag lists from cIdFlag feed the email column and the filters. The outage check runs its own
' query and joins the rows into one message.
Partial Public Class Form1
  Inherits Form


  ''' <summary>
  ''' Selects receivables with an outstanding balance. When Przeterminowane is False, the payment
  ''' term must equal DtTermin; when it is True, the term must be on or before DtTermin.
  ''' </summary>
  Friend Shared Function DodajNaleznosciAutomatSQL (ByVal DtTermin As Date, ByVal Przeterminowane As Boolean) As cZapytanieSQL
    Dim oZapSQL As New cZapytanieSQL, bPolaEmail As PolaWlasne
    Dim oFlagi As New cIdFlag

    ' The flag list must be filled before the where clause is built, because its IdFlagSQLIN text
    ' is used in the flag filter further down.
    oFlagi.UzupelnijFlagi (Myconn.SqlConn, konfFS.VInt7, False)

    ' Nr is a constant 0, and MagId and dok_Typ fall back to 0, so that rows keep the invoice
    ' query's column shape even when no document is linked.
    oZapSQL.sSelect = "SELECT V.nzf_Id as dok_Id, K.kh_id as PlatnikId, V.nzf_Data as Data, " &
                    "ISNULL (V.dok_MagId,0) as MagId, ISNULL (D.dok_Typ,0) as dok_Typ, " &
                    "CAST (0 as int) as Nr, V.nzf_NumerPelny as Dokum, A.adr_Symbol as Symbol, " &
                    "A.adr_nazwa as Nazwa, A.adr_NIP as NIP, " & Environment.NewLine &
                    "V.naleznoscSplatyWalutaPierwotne as WartN, V.naleznoscSplatyWaluta as WartB, " &
                    "V.nzf_idWaluty as Waluta, " &
                    "V.nzf_TerminPlatnosci as Termin, V.DniSpoznienia as DniSp, naleznoscSplaty as PozostaloPLN, " &
                    "naleznoscSplatyPierwotne as NalPierwPLN, " & Environment.NewLine

    ' A value above -1000 counts as a configured custom field. If the field resolves, its value is
    ' used when it is non-empty; otherwise the query falls back to kh_Email when VBool1 is set, or
    ' to an empty string. For example, VBool1 True with VInt6 = -1000 gives just ISNULL
    ' (K.kh_Email,''). If neither option is set, the Email column is always empty.
    If konfNal.VBool1 Or konfNal.VInt6 > -1000 Then
      If konfNal.VInt6 > -1000 Then
        bPolaEmail = PodajNazwePola (konfNal.VInt6)
        If bPolaEmail.IDPola > -1000 Then
          oZapSQL.sSelect &= "CASE WHEN LEN (ISNULL (" & bPolaEmail.PoleSQL & ",''))>0 THEN ISNULL (" & bPolaEmail.PoleSQL & ",'') ELSE " & If (konfNal.VBool1, "ISNULL (K.kh_Email,'')", "''") & " END"
        Else
          oZapSQL.sSelect &= If (konfNal.VBool1, "ISNULL (K.kh_Email,'')", "''")
        End If
      Else
        oZapSQL.sSelect &= "ISNULL (K.kh_Email,'')"
      End If
    Else
      oZapSQL.sSelect &= "''"
    End If
    ' The eml_* columns and the flw, ksST and ksFD columns are typed constants (eml_WzorzecId is
    ' -1). The result table therefore has these columns with definite types, but this query never
    ' fills them.
    oZapSQL.sSelect &= " as Email, ISNULL (Ilosc,0) as Ilosc, DataOstWys, V.nzf_IdDokumentAuto, CAST ('' as nvarchar) As eml_Opis, ISNULL (kh_MaxWartKred, 0) as MaxKredyt, " &
                        "CAST (0 As bit) As eml_OpisJest, CAST ('' as nvarchar) as DokumZK, " &
                        NewLine (1) &
                        "CAST (0 as bit) As eml_PlikiJest, CAST ('' as nvarchar) As eml_Pliki, CAST (-1 as int) as eml_WzorzecId, CAST ('' as nvarchar) as eml_WzorzecNazwa, " &
                        "ISNULL (D.dok_PodTyp,0) as dok_PTyp, D.dok_KatId as KatId, D.dok_DefiniowalnyId as dok_Def, ISNULL (V.nzf_Typ,0) as nzf_Typ, " &
                        NewLine (1) &
                        "KS.ksefnr_NumerKSeF as KSeF_Nr, KS.ksefnr_DataNadania as KSeF_Dt, CAST (ISNULL (D.dok_StatusKSeF,0) as int) as KseFStatus, ISNULL (D.dok_FormaDokumentowania,0) as KSeFFormat, " &
                        NewLine (1) &
                        "D.dok_TerminWysylkiDoKSeF as KSeFTermin, CAST (null as image) as flw, CAST (null as image) as ksST, CAST (null as image) as ksFD"
    ' When VBool8 is True, the contractor comes from the document's recipient, falling back to the
    ' receivable's object, and the address is that contractor's address of type 1. When it is
    ' False, the address is the one linked to the receivable and the contractor is its object.
    ' Either way, D only matches when nzf_TypObiektu is 1.
    If konfFS.VBool8 Then
      oZapSQL.sFrom = "FROM dbo.vwFinanseRozrachunkiWgDokumentow AS V WITH (NOLOCK) " &
                      "LEFT JOIN dbo.dok__Dokument D WITH (NOLOCK) ON (D.dok_id=V.nzf_IdDokumentAuto AND V.nzf_TypObiektu=1) " &
                      "LEFT JOIN dbo.kh__Kontrahent K WITH (NOLOCK) ON K.kh_id=ISNULL (D.dok_OdbiorcaId,V.nzf_IdObiektu) " &
                      "LEFT JOIN dbo.adr__Ewid AS A WITH (NOLOCK) ON (K.kh_Id=A.adr_IdObiektu AND A.adr_TypAdresu=1) " & NewLine (1)
    Else
      oZapSQL.sFrom = "FROM dbo.vwFinanseRozrachunkiWgDokumentow AS V WITH (NOLOCK) " &
                      "LEFT JOIN dbo.dok__Dokument D WITH (NOLOCK) ON (D.dok_id=V.nzf_IdDokumentAuto AND V.nzf_TypObiektu=1) " &
                      "LEFT JOIN dbo.adr__Ewid AS A WITH (NOLOCK) ON V.nzf_IdAdresu=A.adr_Id " &
                      "LEFT JOIN dbo.kh__Kontrahent K WITH (NOLOCK) ON K.kh_id=V.nzf_IdObiektu " & NewLine (1)
    End If
    ' G counts successful sends of kind 2 per receivable and keeps the latest send time, giving
    ' Ilosc and DataOstWys. The invoice query uses kind 1 instead.
    oZapSQL.sFrom &= "LEFT JOIN dbo.pw_Dane P WITH (NOLOCK) ON (P.pwd_IdObiektu=K.kh_id AND P.pwd_TypObiektu=-12) " & NewLine (1) &
                    "LEFT JOIN [dbo].[ksef_NumerKSeF] KS WITH (NOLOCK) ON KS.ksefnr_Id=D.dok_NumerKSeFId " & NewLine (1) &
                    "LEFT JOIN (SELECT eml_DokId, Count (*) as Ilosc, MAX (eml_DateTime) as DataOstWys " &
                    "FROM dbo.ralsaza_LogWysylkiEmailNal " &
                    "WHERE eml_Rodzaj=2 AND eml_Status=1 " &
                    "GROUP by eml_DokId) G ON G.eml_DokId=V.nzf_Id "
    ' Rows with a zero or null remaining amount are dropped. Document type 5 is always excluded,
    ' and type 6 is excluded too when konfMailing.VBool1 is set. Example: with DtTermin on the
    ' 10th and Przeterminowane False, only terms on the 10th match; with True, every term up to
    ' the 10th matches.
    oZapSQL.sWhere = "WHERE V.nzf_TypObiektu=1 AND V.Rozliczenie IN (0, 1) AND V.nzf_Typ IN (39 ,40)" & If (konfNal.VBool4, " AND V.nzf_Status=1", "") & " AND ISNULL (naleznoscSplaty,0)<>0 " &
                      NewLine (1) &
                      "      AND ISNULL (D.dok_Typ,-1) NOT IN (5" & If (konfMailing.VBool1, ",6", "") & ")" & NewLine (1) &
                      "      AND V.nzf_TerminPlatnosci" & If (Przeterminowane, "<=", "=") & dt2str (DtTermin, Daty2StrEnum.Dt2StrSQLCast) & NewLine (1)
    ' This restricts rows to contractors with email consent, the same rule the invoice query
    ' applies.
    If konf.VBool1 Then oZapSQL.sWhere &= " AND K.kh_ZgodaEMail=1 " & NewLine (1)

    ' The fragment returned here is concatenated directly onto the clause, so it has to be empty
    ' or start with its own AND.
    oZapSQL.sWhere &= WybraneMagazyny ("V.dok_MagId", IdWiadomosciEnum.InfoNal, False) & " " & NewLine (1)
    ' This excludes rows by a custom field. When VInt3 is 0, only rows where the field is empty
    ' are kept. Otherwise, yes/no fields must be 0 or null, and other field types must not read
    ' NIE or 1 after UPPER.
    If konf.VInt2 > -1000 Then
      bPolaEmail = PodajNazwePola (konf.VInt2)
      If bPolaEmail.IDPola > -1000 Then
        If konf.VInt3 = 0 Then
          oZapSQL.sWhere &= " And LEN (ISNULL (CAST (" & bPolaEmail.PoleSQL & " As varchar),''))=0"
        Else
          If bPolaEmail.TypPola = TypyPol.Tak_Nie Then
            oZapSQL.sWhere &= " AND ISNULL (" & bPolaEmail.PoleSQL & ",0)=0"
          Else
            oZapSQL.sWhere &= " AND UPPER (ISNULL (CAST (" & bPolaEmail.PoleSQL & " as varchar),'')) NOT IN ('NIE','1')"
          End If
        End If
      End If
    End If

    ' VInt5 is a contractor feature id. When VInt8 is 1, contractors with that feature are kept;
    ' any other VInt8 value excludes them.
    If konfNal.VInt5 > 0 Then oZapSQL.sWhere &= " AND K.kh_id " & If (konfNal.VInt8 = 1, "", "NOT ") & "IN (SELECT ck_IdKhnt FROM dbo.kh_CechaKh WHERE ck_idCecha=" & konfNal.VInt5.ToString & ")" & NewLine (1)

    ' The flag filter applies only when konf.VBool8 is set and a flag source is configured, and it
    ' checks flag groups 4, 5 and 6.
    If konf.VBool8 AndAlso konfFS.VInt7 > 0 Then oZapSQL.sWhere &= " AND V.nzf_IdDokumentAuto IN (SELECT flw_IdObiektu FROM dbo.fl_Wartosc WHERE flw_IdGrupyFlag IN (4,5,6) AND flw_IdFlagi IN " & oFlagi.IdFlagSQLIN & " ) " & NewLine (1)

    ' This requires at least one address source, written as an OR group in parentheses. If VBool1
    ' is False and the field does not resolve, the group becomes (1=0) and no rows are returned.
    ' If VBool1 is True, kh_EMail alone is enough.
    If konfNal.VBool1 Or konfNal.VInt6 > -1000 Then
      oZapSQL.sWhere &= " AND ("
      If konfNal.VBool1 Then oZapSQL.sWhere &= "LEN (ISNULL (kh_EMail,''))>0"

      If konfNal.VInt6 > -1000 Then
        bPolaEmail = PodajNazwePola (konfNal.VInt6)
        If bPolaEmail.IDPola > -1000 Then oZapSQL.sWhere &= If (konfNal.VBool1, " OR ", "") & "LEN (ISNULL (" & bPolaEmail.PoleSQL & ",''))>0" Else oZapSQL.sWhere &= If (konfNal.VBool1, "", "1=0")
      End If
      oZapSQL.sWhere &= ")" & NewLine (1)
    End If
    ' Sorting by address name and symbol keeps each payer's receivables together, ordered by term.
    oZapSQL.sOrder = " ORDER BY A.adr_Nazwa, A.adr_Symbol, V.nzf_TerminPlatnosci"
    Return oZapSQL
  End Function


  ''' <summary>
  ''' Returns the undeleted KSeF status entries whose interval contains the server's current time;
  ''' an entry with no end date counts as open until 2099. Each entry becomes one line, with
  ''' ksefhs_Typ 0 to 3 mapped to Polish descriptions. The result is an empty string when no entry
  ''' is active or the select does not succeed.
  ''' </summary>
  Private Function CzyJestAwaraiaKSEF () As String
    Dim dtTemp As New DataTable, sTemp As String = ""

    Dim sSQL As String = "SELECT 'Dla daty: ' + Convert (varchar,GETDATE (),120) + ' Określono tryb awarii KSEF: ' + CASE ksefhs_Typ WHEN 0 THEN 'Prace Serwisowe' WHEN 1 THEN 'Awaria KSeF' WHEN 2 THEN 'Niedostępność KSeF' WHEN 3 THEN 'Wyłączenia działania KSeF' ELSE 'Powód Nieznany' END " & NewLine (1) &
                         vbTab & "+': '+Convert (varchar,ksefhs_DataOd,120)+' - '+ISNULL (Convert (varchar,ksefhs_DataDo,120),'') Powod" & NewLine (1) &
                         " FROM dbo.ksef_HistoriaStatusow WHERE ksefhs_Usunieto=0 AND GETDATE () " &
                         "BETWEEN ksefhs_DataOd AND ISNULL (ksefhs_DataDo,CAST ('2099/12/31' AS DATE)) ORDER BY ksefhs_DataOd, ksefhs_DataDo"
    If sql_Select (Myconn.SqlConn, True, dtTemp, sSQL, Nothing, Nothing, 1500, Nothing) AndAlso dtTemp.Rows.Count > 0 Then
      For Each row As DataRow In dtTemp.Rows
        ' A null or empty Powod is replaced with a fixed Polish text. The separator is only added
        ' between entries, so a single entry has no leading line break.
        sTemp += If (sTemp.Length > 0, NewLine (1), "") + If (Not IsDBNull (row ("Powod")) AndAlso Not String.IsNullOrEmpty (row ("Powod").ToString), row ("Powod"), "Powód przerwy nie znany")
      Next
    End If

    Return sTemp
  End Function

  ''' <summary>
  ''' Works in two modes. When bCzyWysylkaKSeF is True, it selects documents waiting for KSeF
  ''' submission; otherwise it selects invoices to email, with consent, address, send-count and
  ''' domain filters.
  ''' </summary>
  Friend Shared Function DodajFakturyAutomatSQL (ByVal DataFSgen As Date, ByVal bCzyWysylkaKSeF As Boolean) As cZapytanieSQL
    Dim oZapSQL As New cZapytanieSQL
    Dim bPolaEmail As PolaWlasne, oFlagi As New cIdFlag, sListaLimtow As String, lLimity As New List (Of String)


    ' The flag list comes from konfKsef.VInt8 in KSeF mode and from konfFS.VInt8 otherwise, and
    ' the KSeF mode flag is also passed on.
    oFlagi.UzupelnijFlagi (Myconn.SqlConn, If (bCzyWysylkaKSeF, konfKsef.VInt8, konfFS.VInt8), bCzyWysylkaKSeF)

    ' Entries may be separated by commas or semicolons. Spaces are removed, so "a.pl; b.com"
    ' becomes a.pl and b.com. Empty entries left by trailing separators are skipped later.
    If Not String.IsNullOrEmpty (konfFS.VStr6) Then
      sListaLimtow = konfFS.VStr6.Replace (" ", "").Replace (";", ",")
      lLimity = sListaLimtow.Split (","c).ToList
    End If

    ' Amounts are divided by the exchange rate and multiplied by the unit count, then rounded to 2
    ' places. For example, 430 at rate 4.30 per 1 unit gives 100.00. Termin reuses the issue date
    ' and DniSp is 0 to keep the receivables column set.
    oZapSQL.sSelect = "SELECT D.dok_id, K.kh_id as PlatnikId, D.dok_DataWyst as Data, D.dok_MagId as MagId, " &
                      "D.dok_Typ, D.dok_Nr as Nr, D.dok_NrPelny as Dokum, A.adr_Symbol as Symbol, A.adr_nazwa as Nazwa, A.adr_NIP as NIP, " &
                      "ROUND (D.dok_WartNetto/D.dok_WalutaKurs*D.dok_WalutaLiczbaJednostek,2) as WartN, " & NewLine (1) &
                      "ROUND (D.dok_WartBrutto/D.dok_WalutaKurs*D.dok_WalutaLiczbaJednostek,2) as WartB, " &
                      "D.dok_Waluta as Waluta, D.dok_DataWyst as Termin, " &
                      "0 as DniSp, D.dok_WartBrutto as PozostaloPLN, D.dok_WartNetto as NalPierwPLN," & NewLine (1)
    ' The Email column is chosen with the same custom field and kh_Email fallback rules as in the
    ' receivables query, but driven by konfFS.
    If konfFS.VBool1 Or konfFS.VInt6 > -1000 Then
      If konfFS.VInt6 > -1000 Then
        bPolaEmail = PodajNazwePola (konfFS.VInt6)
        If bPolaEmail.IDPola > -1000 Then oZapSQL.sSelect &= "CASE WHEN LEN (ISNULL (" & bPolaEmail.PoleSQL & ",''))>0 THEN ISNULL (" & bPolaEmail.PoleSQL & ",'') ELSE " & If (konfFS.VBool1, "ISNULL (K.kh_Email,'')", "''") & " END" Else oZapSQL.sSelect &= If (konfFS.VBool1, "ISNULL (K.kh_Email,'')", "''")
      Else
        oZapSQL.sSelect &= "ISNULL (K.kh_Email,'')"
      End If
    Else
      oZapSQL.sSelect &= "''"
    End If
    oZapSQL.sSelect &= " as Email, " &
                       "ISNULL (Ilosc,0) as Ilosc, DataOstWys, D.dok_id as nzf_IdDokumentAuto, " &
                       "CAST ('' as nvarchar) As eml_Opis, ISNULL (kh_MaxWartKred, 0) as MaxKredyt, " &
                       "CAST (0 As bit) As eml_OpisJest, CAST ('' as nvarchar) as DokumZK, " & NewLine (1) &
                       "CAST (0 as bit) As eml_PlikiJest, CAST ('' as nvarchar) As eml_Pliki, " &
                       "CAST (-1 as int) as eml_WzorzecId, CAST ('' as nvarchar) as eml_WzorzecNazwa, " &
                       "D.dok_PodTyp as dok_PTyp, D.dok_KatId as KatId, D.dok_DefiniowalnyId as dok_Def, " &
                       "CAST (0 as int) as nzf_typ, " & NewLine (1) &
                       "ksefnr_NumerKSeF as KSeF_Nr, ksefnr_DataNadania as KSeF_Dt, CAST (ISNULL (D.dok_StatusKSeF,0) as int) as KSeFStatus, ISNULL (D.dok_FormaDokumentowania,0) as KSeFFormat, " & NewLine (1) &
                       "D.dok_TerminWysylkiDoKSeF as KSeFTermin, CAST (null as image) as flw, CAST (null as image) as ksST, CAST (null as image) as ksFD"


    ' When the selected document list contains 2883584 outside KSeF mode, D becomes a union of
    ' documents and compensations with status 1 or 2. Compensation ids are negated, their type is
    ' 44 with MagId -5, and their rates are 1, so WartN and WartB equal the stored amount. Column
    ' names come from the first SELECT, so the second one must keep the same count and order.
    If WybraneDokumenty ().Contains ("2883584") AndAlso Not bCzyWysylkaKSeF Then
      oZapSQL.sFrom = "FROM (SELECT dok_id, dok_DataWyst, dok_MagId, dok_Typ, dok_Podtyp, dok_PlatnikId, dok_OdbiorcaId, " &
               "dok_nr, dok_NrPelny, dok_WartNetto, dok_WartBrutto, dok_WalutaKurs, dok_WalutaLiczbaJednostek, " &
               "dok_Waluta, dok_KatId, dok_Status, dok_DefiniowalnyId, KS.ksefnr_NumerKSeF, KS.ksefnr_DataNadania, " &
               "dok_StatusKSeF, dok_FormaDokumentowania, dok_TerminWysylkiDoKSeF " & NewLine (1) &
               "        FROM dbo.dok__Dokument D WITH (NOLOCK) " &
               "LEFT JOIN [dbo].[ksef_NumerKSeF] KS With (NOLOCK) On KS.ksefnr_Id=D.dok_NumerKSeFId " & NewLine (1) &
               "UNION SELECT nzk_id*-1 as dok_id, nzk_DataWystawienia as dok_DataWyst, " &
               "CAST (-5 as int) as dok_MagId, CAST (44 as int) as dok_Typ, " &
               "CAST (0 as int) as dok_Podtyp,              nzk_IdObiektu as dok_PlatnikId, " &
               "nzk_idObiektu as dok_OdbiorcaId, " & NewLine (1) &
               "             nzk_Numer as dok_nr, nzk_NrPelny as dok_NrPelny, nzk_WartoscWaluta as dok_WartNetto, " &
               "nzk_WartoscWaluta as dok_WartBrutto, CAST (1 as money) as dok_WaltuaKurs, " &
               "CAST (1 as money) as dok_WalutaLiczbaJednostek, " & NewLine (1) &
               "             nzk_Waluta as dok_Waluta, nzk_IdKategorii as dok_KatId, " &
               "CAST (1 as Int) as dok_Status, CAST (NULL as Int) as dok_DefiniowalnyId, " &
               "CAST ('' as varchar) as ksefnr_NumerKSeF,              CAST (NULL as DATE) as ksefnr_DataNadania, " &
               "CAST (0 as int) as dok_StatusKSeF, CAST (0 as int) as dok_FormaDokumentowania, " &
               "CAST (NULL as DATE) as KSeFTermin " & NewLine (1) &
               "      FROM dbo.nz_Kompensata WHERE nzk_Status In (1,2) And nzk_TypObiektu=1 ) D " & NewLine (1)

    Else
      oZapSQL.sFrom = "FROM dbo.dok__Dokument D With (NOLOCK) " &
                      "LEFT JOIN [dbo].[ksef_NumerKSeF] KS With (NOLOCK) On KS.ksefnr_Id=D.dok_NumerKSeFId "
    End If

    ' When konfFS.VBool7 is set, the recipient is used instead of the payer, falling back to the
    ' payer when the recipient is null; this applies to both address and contractor. G counts
    ' successful sends of kind 1 per document.
    oZapSQL.sFrom &= "LEFT JOIN dbo.adr__Ewid A With (NOLOCK) On (A.adr_idObiektu=" & If (konfFS.VBool7, "ISNULL (D.dok_OdbiorcaId,D.dok_PlatnikId)", "D.dok_PlatnikId") & " And A.adr_TypAdresu=1) " &
                     "LEFT JOIN dbo.kh__Kontrahent K With (NOLOCK) On K.kh_id=" & If (konfFS.VBool7, "ISNULL (D.dok_OdbiorcaId,D.dok_PlatnikId)", "D.dok_PlatnikId") & NewLine (1) &
                     "LEFT JOIN dbo.pw_Dane P With (NOLOCK) On (P.pwd_IdObiektu=K.kh_id And P.pwd_TypObiektu=-12) " & NewLine (1) &
                     "LEFT JOIN (SELECT eml_DokId, Count (*) As Ilosc, MAX (eml_DateTime) As DataOstWys " &
                     "FROM dbo.ralsaza_LogWysylkiEmailNal " &
                     "WHERE eml_Rodzaj=1 AND eml_Status=1 " &
                     "GROUP by eml_DokId) G On G.eml_DokId=D.dok_id "

    ' KSeF mode skips the email, consent and send-count filters. It takes types 2 and 6 except
    ' type 2 with subtype 1, the listed KSeF statuses, a documentation form above 0, and issue
    ' dates from PodajDateKSeFStart through DataFSgen.
    If bCzyWysylkaKSeF Then
      oZapSQL.sWhere = "WHERE D.dok_Status<>2 AND D.dok_Typ IN (2,6) AND NOT (D.dok_Typ=2 AND D.dok_PodTyp=1) " &
                       "AND dok_StatusKSeF IN (" & String.Join (",", lKSEFStatusyDoWysylki) & ") AND dok_FormaDokumentowania>0" & NewLine (1) &
                       " AND (D.Dok_DataWyst BETWEEN " & dt2str (PodajDateKSeFStart (), Daty2StrEnum.Dt2StrSQLCast) & " AND " & dt2str (DataFSgen, Daty2StrEnum.Dt2StrSQLCast) & ") " & NewLine (1)
      ' A missing send deadline is treated as 2099, so only documents whose deadline is not before
      ' DataFSgen remain.
      If konfKsef.VBool1 Then oZapSQL.sWhere &= " AND (ISNULL (dok_TerminWysylkiDoKSeF,CAST ('2099/12/31' AS DATE))>=" & dt2str (DataFSgen, Daty2StrEnum.Dt2StrSQLCast) & ") " & NewLine (1)
      ' With this option, form 3 documents pass only if they were issued before DataFSgen, forms 1
      ' and 2 always pass, and any other form is dropped.
      If konfKsef.VBool3 Then oZapSQL.sWhere &= " AND ((dok_FormaDokumentowania=3 AND dok_DataWyst<" & dt2str (DataFSgen, Daty2StrEnum.Dt2StrSQLCast) & ") OR (dok_FormaDokumentowania IN (1,2))) " & NewLine (1)
      If konfKsef.VInt8 > 0 Then oZapSQL.sWhere &= " AND D.dok_Id IN (SELECT flw_IdObiektu FROM dbo.fl_Wartosc WHERE flw_IdGrupyFlag IN (4,5) AND flw_IdFlagi IN " & oFlagi.IdFlagSQLIN & ") " & NewLine (1)
      If konfKsef.VInt9 > 0 Then oZapSQL.sWhere &= " AND D.dok_KatId=" & konfKsef.VInt9.ToString & " " & NewLine (1)
    Else
      ' Issue dates must equal DataFSgen, or fall between PodajDateFSStart and DataFSgen when
      ' konfFS.VBool2 is set. Documents already logged as successfully sent with kind 1 are
      ' excluded.
      oZapSQL.sWhere = "WHERE dbo.fnMAKE_DOKPARAM(D.dok_Typ, D.dok_Podtyp) In " & WybraneDokumenty () & " And D.dok_Status<>2 And " &
                       "D.Dok_DataWyst" & If (konfFS.VBool2, " BETWEEN " & dt2str (PodajDateFSStart, Daty2StrEnum.Dt2StrSQLCast) & " And " & dt2str (DataFSgen, Daty2StrEnum.Dt2StrSQLCast), "=" & dt2str (DataFSgen, Daty2StrEnum.Dt2StrSQLCast)) & " " & NewLine (1) &
                       WybraneMagazyny ("D.dok_magId", IdWiadomosciEnum.InfoFS, WybraneDokumenty.Contains ("2883584")) & " " & NewLine (1) &
                       "And D.dok_Id Not In (Select eml_DokId FROM dbo.ralsaza_LogWysylkiEmailNal With (NOLOCK) " &
                       "WHERE eml_Status=1 And eml_Rodzaj=1) " & NewLine (1)
      If konf.VBool1 Then oZapSQL.sWhere &= " And K.kh_ZgodaEMail=1 " & NewLine (1)
      ' When VBool6 is set, e-invoice consent is required, with an issue date on or after the
      ' consent date. Otherwise, contractors without consent also pass. A document with no
      ' matching contractor fails both forms, because the consent column is null.
      If konfFS.VBool6 Then
        oZapSQL.sWhere &= " And (K.kh_EFakturyZgoda=1 And D.dok_DataWyst>=K.kh_EFakturyData) " & NewLine (1)
      Else
        oZapSQL.sWhere &= " And (K.kh_EFakturyZgoda=0 Or (K.kh_EFakturyZgoda=1 And D.dok_DataWyst>=K.kh_EFakturyData)) " & NewLine (1)
      End If
      ' This limits documents to KSeF status 5.
      If konfMailing.VBool4 Then oZapSQL.sWhere &= "And dok_StatusKSeF=5 " & NewLine (1)

      ' The same custom field exclusion as in the receivables query, driven by konf.VInt2 and
      ' konf.VInt3.
      If konf.VInt2 > -1000 Then
        bPolaEmail = PodajNazwePola (konf.VInt2)
        If bPolaEmail.IDPola > -1000 Then
          If konf.VInt3 = 0 Then
            oZapSQL.sWhere &= " And LEN (ISNULL (CAST (" & bPolaEmail.PoleSQL & " As varchar),''))=0"
          Else
            If bPolaEmail.TypPola = TypyPol.Tak_Nie Then
              oZapSQL.sWhere &= " AND ISNULL (" & bPolaEmail.PoleSQL & ",0)=0"
            Else
              oZapSQL.sWhere &= " AND UPPER (ISNULL (CAST (" & bPolaEmail.PoleSQL & " as varchar),'')) NOT IN ('NIE','1')"
            End If
          End If
        End If
      End If

      ' Flag group 16 ids are negated so they match the negated compensation ids in the union;
      ' that group is only checked when the union is in use.
      If konfFS.VInt8 > 0 Then
        If WybraneDokumenty ().Contains ("2883584") Then
          oZapSQL.sWhere &= " AND D.dok_Id IN (SELECT CASE WHEN flw_IdGrupyFlag=16 THEN flw_IdObiektu*-1 ELSE flw_IdObiektu END FROM dbo.fl_Wartosc WHERE flw_IdGrupyFlag IN (4,5,6,12,16) AND flw_IdFlagi IN " & oFlagi.IdFlagSQLIN & ") " & System.Environment.NewLine
        Else
          oZapSQL.sWhere &= " AND D.dok_Id IN (SELECT flw_IdObiektu FROM dbo.fl_Wartosc WHERE flw_IdGrupyFlag IN (4,5,6,12) AND flw_IdFlagi IN " & oFlagi.IdFlagSQLIN & ") " & NewLine (1)
        End If

      End If

      If konfFS.VInt9 > 0 Then oZapSQL.sWhere &= " AND D.dok_KatId=" & konfFS.VInt9.ToString & " " & NewLine (1)
      ' Unlike the receivables query, the feature filter here can only keep contractors that have
      ' the feature, never exclude them.
      If konfFS.VInt5 > 0 Then oZapSQL.sWhere &= " AND " & If (konfFS.VBool7, "ISNULL (D.dok_OdbiorcaId,D.dok_PlatnikId)", "D.dok_PlatnikId") & " In (Select ck_IdKhnt FROM dbo.kh_CechaKh WHERE ck_idCecha=" & konfFS.VInt5.ToString & ")" & System.Environment.NewLine

      ' VInt4 caps the number of successful sends. With VInt4 = 3, a document sent twice passes.
      ' With 0, no row passes, because Ilosc is never below 0.
      oZapSQL.sWhere &= " AND ISNULL (G.Ilosc,0)<" & konf.VInt4.ToString & NewLine (1)

      If konfFS.VBool1 Or konfFS.VInt6 > -1000 Then
        oZapSQL.sWhere &= " AND ("
        If konfFS.VBool1 Then oZapSQL.sWhere &= "LEN (ISNULL (kh_EMail,''))>0"

        If konfFS.VInt6 > -1000 Then
          bPolaEmail = PodajNazwePola (konfFS.VInt6)
          If bPolaEmail.IDPola > -1000 Then oZapSQL.sWhere &= If (konfFS.VBool1, " OR ", "") & "LEN (ISNULL (" & bPolaEmail.PoleSQL & ",''))>0" Else oZapSQL.sWhere &= If (konfFS.VBool1, "", "1=0")
        End If
        oZapSQL.sWhere &= ")" & NewLine (1)

        ' Domain exclusions are only added inside the address requirement block. Each entry is
        ' trimmed and lower-cased, so "Test.pl" becomes LIKE '%@test.pl'. If VBool1 is False and
        ' the field does not resolve, the test reads NOT (1=0), which excludes nothing.
        If lLimity.Count > 0 Then
          For Each limit As String In lLimity
            limit = limit.Trim.ToLower
            If Not String.IsNullOrEmpty (limit) Then
              oZapSQL.sWhere &= " AND NOT ("
              If konfFS.VBool1 Then
                oZapSQL.sWhere &= "ISNULL (kh_EMail,'') LIKE " & str2sqlQuot ("%@" & limit, False)
              End If

              If konfFS.VInt6 > -1000 Then
                bPolaEmail = PodajNazwePola (konfFS.VInt6)
                If bPolaEmail.IDPola > -1000 Then
                  oZapSQL.sWhere &= If (konfFS.VBool1, " OR ", "") & "ISNULL (" & bPolaEmail.PoleSQL & ",'') LIKE " & str2sqlQuot ("%@" & limit, False)
                ElseIf Not konfFS.VBool1 Then
                  oZapSQL.sWhere &= "1=0"
                End If
              End If
              oZapSQL.sWhere &= ") " & NewLine (1)
            End If
          Next
        End If
      End If
    End If
    ' Rows are sorted by issue date, then warehouse, type and number.
    oZapSQL.sOrder = " ORDER BY D.dok_DataWyst, D.dok_MagId, D.dok_Typ, D.dok_Nr"
    Return oZapSQL
  End Function

End Class
