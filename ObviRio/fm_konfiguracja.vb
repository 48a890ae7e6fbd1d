' Declares private ComboBoxData fields in the designer-marked partial part of a Windows Forms
' form, grouped by blank lines.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class fm_konfiguracja
    Inherits System.Windows.Forms.Form

    'Wymagane przez Projektanta formularzy systemu Windows
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' No field here has an initializer, so each holds its type's default value until it is
    ''' assigned.
    ''' </summary>
    Private DicFS As ComboBoxData
    Private DicKFS As ComboBoxData
    Private DicFSzal As ComboBoxData
    Private DicFSZalN As ComboBoxData
    Private DicPAi As ComboBoxData
    Private DicWZ As ComboBoxData
    Private DicWZV As ComboBoxData
    Private DicKmp As ComboBoxData

    Private DicFSFlaga As ComboBoxData
    Private DicFSFlagaWys As ComboBoxData
    Private DicWezFlagaWys As ComboBoxData
    Private DicFSKatWys As ComboBoxData

    Private DicFSKhCecha As ComboBoxData
    Private DicNalKhCecha As ComboBoxData
    Private DicWezKhCecha As ComboBoxData

    Private DicFsPwEmail As ComboBoxData
    Private DicNalPwEmail As ComboBoxData
    Private DicWezPwEmail As ComboBoxData
    Private DicMailPwEmail As ComboBoxData

    Private DicWezRachBank As ComboBoxData

    Private DicKhPwBrakZgody As ComboBoxData

    Private DicPersonel As ComboBoxData

    ''' <summary>
    ''' These three fields share a name stem and differ only in the trailing number, so each is a
    ''' separate field rather than an indexed collection.
    ''' </summary>
    Private DicWezFlagaPon1 As ComboBoxData
    Private DicWezFlagaPon2 As ComboBoxData
    Private DicWezFlagaPon3 As ComboBoxData

    Private DicKsefFlagaWys As ComboBoxData
    Private DicKsefKatWys As ComboBoxData

End Class
