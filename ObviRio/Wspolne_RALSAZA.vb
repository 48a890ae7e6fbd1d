' Shared helpers for the application: a lookup table, repeated line breaks, error and information
' message boxes, and closing SQL connections. blad builds its message through blad_opis before
' showing it.
Imports System.Data.SqlClient

Partial Public Class Wspolne_RALSAZA

    Public Shared relacja_dok_typ_fl_grupy() As Short = {-1, 10, 4, 10, 4, 11, 5, -1, -1, 12, 13, 12, 13, 12, 7, 9, 8, -1, -1, -1, -1, 6}


    ''' <summary>
    ''' Appends Environment.NewLine IleRazy times, so a count of zero or less returns an empty
    ''' string.
    ''' </summary>
    Shared Function NewLine(Optional ByVal IleRazy As Integer = 1) As String
        Dim str As String = ""
        For i As Integer = 0 To IleRazy - 1
            str &= Environment.NewLine
        Next
        Return str
    End Function
    Public Shared Function blad(ByVal opis_par As String, Optional ByVal ex As System.Exception = Nothing, Optional ByVal mycon As SqlConnection = Nothing, Optional ByVal db As String = Nothing) As String
        Dim komunikat_param As String = ""
        Dim wysylka_maila As Boolean = True
        ' A Nothing message shows no box and returns an empty string.
        If opis_par IsNot Nothing Then
            ' A leading "~" is removed and clears the flag passed to blad_opis, but a lone "~" is
            ' kept as it is.
            If opis_par.Length > 1 And Left(opis_par, 1) = "~" Then
                opis_par = opis_par.Substring(1)
                wysylka_maila = False
            End If
            komunikat_param = blad_opis(opis_par, ex, mycon, db, wysylka_maila, False)
            MsgBox(komunikat_param, vbCritical, Form1.Reg_Proj.Replace("_", " ").Trim)
        End If
        Return komunikat_param
    End Function

    Public Shared Sub info(ByVal opis_par As String)
        MsgBox(opis_par, vbInformation, Form1.Reg_Proj.Replace("_", " ").Trim)
    End Sub


    Public Shared Sub ZamknijSQL(ByVal mySqlConn As SqlClient.SqlConnection)

        ' Errors while closing are swallowed, so the pool clearing below still runs.
        Try

            If Not mySqlConn Is Nothing Then
                With mySqlConn
                    If Not .State = ConnectionState.Closed Then
                        .Close()
                        mySqlConn = Nothing
                    End If
                End With
            End If


        Catch ex As System.Exception

        End Try

        Try
            ' Clears every connection pool in the process, not just this connection's, and runs
            ' even when mySqlConn is Nothing.
            SqlClient.SqlConnection.ClearAllPools()

        Catch ex As System.Exception

        End Try

    End Sub


End Class
