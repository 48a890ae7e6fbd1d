Public Class fm_konfiguracja_bazy_tmp

#Region "Main Functions"

    ''' <summary>
    ''' Explicit empty constructor; creating an instance has no side effects.
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

End Class
