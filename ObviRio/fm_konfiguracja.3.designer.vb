Partial Class fm_konfiguracja
    Inherits System.Windows.Forms.Form

End Class
