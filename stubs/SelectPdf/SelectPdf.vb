' Stand-in for SelectPdf (HTML to PDF), which is not served: only the members ObviRio calls.
' Plain stand-in, no HTML renderer: it writes the text of the HTML (tags dropped, block ends as
' line breaks, entities decoded) into a PDF through iTextSharp.LGPLv2.Core, with the page size,
' orientation, margins, permissions and document information set in Options.
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace SelectPdf
    Public Enum PdfPageSize : A4 : End Enum
    Public Enum PdfPageOrientation : Portrait : Landscape : End Enum
    Public Class PdfSecurityOptions
        Public Property CanEditContent As Boolean = True
        Public Property CanEditAnnotations As Boolean = True
        Public Property CanAssembleDocument As Boolean = True
    End Class
    Public Class PdfDocumentInformation
        Public Property Author As String = ""
        Public Property Subject As String = ""
        Public Property Title As String = ""
    End Class
    Public Class HtmlToPdfOptions
        Public Property PdfPageSize As PdfPageSize = PdfPageSize.A4
        Public Property PdfPageOrientation As PdfPageOrientation = PdfPageOrientation.Portrait
        Public Property MarginLeft As Integer
        Public Property MarginRight As Integer
        Public Property MarginTop As Integer
        Public Property MarginBottom As Integer
        ''' <summary>Seconds; nothing is loaded here, so it is only kept.</summary>
        Public Property MaxPageLoadTime As Integer = 60
        Public ReadOnly Property SecurityOptions As New PdfSecurityOptions
        Public ReadOnly Property PdfDocumentInformation As New PdfDocumentInformation
    End Class
    Public Class HtmlToPdfResult
        Public Property PdfPageCount As Integer
    End Class
    Public Class HtmlToPdf
        Public ReadOnly Property Options As New HtmlToPdfOptions
        Public ReadOnly Property ConversionResult As New HtmlToPdfResult

        Public Function ConvertHtmlString(html As String) As PdfDocument
            ' Only the orientation is read here. PdfPageSize is kept but does not change the page,
            ' which is always A4.
            Dim Strona As Rectangle = If(Options.PdfPageOrientation = PdfPageOrientation.Landscape, PageSize.A4.Rotate(), PageSize.A4)
            Dim ms As New MemoryStream
            Dim doc As New Document(Strona, Options.MarginLeft, Options.MarginRight, Options.MarginTop, Options.MarginBottom)
            Dim pisarz As PdfWriter = PdfWriter.GetInstance(doc, ms)
            With Options.SecurityOptions
                If Not (.CanEditContent AndAlso .CanEditAnnotations AndAlso .CanAssembleDocument) Then
                    Dim Prawa As Integer = PdfWriter.AllowPrinting Or PdfWriter.AllowCopy Or PdfWriter.AllowFillIn Or PdfWriter.AllowScreenReaders Or PdfWriter.AllowDegradedPrinting
                    If .CanEditContent Then Prawa = Prawa Or PdfWriter.AllowModifyContents
                    If .CanEditAnnotations Then Prawa = Prawa Or PdfWriter.AllowModifyAnnotations
                    If .CanAssembleDocument Then Prawa = Prawa Or PdfWriter.AllowAssembly
                    pisarz.SetEncryption(Nothing, Nothing, Prawa, PdfWriter.STRENGTH128BITS)
                End If
            End With
            With Options.PdfDocumentInformation
                If Not String.IsNullOrEmpty(.Author) Then doc.AddAuthor(.Author)
                If Not String.IsNullOrEmpty(.Subject) Then doc.AddSubject(.Subject)
                If Not String.IsNullOrEmpty(.Title) Then doc.AddTitle(.Title)
            End With
            doc.Open()
            Dim Czcionka As New Font(BaseFont.CreateFont(BaseFont.HELVETICA, "Cp1250", BaseFont.NOT_EMBEDDED), 10)
            For Each Linia As String In TekstZHtml(html)
                doc.Add(New Paragraph(If(Linia.Length = 0, " ", Linia), Czcionka))
            Next
            ConversionResult.PdfPageCount = pisarz.PageNumber
            doc.Close()
            Return New PdfDocument(ms.ToArray())
        End Function

        ''' <summary>The lines of text of an HTML page: head, styles and scripts dropped.</summary>
        Private Shared Function TekstZHtml(html As String) As List(Of String)
            Dim s As String = If(html, "")
            s = Regex.Replace(s, "<(head|style|script)[^>]*>.*?</\1\s*>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            s = Regex.Replace(s, "[\r\n]+", " ")
            s = Regex.Replace(s, "<(br|/p|/div|/tr|/h[1-6]|/li|/table|hr)[^>]*>", vbLf, RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "</t[dh]\s*>", "  ", RegexOptions.IgnoreCase)
            s = WebUtility.HtmlDecode(Regex.Replace(s, "<[^>]*>", ""))
            Dim Linie As New List(Of String)
            For Each l As String In s.Split(ChrW(10))
                Dim t As String = Regex.Replace(l.Replace(ChrW(160), " "), "[ \t]+", " ").Trim
                If t.Length > 0 OrElse (Linie.Count > 0 AndAlso Linie(Linie.Count - 1).Length > 0) Then Linie.Add(t)
            Next
            If Linie.Count = 0 Then Linie.Add("")
            Return Linie
        End Function
    End Class
    Public Class PdfDocument
        Private ReadOnly Dane As Byte()
        Friend Sub New(Bajty As Byte())
            Dane = Bajty
        End Sub
        Public Sub Save(FileName As String)
            File.WriteAllBytes(FileName, Dane)
        End Sub
        ''' <summary>
        ''' Close has an empty body because the PDF is already held as bytes. In SelectPdf it
        ''' releases the document's resources.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class
End Namespace
