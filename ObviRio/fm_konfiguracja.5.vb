' Manages part of a configuration form: it installs or removes a database trigger that checks
' edits to documents already sent by e-mail, and it reloads custom-field choices into the form's
' controls. Installing builds the trigger text, runs it, and only then records both scripts as a
' user-extension row. Removing deletes that row and drops the trigger. Reloading rebuilds the
' field lookups from Form1.KhPolaWlasne before it applies the selections stored in Form1's konf,
' konfFS, konfNal and konfMailing objects.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Text
Imports System.Net.Mail
Imports MimeKit
Imports MimeKit.Text
Partial Public Class fm_konfiguracja
    Inherits System.Windows.Forms.Form

    Private Function ZapiszTriggerPoprawyDok(UsrIdSQLPrzecinek As String) As Boolean
        Dim zapiszOK As Boolean = False
        ' Element 0 holds the DROP and element 1 the CREATE. SQL Server requires CREATE TRIGGER to
        ' be the first statement in its batch, so the two are kept apart.
        Dim BlokadaPoprawyFsrProc(1), ZapMsg As String
        Dim cgp1() As Byte
        Dim cgp2() As Byte
        Dim p(1) As SqlClient.SqlParameter
        Dim UsrIdBezpieczne As New StringBuilder()
        If UsrIdSQLPrzecinek IsNot Nothing Then
            For Each znak As Char In UsrIdSQLPrzecinek
                ' Only digits, commas, minus signs and spaces are kept before the list is pasted
                ' into the trigger text. For example, "12, 7; DROP" becomes "12, 7 ".
                If (znak >= "0"c AndAlso znak <= "9"c) OrElse znak = ","c OrElse znak = "-"c OrElse znak = " "c Then UsrIdBezpieczne.Append(znak)
            Next
        End If
        ' An empty list is replaced by user 1, who is already never blocked, so NOT IN stays valid.
        If UsrIdBezpieczne.ToString().Trim().Length = 0 Then UsrIdBezpieczne.Append("1")
        BlokadaPoprawyFsrProc(0) = "if exists (select * from sysobjects where id = object_id('[dbo].[ralsaza_trDokDokument_BlokadaWyslkaFS]') and xtype = 'TR') drop trigger [dbo].[ralsaza_trDokDokument_BlokadaWyslkaFS];" & NewLine(1)
        BlokadaPoprawyFsrProc(1) = "CREATE TRIGGER [dbo].[ralsaza_trDokDokument_BlokadaWyslkaFS] ON [dbo].[dok__Dokument] AFTER INSERT, UPDATE, DELETE" & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= "AS" & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= "BEGIN" & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= " SET NOCOUNT ON;" & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= " DECLARE @msg varchar(MAX), @DokId Int, @UsrId" & vbTab & "int, @dokTyp Int, @dokWys Int; " & NewLine(1)
        ' The check runs only when the trigger is fired directly by a statement, not when another
        ' trigger's changes cause it to fire.
        BlokadaPoprawyFsrProc(1) &= " IF trigger_nestlevel() = 1 " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= " BEGIN  " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= "   DECLARE cur_Ins CURSOR LOCAL FORWARD_ONLY STATIC READ_ONLY FOR  " & NewLine(1)
        ' The cursor covers the union of inserted and deleted, so inserts, updates and deletes are
        ' all checked. UNION drops duplicates, so an updated row whose id and type are unchanged
        ' is visited once. NULL ids and types become 0.
        BlokadaPoprawyFsrProc(1) &= "       SELECT ISNULL(dok_Id, 0), ISNULL (dok_Typ,0), dbo.fn_BiezacyUser() as UsrID  from inserted " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= vbTab & "      UNION select ISNULL(dok_Id, 0), ISNULL (dok_Typ,0), dbo.fn_BiezacyUser() as UsrID  from deleted " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= "   OPEN cur_Ins " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= "   FETCH NEXT FROM cur_Ins" & vbTab & "INTO @DokId, @dokTyp, @UsrId " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= "   WHILE @@FETCH_STATUS = 0 " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= "   BEGIN " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= vbTab & "    IF @UsrId<>1 AND @dokTyp IN (2,6,11,21) AND @UsrId NOT IN (" & UsrIdBezpieczne.ToString() & ") " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= vbTab & "    BEGIN " & NewLine(1)
        ' The flag is reset for every row because a SELECT that matches nothing leaves the
        ' variable unchanged. Without the reset, a hit on an earlier row would carry over to later
        ' rows.
        BlokadaPoprawyFsrProc(1) &= vbTab & "      SET @dokWys=0 " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= vbTab & "      SELECT @dokWys=1 FROM dbo.ralsaza_LogWysylkiEmailNal WHERE eml_Rodzaj=1 AND eml_Status=1 AND eml_DokId=@DokId " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= vbTab & "      if @dokWys=1 " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= vbTab & "      BEGIN " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= vbTab & "        set @msg='<msg>Dokument wysłany elektronicznie. Edycja/Kasowanie jest możliwe TYLKO przez uprawnione do tego osoby</msg>' " & NewLine(1)
        ' Severity 16 sends the error back to the client with the <msg> text. The loop then goes
        ' on to the next row.
        BlokadaPoprawyFsrProc(1) &= "         RAISERROR(@msg, 16, 1)   " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= vbTab & "      END " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= vbTab & "    END " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= vbTab & "    FETCH NEXT FROM cur_Ins INTO @DokId, @dokTyp, @UsrId " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= "   END " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= "   CLOSE cur_Ins " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= "   DEALLOCATE cur_Ins " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= " END " & NewLine(1)
        BlokadaPoprawyFsrProc(1) &= "END " & NewLine(1)
        ' When no row has this id, the subquery yields NULL, the comparison is not true, and the
        ' ELSE branch inserts the row. Otherwise the existing row's scripts are overwritten.
        ZapMsg = "IF ((SELECT CAST (1 as INT) as W FROM dbo.pd_RozszerzeniaUzytkownika WHERE ru_id='{590BC7C6-D270-492A-A402-2D179285E319}')=1) " & NewLine(1)
        ZapMsg &= "  UPDATE dbo.pd_RozszerzeniaUzytkownika Set ru_SkryptPrzedKonwersja=@cgp1, ru_SkryptPoKonwersji=@cgp2 WHERE ru_id='{590BC7C6-D270-492A-A402-2D179285E319}' "
        ZapMsg &= " ELSE INSERT INTO dbo.pd_RozszerzeniaUzytkownika (ru_Id, ru_Nazwa, ru_Opis, ru_WersjaZainstalowania, ru_WersjaRozszerzenia, ru_SkryptPrzedKonwersja, ru_SkryptPoKonwersji) VALUES ('{590BC7C6-D270-492A-A402-2D179285E319}','Wysyłka Faktur Należności Zobowiązań RALSAZA','Blokada poprawy wysłanych dokumentów','2.41 18.09.2026','1.0',@cgp1,@cgp2)"

        ' Both scripts are stored as UTF-8 bytes and bound as Image parameters to the upsert.
        cgp1 = StrToByteArray(BlokadaPoprawyFsrProc(0))
        cgp2 = StrToByteArray(BlokadaPoprawyFsrProc(1))
        p(0) = New SqlClient.SqlParameter("@cgp1", cgp1) With {.SqlDbType = System.Data.SqlDbType.Image}
        p(1) = New SqlClient.SqlParameter("@cgp2", cgp2) With {.SqlDbType = System.Data.SqlDbType.Image}

        ' The extension row is written only if the trigger scripts ran without error. So False is
        ' returned, and nothing is recorded, when creating the trigger fails.
        If sql_Exec(Form1.Myconn.SqlConn, True, BlokadaPoprawyFsrProc, "Błąd instalacji blokady poprawy dokumentów wysłanych elektronicznie", Nothing, Nothing, 1500) Then
            zapiszOK = sql_Exec(Form1.Myconn.SqlConn, True, ZapMsg, "Błąd instalacji blokady poprawy dokumentów wysłanych elektronicznie (rozszerzenia użytkownia)", Nothing, p, 1500)
        End If
        Return zapiszOK
    End Function

    ''' <summary>
    ''' UTF8Encoding.GetBytes emits no byte-order mark, so the bytes are exactly the characters of
    ''' the string.
    ''' </summary>
    Public Shared Function StrToByteArray(str As String) As Byte()
        Dim enc As New System.Text.UTF8Encoding()
        Return enc.GetBytes(str)
    End Function

    ''' <summary>
    ''' Removes the extension row and then drops the trigger, if it exists, in a single batch. The
    ''' result comes from sql_Exec.
    ''' </summary>
    Private Function UsunTriggerPoprawyDok() As Boolean
        Dim zapiszOK As Boolean
        Dim DelMsg As String
        DelMsg = "DELETE FROM dbo.pd_RozszerzeniaUzytkownika WHERE ru_id='{590BC7C6-D270-492A-A402-2D179285E319}'; " & NewLine(1)
        DelMsg &= "if exists (select * from sysobjects where id = object_id('[dbo].[ralsaza_trDokDokument_BlokadaWyslkaFS]') and xtype = 'TR') drop trigger [dbo].[ralsaza_trDokDokument_BlokadaWyslkaFS];"
        zapiszOK = sql_Exec(Form1.Myconn.SqlConn, True, DelMsg, "Błąd kasowania blokady poprawy wysłanych dokumentów", Nothing, Nothing, 1500)
        Return zapiszOK
    End Function

    ''' <summary>
    ''' Every lookup is cleared first, so reloading does not add stale or repeated entries.
    ''' </summary>
    Private Sub ReloadPolaWlasneKonfig()
        Dim i As Integer
        DicFsPwEmail.Clear()
        DicNalPwEmail.Clear()
        DicWezPwEmail.Clear()
        DicMailPwEmail.Clear()

        DicKhPwBrakZgody.Clear()

        For i = 0 To Form1.KhPolaWlasne.Length - 1
            ' Field types 0 and 3 are offered as e-mail sources in the FS, Nal, Wez and Mailing
            ' lookups. The no-consent lookup also accepts types 2, 4 and 7.
            If Form1.KhPolaWlasne(i).TypPola = 0 Or Form1.KhPolaWlasne(i).TypPola = 3 Then DicFsPwEmail.Add(Form1.KhPolaWlasne(i).NazwaPola, Form1.KhPolaWlasne(i).IDPola)
            If Form1.KhPolaWlasne(i).TypPola = 0 Or Form1.KhPolaWlasne(i).TypPola = 2 Or Form1.KhPolaWlasne(i).TypPola = 3 Or Form1.KhPolaWlasne(i).TypPola = 4 Or Form1.KhPolaWlasne(i).TypPola = 7 Then DicKhPwBrakZgody.Add(Form1.KhPolaWlasne(i).NazwaPola, Form1.KhPolaWlasne(i).IDPola)
            If Form1.KhPolaWlasne(i).TypPola = 0 Or Form1.KhPolaWlasne(i).TypPola = 3 Then DicNalPwEmail.Add(Form1.KhPolaWlasne(i).NazwaPola, Form1.KhPolaWlasne(i).IDPola)
            If Form1.KhPolaWlasne(i).TypPola = 0 Or Form1.KhPolaWlasne(i).TypPola = 3 Then DicWezPwEmail.Add(Form1.KhPolaWlasne(i).NazwaPola, Form1.KhPolaWlasne(i).IDPola)
            If Form1.KhPolaWlasne(i).TypPola = 0 Or Form1.KhPolaWlasne(i).TypPola = 3 Then DicMailPwEmail.Add(Form1.KhPolaWlasne(i).NazwaPola, Form1.KhPolaWlasne(i).IDPola)
        Next

        ' A stored id below -1000 means the option is off. For example, -1001 unchecks the box and
        ' clears the selection, while -1000 or any higher value is treated as a field id and
        ' selected.
        If Form1.konf.VInt2 < -1000 Then
            ch_Ogolne_PoleWlasneKh_Brak_Zgody.Checked = False
            DicKhPwBrakZgody.Unselected()
        Else
            ch_Ogolne_PoleWlasneKh_Brak_Zgody.Checked = True
            DicKhPwBrakZgody.SetSelectedID(Form1.konf.VInt2)
            ' Only 0 and 1 are valid positions for the consent value. Any other stored number,
            ' such as 5, falls back to index 0.
            If Form1.konf.VInt3 = 0 Or Form1.konf.VInt3 = 1 Then
                cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc.SelectedIndex = Form1.konf.VInt3
            Else
                cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc.SelectedIndex = 0
            End If
        End If

        If Form1.konfFS.VInt6 < -1000 Then
            ch_FS_PoleWlasne_Email.Checked = False
            DicFsPwEmail.Unselected()
            ' With no custom e-mail field chosen, the main e-mail box is forced on. The stored
            ' VBool1 is used only when a field is set.
            ch_FS_EmailGlowny.Checked = True
        Else
            ch_FS_PoleWlasne_Email.Checked = True
            DicFsPwEmail.SetSelectedID(Form1.konfFS.VInt6)
            ch_FS_EmailGlowny.Checked = Form1.konfFS.VBool1
        End If

        If Form1.konfNal.VInt6 < -1000 Then
            ch_Nal_PoleWlasne_Email.Checked = False
            DicNalPwEmail.Unselected()
            ch_Nal_EmailGlowny.Checked = True
        Else
            ch_Nal_PoleWlasne_Email.Checked = True
            DicNalPwEmail.SetSelectedID(Form1.konfNal.VInt6)
            ch_Nal_EmailGlowny.Checked = Form1.konfNal.VBool1
        End If

        ' The Wez settings live in konfNal as well, but in VInt2 and VBool2, separate from Nal's
        ' VInt6 and VBool1.
        If Form1.konfNal.VInt2 < -1000 Then
            ch_Wez_PoleWlasne_Email.Checked = False
            DicWezPwEmail.Unselected()
            ch_Wez_EmailGlowny.Checked = True
        Else
            ch_Wez_PoleWlasne_Email.Checked = True
            DicWezPwEmail.SetSelectedID(Form1.konfNal.VInt2)
            ch_Wez_EmailGlowny.Checked = Form1.konfNal.VBool2
        End If

        If Form1.konfMailing.VInt2 < -1000 Then
            ch_Mail_PoleWlasne_Email.Checked = False
            DicMailPwEmail.Unselected()
            ch_Mail_EmailGlowny.Checked = True
        Else
            ch_Mail_PoleWlasne_Email.Checked = True
            DicMailPwEmail.SetSelectedID(Form1.konfMailing.VInt2)
            ch_Mail_EmailGlowny.Checked = Form1.konfMailing.VBool2
        End If
    End Sub

    Private Sub HideTabPage(tp As TabPage)
        ' The Contains check makes the call do nothing when the page is already hidden, so it can
        ' be called repeatedly.
        If tbc.TabPages.Contains(tp) Then
            tbc.TabPages.Remove(tp)
        End If
    End Sub

End Class
