Imports System.ComponentModel


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmHsConfigFileGenerate
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring these controls Friend WithEvents lets any Sub in this class attach to their events
    ''' with a Handles clause, and lets other code in the same assembly reach them directly.
    ''' </summary>
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents cmdHsMenuOutputFolder As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHsChangeColor As System.Windows.Forms.Button
    Friend WithEvents txtShowColor As System.Windows.Forms.TextBox
    Friend WithEvents optHsMenuBarBackgroundColor As System.Windows.Forms.RadioButton
    Friend WithEvents optHsMenuBarColor As System.Windows.Forms.RadioButton
    Friend WithEvents optBodyBackgroundColor As System.Windows.Forms.RadioButton
    Friend WithEvents optHsBodyIconColor As System.Windows.Forms.RadioButton
    Friend WithEvents optHsBodyColor As System.Windows.Forms.RadioButton
    Friend WithEvents optHsIconBarBackgroundColor As System.Windows.Forms.RadioButton
    Friend WithEvents optHsIconBarColor As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' A ColorDialog keeps its Color between ShowDialog calls, so reusing this one instance reopens
    ''' it on the last chosen color.
    ''' </summary>
    Friend WithEvents oColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents cmdUpdateMenu As System.Windows.Forms.Button
    Friend WithEvents cboConfigVoicemailMsgID As System.Windows.Forms.ComboBox
    Friend WithEvents Label31 As System.Windows.Forms.Label

    ''' <summary>
    ''' Integer fields start at zero until assigned.
    ''' </summary>
    Private m_iDisableLangMask As Integer
    Private m_iFeatureMask As Integer

    ''' <summary>
    ''' Holds Nothing until something assigns it.
    ''' </summary>
    Private m_szOpenImageDialogPath As String

    ''' <summary>
    ''' Enum-typed fields start at whichever member has the value zero, so both of these hold that
    ''' member until first assigned.
    ''' </summary>
    Private m_iGeneratorState As GeneratorState
    Private m_lastMenuTypeSelected As modGlobal.HsMenuType

End Class
