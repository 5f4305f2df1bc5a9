' Declares the private delegate types and a page-load state enumeration used by this part of
' clsFirmwareThread. The delegates cover several signatures: a message with buttons and title, a
' version string, a fail count, or no arguments. Any method of matching shape can be wrapped and
' passed as a callable.
Imports SpreadsheetLight
Imports System
Imports System.Windows.Forms
Imports System.Net.Sockets

Partial Public Class clsFirmwareThread

#Region "Private Delegates"
    Private Delegate Sub UIThreadMsgBoxDelegate(ByVal szMsg As String, ByVal oButtons As MessageBoxButtons, ByVal szTitle As String)

    Private Delegate Sub m_delThread0Ver(ByVal szVer As String)
    Private Delegate Sub m_delThread1Ver(ByVal szVer As String)
    Private Delegate Sub m_delThread2Ver(ByVal szVer As String)
    Private Delegate Sub m_delThread3Ver(ByVal szVer As String)

    Private Delegate Sub m_delTotalTestCount()      'This adds to the total number of firmwares that have been tested so far'''
    Private Delegate Sub m_delResetLoopCount()
    Private Delegate Sub m_delFailCount(ByVal iFailCount As Integer)
    Private Delegate Sub m_delEnableButtonGUI()
#End Region

#Region "Enumerations"
    ''' <summary>
    ''' Names and values 0 to 4 line up with System.Windows.Forms.WebBrowserReadyState, so casting
    ''' an integer between the two keeps each name.
    ''' </summary>
    Private Enum WebState
        UnInitialized = 0
        Loading = 1
        Loaded = 2
        Interactive = 3
        Complete = 4
    End Enum
#End Region

End Class
