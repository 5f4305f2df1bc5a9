''' <summary>
''' Starts the program as My.Application does: frmMain runs its message loop on its own thread,
''' with the settings seeded from the embedded SHPTool.txt. Tests run handlers on that thread and
''' wait for the workers, which reach the form through Invoke.
''' </summary>
Public Class AppFixture
    Private Shared ReadOnly s_oForm As New Lazy(Of frmMain)(AddressOf Start)

    Public Shared ReadOnly Property Form As frmMain
        Get
            Return s_oForm.Value
        End Get
    End Property

    Private Shared Function Start() As frmMain
        ' A fresh data folder, as on a first start: the settings come from the embedded
        ' SHPTool.txt, and the data files that the build ships are copied in.
        Dim szDataPath As String = Directory.GetParent(FileIO.SpecialDirectories.AllUsersApplicationData).FullName
        Directory.Delete(szDataPath, True)
        Directory.CreateDirectory(szDataPath)
        For Each szFile As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data"))
            File.Copy(szFile, Path.Combine(szDataPath, Path.GetFileName(szFile)))
        Next
        Dim oForm As frmMain = Nothing
        Dim oReady As New ManualResetEvent(False)
        Dim oUi As New Thread(Sub()
                                  oForm = New frmMain()
                                  AddHandler oForm.Shown, Sub() oReady.Set()
                                  Application.Run(oForm)
                              End Sub)
        oUi.SetApartmentState(ApartmentState.STA)
        oUi.IsBackground = True
        oUi.Start()
        If Not oReady.WaitOne(120000) Then Throw New TimeoutException("frmMain did not start")
        Return oForm
    End Function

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
