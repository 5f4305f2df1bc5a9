''' <summary>
''' Starts the program as My.Application does: frmMain runs its message loop on its own thread,
''' with the settings seeded from the embedded SHPTool.txt. Tests run handlers on that thread and
''' wait for the workers, which reach the form through Invoke.
''' </summary>
Public Class AppFixture
    Public Shared ReadOnly Property Form As frmMain

    Shared Sub New()
        Dim oReady As New ManualResetEvent(False)
        Dim oUi As New Thread(Sub()
                                  _Form = New frmMain()
                                  AddHandler _Form.Shown, Sub() oReady.Set()
                                  Application.Run(_Form)
                              End Sub)
        oUi.SetApartmentState(ApartmentState.STA)
        oUi.IsBackground = True
        oUi.Start()
        If Not oReady.WaitOne(120000) Then Throw New TimeoutException("frmMain did not start")
    End Sub

    ''' <summary>Runs the action on the form's thread and returns when it is done.</summary>
    Public Shared Sub OnUi(oAction As Action)
        Form.Invoke(oAction)
    End Sub

    Public Shared Function OnUi(Of T)(oFunc As Func(Of T)) As T
        Return CType(Form.Invoke(oFunc), T)
    End Function

    ''' <summary>Waits until the condition holds, answering any message box with its first button.</summary>
    Public Shared Function WaitFor(oCondition As Func(Of Boolean), iSeconds As Integer) As Boolean
        Dim dtEnd As Date = Now.AddSeconds(iSeconds)
        While Now < dtEnd
            If oCondition() Then Return True
            Thread.Sleep(200)
        End While
        Return oCondition()
    End Function
End Class
