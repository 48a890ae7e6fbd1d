' Builds e-mail attachment files from selected Subiekt document rows: one function writes XML
' files, another prints PDFs, and a helper maps a numeric setting to a save-mode enum. Both
' generators walk the rows, derive a unique file name in the temp directory, load each document
' through oNav or oSGT depending on Myconn.Navireo, write the file and release the COM document.
' They add each produced path to the caller's ListaFs list and return Nothing when a document
' fails or PrzerwijWysylke is set, so callers must test for Nothing rather than an empty list. The
' status label is saved on entry and restored on exit, and UI updates are skipped when
' pSynchAutomat is set.
Imports System.IO
Imports MimeKit
Imports MailKit
Imports System.Threading
Imports ObviRio.Wspolne_RALSAZA
Imports System.Xml
Partial Public Class Form1

    Inherits System.Windows.Forms.Form

#Region "Definicje zmiennych"


#End Region

#Region "Metody pomocnicze do wysyłki powiadomień na email"
    ''' <summary>
    ''' For each selected document, has GenerujZalacznikDokTORVADOR write a file under a unique .xml
    ''' name in LTempDir and collects the paths. A return of Nothing means a failure or an abort.
    ''' </summary>
    Private Function FSFakturyXML(Arw() As DataRow, LTempDir As String, RodzajWysylki As IdWiadomosciEnum, CzyAutomat As Boolean, ListaFs As List(Of String)) As List(Of String)

        ' A caller may pass an existing list to collect paths across several calls; Nothing starts
        ' a new one.
        If ListaFs Is Nothing Then ListaFs = New List(Of String)
        Dim orig_nazwa, nazwa_nowa As String, l_dok As String = ""

        ' Saved so each document's name can be appended to the original status text, which is
        ' restored after the loop.
        Dim Status As String = lb_Status.Text
        Dim PlikDodatkowyPDFSciezka As String
        Dim xEdok As InsERT.SuDokument
        Try
            For Each mrow As DataRow In Arw
                ' Pumps the message loop so the window stays responsive and a click that sets
                ' PrzerwijWysylke can take effect; skipped during automatic synchronisation.
                If Not pSynchAutomat Then Application.DoEvents()
                ' Rows whose document id is null or zero produce no file and are skipped without
                ' any message.
                If Not (IsDBNull(mrow("nzf_IdDokumentAuto"))) AndAlso mrow("nzf_IdDokumentAuto") <> 0 Then
                    l_dok = mrow("Dokum").ToString
                    ' Spaces become underscores before ReplaceCharFileName runs, so a document
                    ' named "FS 12" gives FS_12.xml.
                    orig_nazwa = ReplaceCharFileName(l_dok.Replace(" ", "_")) + ".xml"
                    If Not pSynchAutomat Then
                        ' The thread count is appended only when konf.VInt9 and IloscWatkowEmail
                        ' are both positive.
                        lb_Status.Text = Status + " " + l_dok + (If(konf.VInt9 > 0 AndAlso IloscWatkowEmail > 0, " (Ilość wątków wysyłki: " & IloscWatkowEmail.ToString & ")", ""))
                        SS1.Refresh()
                        Application.DoEvents()
                    End If
                    Dim KtNzwPL As String = Path.Combine(LTempDir, orig_nazwa)

                    ' An empty result is handled in the Else branch below as failure to find a
                    ' free name.
                    nazwa_nowa = UnikalnaNazwaPliku(KtNzwPL)

                    If Not String.IsNullOrEmpty(nazwa_nowa) Then
                        Dim LidFaktury As Integer = mrow("nzf_IdDokumentAuto")

                        If Myconn.Navireo Then
                            xEdok = oNav.SuDokumentyManager.WczytajDokument(LidFaktury)
                        Else
                            xEdok = oSGT.SuDokumentyManager.WczytajDokument(LidFaktury)
                        End If
                        ' An empty string from GenerujZalacznikDokTORVADOR means success; anything
                        ' else is the error text.
                        PlikDodatkowyPDFSciezka = GenerujZalacznikDokTORVADOR(nazwa_nowa, xEdok)
                        ' The document is closed and its COM reference released right after
                        ' generation, whatever the result, so Sfera objects do not pile up over
                        ' many rows.
                        If xEdok IsNot Nothing Then
                            xEdok.Zamknij()
                            If System.Runtime.InteropServices.Marshal.IsComObject(xEdok) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(xEdok)
                        End If
                        xEdok = Nothing
                        If Not pSynchAutomat Then Application.DoEvents()
                        If String.IsNullOrEmpty(PlikDodatkowyPDFSciezka) Then
                            ListaFs.Add(nazwa_nowa)
                        Else
                            ' CzyAutomat only suppresses the dialog; the error is logged either
                            ' way.
                            If Not CzyAutomat Then blad("Błąd generowania dodatkowego pliku faktury: " & PlikDodatkowyPDFSciezka)
                            LogFL.ZapiszLog("Błąd generowania dodatkowego pliku faktury: " & PlikDodatkowyPDFSciezka, True)
                            ListaFs = Nothing
                        End If
                    Else
                        If Not CzyAutomat Then blad("Błąd ustalenia unikalnej nazwy pliku")
                        LogFL.ZapiszLog("Błąd ustalenia unikalnej nazwy pliku", True)
                        ListaFs = Nothing
                    End If

                    ' Checked after each document; any files already in the list are deleted from
                    ' disk, ignoring delete errors, before the list is cleared and dropped.
                    If PrzerwijWysylke Then
                        System.Threading.Thread.Sleep(1000)
                        For Each plik As String In ListaFs
                            Try
                                File.Delete(plik)
                            Catch ex As Exception
                            End Try
                        Next
                        ListaFs.Clear()
                        ListaFs = Nothing
                        If Not pSynchAutomat Then blad("Przerwano generowanie dokumentów")
                        LogFL.ZapiszLog("Przerwano generowanie dokumentów", False)
                        Exit For
                    End If

                End If
            Next
        Catch ex As Exception
            ' Any exception ends the whole batch, not only the current document; l_dok still holds
            ' the name of the last document reached.
            If Not CzyAutomat Then blad("Błąd generowania plików PDF. Dokument:  " & l_dok, ex)
            LogFL.ZapiszLog("Błąd generowania plików PDF. Dokument: " & l_dok + Environment.NewLine + zapisz_log_dt() + "      " + "Opis błędu: " & ex.Message, True)
            ListaFs = Nothing
        End Try
        If Not pSynchAutomat Then
            lb_Status.Text = Status
            SS1.Refresh()
            Application.DoEvents()
        End If
        ' Nothing means failure or abort; otherwise the list holds the full path of each file
        ' written, in row order, after any paths passed in.
        Return ListaFs

    End Function

    ''' <summary>
    ''' Follows the same row walk as FSFakturyXML but prints each document to PDF, choosing a print
    ''' template per document, retrying after a lost Sfera connection and optionally stamping a
    ''' watermark.
    ''' </summary>
    Private Function FSFakturyGen(Arw() As DataRow, LTempDir As String, RodzajWysylki As IdWiadomosciEnum, CzyAutomat As Boolean, ListaFs As List(Of String), ByRef NumeryFakturDoPliku As String) As List(Of String)

        If ListaFs Is Nothing Then ListaFs = New List(Of String)
        Dim orig_nazwa, nazwa_nowa, MailTo As String, l_dok As String = ""

        Dim PlikDodatkowyPDFSciezka As String
        Dim komunikat As String = ""
        Dim Status As String = lb_Status.Text
        Dim nrWzorcaWyruNadpFS As Integer
        Try
            For Each dr As DataRow In Arw
                If Not pSynchAutomat Then Application.DoEvents()
                If Not (IsDBNull(dr("nzf_IdDokumentAuto"))) AndAlso dr("nzf_IdDokumentAuto") <> 0 Then
                    l_dok = dr("Dokum").ToString
                    orig_nazwa = ReplaceCharFileName(l_dok.Replace(" ", "_")) + ".pdf"
                    ' The ByRef string grows with each processed document name, space-separated
                    ' and with inner spaces turned to underscores: "FS 12" then "FS 13" give
                    ' "FS_12 FS_13". The name is added before the file is made, so it appears even
                    ' if generation then fails.
                    NumeryFakturDoPliku &= (If(String.IsNullOrEmpty(NumeryFakturDoPliku), "", " ")) & l_dok.Replace(" ", "_")
                    If Not pSynchAutomat Then
                        lb_Status.Text = Status + " " + l_dok + (If(konf.VInt9 > 0 AndAlso IloscWatkowEmail > 0, " (Ilość wątków wysyłki: " & IloscWatkowEmail.ToString & ")", ""))
                        SS1.Refresh()
                        Application.DoEvents()
                    End If
                    Dim KtNzwPL As String = Path.Combine(LTempDir, orig_nazwa)

                    nazwa_nowa = UnikalnaNazwaPliku(KtNzwPL)

                    If Not String.IsNullOrEmpty(nazwa_nowa) Then
                        Dim LidFaktury As Integer = dr("nzf_IdDokumentAuto")
                        'sprawdzenie gdzie wysylamy email
                        MailTo = If(IsDBNull(dr("Email")), "", dr("Email"))

                        ' A negative id with dok_Typ 44 is not loaded through SuDokumentyManager:
                        ' its template is looked up from the row's payer, category and currency
                        ' (PLN when null), and DrukujKompensatePDF prints it.
                        If LidFaktury < 0 AndAlso dr("dok_Typ") = 44 Then
                            Dim cKatId As Integer = If(IsDBNull(dr("KatId")), 0, dr("KatId"))
                            Dim cPlatnikId As Integer = If(IsDBNull(dr("PlatnikId")), 0, dr("PlatnikId"))
                            Dim cWaluta As String = If(IsDBNull(dr("Waluta")), "PLN", dr("Waluta"))

                            nrWzorcaWyruNadpFS = WzorzecIdWydrHtmlWysylki(44, 0, cPlatnikId, cWaluta, cKatId, 0, konfMailing.VInt4, 0, RodzajWysylki, MailTo, -19120328).IdWzorcaWydruku
                            PlikDodatkowyPDFSciezka = DrukujKompensatePDF(CInt(LidFaktury), nazwa_nowa, nrWzorcaWyruNadpFS)
                        Else
                            Dim EdokPomoc As InsERT.SuDokument
                            Dim idDokDef As Integer
                            Dim retries As Integer = 0

                            ' Up to three attempts per document. Success sets retries to 10, which
                            ' ends the loop; each connection-loss error adds one. Two failures
                            ' followed by a success leave 10, and three failures leave exactly 3.
                            While retries < 3
                                Try
                                    If Myconn.Navireo Then
                                        EdokPomoc = oNav.SuDokumentyManager.WczytajDokument(LidFaktury)
                                        ' DokumentDefiniowalnyId is read only on the Navireo
                                        ' connection; otherwise 0 is passed to the template
                                        ' lookup.
                                        idDokDef = EdokPomoc.DokumentDefiniowalnyId
                                    Else
                                        EdokPomoc = oSGT.SuDokumentyManager.WczytajDokument(LidFaktury)
                                        idDokDef = 0
                                    End If
                                    Dim cKatId As Integer = If(IsDBNull(EdokPomoc.KategoriaId), 0, EdokPomoc.KategoriaId)
                                    Dim cPlatnikId As Integer = If(IsDBNull(EdokPomoc.KontrahentId), 0, EdokPomoc.KontrahentId)
                                    Dim cMagId As Integer = If(IsDBNull(dr("MagId")), 0, dr("MagId"))

                                    nrWzorcaWyruNadpFS = -1
                                    ' A positive payer id on the row overrides the document's own
                                    ' contractor for template selection.
                                    If Not IsDBNull(dr("PlatnikId")) AndAlso dr("PlatnikId") > 0 Then cPlatnikId = dr("PlatnikId")

                                    nrWzorcaWyruNadpFS = WzorzecIdWydrHtmlWysylki(EdokPomoc.Typ, EdokPomoc.Podtyp, cPlatnikId, EdokPomoc.WalutaSymbol.ToString, cKatId, cMagId, idDokDef, RodzajWysylki, PotrzebnyRezultatEnum.IdWzorcaWydruku, MailTo, LidFaktury).IdWzorcaWydruku

                                    ' A positive template id prints with that template; otherwise
                                    ' the document's default print is used.
                                    If nrWzorcaWyruNadpFS > 0 Then
                                        EdokPomoc.DrukujDoPlikuWgWzorca(nrWzorcaWyruNadpFS, nazwa_nowa, InsERT.TypPlikuEnum.gtaTypPlikuPDF)
                                    Else
                                        EdokPomoc.DrukujDoPliku(nazwa_nowa, InsERT.TypPlikuEnum.gtaTypPlikuPDF)
                                    End If

                                    If EdokPomoc IsNot Nothing Then
                                        EdokPomoc.Zamknij()
                                        If System.Runtime.InteropServices.Marshal.IsComObject(EdokPomoc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(EdokPomoc)
                                    End If
                                    EdokPomoc = Nothing

                                    retries = 10
                                Catch ex As Exception
                                    komunikat = ex.Message.ToString
                                    ' Only errors whose message contains this code lead to a Sfera
                                    ' restart and another attempt; any other message is thrown
                                    ' again as a new exception, which ends the batch through the
                                    ' outer Catch.
                                    If komunikat.Contains("0x800706BA") Then
                                        LogFL.ZapiszLog("Utracono połączenie ze Sferą. Próba ponownego uruchomienia Sfery", False)
                                        retries += 1
                                        Threading.Thread.Sleep(5000)
                                        ' Restart sequence: wait, close Sfera, wait, start it, and
                                        ' after one more pause call SferaStart again if the first
                                        ' start reports failure.
                                        ZamknijSfera()
                                        Threading.Thread.Sleep(5000)
                                        If Not SferaStart() Then
                                            LogFL.ZapiszLog("Ponowne uruchominie nie udane. Próba ponownego uruchomienia Sfery", False)
                                            Threading.Thread.Sleep(5000)
                                            SferaStart()
                                        End If
                                        ' A partial file from the failed attempt is removed so the
                                        ' next attempt writes to the same name from scratch.
                                        If File.Exists(nazwa_nowa) Then File.Delete(nazwa_nowa)
                                    Else
                                        Throw New Exception(komunikat)
                                    End If
                                End Try
                            End While

                            ' Only reached with 3 when every attempt hit the connection error; the
                            ' last message is carried into the exception for the log.
                            If retries = 3 Then
                                Throw New Exception("Wystąpił bład generowania PDFów. Próba ponownego uruchomienia Sfery nie powiodła się. Ostatni kod błedu: " & komunikat)
                            End If
                        End If
                        If Not pSynchAutomat Then Application.DoEvents()
                        ' A file under 1000 bytes is treated as a failed Sfera print of the
                        ' document.
                        If FileSize(nazwa_nowa) < 1000 Then
                            If Not CzyAutomat Then blad("Błąd Sfery Subiekta generowania pliku PDF obrazu dokumentu: " & l_dok)
                            LogFL.ZapiszLog("Błąd Sfery Subiekta generowania pliku PDF obrazu dokumentu: " & l_dok, True)
                            ListaFs = Nothing
                        End If

                        'znak wodny dla info o naleznosciach
                        If RodzajWysylki = IdWiadomosciEnum.InfoNal AndAlso konf.VBool9 Then
                            PlikDodatkowyPDFSciezka = PDFAddWatermarkText(nazwa_nowa, {konfNal.VStr1}, Nothing, konfNal.VMoney1, PDFWaterMarkColor(konf.VInt7), 0.3, konfNal.VMoney2)
                            If Not String.IsNullOrEmpty(PlikDodatkowyPDFSciezka) Then
                                If Not CzyAutomat Then blad("Błąd dodawania znaku wodnego do dokumentu : " & l_dok & " Opis błędu: " & PlikDodatkowyPDFSciezka)
                                LogFL.ZapiszLog("Błąd dodawania znaku wodnego do dokumentu : " & l_dok & " Opis błędu: " & PlikDodatkowyPDFSciezka, True)
                                ListaFs = Nothing
                            End If
                        End If

                        'dodawanie znaku wodnego dla wezwania na email
                        If RodzajWysylki = IdWiadomosciEnum.WezwanieEmail AndAlso konf.VBool10 Then
                            PlikDodatkowyPDFSciezka = PDFAddWatermarkText(nazwa_nowa, {konfNal.VStr4}, Nothing, konfNal.VMoney3, PDFWaterMarkColor(konf.VInt8), 0.3, konfNal.VMoney4)
                            If Not String.IsNullOrEmpty(PlikDodatkowyPDFSciezka) Then
                                If Not CzyAutomat Then blad("Błąd dodawania znaku wodnego do dokumentu : " & l_dok & " Opis błędu: " & PlikDodatkowyPDFSciezka)
                                LogFL.ZapiszLog("Błąd dodawania znaku wodnego do dokumentu : " & l_dok & " Opis błędu: " & PlikDodatkowyPDFSciezka, True)
                                ListaFs = Nothing
                            End If
                        End If
                        ' The path is added only after printing, the size check and any
                        ' watermarking.
                        ListaFs.Add(nazwa_nowa)
                    Else
                        If Not CzyAutomat Then blad("Błąd ustalenia unikalnej nazwy pliku")
                        LogFL.ZapiszLog("Błąd ustalenia unikalnej nazwy pliku", True)
                        ListaFs = Nothing
                    End If

                    ' Unlike FSFakturyXML, this abort path clears and drops the list without
                    ' deleting the files from disk.
                    If PrzerwijWysylke Then
                        System.Threading.Thread.Sleep(1000)
                        ListaFs.Clear()
                        ListaFs = Nothing
                        If Not pSynchAutomat Then blad("Przerwano generowanie dokumentów")
                        LogFL.ZapiszLog("Przerwano generowanie dokumentów", False)
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            If Not CzyAutomat Then blad("Błąd generowania plików PDF. Dokument:  " & l_dok, ex)
            LogFL.ZapiszLog("Błąd generowania plików PDF. Dokument: " & l_dok & Environment.NewLine & zapisz_log_dt() & "      Opis błędu: " + ex.Message, True)
            ListaFs = Nothing
        End Try
        If Not pSynchAutomat Then
            lb_Status.Text = Status
            SS1.Refresh()
            Application.DoEvents()
        End If
        Return ListaFs

    End Function
    ''' <summary>
    ''' Maps the configured values 1 to 4 to the four save modes. Any other value, such as 0, 5 or
    ''' 2.5, matches no Case and keeps the KatalogMiesieczny default.
    ''' </summary>
    Private Function RodzajZapisuMoneyToEnum(ParamKonf As Decimal) As IdRodzajuZapisuEnum
        Dim Rodzaj As IdRodzajuZapisuEnum = IdRodzajuZapisuEnum.KatalogMiesieczny
        Select Case ParamKonf
            Case 1
                Rodzaj = IdRodzajuZapisuEnum.KatalogMiesieczny
            Case 2
                Rodzaj = IdRodzajuZapisuEnum.KatalogDzienny
            Case 3
                Rodzaj = IdRodzajuZapisuEnum.ZipMiesieczny
            Case 4
                Rodzaj = IdRodzajuZapisuEnum.ZipDzienny
        End Select
        Return Rodzaj
    End Function

#End Region


End Class
