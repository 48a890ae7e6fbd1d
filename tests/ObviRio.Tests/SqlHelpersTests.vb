Imports System.Data.SqlClient

''' <summary>The SQL helpers against the database stand-in (stubs/start-all.sh must be running).</summary>
<Trait("Baza", "Tak")>
Public Class SqlHelpersTests
    ''' <summary>
    ''' Uses the seeded user with uz_Id 1, whose surname is Kowalski, and passes the same DataTable
    ''' dt to every call so each call's effect on rows already in it can be checked.
    ''' </summary>
    <Fact>
    Public Sub SqlSelect_ParameterisedRefillsTheSameTable()
        ' Polacz points the shared Form1.Myconn at the test database through UstawSQL and asserts
        ' that this worked, so c is an open connection here.
        Dim c = TestDb.Polacz().SqlConn
        Dim dt As New DataTable
        ' The positional Nothing, Nothing and 1500 fill the slots before the parameter array, and
        ' @ID is typed Int so the value 1 reaches the server as an integer.
        Assert.True(sql_Select(c, True, dt, "SELECT uz_Id, uz_Nazwisko FROM dbo.pd_Uzytkownik WHERE uz_Id=@ID", Nothing, Nothing, 1500,
                               {New SqlParameter("@ID", SqlDbType.Int) With {.Value = 1}}))
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("Kowalski", dt.Rows(0)("uz_Nazwisko").ToString)
        ' Reused table: rows are replaced, no duplicates pile up.
        Assert.True(sql_Select(c, True, dt, "SELECT uz_Id, uz_Nazwisko FROM dbo.pd_Uzytkownik WHERE uz_Id=1"))
        Assert.Equal(1, dt.Rows.Count)
        ' Kontynuuj False runs nothing.
        Assert.False(sql_Select(c, False, dt, "SELECT 1 AS x WHERE 1=0"))
        ' The count is still 1 after the False call, so a skipped call leaves the rows from the
        ' previous query in the table.
        Assert.Equal(1, dt.Rows.Count)
        ' Silent failure with Nothing as the error text.
        Assert.False(sql_Select(c, True, dt, "SELECT * FROM dbo.brak_takiej_tabeli", Nothing))
    End Sub

    <Fact>
    Public Sub SqlExec_ArrayStopsAtFirstFailureAndRollsBack()
        Dim c = TestDb.Polacz().SqlConn
        Dim Przed As Integer = -1
        ' The column is named in upper case while the query returns it in lower case, so the
        ' column lookup is expected to ignore case; Przed keeps the counter as it was before the
        ' batch.
        Assert.True(sql_Select_Value(c, True, Przed, "SELECT ido_wartosc FROM dbo.ins_ident WHERE ido_nazwa='zd_Opis'", "IDO_WARTOSC"))
        Dim t As SqlTransaction = c.BeginTransaction
        ' Only the first statement can succeed, because the second names a table that does not
        ' exist; a False result and a counter raised by exactly 1, not 101, show the batch stops
        ' at the failure and never runs the third statement.
        Assert.False(sql_Exec(c, True, {"UPDATE dbo.ins_ident SET ido_wartosc=ido_wartosc+1 WHERE ido_nazwa='zd_Opis'",
                                        "UPDATE dbo.brak_takiej_tabeli SET x=1",
                                        "UPDATE dbo.ins_ident SET ido_wartosc=ido_wartosc+100 WHERE ido_nazwa='zd_Opis'"}, Nothing, t))
        Dim Teraz As Integer = -1
        ' t is passed because SqlClient rejects commands on a connection with a pending local
        ' transaction unless they are enlisted in it.
        Assert.True(sql_Select_Value(c, True, Teraz, "SELECT ido_wartosc FROM dbo.ins_ident WHERE ido_nazwa='zd_Opis'", "ido_wartosc", Nothing, t))
        ' For example, with 10 before the batch the counter reads 11 inside t, which is the first
        ' update alone.
        Assert.Equal(Przed + 1, Teraz)
        t.Rollback()
        Assert.True(sql_Select_Value(c, True, Teraz, "SELECT ido_wartosc FROM dbo.ins_ident WHERE ido_nazwa='zd_Opis'", "ido_wartosc"))
        ' After the rollback, a read outside any transaction sees Przed again, so the +1 existed
        ' only inside t.
        Assert.Equal(Przed, Teraz)
    End Sub

    <Fact>
    Public Sub SqlSelectValue_NoRowLeavesValue()
        Dim c = TestDb.Polacz().SqlConn
        Dim v As Integer = -1
        ' No user has uz_Id -5, yet the call still returns True, so a caller can only detect a
        ' missing row by presetting a value such as -1.
        Assert.True(sql_Select_Value(c, True, v, "SELECT uz_Id FROM dbo.pd_Uzytkownik WHERE uz_Id=@ID", "uz_Id", Nothing, Nothing, 1500,
                                     {New SqlParameter("@ID", SqlDbType.Int) With {.Value = -5}}))
        Assert.Equal(-1, v)
        Dim s As String = ""
        ' The same helper also fills a String target.
        Assert.True(sql_Select_Value(c, True, s, "SELECT uz_Nazwisko FROM dbo.pd_Uzytkownik WHERE uz_Id=1", "UZ_NAZWISKO"))
        Assert.Equal("Kowalski", s)
    End Sub

    <Fact>
    Public Sub InsIdent_ReservesConsecutiveIds()
        Dim c = TestDb.Polacz().SqlConn
        Dim t As SqlTransaction = c.BeginTransaction
        Try
            ' Three ids are reserved at once: if Pierwszy is 50, the next call returns 53. The
            ' Finally rollback returns the counters to their earlier values even when an assert
            ' fails.
            Dim Pierwszy As Integer = tbl_insIdent_max_id(c, "pw_Pole", 3, t)
            Assert.True(Pierwszy > 0)
            Assert.Equal(Pierwszy + 3, tbl_insIdent_max_id(c, "pw_Pole", 1, t))
            ' A counter name that is not in the table gives zero or less rather than an exception.
            Assert.True(tbl_insIdent_max_id(c, "brak_licznika", 1, t) <= 0)
        Finally
            t.Rollback()
        End Try
    End Sub

    <Fact>
    Public Sub SprawdzNip_ComparesCompanyNipIgnoringSeparators()
        Dim c = TestDb.Polacz().SqlConn
        Assert.True(SprawdzNip(c, "5260250274"))
        ' The PL prefix, the spaces and the hyphens are ignored, so the same ten digits still
        ' match the company's NIP.
        Assert.True(SprawdzNip(c, "PL 526-025-02-74", False, Nothing))
        Assert.False(SprawdzNip(c, "111-11-11-111"))
        Assert.False(SprawdzNip(c, ""))
        Assert.True(SprawdzNip(c, "526-025-02-74", True))
    End Sub
    <Fact>
    Public Sub VarcharParameter_KeepsPolishLetters()
        Dim c = TestDb.Polacz().SqlConn
        Dim s As String = ""
        ' A VarChar(50) parameter selected straight back must return the Polish letters unchanged.
        Assert.True(sql_Select_Value(c, True, s, "SELECT @NAZWA AS n", "n", Nothing, Nothing, 1500,
                                     {New SqlParameter("@NAZWA", SqlDbType.VarChar, 50) With {.Value = "Użytkownik żółć"}}))
        Assert.Equal("Użytkownik żółć", s)
    End Sub
End Class
