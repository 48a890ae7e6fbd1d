' Stand-in for the mshtml interop interfaces (Internet Explorer's HTML editor), which are not on
' this machine: only the three interfaces fm_PodgladHTML uses. Nothing implements them here.
Namespace mshtml
    Public Interface IHTMLDocument2
        Property designMode As String
        Function queryCommandState(cmdID As String) As Boolean
        Function queryCommandValue(cmdID As String) As Object
        ReadOnly Property readyState As String
        ReadOnly Property selection As IHTMLSelectionObject
    End Interface
    Public Interface IHTMLSelectionObject
        Function createRange() As Object
    End Interface
    Public Interface IHTMLTxtRange
        Sub pasteHTML(html As String)
        Sub collapse(Optional Start As Boolean = True)
        Sub [select]()
    End Interface
End Namespace

