Public Class fm_EdytorWzorow
    Inherits Form
    Public IdWzorca As Integer
    Public TypWzorca As Form1.IdWiadomosciEnum
    Public DtEmail As DataTable
    Public Class MailingClassKonfig
        Public Sub Init(WezwanieTyp As Integer)
        End Sub
        Public ReadOnly Property WszystkieEmaileFirmy As Boolean
    End Class
End Class
