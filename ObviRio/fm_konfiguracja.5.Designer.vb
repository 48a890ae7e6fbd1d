Partial Class fm_konfiguracja
    Inherits System.Windows.Forms.Form

    Friend WithEvents rb_Mail_EmailWlasny As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Mail_EmailOgolny As System.Windows.Forms.RadioButton
End Class
