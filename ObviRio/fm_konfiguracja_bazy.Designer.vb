<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_konfiguracja_bazy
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lb_ListaBaz = New System.Windows.Forms.Label()
        Me.lv_Bazy = New System.Windows.Forms.ListView()
        Me.col_Serwer = New System.Windows.Forms.ColumnHeader()
        Me.col_Baza = New System.Windows.Forms.ColumnHeader()
        Me.col_Podmiot = New System.Windows.Forms.ColumnHeader()
        Me.bt_Usun = New System.Windows.Forms.Button()
        Me.gb_Polaczenie = New System.Windows.Forms.GroupBox()
        Me.lb_Serwer = New System.Windows.Forms.Label()
        Me.tx_Serwer = New System.Windows.Forms.TextBox()
        Me.ch_WinAuth = New System.Windows.Forms.CheckBox()
        Me.lb_Login = New System.Windows.Forms.Label()
        Me.tx_Login = New System.Windows.Forms.TextBox()
        Me.lb_Haslo = New System.Windows.Forms.Label()
        Me.tx_Haslo = New System.Windows.Forms.TextBox()
        Me.lb_Baza = New System.Windows.Forms.Label()
        Me.cmb_Baza = New System.Windows.Forms.ComboBox()
        Me.bt_PobierzBazy = New System.Windows.Forms.Button()
        Me.lb_Info = New System.Windows.Forms.Label()
        Me.bt_OK = New System.Windows.Forms.Button()
        Me.bt_Anuluj = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.gb_Polaczenie.SuspendLayout()
        Me.SuspendLayout()
        '
        'lb_ListaBaz
        '
        Me.lb_ListaBaz.AutoSize = True
        Me.lb_ListaBaz.Location = New System.Drawing.Point(12, 9)
        Me.lb_ListaBaz.Name = "lb_ListaBaz"
        Me.lb_ListaBaz.Text = "Zapisane bazy danych:"
        '
        'lv_Bazy
        '
        Me.lv_Bazy.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.col_Serwer, Me.col_Baza, Me.col_Podmiot})
        Me.lv_Bazy.FullRowSelect = True
        Me.lv_Bazy.HideSelection = False
        Me.lv_Bazy.Location = New System.Drawing.Point(12, 27)
        Me.lv_Bazy.MultiSelect = False
        Me.lv_Bazy.Name = "lv_Bazy"
        Me.lv_Bazy.Size = New System.Drawing.Size(536, 140)
        Me.lv_Bazy.TabIndex = 0
        Me.lv_Bazy.UseCompatibleStateImageBehavior = False
        Me.lv_Bazy.View = System.Windows.Forms.View.Details
        Me.col_Serwer.Text = "Serwer"
        Me.col_Serwer.Width = 150
        Me.col_Baza.Text = "Baza danych"
        Me.col_Baza.Width = 140
        Me.col_Podmiot.Text = "Podmiot"
        Me.col_Podmiot.Width = 240
        '
        'bt_Usun
        '
        Me.bt_Usun.Location = New System.Drawing.Point(428, 172)
        Me.bt_Usun.Name = "bt_Usun"
        Me.bt_Usun.Size = New System.Drawing.Size(120, 24)
        Me.bt_Usun.TabIndex = 1
        Me.bt_Usun.Text = "&Usuń z listy"
        '
        'gb_Polaczenie
        '
        Me.gb_Polaczenie.Controls.Add(Me.lb_Serwer)
        Me.gb_Polaczenie.Controls.Add(Me.tx_Serwer)
        Me.gb_Polaczenie.Controls.Add(Me.ch_WinAuth)
        Me.gb_Polaczenie.Controls.Add(Me.lb_Login)
        Me.gb_Polaczenie.Controls.Add(Me.tx_Login)
        Me.gb_Polaczenie.Controls.Add(Me.lb_Haslo)
        Me.gb_Polaczenie.Controls.Add(Me.tx_Haslo)
        Me.gb_Polaczenie.Controls.Add(Me.lb_Baza)
        Me.gb_Polaczenie.Controls.Add(Me.cmb_Baza)
        Me.gb_Polaczenie.Controls.Add(Me.bt_PobierzBazy)
        Me.gb_Polaczenie.Location = New System.Drawing.Point(12, 200)
        Me.gb_Polaczenie.Name = "gb_Polaczenie"
        Me.gb_Polaczenie.Size = New System.Drawing.Size(536, 165)
        Me.gb_Polaczenie.TabIndex = 2
        Me.gb_Polaczenie.TabStop = False
        Me.gb_Polaczenie.Text = "Połączenie z serwerem SQL"
        '
        'lb_Serwer
        '
        Me.lb_Serwer.AutoSize = True
        Me.lb_Serwer.Location = New System.Drawing.Point(12, 27)
        Me.lb_Serwer.Name = "lb_Serwer"
        Me.lb_Serwer.Text = "Serwer SQL:"
        '
        'tx_Serwer
        '
        Me.tx_Serwer.Location = New System.Drawing.Point(120, 24)
        Me.tx_Serwer.Name = "tx_Serwer"
        Me.tx_Serwer.Size = New System.Drawing.Size(250, 20)
        Me.tx_Serwer.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.tx_Serwer, "Nazwa lub adres serwera SQL, np. 127.0.0.1,14330 lub KOMPUTER\INSERTGT")
        '
        'ch_WinAuth
        '
        Me.ch_WinAuth.AutoSize = True
        Me.ch_WinAuth.Location = New System.Drawing.Point(120, 50)
        Me.ch_WinAuth.Name = "ch_WinAuth"
        Me.ch_WinAuth.TabIndex = 1
        Me.ch_WinAuth.Text = "Uwierzytelnianie Windows"
        '
        'lb_Login
        '
        Me.lb_Login.AutoSize = True
        Me.lb_Login.Location = New System.Drawing.Point(12, 79)
        Me.lb_Login.Name = "lb_Login"
        Me.lb_Login.Text = "Login SQL:"
        '
        'tx_Login
        '
        Me.tx_Login.Location = New System.Drawing.Point(120, 76)
        Me.tx_Login.Name = "tx_Login"
        Me.tx_Login.Size = New System.Drawing.Size(180, 20)
        Me.tx_Login.TabIndex = 2
        '
        'lb_Haslo
        '
        Me.lb_Haslo.AutoSize = True
        Me.lb_Haslo.Location = New System.Drawing.Point(12, 105)
        Me.lb_Haslo.Name = "lb_Haslo"
        Me.lb_Haslo.Text = "Hasło SQL:"
        '
        'tx_Haslo
        '
        Me.tx_Haslo.Location = New System.Drawing.Point(120, 102)
        Me.tx_Haslo.Name = "tx_Haslo"
        Me.tx_Haslo.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tx_Haslo.Size = New System.Drawing.Size(180, 20)
        Me.tx_Haslo.TabIndex = 3
        '
        'lb_Baza
        '
        Me.lb_Baza.AutoSize = True
        Me.lb_Baza.Location = New System.Drawing.Point(12, 133)
        Me.lb_Baza.Name = "lb_Baza"
        Me.lb_Baza.Text = "Baza danych:"
        '
        'cmb_Baza
        '
        Me.cmb_Baza.Location = New System.Drawing.Point(120, 130)
        Me.cmb_Baza.Name = "cmb_Baza"
        Me.cmb_Baza.Size = New System.Drawing.Size(250, 21)
        Me.cmb_Baza.TabIndex = 4
        '
        'bt_PobierzBazy
        '
        Me.bt_PobierzBazy.Location = New System.Drawing.Point(380, 128)
        Me.bt_PobierzBazy.Name = "bt_PobierzBazy"
        Me.bt_PobierzBazy.Size = New System.Drawing.Size(145, 24)
        Me.bt_PobierzBazy.TabIndex = 5
        Me.bt_PobierzBazy.Text = "&Pobierz listę baz"
        Me.ToolTip1.SetToolTip(Me.bt_PobierzBazy, "Wczytuje listę baz danych z podanego serwera")
        '
        'lb_Info
        '
        Me.lb_Info.Location = New System.Drawing.Point(12, 367)
        Me.lb_Info.Name = "lb_Info"
        Me.lb_Info.Size = New System.Drawing.Size(536, 26)
        '
        'bt_OK
        '
        Me.bt_OK.Location = New System.Drawing.Point(348, 395)
        Me.bt_OK.Name = "bt_OK"
        Me.bt_OK.Size = New System.Drawing.Size(95, 28)
        Me.bt_OK.TabIndex = 3
        Me.bt_OK.Text = "&Zaloguj"
        '
        'bt_Anuluj
        '
        Me.bt_Anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Anuluj.Location = New System.Drawing.Point(453, 395)
        Me.bt_Anuluj.Name = "bt_Anuluj"
        Me.bt_Anuluj.Size = New System.Drawing.Size(95, 28)
        Me.bt_Anuluj.TabIndex = 4
        Me.bt_Anuluj.Text = "&Anuluj"
        '
        'fm_konfiguracja_bazy
        '
        Me.AcceptButton = Me.bt_OK
        Me.CancelButton = Me.bt_Anuluj
        Me.ClientSize = New System.Drawing.Size(560, 435)
        Me.Controls.Add(Me.lb_ListaBaz)
        Me.Controls.Add(Me.lv_Bazy)
        Me.Controls.Add(Me.bt_Usun)
        Me.Controls.Add(Me.gb_Polaczenie)
        Me.Controls.Add(Me.lb_Info)
        Me.Controls.Add(Me.bt_OK)
        Me.Controls.Add(Me.bt_Anuluj)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fm_konfiguracja_bazy"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Wybór bazy danych"
        Me.gb_Polaczenie.ResumeLayout(False)
        Me.gb_Polaczenie.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lb_ListaBaz As System.Windows.Forms.Label
    Friend WithEvents lv_Bazy As System.Windows.Forms.ListView
    Friend WithEvents col_Serwer As System.Windows.Forms.ColumnHeader
    Friend WithEvents col_Baza As System.Windows.Forms.ColumnHeader
    Friend WithEvents col_Podmiot As System.Windows.Forms.ColumnHeader
    Friend WithEvents bt_Usun As System.Windows.Forms.Button
    Friend WithEvents gb_Polaczenie As System.Windows.Forms.GroupBox
    Friend WithEvents lb_Serwer As System.Windows.Forms.Label
    Friend WithEvents tx_Serwer As System.Windows.Forms.TextBox
    Friend WithEvents ch_WinAuth As System.Windows.Forms.CheckBox
    Friend WithEvents lb_Login As System.Windows.Forms.Label
    Friend WithEvents tx_Login As System.Windows.Forms.TextBox
    Friend WithEvents lb_Haslo As System.Windows.Forms.Label
    Friend WithEvents tx_Haslo As System.Windows.Forms.TextBox
    Friend WithEvents lb_Baza As System.Windows.Forms.Label
    Friend WithEvents cmb_Baza As System.Windows.Forms.ComboBox
    Friend WithEvents bt_PobierzBazy As System.Windows.Forms.Button
    Friend WithEvents lb_Info As System.Windows.Forms.Label
    Friend WithEvents bt_OK As System.Windows.Forms.Button
    Friend WithEvents bt_Anuluj As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
