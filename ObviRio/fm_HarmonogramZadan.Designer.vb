<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class fm_HarmonogramZadan
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lb_Baza = New System.Windows.Forms.Label()
        Me.dgv_Zadania = New System.Windows.Forms.DataGridView()
        Me.gb_Zadanie = New System.Windows.Forms.GroupBox()
        Me.bt_Dodaj = New System.Windows.Forms.Button()
        Me.bt_Zmien = New System.Windows.Forms.Button()
        Me.bt_Usun = New System.Windows.Forms.Button()
        Me.bt_Odswiez = New System.Windows.Forms.Button()
        Me.bt_Zamknij = New System.Windows.Forms.Button()
        Me.lb_Nazwa = New System.Windows.Forms.Label()
        Me.tx_Nazwa = New System.Windows.Forms.TextBox()
        Me.lb_Godzina = New System.Windows.Forms.Label()
        Me.dtp_Godzina = New System.Windows.Forms.DateTimePicker()
        Me.lb_Dni = New System.Windows.Forms.Label()
        Me.ch_Pn = New System.Windows.Forms.CheckBox()
        Me.ch_Wt = New System.Windows.Forms.CheckBox()
        Me.ch_Sr = New System.Windows.Forms.CheckBox()
        Me.ch_Cz = New System.Windows.Forms.CheckBox()
        Me.ch_Pt = New System.Windows.Forms.CheckBox()
        Me.ch_So = New System.Windows.Forms.CheckBox()
        Me.ch_Nd = New System.Windows.Forms.CheckBox()
        Me.ch_FS = New System.Windows.Forms.CheckBox()
        Me.ch_KSeF = New System.Windows.Forms.CheckBox()
        Me.ch_WZ = New System.Windows.Forms.CheckBox()
        Me.ch_ML = New System.Windows.Forms.CheckBox()
        Me.ch_NL = New System.Windows.Forms.CheckBox()
        Me.rb_NLWszystkie = New System.Windows.Forms.RadioButton()
        Me.rb_NLD = New System.Windows.Forms.RadioButton()
        Me.rb_NLP = New System.Windows.Forms.RadioButton()
        Me.lb_IloscDni = New System.Windows.Forms.Label()
        Me.nud_Dni = New System.Windows.Forms.NumericUpDown()
        Me.lb_Wzorzec = New System.Windows.Forms.Label()
        Me.cmb_Wzorzec = New System.Windows.Forms.ComboBox()
        Me.lb_Parametry = New System.Windows.Forms.Label()
        Me.tx_Parametry = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.dgv_Zadania, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_Dni, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb_Zadanie.SuspendLayout()
        Me.SuspendLayout()
        '
        'lb_Baza
        '
        Me.lb_Baza.AutoSize = True
        Me.lb_Baza.Location = New System.Drawing.Point(12, 9)
        Me.lb_Baza.Name = "lb_Baza"
        Me.lb_Baza.TabIndex = 0
        Me.lb_Baza.Text = "Baza:"
        '
        'dgv_Zadania
        '
        Me.dgv_Zadania.AllowUserToAddRows = False
        Me.dgv_Zadania.AllowUserToDeleteRows = False
        Me.dgv_Zadania.ReadOnly = True
        Me.dgv_Zadania.MultiSelect = False
        Me.dgv_Zadania.RowHeadersVisible = False
        Me.dgv_Zadania.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Zadania.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgv_Zadania.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgv_Zadania.Location = New System.Drawing.Point(12, 30)
        Me.dgv_Zadania.Name = "dgv_Zadania"
        Me.dgv_Zadania.Size = New System.Drawing.Size(836, 220)
        Me.dgv_Zadania.TabIndex = 1
        '
        'gb_Zadanie
        '
        Me.gb_Zadanie.Controls.Add(Me.lb_Nazwa)
        Me.gb_Zadanie.Controls.Add(Me.tx_Nazwa)
        Me.gb_Zadanie.Controls.Add(Me.lb_Godzina)
        Me.gb_Zadanie.Controls.Add(Me.dtp_Godzina)
        Me.gb_Zadanie.Controls.Add(Me.lb_Dni)
        Me.gb_Zadanie.Controls.Add(Me.ch_Pn)
        Me.gb_Zadanie.Controls.Add(Me.ch_Wt)
        Me.gb_Zadanie.Controls.Add(Me.ch_Sr)
        Me.gb_Zadanie.Controls.Add(Me.ch_Cz)
        Me.gb_Zadanie.Controls.Add(Me.ch_Pt)
        Me.gb_Zadanie.Controls.Add(Me.ch_So)
        Me.gb_Zadanie.Controls.Add(Me.ch_Nd)
        Me.gb_Zadanie.Controls.Add(Me.ch_FS)
        Me.gb_Zadanie.Controls.Add(Me.ch_KSeF)
        Me.gb_Zadanie.Controls.Add(Me.ch_WZ)
        Me.gb_Zadanie.Controls.Add(Me.ch_ML)
        Me.gb_Zadanie.Controls.Add(Me.ch_NL)
        Me.gb_Zadanie.Controls.Add(Me.rb_NLWszystkie)
        Me.gb_Zadanie.Controls.Add(Me.rb_NLD)
        Me.gb_Zadanie.Controls.Add(Me.rb_NLP)
        Me.gb_Zadanie.Controls.Add(Me.lb_IloscDni)
        Me.gb_Zadanie.Controls.Add(Me.nud_Dni)
        Me.gb_Zadanie.Controls.Add(Me.lb_Wzorzec)
        Me.gb_Zadanie.Controls.Add(Me.cmb_Wzorzec)
        Me.gb_Zadanie.Controls.Add(Me.lb_Parametry)
        Me.gb_Zadanie.Controls.Add(Me.tx_Parametry)
        Me.gb_Zadanie.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gb_Zadanie.Location = New System.Drawing.Point(12, 258)
        Me.gb_Zadanie.Name = "gb_Zadanie"
        Me.gb_Zadanie.Size = New System.Drawing.Size(836, 224)
        Me.gb_Zadanie.TabIndex = 2
        Me.gb_Zadanie.Text = "Zadanie"
        '
        'bt_Dodaj
        '
        Me.bt_Dodaj.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.bt_Dodaj.Location = New System.Drawing.Point(12, 494)
        Me.bt_Dodaj.Name = "bt_Dodaj"
        Me.bt_Dodaj.Size = New System.Drawing.Size(100, 25)
        Me.bt_Dodaj.TabIndex = 3
        Me.bt_Dodaj.Text = "&Dodaj"
        Me.bt_Dodaj.UseVisualStyleBackColor = True
        '
        'bt_Zmien
        '
        Me.bt_Zmien.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.bt_Zmien.Location = New System.Drawing.Point(118, 494)
        Me.bt_Zmien.Name = "bt_Zmien"
        Me.bt_Zmien.Size = New System.Drawing.Size(100, 25)
        Me.bt_Zmien.TabIndex = 4
        Me.bt_Zmien.Text = "&Zmień"
        Me.bt_Zmien.UseVisualStyleBackColor = True
        '
        'bt_Usun
        '
        Me.bt_Usun.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.bt_Usun.Location = New System.Drawing.Point(224, 494)
        Me.bt_Usun.Name = "bt_Usun"
        Me.bt_Usun.Size = New System.Drawing.Size(100, 25)
        Me.bt_Usun.TabIndex = 5
        Me.bt_Usun.Text = "&Usuń"
        Me.bt_Usun.UseVisualStyleBackColor = True
        '
        'bt_Odswiez
        '
        Me.bt_Odswiez.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.bt_Odswiez.Location = New System.Drawing.Point(330, 494)
        Me.bt_Odswiez.Name = "bt_Odswiez"
        Me.bt_Odswiez.Size = New System.Drawing.Size(100, 25)
        Me.bt_Odswiez.TabIndex = 6
        Me.bt_Odswiez.Text = "&Odśwież"
        Me.bt_Odswiez.UseVisualStyleBackColor = True
        '
        'bt_Zamknij
        '
        Me.bt_Zamknij.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Zamknij.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.bt_Zamknij.Location = New System.Drawing.Point(748, 494)
        Me.bt_Zamknij.Name = "bt_Zamknij"
        Me.bt_Zamknij.Size = New System.Drawing.Size(100, 25)
        Me.bt_Zamknij.TabIndex = 7
        Me.bt_Zamknij.Text = "Za&mknij"
        Me.bt_Zamknij.UseVisualStyleBackColor = True
        '
        'lb_Nazwa
        '
        Me.lb_Nazwa.AutoSize = True
        Me.lb_Nazwa.Location = New System.Drawing.Point(12, 24)
        Me.lb_Nazwa.Name = "lb_Nazwa"
        Me.lb_Nazwa.TabIndex = 8
        Me.lb_Nazwa.Text = "Nazwa zadania:"
        '
        'tx_Nazwa
        '
        Me.tx_Nazwa.Location = New System.Drawing.Point(120, 21)
        Me.tx_Nazwa.Name = "tx_Nazwa"
        Me.tx_Nazwa.Size = New System.Drawing.Size(300, 20)
        Me.tx_Nazwa.TabIndex = 9
        '
        'lb_Godzina
        '
        Me.lb_Godzina.AutoSize = True
        Me.lb_Godzina.Location = New System.Drawing.Point(440, 24)
        Me.lb_Godzina.Name = "lb_Godzina"
        Me.lb_Godzina.TabIndex = 10
        Me.lb_Godzina.Text = "Godzina:"
        '
        'dtp_Godzina
        '
        Me.dtp_Godzina.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtp_Godzina.CustomFormat = "HH:mm"
        Me.dtp_Godzina.ShowUpDown = True
        Me.dtp_Godzina.Location = New System.Drawing.Point(500, 21)
        Me.dtp_Godzina.Name = "dtp_Godzina"
        Me.dtp_Godzina.Size = New System.Drawing.Size(80, 20)
        Me.dtp_Godzina.TabIndex = 11
        '
        'lb_Dni
        '
        Me.lb_Dni.AutoSize = True
        Me.lb_Dni.Location = New System.Drawing.Point(12, 54)
        Me.lb_Dni.Name = "lb_Dni"
        Me.lb_Dni.TabIndex = 12
        Me.lb_Dni.Text = "Dni tygodnia:"
        '
        'ch_Pn
        '
        Me.ch_Pn.Location = New System.Drawing.Point(120, 53)
        Me.ch_Pn.Name = "ch_Pn"
        Me.ch_Pn.Size = New System.Drawing.Size(48, 17)
        Me.ch_Pn.TabIndex = 13
        Me.ch_Pn.Text = "Pn"
        Me.ch_Pn.UseVisualStyleBackColor = True
        '
        'ch_Wt
        '
        Me.ch_Wt.Location = New System.Drawing.Point(170, 53)
        Me.ch_Wt.Name = "ch_Wt"
        Me.ch_Wt.Size = New System.Drawing.Size(48, 17)
        Me.ch_Wt.TabIndex = 14
        Me.ch_Wt.Text = "Wt"
        Me.ch_Wt.UseVisualStyleBackColor = True
        '
        'ch_Sr
        '
        Me.ch_Sr.Location = New System.Drawing.Point(220, 53)
        Me.ch_Sr.Name = "ch_Sr"
        Me.ch_Sr.Size = New System.Drawing.Size(48, 17)
        Me.ch_Sr.TabIndex = 15
        Me.ch_Sr.Text = "Śr"
        Me.ch_Sr.UseVisualStyleBackColor = True
        '
        'ch_Cz
        '
        Me.ch_Cz.Location = New System.Drawing.Point(270, 53)
        Me.ch_Cz.Name = "ch_Cz"
        Me.ch_Cz.Size = New System.Drawing.Size(48, 17)
        Me.ch_Cz.TabIndex = 16
        Me.ch_Cz.Text = "Cz"
        Me.ch_Cz.UseVisualStyleBackColor = True
        '
        'ch_Pt
        '
        Me.ch_Pt.Location = New System.Drawing.Point(320, 53)
        Me.ch_Pt.Name = "ch_Pt"
        Me.ch_Pt.Size = New System.Drawing.Size(48, 17)
        Me.ch_Pt.TabIndex = 17
        Me.ch_Pt.Text = "Pt"
        Me.ch_Pt.UseVisualStyleBackColor = True
        '
        'ch_So
        '
        Me.ch_So.Location = New System.Drawing.Point(370, 53)
        Me.ch_So.Name = "ch_So"
        Me.ch_So.Size = New System.Drawing.Size(48, 17)
        Me.ch_So.TabIndex = 18
        Me.ch_So.Text = "So"
        Me.ch_So.UseVisualStyleBackColor = True
        '
        'ch_Nd
        '
        Me.ch_Nd.Location = New System.Drawing.Point(420, 53)
        Me.ch_Nd.Name = "ch_Nd"
        Me.ch_Nd.Size = New System.Drawing.Size(48, 17)
        Me.ch_Nd.TabIndex = 19
        Me.ch_Nd.Text = "Nd"
        Me.ch_Nd.UseVisualStyleBackColor = True
        '
        'ch_FS
        '
        Me.ch_FS.Location = New System.Drawing.Point(12, 84)
        Me.ch_FS.Name = "ch_FS"
        Me.ch_FS.Size = New System.Drawing.Size(270, 17)
        Me.ch_FS.TabIndex = 20
        Me.ch_FS.Text = "/FS - faktury sprzedaży i korekty"
        Me.ch_FS.UseVisualStyleBackColor = True
        '
        'ch_KSeF
        '
        Me.ch_KSeF.Location = New System.Drawing.Point(12, 108)
        Me.ch_KSeF.Name = "ch_KSeF"
        Me.ch_KSeF.Size = New System.Drawing.Size(270, 17)
        Me.ch_KSeF.TabIndex = 21
        Me.ch_KSeF.Text = "/KSEF - faktury sprzedaży i korekty do KSeF"
        Me.ch_KSeF.UseVisualStyleBackColor = True
        '
        'ch_WZ
        '
        Me.ch_WZ.Location = New System.Drawing.Point(12, 132)
        Me.ch_WZ.Name = "ch_WZ"
        Me.ch_WZ.Size = New System.Drawing.Size(270, 17)
        Me.ch_WZ.TabIndex = 22
        Me.ch_WZ.Text = "/WZ - wezwania do zapłaty"
        Me.ch_WZ.UseVisualStyleBackColor = True
        '
        'ch_ML
        '
        Me.ch_ML.Location = New System.Drawing.Point(12, 156)
        Me.ch_ML.Name = "ch_ML"
        Me.ch_ML.Size = New System.Drawing.Size(270, 17)
        Me.ch_ML.TabIndex = 23
        Me.ch_ML.Text = "/ML - informacje do kontrahentów (mailing)"
        Me.ch_ML.UseVisualStyleBackColor = True
        '
        'ch_NL
        '
        Me.ch_NL.Location = New System.Drawing.Point(300, 84)
        Me.ch_NL.Name = "ch_NL"
        Me.ch_NL.Size = New System.Drawing.Size(300, 17)
        Me.ch_NL.TabIndex = 24
        Me.ch_NL.Text = "/NL - informacje o należnościach"
        Me.ch_NL.UseVisualStyleBackColor = True
        '
        'rb_NLWszystkie
        '
        Me.rb_NLWszystkie.Checked = True
        Me.rb_NLWszystkie.Location = New System.Drawing.Point(320, 108)
        Me.rb_NLWszystkie.Name = "rb_NLWszystkie"
        Me.rb_NLWszystkie.Size = New System.Drawing.Size(300, 17)
        Me.rb_NLWszystkie.TabIndex = 25
        Me.rb_NLWszystkie.Text = "wszystkie należności"
        Me.rb_NLWszystkie.UseVisualStyleBackColor = True
        '
        'rb_NLD
        '
        Me.rb_NLD.Location = New System.Drawing.Point(320, 132)
        Me.rb_NLD.Name = "rb_NLD"
        Me.rb_NLD.Size = New System.Drawing.Size(300, 17)
        Me.rb_NLD.TabIndex = 26
        Me.rb_NLD.Text = "/D - termin do dziś + dni oraz przeterminowane"
        Me.rb_NLD.UseVisualStyleBackColor = True
        '
        'rb_NLP
        '
        Me.rb_NLP.Location = New System.Drawing.Point(320, 156)
        Me.rb_NLP.Name = "rb_NLP"
        Me.rb_NLP.Size = New System.Drawing.Size(300, 17)
        Me.rb_NLP.TabIndex = 27
        Me.rb_NLP.Text = "/P - termin dokładnie dziś + dni"
        Me.rb_NLP.UseVisualStyleBackColor = True
        '
        'lb_IloscDni
        '
        Me.lb_IloscDni.AutoSize = True
        Me.lb_IloscDni.Location = New System.Drawing.Point(640, 134)
        Me.lb_IloscDni.Name = "lb_IloscDni"
        Me.lb_IloscDni.TabIndex = 28
        Me.lb_IloscDni.Text = "Ilość dni:"
        '
        'nud_Dni
        '
        Me.nud_Dni.Minimum = New Decimal(New Integer() {365, 0, 0, -2147483648})
        Me.nud_Dni.Maximum = New Decimal(New Integer() {720, 0, 0, 0})
        Me.nud_Dni.Location = New System.Drawing.Point(700, 132)
        Me.nud_Dni.Name = "nud_Dni"
        Me.nud_Dni.Size = New System.Drawing.Size(60, 20)
        Me.nud_Dni.TabIndex = 29
        '
        'lb_Wzorzec
        '
        Me.lb_Wzorzec.AutoSize = True
        Me.lb_Wzorzec.Location = New System.Drawing.Point(12, 190)
        Me.lb_Wzorzec.Name = "lb_Wzorzec"
        Me.lb_Wzorzec.TabIndex = 30
        Me.lb_Wzorzec.Text = "Wzorzec (/WR):"
        '
        'cmb_Wzorzec
        '
        Me.cmb_Wzorzec.Location = New System.Drawing.Point(120, 187)
        Me.cmb_Wzorzec.Name = "cmb_Wzorzec"
        Me.cmb_Wzorzec.Size = New System.Drawing.Size(300, 21)
        Me.cmb_Wzorzec.TabIndex = 31
        '
        'lb_Parametry
        '
        Me.lb_Parametry.AutoSize = True
        Me.lb_Parametry.Location = New System.Drawing.Point(440, 190)
        Me.lb_Parametry.Name = "lb_Parametry"
        Me.lb_Parametry.TabIndex = 32
        Me.lb_Parametry.Text = "Parametry:"
        '
        'tx_Parametry
        '
        Me.tx_Parametry.ReadOnly = True
        Me.tx_Parametry.Location = New System.Drawing.Point(510, 187)
        Me.tx_Parametry.Name = "tx_Parametry"
        Me.tx_Parametry.Size = New System.Drawing.Size(310, 20)
        Me.tx_Parametry.TabIndex = 33
        '
        'fm_HarmonogramZadan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bt_Zamknij
        Me.ClientSize = New System.Drawing.Size(860, 531)
        Me.Controls.Add(Me.lb_Baza)
        Me.Controls.Add(Me.dgv_Zadania)
        Me.Controls.Add(Me.gb_Zadanie)
        Me.Controls.Add(Me.bt_Dodaj)
        Me.Controls.Add(Me.bt_Zmien)
        Me.Controls.Add(Me.bt_Usun)
        Me.Controls.Add(Me.bt_Odswiez)
        Me.Controls.Add(Me.bt_Zamknij)
        Me.MinimumSize = New System.Drawing.Size(876, 570)
        Me.Name = "fm_HarmonogramZadan"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Harmonogram automatycznej wysyłki"
        CType(Me.dgv_Zadania, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_Dni, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb_Zadanie.ResumeLayout(False)
        Me.gb_Zadanie.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lb_Baza As System.Windows.Forms.Label
    Friend WithEvents dgv_Zadania As System.Windows.Forms.DataGridView
    Friend WithEvents gb_Zadanie As System.Windows.Forms.GroupBox
    Friend WithEvents bt_Dodaj As System.Windows.Forms.Button
    Friend WithEvents bt_Zmien As System.Windows.Forms.Button
    Friend WithEvents bt_Usun As System.Windows.Forms.Button
    Friend WithEvents bt_Odswiez As System.Windows.Forms.Button
    Friend WithEvents bt_Zamknij As System.Windows.Forms.Button
    Friend WithEvents lb_Nazwa As System.Windows.Forms.Label
    Friend WithEvents tx_Nazwa As System.Windows.Forms.TextBox
    Friend WithEvents lb_Godzina As System.Windows.Forms.Label
    Friend WithEvents dtp_Godzina As System.Windows.Forms.DateTimePicker
    Friend WithEvents lb_Dni As System.Windows.Forms.Label
    Friend WithEvents ch_Pn As System.Windows.Forms.CheckBox
    Friend WithEvents ch_Wt As System.Windows.Forms.CheckBox
    Friend WithEvents ch_Sr As System.Windows.Forms.CheckBox
    Friend WithEvents ch_Cz As System.Windows.Forms.CheckBox
    Friend WithEvents ch_Pt As System.Windows.Forms.CheckBox
    Friend WithEvents ch_So As System.Windows.Forms.CheckBox
    Friend WithEvents ch_Nd As System.Windows.Forms.CheckBox
    Friend WithEvents ch_FS As System.Windows.Forms.CheckBox
    Friend WithEvents ch_KSeF As System.Windows.Forms.CheckBox
    Friend WithEvents ch_WZ As System.Windows.Forms.CheckBox
    Friend WithEvents ch_ML As System.Windows.Forms.CheckBox
    Friend WithEvents ch_NL As System.Windows.Forms.CheckBox
    Friend WithEvents rb_NLWszystkie As System.Windows.Forms.RadioButton
    Friend WithEvents rb_NLD As System.Windows.Forms.RadioButton
    Friend WithEvents rb_NLP As System.Windows.Forms.RadioButton
    Friend WithEvents lb_IloscDni As System.Windows.Forms.Label
    Friend WithEvents nud_Dni As System.Windows.Forms.NumericUpDown
    Friend WithEvents lb_Wzorzec As System.Windows.Forms.Label
    Friend WithEvents cmb_Wzorzec As System.Windows.Forms.ComboBox
    Friend WithEvents lb_Parametry As System.Windows.Forms.Label
    Friend WithEvents tx_Parametry As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
