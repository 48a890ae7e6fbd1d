Public Class fm_about_tmp
End Class
