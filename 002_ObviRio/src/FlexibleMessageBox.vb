Namespace JR.Utils.GUI.Forms                           ' = ObviRio.JR.Utils.GUI.Forms (project source file)
    Public Class FlexibleMessageBox
        Public Shared Function Show(text As String) As DialogResult
            Return DialogResult.OK
        End Function
        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return DialogResult.OK
        End Function
        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton) As DialogResult
            Return DialogResult.OK
        End Function
    End Class
End Namespace
