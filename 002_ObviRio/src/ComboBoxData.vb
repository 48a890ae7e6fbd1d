Public Class ComboBoxData
    Public Sub New(Combo As ComboBox)
    End Sub
    Public Sub Add(Nazwa As String, Id As Integer)
    End Sub
    Public Sub Add(Dane As DataTable, KolumnaId As String, KolumnaNazwa As String, p4 As String)
    End Sub
    Public Sub Clear()
    End Sub
    Public ReadOnly Property SelectedId As Integer
    Public ReadOnly Property SelectedIndex As Integer
    Public Sub SetSelectedID(Id As Integer)
    End Sub
    Public Sub Unselected()
    End Sub
End Class
