''' <summary>
''' A ComboBox filled with names, each with its id. The combo's items are owned by this class:
''' the index of an item is the index of its id.
''' </summary>
Public Class ComboBoxData
    Private ReadOnly _Combo As ComboBox
    Private ReadOnly _Id As New List(Of Integer)

    Public Sub New(Combo As ComboBox)
        _Combo = Combo
        ' Items the designer left in the combo have no id, so they go
        _Combo.Items.Clear()
    End Sub

    Public Sub Add(Nazwa As String, Id As Integer)
        _Combo.Items.Add(If(Nazwa, ""))
        _Id.Add(Id)
    End Sub

    ''' <summary>Adds every row of Dane (those matching Filtr when it is not empty); rows with a NULL id are skipped.</summary>
    Public Sub Add(Dane As DataTable, KolumnaId As String, KolumnaNazwa As String, Filtr As String)
        If Dane Is Nothing Then Return
        Dim Wiersze As IEnumerable(Of DataRow) = If(String.IsNullOrEmpty(Filtr), Dane.Rows.Cast(Of DataRow), Dane.Select(Filtr))
        For Each r As DataRow In Wiersze
            If IsDBNull(r(KolumnaId)) Then Continue For
            Add(If(IsDBNull(r(KolumnaNazwa)), "", r(KolumnaNazwa).ToString.Trim), CInt(r(KolumnaId)))
        Next
    End Sub

    Public Sub Clear()
        _Combo.Items.Clear()
        _Id.Clear()
    End Sub

    ''' <summary>The id of the chosen item, -1 when none is chosen.</summary>
    Public ReadOnly Property SelectedId As Integer
        Get
            Dim i As Integer = _Combo.SelectedIndex
            Return If(i >= 0 AndAlso i < _Id.Count, _Id(i), -1)
        End Get
    End Property

    Public ReadOnly Property SelectedIndex As Integer
        Get
            Return _Combo.SelectedIndex
        End Get
    End Property

    ''' <summary>Chooses the item with this id; an unknown id leaves nothing chosen.</summary>
    Public Sub SetSelectedID(Id As Integer)
        _Combo.SelectedIndex = _Id.IndexOf(Id)
    End Sub

    Public Sub Unselected()
        _Combo.SelectedIndex = -1
    End Sub
End Class
