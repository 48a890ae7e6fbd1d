Partial Class fm_konfiguracja
    Inherits System.Windows.Forms.Form

    Friend WithEvents tb2_torvador As System.Windows.Forms.TabPage
    Friend WithEvents tx_torvador_KodDostawcy As System.Windows.Forms.TextBox
    Friend WithEvents lb_torvador_KodDostawcy As System.Windows.Forms.Label
    Friend WithEvents ch_torvador_PDF As System.Windows.Forms.CheckBox
    Friend WithEvents ch_torvador_PozZam As System.Windows.Forms.CheckBox
End Class
