' Holds the form's shared state: starting index values for image and text pools and for text,
' image and menu IDs, dictionaries keyed by integer IDs or string names, and a folder path string;
' the constructor builds the designer controls, and Dispose releases them.
Option Explicit On
Option Strict On
Option Infer Off

Imports SpreadsheetLight
Imports System.ComponentModel

Partial Public Class frmHsConfigFileGenerate
    Inherits System.Windows.Forms.Form

    '為 Windows Form 設計工具的必要項

    Dim m_iImagePoolIndexBase As Integer = &H6000
    Dim m_iTextPPoolIndexBase As Integer = &H7000
    ''' <summary>
    ''' The text, image and menu ID bases all start at the same value, &amp;H8000.
    ''' </summary>
    Dim m_iTextIDBase As Integer = &H8000
    Dim m_iImageIDBase As Integer = &H8000
    Dim m_iMenuIDBase As Integer = &H8000
    Dim m_dictMenuHexIDToTreeTag As New Dictionary(Of Integer, String)
    Dim m_dictImageHexIDToImageName As New Dictionary(Of Integer, String)
    Dim m_dictTextHexIDToImageName As New Dictionary(Of Integer, String)
    Dim m_dictTreeTagToMenuName As New Dictionary(Of String, String)
    Dim m_dictHsMenuNameToMenuInfo As New Dictionary(Of String, stHsMenuInfoStruct)
    Dim m_dictHsMenuCustomImagePool As New Dictionary(Of Integer, String)
    Dim m_dictHsMenuCustomTextPool As New Dictionary(Of Integer, String)
    Dim m_dictHsColor As New Dictionary(Of String, String)
    Dim m_szFolderPath As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The components container may be Nothing, so it is released only when present and
            ' disposing is True.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sitting in Finally, the base Dispose still runs even if releasing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
