Imports System.Windows.Forms

Partial Class RALSAZADemoInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tx_info = New System.Windows.Forms.RichTextBox()
        Me.bt_OK = New System.Windows.Forms.Button()
        Me.bt_SerialNet = New System.Windows.Forms.Button()
        Me.bt_SerialFile = New System.Windows.Forms.Button()
        Me.bt_PrzedluzenieDEMO = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'tx_info
        '
        Me.tx_info.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_info.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tx_info.Location = New System.Drawing.Point(1, 20)
        Me.tx_info.Name = "tx_info"
        Me.tx_info.ReadOnly = True
        Me.tx_info.Size = New System.Drawing.Size(870, 70)
        Me.tx_info.TabStop = False
        Me.tx_info.Margin = New System.Windows.Forms.Padding(0)
        Me.tx_info.ScrollBars = RichTextBoxScrollBars.Both
        Me.tx_info.Text = ""
        Me.tx_info.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.tx_info.BackColor = System.Drawing.SystemColors.Window
        '
        'bt_OK
        '
        Me.bt_OK.Location = New System.Drawing.Point(389, 121)
        Me.bt_OK.Name = "bt_OK"
        Me.bt_OK.Size = New System.Drawing.Size(85, 31)
        Me.bt_OK.TabIndex = 0
        Me.bt_OK.Text = "&OK"
        Me.bt_OK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.bt_OK.UseVisualStyleBackColor = True
        Me.bt_OK.Anchor = AnchorStyles.Bottom
        '
        'bt_SerialNet
        '
        Me.bt_SerialNet.Location = New System.Drawing.Point(695, 155)
        Me.bt_SerialNet.Name = "bt_SerialNet"
        Me.bt_SerialNet.Size = New System.Drawing.Size(160, 23)
        Me.bt_SerialNet.TabIndex = 2
        Me.bt_SerialNet.Text = "&Pobierz licencję przez Internet"
        Me.bt_SerialNet.UseVisualStyleBackColor = True
        Me.bt_SerialNet.Visible = False
        Me.bt_SerialNet.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        '
        'bt_SerialFile
        '
        Me.bt_SerialFile.Location = New System.Drawing.Point(710, 126)
        Me.bt_SerialFile.Name = "bt_SerialFile"
        Me.bt_SerialFile.Size = New System.Drawing.Size(145, 23)
        Me.bt_SerialFile.TabIndex = 3
        Me.bt_SerialFile.Text = "&Wczytaj licencję z pliku"
        Me.bt_SerialFile.UseVisualStyleBackColor = True
        Me.bt_SerialFile.Visible = False
        Me.bt_SerialFile.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        '
        'bt_PrzedluzenieDEMO
        '
        Me.bt_PrzedluzenieDEMO.Location = New System.Drawing.Point(12, 126)
        Me.bt_PrzedluzenieDEMO.Name = "bt_PrzedluzenieDEMO"
        Me.bt_PrzedluzenieDEMO.Size = New System.Drawing.Size(175, 23)
        Me.bt_PrzedluzenieDEMO.TabIndex = 1
        Me.bt_PrzedluzenieDEMO.Text = "Przedłuż licencję &DEMO"
        Me.bt_PrzedluzenieDEMO.UseVisualStyleBackColor = True
        Me.bt_PrzedluzenieDEMO.Visible = False
        Me.bt_PrzedluzenieDEMO.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        '
        'demo_test
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(872, 185)
        Me.ControlBox = False
        Me.Controls.Add(Me.bt_PrzedluzenieDEMO)
        Me.Controls.Add(Me.bt_SerialNet)
        Me.Controls.Add(Me.bt_SerialFile)
        Me.Controls.Add(Me.bt_OK)
        Me.Controls.Add(Me.tx_info)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "demo_test"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Informacja o wersji DEMO"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tx_info As System.Windows.Forms.RichTextBox
    Friend WithEvents bt_OK As System.Windows.Forms.Button
    Friend WithEvents bt_SerialNet As System.Windows.Forms.Button
    Friend WithEvents bt_SerialFile As System.Windows.Forms.Button
    Friend WithEvents bt_PrzedluzenieDEMO As System.Windows.Forms.Button

End Class
