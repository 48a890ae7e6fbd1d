''' <summary>
''' This class declares no members, so on its own it adds no behaviour.
''' </summary>
Public Class GT_Login_tmp

End Class
