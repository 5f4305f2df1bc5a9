' A small dialog that asks for an HS menu name. Load clears the text box and m_bOk. OK accepts
' only a name that is not blank after trimming, sets m_bOk and closes. Cancel clears the text and
' closes with m_bOk left False.
Imports System.Windows.Forms

Public Class frmHsMenuInputBox

    ''' <summary>
    ''' Result flag for whoever shows the dialog; it is True only after OK with a non-blank name.
    ''' </summary>
    Public m_bOk As Boolean = False

    Private Sub frmHsMenuInputBox_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Me.Text = "HS Menu Name"

        Me.txtHsMenuConfigName.Text = ""
        Me.txtHsMenuConfigName.Focus()

        Me.m_bOk = False

    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        ' Only the trimmed text is tested, so an accepted name keeps any leading or trailing
        ' spaces the user typed.
        If Trim(txtHsMenuConfigName.Text) = "" Then
            MsgBox("Invalid HS menu name.", vbOKOnly, modGlobal.g_szMsgBoxTitle)

        Else
            If txtHsMenuConfigName.Text <> "" Then
                Me.m_bOk = True
                Me.Close()
            Else
                MsgBox("Please enter the name.", vbOKOnly, modGlobal.g_szMsgBoxTitle)
            End If

        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.txtHsMenuConfigName.Text = ""
        Me.m_bOk = False
        Me.Close()

    End Sub

    Private Sub txtHsMenuConfigName_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtHsMenuConfigName.KeyPress

        ' Tab key presses are marked handled, so no tab character ends up in the name.
        If e.KeyChar = vbTab Then e.Handled = True

    End Sub

End Class
