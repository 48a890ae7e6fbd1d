' Partial form class whose constructor builds its controls through InitializeComponent and whose
' Dispose releases the component container before the base form. Its fields create, for each
' instance, option selectors, combo boxes, a menu item list, data tables and a flag that starts
' False, plus one list shared by every instance.
Partial Public Class fm_konfiguracja
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

    Friend OpcMagFS As New Wybor_Opcji
    Friend OpcMagNal As New Wybor_Opcji
    Friend OpcMagWez As New Wybor_Opcji
    Friend OpcDok As New Wybor_Opcji
    Friend OpcUzUruchom As New Wybor_Opcji
    Friend OpcUzKonfig As New Wybor_Opcji
    Friend OpcUzPoprawDok As New Wybor_Opcji
    Friend CmbMNalCecha As New ComboMenuBox
    Friend CmbMWezCecha As New ComboMenuBox
    Friend CmbZipFS As New ComboMenuBox
    Friend CmbZipNal As New ComboMenuBox
    Friend CmbZipWez As New ComboMenuBox
    Friend CmbZipMail As New ComboMenuBox
    Friend CmbFSEmail As New ComboMenuBox
    Friend CmbNalEmail As New ComboMenuBox
    Friend CmbWezEmail As New ComboMenuBox
    Friend CmbMailEmail As New ComboMenuBox

    Dim LMnuTagPoz As New List(Of ToolStripMenuItem)

    Dim DTFSWzorzecEmail As New DataTable

    Dim DTNalWzorzecEmail As New DataTable

    Dim DTWezWzorzecEmail As New DataTable

    Dim DTMailWzorzecEmail As New DataTable

    Dim DTEmailKonfg As New DataTable

    Dim KonfInit As Boolean = False

    ''' <summary>
    ''' Shared, so every form instance sees one list; ReadOnly fixes only the reference, not the
    ''' list's contents.
    ''' </summary>
    Friend Shared ReadOnly TagLista As New List(Of STag)

End Class
