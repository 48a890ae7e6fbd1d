' Stand-in for SelectPdf (HTML to PDF), which is not served: only the members ObviRio calls.
Namespace SelectPdf
    Public Enum PdfPageSize : A4 : End Enum
    Public Enum PdfPageOrientation : Portrait : End Enum
    Public Class PdfSecurityOptions
        Public Property CanEditContent As Boolean
        Public Property CanEditAnnotations As Boolean
        Public Property CanAssembleDocument As Boolean
    End Class
    Public Class PdfDocumentInformation
        Public Property Author As String
        Public Property Subject As String
        Public Property Title As String
    End Class
    Public Class HtmlToPdfOptions
        Public Property PdfPageSize As PdfPageSize
        Public Property PdfPageOrientation As PdfPageOrientation
        Public Property MarginLeft As Integer
        Public Property MarginRight As Integer
        Public Property MarginTop As Integer
        Public Property MarginBottom As Integer
        Public Property MaxPageLoadTime As Integer
        Public ReadOnly Property SecurityOptions As New PdfSecurityOptions
        Public ReadOnly Property PdfDocumentInformation As New PdfDocumentInformation
    End Class
    Public Class HtmlToPdfResult
        Public ReadOnly Property PdfPageCount As Integer
    End Class
    Public Class HtmlToPdf
        Public ReadOnly Property Options As New HtmlToPdfOptions
        Public ReadOnly Property ConversionResult As HtmlToPdfResult
        Public Function ConvertHtmlString(html As String) As PdfDocument
            Return Nothing
        End Function
    End Class
    Public Class PdfDocument
        Public Sub Save(FileName As String)
        End Sub
        Public Sub Close()
        End Sub
    End Class
End Namespace

