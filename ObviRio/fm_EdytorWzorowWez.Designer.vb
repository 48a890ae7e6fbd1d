<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_EdytorWzorowWez
    Inherits fm_EdytorWzorow

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lb_WezwanieTyp = New System.Windows.Forms.Label()
        Me.cmb_WezwanieTyp = New System.Windows.Forms.ComboBox()
        Me.lb_WezwanieDni = New System.Windows.Forms.Label()
        Me.num_WezwanieDni = New System.Windows.Forms.NumericUpDown()
        Me.tb_TrescPDF = New System.Windows.Forms.TabPage()
        Me.tx_TrescPDF = New System.Windows.Forms.TextBox()
        Me.bt_PodgladPDF = New System.Windows.Forms.Button()
        CType(Me.num_WezwanieDni, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tb_TrescPDF.SuspendLayout()
        Me.SuspendLayout()
        '
        'lb_WezwanieTyp
        '
        Me.lb_WezwanieTyp.AutoSize = True
        Me.lb_WezwanieTyp.Location = New System.Drawing.Point(12, 99)
        Me.lb_WezwanieTyp.Name = "lb_WezwanieTyp"
        Me.lb_WezwanieTyp.Size = New System.Drawing.Size(88, 13)
        Me.lb_WezwanieTyp.TabIndex = 20
        Me.lb_WezwanieTyp.Text = "Rodzaj wezwania:"
        '
        'cmb_WezwanieTyp
        '
        Me.cmb_WezwanieTyp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_WezwanieTyp.FormattingEnabled = True
        Me.cmb_WezwanieTyp.Items.AddRange(New Object() {"Wezwanie do zapłaty (poziom 1)", "Wezwanie do zapłaty (poziom 2)", "Przedsądowe wezwanie do zapłaty (poziom 3)"})
        Me.cmb_WezwanieTyp.Location = New System.Drawing.Point(130, 96)
        Me.cmb_WezwanieTyp.Name = "cmb_WezwanieTyp"
        Me.cmb_WezwanieTyp.Size = New System.Drawing.Size(400, 21)
        Me.cmb_WezwanieTyp.TabIndex = 21
        '
        'lb_WezwanieDni
        '
        Me.lb_WezwanieDni.AutoSize = True
        Me.lb_WezwanieDni.Location = New System.Drawing.Point(547, 99)
        Me.lb_WezwanieDni.Name = "lb_WezwanieDni"
        Me.lb_WezwanieDni.Size = New System.Drawing.Size(150, 13)
        Me.lb_WezwanieDni.TabIndex = 22
        Me.lb_WezwanieDni.Text = "Wezwanie po dniach od terminu:"
        '
        'num_WezwanieDni
        '
        Me.num_WezwanieDni.Location = New System.Drawing.Point(712, 97)
        Me.num_WezwanieDni.Maximum = New Decimal(New Integer() {3650, 0, 0, 0})
        Me.num_WezwanieDni.Name = "num_WezwanieDni"
        Me.num_WezwanieDni.Size = New System.Drawing.Size(58, 20)
        Me.num_WezwanieDni.TabIndex = 23
        '
        'tb_TrescPDF
        '
        Me.tb_TrescPDF.Controls.Add(Me.tx_TrescPDF)
        Me.tb_TrescPDF.Location = New System.Drawing.Point(4, 22)
        Me.tb_TrescPDF.Name = "tb_TrescPDF"
        Me.tb_TrescPDF.Padding = New System.Windows.Forms.Padding(3)
        Me.tb_TrescPDF.Size = New System.Drawing.Size(752, 351)
        Me.tb_TrescPDF.TabIndex = 1
        Me.tb_TrescPDF.Text = "Treść dokumentu wezwania (PDF)"
        Me.tb_TrescPDF.UseVisualStyleBackColor = True
        '
        'tx_TrescPDF
        '
        Me.tx_TrescPDF.AcceptsReturn = True
        Me.tx_TrescPDF.AcceptsTab = True
        Me.tx_TrescPDF.ContextMenuStrip = Me.MnuTag
        Me.tx_TrescPDF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tx_TrescPDF.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.tx_TrescPDF.MaxLength = 200000
        Me.tx_TrescPDF.Multiline = True
        Me.tx_TrescPDF.Name = "tx_TrescPDF"
        Me.tx_TrescPDF.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tx_TrescPDF.TabIndex = 0
        Me.tx_TrescPDF.WordWrap = False
        '
        'bt_PodgladPDF
        '
        Me.bt_PodgladPDF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bt_PodgladPDF.Location = New System.Drawing.Point(158, 530)
        Me.bt_PodgladPDF.Name = "bt_PodgladPDF"
        Me.bt_PodgladPDF.Size = New System.Drawing.Size(140, 23)
        Me.bt_PodgladPDF.TabIndex = 24
        Me.bt_PodgladPDF.Text = "Podgląd PDF"
        Me.bt_PodgladPDF.UseVisualStyleBackColor = True
        '
        'tbc_Tresc
        '
        Me.tbc_Tresc.Controls.Add(Me.tb_TrescPDF)
        Me.tbc_Tresc.Location = New System.Drawing.Point(12, 128)
        Me.tbc_Tresc.Size = New System.Drawing.Size(760, 377)
        '
        'fm_EdytorWzorowWez
        '
        Me.Controls.Add(Me.lb_WezwanieTyp)
        Me.Controls.Add(Me.cmb_WezwanieTyp)
        Me.Controls.Add(Me.lb_WezwanieDni)
        Me.Controls.Add(Me.num_WezwanieDni)
        Me.Controls.Add(Me.bt_PodgladPDF)
        Me.Name = "fm_EdytorWzorowWez"
        CType(Me.num_WezwanieDni, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tb_TrescPDF.ResumeLayout(False)
        Me.tb_TrescPDF.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lb_WezwanieTyp As System.Windows.Forms.Label
    Friend WithEvents cmb_WezwanieTyp As System.Windows.Forms.ComboBox
    Friend WithEvents lb_WezwanieDni As System.Windows.Forms.Label
    Friend WithEvents num_WezwanieDni As System.Windows.Forms.NumericUpDown
    Friend WithEvents tb_TrescPDF As System.Windows.Forms.TabPage
    Friend WithEvents tx_TrescPDF As System.Windows.Forms.TextBox
    Friend WithEvents bt_PodgladPDF As System.Windows.Forms.Button
End Class
