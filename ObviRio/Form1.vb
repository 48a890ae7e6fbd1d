' Holds the main window's shared settings and state: program identification and version constants,
' the update feed address, mail API client values, and configuration objects shared by every
' instance. Email sending threads coordinate through Shared fields: a thread counter, a zip-saving
' flag, an error flag and a thread-safe bag collecting the ids of successfully sent documents.
' Registry names for Crystal Reports export settings and designer-created controls complete the
' class.
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports InsERT
Imports GT_ZarzadzajProgramami

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' As a Byte the number ranges from 0 to 255, and the trailing rule excludes zero, leaving 1 to
    ''' 255.
    ''' </summary>
    Public Const ProgramNumer As Byte = 42 '<> 0
    ''' <summary>
    ''' Integer form of Reg_Proj_Wersja without the decimal point (2.41 gives 241), so both
    ''' constants must change together.
    ''' </summary>
    Private Const Reg_Proj_Wersja_Int As Integer = 241
    ''' <summary>
    ''' określenie nazwy projektu w regedit
    ''' </summary>
    ''' <remarks></remarks>
    Public Const Reg_Proj_XML As String = "WysylkaFSWezNal" 'musi byc taki sam jak w "Konfiguracja_RALSAZA"
    Public Const Reg_Proj_Wersja As String = "2.41 18.09.2026"
    Private Const GTWersjaMin As Short = 8700  'numer wersji min potrzebnej GT
    Private Const Reg_Proj_Update_Url As String = "https://www.updates.example/dane/AktualneWersje/WysylkaFSNalWez.xml"

    Friend Const MaxDlugoscTresciWiadomosci As Integer = 200000

    ''' <summary>
    ''' The Google and Office 365 client values are kept as opaque whole strings; a doubled quote
    ''' inside a VB literal stands for one quote character, so replace each value as a unit.
    ''' </summary>
    Friend Const ApiGoogleClientId As String = "DŚX!R#Q W""K+N%T X R%M&=889<1>7Ke<;99CoCl:w9qHa8qDjIiJk0yBp7j9=/rN+7q;q7;6wL'3=1yLb=4E,@eAsAoA-/rAoKeMf;3FaBmLc/xKa9lDq@s-xMe8k>qHfFn:kHf<x59<g>q7v"
    Friend Const ApiGoogleSck As String = "Ad=J;T/T<W<TGQ=079QD@iChJJ,v3u>X4vJ(:nA1P%PF?T7tSD:uGLFBEA<O.V<<A1;i;R6X"
    Friend Const ApiO365ClientId As String = "DhC4D2N""O$F-=gI*;j94?dD,8<=6H%B28kAaW!49W"":iR$)yL!5</rG*J&3o@f,x3=K..tO(=;"
    Friend Const ASck As String = "Dd@yAyCBFpOd;W9P?nLj1UGa6mENFeBfPFQGFq8V2U8vER?GU!>KJ/P$PF<WIo7PAy"

    ''' <summary>
    ''' Shared, so every form instance writes to one log object.
    ''' </summary>
    Private Shared LogFL As GTLogFile
    Friend strSQLMagazyn As String

    Private pSesjaId As SesjaProgramu       'obsługa sesji na serwerze
    Public Const GarlaraNIP As String = "5020008415"

#Region "Konfiguracja"
    'daje dostep do plików konfig_je(tr), ktore przechowują globalne(wspólne) dane programu
    Friend Shared konf, konfFS, konfNal, konfMailing, konfKsef As Konfiguracja_RALSAZA

    Friend Shared KhPolaWlasne() As Wspolne_RALSAZA.PolaWlasne
#End Region


    '----wysylka Emaili
    ''' <summary>
    ''' Shared counter for the whole process, not for each form. Code that starts sending threads
    ''' and code that reads this value see the same number.
    ''' </summary>
    Public Shared IloscWatkowEmail As Integer
    ''' <summary>
    ''' These Shared flags are visible to every sending thread, so a thread setting them affects all
    ''' others.
    ''' </summary>
    Public Shared ZapisujeZipTrwa As Boolean
    Public Shared bWysylkaWystapilyBledy As Boolean
    ''' <summary>
    ''' ConcurrentBag lets several sending threads add ids without locking; it keeps no order and
    ''' accepts duplicates.
    ''' </summary>
    Public Shared LDokIdPoprawnaWysylka As System.Collections.Concurrent.ConcurrentBag(Of Integer)
    ''' <summary>
    ''' Unlike the fields above, this list belongs to each form instance.
    ''' </summary>
    Public PoDokLista As InsERT.SuDokumentyLista

#Region "Wlasny kuper"
    ''' <summary>
    ''' VB does not treat the backslash as an escape, so each "\\" stays two characters in the key
    ''' path.
    ''' </summary>
    Private Const _keyNameRegistyKey As String = "Software\\" & "Seagate Software\\" & "Crystal Reports Designer Component\\Export"  '"Software\\Seagate Software\\Crystal Reports Designer Component\\Export"
    Private Const _valueNameRegistry1 As String = "BitMapMagnifNumerator"
    Private Const _valueNameRegistry2 As String = "BitMapMagnifDenominator"
#End Region

#Region "Blokuj edycje"
#End Region

#Region "WatekWysylki"
#End Region

    ''' <summary>
    ''' Designer container for components that must be disposed with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses.
    ''' </summary>
    Friend WithEvents PrzekształcanieEVTANOToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents mnu_dgv_dok_KopiujGrid As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents mnu_dgv_dok_UsunOpis As ToolStripMenuItem
    Friend WithEvents lb_log_wysylek As Label
    Friend WithEvents lk_auto_nal_dzien As LinkLabel
    Friend WithEvents rb_Mailing As RadioButton
    Friend WithEvents lk_LogRodzajWysylki As LinkLabel
    Friend WithEvents lb_LogRodzajWysylki As Label
    Friend WithEvents lk_LogStatus As LinkLabel
    Friend WithEvents pnl_WysylkaTop As FlowLayoutPanel
    Friend WithEvents Panel_DokuData As Panel
    Friend WithEvents mnu_dgv_dok_DodajPliki As ToolStripMenuItem
    Friend WithEvents mnu_dgv_dok_UsunPliki As ToolStripMenuItem
    Friend WithEvents pic_NowaWersja As PictureBox
    Friend WithEvents ToolStripSeparator9 As ToolStripSeparator
    Friend WithEvents UstawianieHarmonogramuAutomatycznejWysyłkiToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnu_dgv_dok_ZmienSzablon As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents rb_KSeF As RadioButton

End Class
