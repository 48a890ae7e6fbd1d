' Lets the user pick a flag from a grid and stores the chosen row's ID in a public field. OK,
' Enter and double-click all run the same confirm logic, and Cancel resets the field. On load the
' grid gets a visible, centred image column, and cell formatting fills it with a bitmap chosen
' from each row's ID.
Imports System.Windows

Public Class fm_WybierzFlage
    ''' <summary>
    ''' Holds -1 until a confirm finds a selected row with a positive ID.
    ''' </summary>
    Public WybranaFlagaId As Integer = -1

    Private Sub bt_OK_Click(sender As Object, e As EventArgs) Handles bt_OK.Click
        WybranaFlagaId = -1
        For Each Wiersz As DataGridViewRow In dgv.SelectedRows
            ' If several rows are selected, the last one enumerated wins.
            WybranaFlagaId = CInt(Wiersz.Cells("ID").Value)
        Next
        ' The form stays open when nothing is selected or the ID is zero or less.
        If WybranaFlagaId > 0 Then Me.Close()
    End Sub

    Private Sub dgv_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv.KeyDown
        If e.KeyCode = Keys.Enter Then bt_OK_Click(Nothing, Nothing)
    End Sub
    Private Sub dgv_KeyDown(sender As Object, e As DataGridViewCellEventArgs) Handles dgv.CellDoubleClick
        bt_OK_Click(Nothing, Nothing)
    End Sub

    Private Sub bt_Anuluj_Click(sender As Object, e As EventArgs) Handles bt_Anuluj.Click
        WybranaFlagaId = -1
        Me.Close()
    End Sub

    Private Sub fm_WybierzFlage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The grid's data source must supply flw and ID columns before Load.
        ' Mono's grid makes no column for a Byte() field (.NET makes an image column)
        If dgv.Columns("flw") Is Nothing Then dgv.Columns.Add(New DataGridViewImageColumn With {.Name = "flw", .DataPropertyName = CType(dgv.DataSource, DataTable).Columns("flw").ColumnName})
        dgv.Columns("flw").Visible = True
        dgv.Columns("ID").Visible = False
        dgv.Columns("flw").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
    End Sub

    Private Sub dgv_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgv.CellFormatting
        If e.ColumnIndex = dgv.Columns("flw").Index Then
            If dgv.Rows(e.RowIndex).Cells("ID").Value > 0 Then
                ' Only the ID modulo 100 picks the image, so ID 1234 shows image 34; IDs of zero
                ' or less fall to image 0.
                e.Value = Form1.bmFlagaImage(CInt(dgv.Rows(e.RowIndex).Cells("ID").Value Mod 100))
            Else
                e.Value = Form1.bmFlagaImage(0)
            End If
        End If
    End Sub

End Class
