<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_EdytorWzorow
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
        Me.lb_Nazwa = New System.Windows.Forms.Label()
        Me.tx_Nazwa = New System.Windows.Forms.TextBox()
        Me.ch_Domyslny = New System.Windows.Forms.CheckBox()
        Me.lb_Temat = New System.Windows.Forms.Label()
        Me.tx_Temat = New System.Windows.Forms.TextBox()
        Me.MnuTag = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.lb_Konto = New System.Windows.Forms.Label()
        Me.cmb_Konto = New System.Windows.Forms.ComboBox()
        Me.ch_NieLaczDokumentow = New System.Windows.Forms.CheckBox()
        Me.ch_WszystkieEmaile = New System.Windows.Forms.CheckBox()
        Me.tbc_Tresc = New System.Windows.Forms.TabControl()
        Me.tb_Tresc = New System.Windows.Forms.TabPage()
        Me.tx_Tresc = New System.Windows.Forms.TextBox()
        Me.lb_Tagi = New System.Windows.Forms.Label()
        Me.bt_Podglad = New System.Windows.Forms.Button()
        Me.bt_OK = New System.Windows.Forms.Button()
        Me.bt_Anuluj = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tbc_Tresc.SuspendLayout()
        Me.tb_Tresc.SuspendLayout()
        Me.SuspendLayout()
        '
        'lb_Nazwa
        '
        Me.lb_Nazwa.AutoSize = True
        Me.lb_Nazwa.Location = New System.Drawing.Point(12, 15)
        Me.lb_Nazwa.Name = "lb_Nazwa"
        Me.lb_Nazwa.Size = New System.Drawing.Size(77, 13)
        Me.lb_Nazwa.TabIndex = 0
        Me.lb_Nazwa.Text = "Nazwa wzorca:"
        '
        'tx_Nazwa
        '
        Me.tx_Nazwa.Location = New System.Drawing.Point(130, 12)
        Me.tx_Nazwa.MaxLength = 50
        Me.tx_Nazwa.Name = "tx_Nazwa"
        Me.tx_Nazwa.Size = New System.Drawing.Size(400, 20)
        Me.tx_Nazwa.TabIndex = 1
        '
        'ch_Domyslny
        '
        Me.ch_Domyslny.AutoSize = True
        Me.ch_Domyslny.Location = New System.Drawing.Point(550, 14)
        Me.ch_Domyslny.Name = "ch_Domyslny"
        Me.ch_Domyslny.Size = New System.Drawing.Size(110, 17)
        Me.ch_Domyslny.TabIndex = 2
        Me.ch_Domyslny.Text = "Wzorzec domyślny"
        Me.ch_Domyslny.UseVisualStyleBackColor = True
        '
        'lb_Temat
        '
        Me.lb_Temat.AutoSize = True
        Me.lb_Temat.Location = New System.Drawing.Point(12, 43)
        Me.lb_Temat.Name = "lb_Temat"
        Me.lb_Temat.Size = New System.Drawing.Size(94, 13)
        Me.lb_Temat.TabIndex = 3
        Me.lb_Temat.Text = "Temat wiadomości:"
        '
        'tx_Temat
        '
        Me.tx_Temat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_Temat.ContextMenuStrip = Me.MnuTag
        Me.tx_Temat.Location = New System.Drawing.Point(130, 40)
        Me.tx_Temat.MaxLength = 255
        Me.tx_Temat.Name = "tx_Temat"
        Me.tx_Temat.Size = New System.Drawing.Size(640, 20)
        Me.tx_Temat.TabIndex = 4
        '
        'MnuTag
        '
        Me.MnuTag.Name = "MnuTag"
        Me.MnuTag.Size = New System.Drawing.Size(61, 4)
        '
        'lb_Konto
        '
        Me.lb_Konto.AutoSize = True
        Me.lb_Konto.Location = New System.Drawing.Point(12, 71)
        Me.lb_Konto.Name = "lb_Konto"
        Me.lb_Konto.Size = New System.Drawing.Size(70, 13)
        Me.lb_Konto.TabIndex = 5
        Me.lb_Konto.Text = "Konto E-mail:"
        '
        'cmb_Konto
        '
        Me.cmb_Konto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Konto.FormattingEnabled = True
        Me.cmb_Konto.Location = New System.Drawing.Point(130, 68)
        Me.cmb_Konto.Name = "cmb_Konto"
        Me.cmb_Konto.Size = New System.Drawing.Size(400, 21)
        Me.cmb_Konto.TabIndex = 6
        '
        'ch_NieLaczDokumentow
        '
        Me.ch_NieLaczDokumentow.AutoSize = True
        Me.ch_NieLaczDokumentow.Location = New System.Drawing.Point(550, 70)
        Me.ch_NieLaczDokumentow.Name = "ch_NieLaczDokumentow"
        Me.ch_NieLaczDokumentow.Size = New System.Drawing.Size(210, 17)
        Me.ch_NieLaczDokumentow.TabIndex = 7
        Me.ch_NieLaczDokumentow.Text = "Każdy dokument w osobnej wiadomości"
        Me.ch_NieLaczDokumentow.UseVisualStyleBackColor = True
        '
        'ch_WszystkieEmaile
        '
        Me.ch_WszystkieEmaile.AutoSize = True
        Me.ch_WszystkieEmaile.Location = New System.Drawing.Point(550, 70)
        Me.ch_WszystkieEmaile.Name = "ch_WszystkieEmaile"
        Me.ch_WszystkieEmaile.Size = New System.Drawing.Size(220, 17)
        Me.ch_WszystkieEmaile.TabIndex = 8
        Me.ch_WszystkieEmaile.Text = "Wyślij na wszystkie adresy E-mail firmy"
        Me.ch_WszystkieEmaile.UseVisualStyleBackColor = True
        Me.ch_WszystkieEmaile.Visible = False
        '
        'tbc_Tresc
        '
        Me.tbc_Tresc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbc_Tresc.Controls.Add(Me.tb_Tresc)
        Me.tbc_Tresc.Location = New System.Drawing.Point(12, 100)
        Me.tbc_Tresc.Name = "tbc_Tresc"
        Me.tbc_Tresc.SelectedIndex = 0
        Me.tbc_Tresc.Size = New System.Drawing.Size(760, 405)
        Me.tbc_Tresc.TabIndex = 9
        '
        'tb_Tresc
        '
        Me.tb_Tresc.Controls.Add(Me.tx_Tresc)
        Me.tb_Tresc.Location = New System.Drawing.Point(4, 22)
        Me.tb_Tresc.Name = "tb_Tresc"
        Me.tb_Tresc.Padding = New System.Windows.Forms.Padding(3)
        Me.tb_Tresc.Size = New System.Drawing.Size(752, 379)
        Me.tb_Tresc.TabIndex = 0
        Me.tb_Tresc.Text = "Treść wiadomości (HTML)"
        Me.tb_Tresc.UseVisualStyleBackColor = True
        '
        'tx_Tresc
        '
        Me.tx_Tresc.AcceptsReturn = True
        Me.tx_Tresc.AcceptsTab = True
        Me.tx_Tresc.ContextMenuStrip = Me.MnuTag
        Me.tx_Tresc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tx_Tresc.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.tx_Tresc.Location = New System.Drawing.Point(3, 3)
        Me.tx_Tresc.MaxLength = 200000
        Me.tx_Tresc.Multiline = True
        Me.tx_Tresc.Name = "tx_Tresc"
        Me.tx_Tresc.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tx_Tresc.Size = New System.Drawing.Size(746, 373)
        Me.tx_Tresc.TabIndex = 0
        Me.tx_Tresc.WordWrap = False
        '
        'lb_Tagi
        '
        Me.lb_Tagi.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lb_Tagi.AutoSize = True
        Me.lb_Tagi.ForeColor = System.Drawing.Color.DimGray
        Me.lb_Tagi.Location = New System.Drawing.Point(12, 510)
        Me.lb_Tagi.Name = "lb_Tagi"
        Me.lb_Tagi.Size = New System.Drawing.Size(330, 13)
        Me.lb_Tagi.TabIndex = 10
        Me.lb_Tagi.Text = "Prawy przycisk myszy w temacie lub treści wstawia znacznik {...}"
        '
        'bt_Podglad
        '
        Me.bt_Podglad.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bt_Podglad.Location = New System.Drawing.Point(12, 530)
        Me.bt_Podglad.Name = "bt_Podglad"
        Me.bt_Podglad.Size = New System.Drawing.Size(140, 23)
        Me.bt_Podglad.TabIndex = 11
        Me.bt_Podglad.Text = "Podgląd Wiadomości"
        Me.bt_Podglad.UseVisualStyleBackColor = True
        '
        'bt_OK
        '
        Me.bt_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_OK.Image = Global.ObviRio.My.Resources.Resources.Check_16x16
        Me.bt_OK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_OK.Location = New System.Drawing.Point(596, 530)
        Me.bt_OK.Name = "bt_OK"
        Me.bt_OK.Size = New System.Drawing.Size(85, 23)
        Me.bt_OK.TabIndex = 12
        Me.bt_OK.Text = "&Zapisz"
        Me.bt_OK.UseVisualStyleBackColor = True
        '
        'bt_Anuluj
        '
        Me.bt_Anuluj.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Anuluj.Image = Global.ObviRio.My.Resources.Resources.Delete_16x16
        Me.bt_Anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Anuluj.Location = New System.Drawing.Point(687, 530)
        Me.bt_Anuluj.Name = "bt_Anuluj"
        Me.bt_Anuluj.Size = New System.Drawing.Size(85, 23)
        Me.bt_Anuluj.TabIndex = 13
        Me.bt_Anuluj.Text = "&Anuluj"
        Me.bt_Anuluj.UseVisualStyleBackColor = True
        '
        'fm_EdytorWzorow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bt_Anuluj
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.lb_Nazwa)
        Me.Controls.Add(Me.tx_Nazwa)
        Me.Controls.Add(Me.ch_Domyslny)
        Me.Controls.Add(Me.lb_Temat)
        Me.Controls.Add(Me.tx_Temat)
        Me.Controls.Add(Me.lb_Konto)
        Me.Controls.Add(Me.cmb_Konto)
        Me.Controls.Add(Me.ch_NieLaczDokumentow)
        Me.Controls.Add(Me.ch_WszystkieEmaile)
        Me.Controls.Add(Me.tbc_Tresc)
        Me.Controls.Add(Me.lb_Tagi)
        Me.Controls.Add(Me.bt_Podglad)
        Me.Controls.Add(Me.bt_OK)
        Me.Controls.Add(Me.bt_Anuluj)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(700, 450)
        Me.Name = "fm_EdytorWzorow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edycja wzorca wiadomości E-mail"
        Me.tbc_Tresc.ResumeLayout(False)
        Me.tb_Tresc.ResumeLayout(False)
        Me.tb_Tresc.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lb_Nazwa As System.Windows.Forms.Label
    Friend WithEvents tx_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents ch_Domyslny As System.Windows.Forms.CheckBox
    Friend WithEvents lb_Temat As System.Windows.Forms.Label
    Friend WithEvents tx_Temat As System.Windows.Forms.TextBox
    Friend WithEvents MnuTag As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents lb_Konto As System.Windows.Forms.Label
    Friend WithEvents cmb_Konto As System.Windows.Forms.ComboBox
    Friend WithEvents ch_NieLaczDokumentow As System.Windows.Forms.CheckBox
    Friend WithEvents ch_WszystkieEmaile As System.Windows.Forms.CheckBox
    Friend WithEvents tbc_Tresc As System.Windows.Forms.TabControl
    Friend WithEvents tb_Tresc As System.Windows.Forms.TabPage
    Friend WithEvents tx_Tresc As System.Windows.Forms.TextBox
    Friend WithEvents lb_Tagi As System.Windows.Forms.Label
    Friend WithEvents bt_Podglad As System.Windows.Forms.Button
    Friend WithEvents bt_OK As System.Windows.Forms.Button
    Friend WithEvents bt_Anuluj As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
