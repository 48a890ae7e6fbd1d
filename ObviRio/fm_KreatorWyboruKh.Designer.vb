<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_KreatorWyboruKh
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_KreatorWyboruKh))
        Me.lk_Tw_Poj_Lista = New System.Windows.Forms.LinkLabel()
        Me.lk_Tw_Grupa_Lista = New System.Windows.Forms.LinkLabel()
        Me.lk_Tw_Cecha_Lista = New System.Windows.Forms.LinkLabel()
        Me.lk_Okres = New System.Windows.Forms.LinkLabel()
        Me.lb_Okres = New System.Windows.Forms.Label()
        Me.lb_Tw_Cecha_Lista = New System.Windows.Forms.Label()
        Me.lb_Tw_Grupa_Lista = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dgv_dok = New System.Windows.Forms.DataGridView()
        Me.lb_Dokumenty = New System.Windows.Forms.Label()
        Me.lk_Dokumenty = New System.Windows.Forms.LinkLabel()
        Me.lb_Kh_Grupa_Lista = New System.Windows.Forms.Label()
        Me.lb_Kh_Cecha_Lista = New System.Windows.Forms.Label()
        Me.lk_Kh_Grupa_Lista = New System.Windows.Forms.LinkLabel()
        Me.lk_Kh_Cecha_Lista = New System.Windows.Forms.LinkLabel()
        Me.bt_uzyj = New System.Windows.Forms.Button()
        Me.bt_Wylicz = New System.Windows.Forms.Button()
        Me.lb_Magazyny_Lista = New System.Windows.Forms.Label()
        Me.lk_Magazyny_Lista = New System.Windows.Forms.LinkLabel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lb_obrotMin = New System.Windows.Forms.Label()
        Me.num_obrotMin = New System.Windows.Forms.NumericUpDown()
        CType(Me.dgv_dok, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_obrotMin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lk_Tw_Poj_Lista
        '
        Me.lk_Tw_Poj_Lista.AutoSize = True
        Me.lk_Tw_Poj_Lista.LinkColor = System.Drawing.Color.Black
        Me.lk_Tw_Poj_Lista.Location = New System.Drawing.Point(275, 72)
        Me.lk_Tw_Poj_Lista.MaximumSize = New System.Drawing.Size(748, 0)
        Me.lk_Tw_Poj_Lista.Name = "lk_Tw_Poj_Lista"
        Me.lk_Tw_Poj_Lista.Size = New System.Drawing.Size(139, 13)
        Me.lk_Tw_Poj_Lista.TabIndex = 9
        Me.lk_Tw_Poj_Lista.TabStop = True
        Me.lk_Tw_Poj_Lista.Text = "Lista Tw Pojedyncze towary"
        '
        'lk_Tw_Grupa_Lista
        '
        Me.lk_Tw_Grupa_Lista.AutoSize = True
        Me.lk_Tw_Grupa_Lista.LinkColor = System.Drawing.Color.Black
        Me.lk_Tw_Grupa_Lista.Location = New System.Drawing.Point(275, 51)
        Me.lk_Tw_Grupa_Lista.MaximumSize = New System.Drawing.Size(748, 0)
        Me.lk_Tw_Grupa_Lista.Name = "lk_Tw_Grupa_Lista"
        Me.lk_Tw_Grupa_Lista.Size = New System.Drawing.Size(79, 13)
        Me.lk_Tw_Grupa_Lista.TabIndex = 7
        Me.lk_Tw_Grupa_Lista.TabStop = True
        Me.lk_Tw_Grupa_Lista.Text = "Lista Tw Grupa"
        '
        'lk_Tw_Cecha_Lista
        '
        Me.lk_Tw_Cecha_Lista.AutoSize = True
        Me.lk_Tw_Cecha_Lista.LinkColor = System.Drawing.Color.Black
        Me.lk_Tw_Cecha_Lista.Location = New System.Drawing.Point(275, 30)
        Me.lk_Tw_Cecha_Lista.MaximumSize = New System.Drawing.Size(748, 0)
        Me.lk_Tw_Cecha_Lista.Name = "lk_Tw_Cecha_Lista"
        Me.lk_Tw_Cecha_Lista.Size = New System.Drawing.Size(81, 13)
        Me.lk_Tw_Cecha_Lista.TabIndex = 5
        Me.lk_Tw_Cecha_Lista.TabStop = True
        Me.lk_Tw_Cecha_Lista.Text = "Lista Tw Cecha"
        '
        'lk_Okres
        '
        Me.lk_Okres.AutoSize = True
        Me.lk_Okres.LinkColor = System.Drawing.Color.Black
        Me.lk_Okres.Location = New System.Drawing.Point(191, 9)
        Me.lk_Okres.Name = "lk_Okres"
        Me.lk_Okres.Size = New System.Drawing.Size(76, 13)
        Me.lk_Okres.TabIndex = 1
        Me.lk_Okres.TabStop = True
        Me.lk_Okres.Text = "Wybierz Okres"
        '
        'lb_Okres
        '
        Me.lb_Okres.AutoSize = True
        Me.lb_Okres.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_Okres.Location = New System.Drawing.Point(12, 9)
        Me.lb_Okres.Name = "lb_Okres"
        Me.lb_Okres.Size = New System.Drawing.Size(173, 13)
        Me.lb_Okres.TabIndex = 0
        Me.lb_Okres.Text = "Okres do wyliczenia obrotów:"
        '
        'lb_Tw_Cecha_Lista
        '
        Me.lb_Tw_Cecha_Lista.AutoSize = True
        Me.lb_Tw_Cecha_Lista.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_Tw_Cecha_Lista.Location = New System.Drawing.Point(12, 30)
        Me.lb_Tw_Cecha_Lista.Name = "lb_Tw_Cecha_Lista"
        Me.lb_Tw_Cecha_Lista.Size = New System.Drawing.Size(227, 13)
        Me.lb_Tw_Cecha_Lista.TabIndex = 4
        Me.lb_Tw_Cecha_Lista.Text = "Cecha towarów do wyliczenia obrotów:"
        '
        'lb_Tw_Grupa_Lista
        '
        Me.lb_Tw_Grupa_Lista.AutoSize = True
        Me.lb_Tw_Grupa_Lista.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_Tw_Grupa_Lista.Location = New System.Drawing.Point(12, 51)
        Me.lb_Tw_Grupa_Lista.Name = "lb_Tw_Grupa_Lista"
        Me.lb_Tw_Grupa_Lista.Size = New System.Drawing.Size(225, 13)
        Me.lb_Tw_Grupa_Lista.TabIndex = 6
        Me.lb_Tw_Grupa_Lista.Text = "Grupa towarów do wyliczenia obrotów:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(239, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Konkretne towary do wyliczenia obrotów:"
        '
        'dgv_dok
        '
        Me.dgv_dok.AllowUserToAddRows = False
        Me.dgv_dok.AllowUserToDeleteRows = False
        Me.dgv_dok.AllowUserToResizeColumns = False
        Me.dgv_dok.AllowUserToResizeRows = False
        Me.dgv_dok.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv_dok.BackgroundColor = System.Drawing.Color.Azure
        Me.dgv_dok.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgv_dok.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_dok.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgv_dok.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgv_dok.GridColor = System.Drawing.SystemColors.ControlLight
        Me.dgv_dok.Location = New System.Drawing.Point(1, 211)
        Me.dgv_dok.Name = "dgv_dok"
        Me.dgv_dok.ReadOnly = True
        Me.dgv_dok.RowHeadersVisible = False
        Me.dgv_dok.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgv_dok.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_dok.ShowCellErrors = False
        Me.dgv_dok.ShowEditingIcon = False
        Me.dgv_dok.ShowRowErrors = False
        Me.dgv_dok.Size = New System.Drawing.Size(1037, 314)
        Me.dgv_dok.TabIndex = 20
        '
        'lb_Dokumenty
        '
        Me.lb_Dokumenty.AutoSize = True
        Me.lb_Dokumenty.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_Dokumenty.Location = New System.Drawing.Point(414, 9)
        Me.lb_Dokumenty.Name = "lb_Dokumenty"
        Me.lb_Dokumenty.Size = New System.Drawing.Size(261, 13)
        Me.lb_Dokumenty.TabIndex = 2
        Me.lb_Dokumenty.Text = "Rodzaje dokumentów do wyliczenia obrotów:"
        '
        'lk_Dokumenty
        '
        Me.lk_Dokumenty.AutoSize = True
        Me.lk_Dokumenty.LinkColor = System.Drawing.Color.Black
        Me.lk_Dokumenty.Location = New System.Drawing.Point(681, 9)
        Me.lk_Dokumenty.MaximumSize = New System.Drawing.Size(349, 0)
        Me.lk_Dokumenty.Name = "lk_Dokumenty"
        Me.lk_Dokumenty.Size = New System.Drawing.Size(102, 13)
        Me.lk_Dokumenty.TabIndex = 3
        Me.lk_Dokumenty.TabStop = True
        Me.lk_Dokumenty.Text = "Wybierz Dokumenty"
        '
        'lb_Kh_Grupa_Lista
        '
        Me.lb_Kh_Grupa_Lista.AutoSize = True
        Me.lb_Kh_Grupa_Lista.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_Kh_Grupa_Lista.Location = New System.Drawing.Point(12, 130)
        Me.lb_Kh_Grupa_Lista.Name = "lb_Kh_Grupa_Lista"
        Me.lb_Kh_Grupa_Lista.Size = New System.Drawing.Size(255, 13)
        Me.lb_Kh_Grupa_Lista.TabIndex = 12
        Me.lb_Kh_Grupa_Lista.Text = "Grupa kontrahentów do wyliczenia obrotów:"
        '
        'lb_Kh_Cecha_Lista
        '
        Me.lb_Kh_Cecha_Lista.AutoSize = True
        Me.lb_Kh_Cecha_Lista.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_Kh_Cecha_Lista.Location = New System.Drawing.Point(12, 109)
        Me.lb_Kh_Cecha_Lista.Name = "lb_Kh_Cecha_Lista"
        Me.lb_Kh_Cecha_Lista.Size = New System.Drawing.Size(257, 13)
        Me.lb_Kh_Cecha_Lista.TabIndex = 10
        Me.lb_Kh_Cecha_Lista.Text = "Cecha kontrahentów do wyliczenia obrotów:"
        '
        'lk_Kh_Grupa_Lista
        '
        Me.lk_Kh_Grupa_Lista.AutoSize = True
        Me.lk_Kh_Grupa_Lista.LinkColor = System.Drawing.Color.Black
        Me.lk_Kh_Grupa_Lista.Location = New System.Drawing.Point(275, 130)
        Me.lk_Kh_Grupa_Lista.MaximumSize = New System.Drawing.Size(748, 0)
        Me.lk_Kh_Grupa_Lista.Name = "lk_Kh_Grupa_Lista"
        Me.lk_Kh_Grupa_Lista.Size = New System.Drawing.Size(77, 13)
        Me.lk_Kh_Grupa_Lista.TabIndex = 13
        Me.lk_Kh_Grupa_Lista.TabStop = True
        Me.lk_Kh_Grupa_Lista.Text = "Lista Kh Grupa"
        '
        'lk_Kh_Cecha_Lista
        '
        Me.lk_Kh_Cecha_Lista.AutoSize = True
        Me.lk_Kh_Cecha_Lista.LinkColor = System.Drawing.Color.Black
        Me.lk_Kh_Cecha_Lista.Location = New System.Drawing.Point(275, 109)
        Me.lk_Kh_Cecha_Lista.MaximumSize = New System.Drawing.Size(748, 0)
        Me.lk_Kh_Cecha_Lista.Name = "lk_Kh_Cecha_Lista"
        Me.lk_Kh_Cecha_Lista.Size = New System.Drawing.Size(79, 13)
        Me.lk_Kh_Cecha_Lista.TabIndex = 11
        Me.lk_Kh_Cecha_Lista.TabStop = True
        Me.lk_Kh_Cecha_Lista.Text = "Lista Kh Cecha"
        '
        'bt_uzyj
        '
        Me.bt_uzyj.Image = My.Resources.Resources.connect_icon_16x16
        Me.bt_uzyj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_uzyj.Location = New System.Drawing.Point(898, 180)
        Me.bt_uzyj.Name = "bt_uzyj"
        Me.bt_uzyj.Size = New System.Drawing.Size(130, 25)
        Me.bt_uzyj.TabIndex = 19
        Me.bt_uzyj.Text = "&Użyj wyliczonych"
        Me.bt_uzyj.UseVisualStyleBackColor = True
        '
        'bt_Wylicz
        '
        Me.bt_Wylicz.Image = My.Resources.Resources.Refresh_16x16
        Me.bt_Wylicz.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Wylicz.Location = New System.Drawing.Point(762, 180)
        Me.bt_Wylicz.Name = "bt_Wylicz"
        Me.bt_Wylicz.Size = New System.Drawing.Size(130, 25)
        Me.bt_Wylicz.TabIndex = 18
        Me.bt_Wylicz.Text = "&Wylicz"
        Me.bt_Wylicz.UseVisualStyleBackColor = True
        '
        'lb_Magazyny_Lista
        '
        Me.lb_Magazyny_Lista.AutoSize = True
        Me.lb_Magazyny_Lista.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_Magazyny_Lista.Location = New System.Drawing.Point(12, 156)
        Me.lb_Magazyny_Lista.Name = "lb_Magazyny_Lista"
        Me.lb_Magazyny_Lista.Size = New System.Drawing.Size(196, 13)
        Me.lb_Magazyny_Lista.TabIndex = 14
        Me.lb_Magazyny_Lista.Text = "Magazyny do wyliczenia obrotów:"
        '
        'lk_Magazyny_Lista
        '
        Me.lk_Magazyny_Lista.AutoSize = True
        Me.lk_Magazyny_Lista.LinkColor = System.Drawing.Color.Black
        Me.lk_Magazyny_Lista.Location = New System.Drawing.Point(275, 156)
        Me.lk_Magazyny_Lista.MaximumSize = New System.Drawing.Size(748, 0)
        Me.lk_Magazyny_Lista.Name = "lk_Magazyny_Lista"
        Me.lk_Magazyny_Lista.Size = New System.Drawing.Size(89, 13)
        Me.lk_Magazyny_Lista.TabIndex = 15
        Me.lk_Magazyny_Lista.TabStop = True
        Me.lk_Magazyny_Lista.Text = "Lista Magazynów"
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'lb_obrotMin
        '
        Me.lb_obrotMin.AutoSize = True
        Me.lb_obrotMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_obrotMin.Location = New System.Drawing.Point(12, 186)
        Me.lb_obrotMin.Name = "lb_obrotMin"
        Me.lb_obrotMin.Size = New System.Drawing.Size(132, 13)
        Me.lb_obrotMin.TabIndex = 16
        Me.lb_obrotMin.Text = "Minimalny obrót netto:"
        '
        'num_obrotMin
        '
        Me.num_obrotMin.DecimalPlaces = 2
        Me.num_obrotMin.Increment = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.num_obrotMin.Location = New System.Drawing.Point(278, 184)
        Me.num_obrotMin.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.num_obrotMin.Name = "num_obrotMin"
        Me.num_obrotMin.Size = New System.Drawing.Size(120, 20)
        Me.num_obrotMin.TabIndex = 17
        '
        'fm_KreatorWyboruKh
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1040, 525)
        Me.Controls.Add(Me.num_obrotMin)
        Me.Controls.Add(Me.lb_obrotMin)
        Me.Controls.Add(Me.lb_Magazyny_Lista)
        Me.Controls.Add(Me.lk_Magazyny_Lista)
        Me.Controls.Add(Me.bt_uzyj)
        Me.Controls.Add(Me.bt_Wylicz)
        Me.Controls.Add(Me.lb_Kh_Grupa_Lista)
        Me.Controls.Add(Me.lb_Kh_Cecha_Lista)
        Me.Controls.Add(Me.lk_Kh_Grupa_Lista)
        Me.Controls.Add(Me.lk_Kh_Cecha_Lista)
        Me.Controls.Add(Me.lb_Dokumenty)
        Me.Controls.Add(Me.lk_Dokumenty)
        Me.Controls.Add(Me.dgv_dok)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lb_Tw_Grupa_Lista)
        Me.Controls.Add(Me.lb_Tw_Cecha_Lista)
        Me.Controls.Add(Me.lb_Okres)
        Me.Controls.Add(Me.lk_Tw_Poj_Lista)
        Me.Controls.Add(Me.lk_Tw_Grupa_Lista)
        Me.Controls.Add(Me.lk_Tw_Cecha_Lista)
        Me.Controls.Add(Me.lk_Okres)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fm_KreatorWyboruKh"
        Me.Text = "Kreator wyboru kontrahentów w.g. obrotu"
        CType(Me.dgv_dok, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_obrotMin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lk_Tw_Poj_Lista As System.Windows.Forms.LinkLabel
    Friend WithEvents lk_Tw_Grupa_Lista As System.Windows.Forms.LinkLabel
    Friend WithEvents lk_Tw_Cecha_Lista As System.Windows.Forms.LinkLabel
    Friend WithEvents lk_Okres As System.Windows.Forms.LinkLabel
    Friend WithEvents lb_Okres As System.Windows.Forms.Label
    Friend WithEvents lb_Tw_Cecha_Lista As System.Windows.Forms.Label
    Friend WithEvents lb_Tw_Grupa_Lista As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents dgv_dok As System.Windows.Forms.DataGridView
    Friend WithEvents lb_Dokumenty As System.Windows.Forms.Label
    Friend WithEvents lk_Dokumenty As System.Windows.Forms.LinkLabel
    Friend WithEvents lb_Kh_Grupa_Lista As System.Windows.Forms.Label
    Friend WithEvents lb_Kh_Cecha_Lista As System.Windows.Forms.Label
    Friend WithEvents lk_Kh_Grupa_Lista As System.Windows.Forms.LinkLabel
    Friend WithEvents lk_Kh_Cecha_Lista As System.Windows.Forms.LinkLabel
    Friend WithEvents bt_Wylicz As System.Windows.Forms.Button
    Friend WithEvents bt_uzyj As System.Windows.Forms.Button
    Friend WithEvents lb_Magazyny_Lista As System.Windows.Forms.Label
    Friend WithEvents lk_Magazyny_Lista As System.Windows.Forms.LinkLabel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lb_obrotMin As Label
    Friend WithEvents num_obrotMin As NumericUpDown
End Class
