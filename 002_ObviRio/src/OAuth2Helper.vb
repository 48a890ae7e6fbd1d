Imports System.Data.SqlClient

Public Class OAuth2Helper
    Public Sub New(SqlConn As SqlConnection, KonfId As Integer)
    End Sub
    Public ReadOnly Property AccessToken As String
    Public ReadOnly Property RefreshToken As String
    Public ReadOnly Property TokenValidUntil As Date
    Public ReadOnly Property GTokenRefreshValidUntil As Date
    Public ReadOnly Property Email As String
    Public ReadOnly Property UserName As String
    Public ReadOnly Property ErrorFunctionResult As String
    Public Function GetCurrentAccessToken() As String
        Return ""
    End Function
    Public Sub InitSQL(SqlConn As SqlConnection, KonfId As Integer)
    End Sub
    Public Function UpdateSQLConfig(Trans As SqlTransaction) As Boolean
        Return True
    End Function
    Public Sub SetTokens(Rodzaj As Integer, AccessToken As String, RefreshToken As String, AccessValidUntil As Date, RefreshValidUntil As Date,
                         KonfId As Integer, SqlConn As SqlConnection, p8 As Integer, p9 As Integer)
    End Sub
    Public Function StartGoogleoAuth2() As Boolean
        Return True
    End Function
    Public Function O365LoginAsync(OwnerHandle As IntPtr) As Task
        Return Nothing
    End Function
End Class
