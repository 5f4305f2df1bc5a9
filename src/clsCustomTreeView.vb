''' <summary>
''' A TreeView that drops a left double-click when the cursor is over a node's state image, passing
''' every other message to default handling.
''' </summary>
Public Class clsCustomTreeView
    Inherits TreeView

    Protected Overrides Sub DefWndProc(ByRef m As Message)

        Const WM_LBUTTONDBLCLK As Int32 = &H203

        If m.Msg = WM_LBUTTONDBLCLK Then
            ' Hit-tests the current cursor position in client coordinates, not the position
            ' carried in the message.
            Dim objCurPos As Point = Me.PointToClient(System.Windows.Forms.Cursor.Position)

            If Me.HitTest(objCurPos).Location = TreeViewHitTestLocations.StateImage Then
                ' Skipping the base handler means the default double-click handling never runs.
                m.Result = System.IntPtr.Zero
            Else
                MyBase.DefWndProc(m)
            End If
        Else
            MyBase.DefWndProc(m)
        End If
    End Sub

End Class
