' Collects two admin passwords, one per phone series, into shared globals. Apply, by button or by
' Enter in either box, stores both texts and closes; Exit ends the program, and each label shows
' one series' model list.
Imports CynoRel.modGlobal

Public Class frmEnterPhoneLoginPwd
    Private Sub frmEnterPhoneLoginPwd_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Text = g_szMsgBoxTitle

    End Sub

    Private Sub cmdPhoneLoginPwdApply_Click(sender As Object, e As EventArgs) Handles cmdPhoneLoginPwdApply.Click
        ' Input is refused only when both boxes are empty; one filled box is enough, and the other
        ' is stored as an empty string.
        If ((txtPhoneLoginCtmClSeriesPwd.Text = "") And (txtPhoneLoginLsSeriesPwd.Text = "")) Then
            MsgBox("Please enter passwords.", vbOKOnly, g_szMsgBoxTitle)
            Exit Sub
        End If

        g_szLoginLSSeriesAdminPwd = txtPhoneLoginLsSeriesPwd.Text
        g_szLoginCtmClSeriesAdminPwd = txtPhoneLoginCtmClSeriesPwd.Text
        Me.Close()

    End Sub

    ''' <summary>
    ''' End stops the whole application at once, not just this dialog.
    ''' </summary>
    Private Sub cmdPhoneLoginExit_Click(sender As Object, e As EventArgs) Handles cmdPhoneLoginExit.Click
        End
    End Sub

    Private Sub lblShowModelList_Click(sender As Object, e As EventArgs) Handles lblShowModelList.Click
        MsgBox(g_szLsSeriesModelListTip, vbOKOnly, g_szMsgBoxTitle)
    End Sub

    Private Sub lblShowGen1ModelList_Click(sender As Object, e As EventArgs) Handles lblShowGen1ModelList.Click
        MsgBox(g_szCtmClSeriesModelListTip, vbOKOnly, g_szMsgBoxTitle)
    End Sub

    Private Sub frmEnterPhoneLoginPwd_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        txtPhoneLoginCtmClSeriesPwd.Focus()
    End Sub

    Private Sub txtPhoneLoginCtmClSeriesPwd_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPhoneLoginCtmClSeriesPwd.KeyDown, txtPhoneLoginLsSeriesPwd.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            ' Passing Nothing works because the Apply handler never reads sender or e.
            cmdPhoneLoginPwdApply_Click(Nothing, Nothing)
        End If
    End Sub
End Class
