Imports System.Reflection

' One main window is shared by every test, so the tests run one at a time, each from the state that the start left.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: EachTest>

''' <summary>Before each test the program is up and idle; after it, back in the state that its start left.</summary>
Public Class EachTestAttribute
    Inherits Sdk.BeforeAfterTestAttribute

    Public Overrides Sub Before(oTest As MethodInfo)
        AppFixture.Reset(False)
    End Sub

    Public Overrides Sub After(oTest As MethodInfo)
        AppFixture.Reset(True)
    End Sub
End Class

''' <summary>
''' Starts the program as My.Application does: frmMain runs its message loop on its own thread,
''' with the settings seeded from the embedded SHPTool.txt. Tests run handlers on that thread and
''' wait for the workers, which reach the form through Invoke. A watcher answers every message box
''' and keeps its text.
''' </summary>
Public Class AppFixture
    Private Shared ReadOnly s_oForm As New Lazy(Of frmMain)(AddressOf Start)
    Private Shared ReadOnly s_aszMessages As New List(Of String)
    Private Shared s_szGone As String
    Private Shared s_aszTickedAtStart As String(), s_aszLoginAtStart As String()
    Private Shared s_oUi As Thread

    ''' <summary>The button clicked on a message box that has it; otherwise its first button.</summary>
    Public Shared Answer As String = "Yes"

    Public Shared ReadOnly Property Form As frmMain
        Get
            If s_szGone IsNot Nothing Then Throw New InvalidOperationException(s_szGone)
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
        ' One setting kept from an earlier run: the model chosen for the admin login.
        Dim szSettings As String = Nothing
        GetEmbeddedText("CynoRel", "SHPTool.txt", szSettings)
        File.WriteAllText(Path.Combine(szDataPath, "SHPTool.txt"), szSettings.Replace("[General]", "[General]" & vbCrLf & "ModelsForAdminLogin=CL-Series"))
        ' At the end the window closes on its own thread before the finalizers run, as when the program ends.
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub()
                                                           If s_oUi IsNot Nothing AndAlso s_szGone Is Nothing Then
                                                               s_oForm.Value.BeginInvoke(Sub() Application.ExitThread())
                                                               s_oUi.Join(10000)
                                                           End If
                                                           GC.Collect()
                                                           GC.WaitForPendingFinalizers()
                                                       End Sub
        Dim oForm As frmMain = Nothing
        Dim oReady As New ManualResetEvent(False)
        ' The main window is the default instance, as in the program: other forms reach it by name.
        Dim oUi As New Thread(Sub()
                                  oForm = CynoRel.My.MyProject.Forms.frmMain
                                  AddHandler oForm.Shown, Sub() oReady.Set()
                                  ' Every test needs the main window; if it ever goes, say from where.
                                  AddHandler oForm.HandleDestroyed, Sub() s_szGone = "frmMain's window was destroyed at" & vbLf & Environment.StackTrace
                                  ' An exception that a handler leaves is kept as a message, so it fails its own test only.
                                  AddHandler Application.ThreadException, Sub(s, e) Keep(e.Exception.ToString())
                                  Application.Run(oForm)
                              End Sub)
        oUi.SetApartmentState(ApartmentState.STA)
        oUi.IsBackground = True
        oUi.Start()
        If Not oReady.WaitOne(120000) Then Throw New TimeoutException("frmMain did not start")
        s_oUi = oUi
        Dim oWatcher As New Thread(AddressOf AnswerMessageBoxes) With {.IsBackground = True}
        oWatcher.Start()
        ' StartTests reads the models that the start ticked; the tests then begin with none, as on a first start.
        s_aszTickedAtStart = g_dicAllModel.Where(Function(m) m.Value.m_bIsSelected).Select(Function(m) m.Key).ToArray()
        SaveFileSetting(g_szShpToolFilePath, "ModelsForAdminLogin", "")
        s_aszLoginAtStart = {g_szLoginCtmClSeriesAdminPwd, g_szLoginLSSeriesAdminPwd}
        ChooseAsAtStart()
        Return oForm
    End Function

    Public Shared ReadOnly Property TickedAtStart As String()
        Get
            Return s_aszTickedAtStart
        End Get
    End Property

    ''' <summary>
    ''' Waits for the running job and the open message boxes, closes the dialogs left open, then
    ''' puts back the answer and the messages, and with bChoices no model chosen and the passwords
    ''' of the start (a test class's constructor may have chosen them).
    ''' </summary>
    Public Shared Sub Reset(bChoices As Boolean)
        Dim oForm As frmMain = Form
        Answer = "Yes"
        WaitFor(Function() g_iToolRunTimeStatus = RunTimeMode.Idle, 300)
        WaitFor(Function() OnUi(Function()
                                    Dim aoOpen = Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot oForm AndAlso f.Visible).ToArray()
                                    For Each oDialog In aoOpen.Where(Function(f) f.GetType().Name <> "MessageBoxForm")
                                        oDialog.BeginInvoke(Sub() oDialog.Close())
                                    Next
                                    Return aoOpen.Length = 0 AndAlso oForm.Enabled
                                End Function), 60)
        Thread.Sleep(300)
        Said()
        If bChoices Then ChooseAsAtStart()
    End Sub

    Private Shared Sub ChooseAsAtStart()
        For Each oModel In g_dicAllModel.Values
            oModel.m_bIsSelected = False
        Next
        g_szModelsForAdminLogin = ""
        g_szLoginCtmClSeriesAdminPwd = s_aszLoginAtStart(0)
        g_szLoginLSSeriesAdminPwd = s_aszLoginAtStart(1)
    End Sub

    ''' <summary>Mono's message box is a form; each one is answered once, on its own thread.</summary>
    Private Shared Sub AnswerMessageBoxes()
        Dim oAnswered As New HashSet(Of Form)
        Do
            Thread.Sleep(100)
            Try
                Dim aoBoxes As Form() = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible).ToArray()
                oAnswered.IntersectWith(aoBoxes)
                For Each oBox As Form In aoBoxes
                    If oAnswered.Add(oBox) Then oBox.BeginInvoke(Sub() Click(oBox))
                Next
            Catch ex As Exception
                ' The list changed while it was read, or a box closed meanwhile: look again.
            End Try
        Loop
    End Sub

    Private Shared Sub Click(oBox As Form)
        Dim eFlags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        Keep(CStr(oBox.GetType().GetField("msgbox_text", eFlags).GetValue(oBox)))
        Dim aoButtons As Button() = CType(oBox.GetType().GetField("buttons", eFlags).GetValue(oBox), Button()).Where(Function(b) b IsNot Nothing).ToArray()
        Dim oButton As Button = If(aoButtons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = Answer), aoButtons(0))
        oButton.PerformClick()
    End Sub

    Private Shared Sub Keep(szText As String)
        SyncLock s_aszMessages
            s_aszMessages.Add(szText)
        End SyncLock
    End Sub

    ''' <summary>The texts of the message boxes answered since the last call.</summary>
    Public Shared Function Said() As String
        SyncLock s_aszMessages
            Dim szText As String = String.Join(vbLf, s_aszMessages)
            s_aszMessages.Clear()
            Return szText
        End SyncLock
    End Function

    ''' <summary>Waits for a message box whose text holds szPart; returns every text seen meanwhile.</summary>
    Public Shared Function WaitForMessage(szPart As String, iSeconds As Integer) As String
        Dim szSeen As String = ""
        WaitFor(Function()
                    szSeen &= Said() & vbLf
                    Return szSeen.Contains(szPart)
                End Function, iSeconds)
        Return szSeen
    End Function

    ''' <summary>Runs the action on the form's thread and returns when it is done.</summary>
    Public Shared Sub OnUi(oAction As Action)
        Form.Invoke(oAction)
    End Sub

    Public Shared Function OnUi(Of T)(oFunc As Func(Of T)) As T
        Return CType(Form.Invoke(oFunc), T)
    End Function

    ''' <summary>An action running the named event handler of a form, as its control would.</summary>
    Public Shared Function Handler(oForm As Form, szName As String, Optional oArgs As EventArgs = Nothing) As Action
        Dim oMethod As MethodInfo = oForm.GetType().GetMethod(szName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        Return Sub() oMethod.Invoke(oForm, {Nothing, If(oArgs, EventArgs.Empty)})
    End Function

    ''' <summary>Ticks or clears a model in a model list as a click does: selected, then checked.</summary>
    Public Shared Sub Tick(oList As CheckedListBox, szModel As String, Optional bChecked As Boolean = True)
        oList.SelectedIndex = oList.Items.IndexOf(szModel)
        oList.SetItemChecked(oList.SelectedIndex, bChecked)
    End Sub

    ''' <summary>Starts an action that opens a dialog; Finish waits for it to return.</summary>
    Public Shared Function Begin(oAction As Action) As IAsyncResult
        Return Form.BeginInvoke(oAction)
    End Function

    Public Shared Sub Finish(oResult As IAsyncResult)
        If Not WaitFor(Function() oResult.IsCompleted, 60) Then Throw New TimeoutException("the action did not return")
        Form.EndInvoke(oResult)
    End Sub

    ''' <summary>Waits for the shown modal dialog of type T.</summary>
    Public Shared Function Dialog(Of T As Form)() As T
        Dim oDialog As T = Nothing
        If Not WaitFor(Function()
                           oDialog = OnUi(Function() Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso f.Modal))
                           Return oDialog IsNot Nothing
                       End Function, 30) Then Throw New TimeoutException(GetType(T).Name & " did not open")
        Return oDialog
    End Function

    ''' <summary>Waits until the condition holds.</summary>
    Public Shared Function WaitFor(oCondition As Func(Of Boolean), iSeconds As Integer) As Boolean
        Dim dtEnd As Date = Now.AddSeconds(iSeconds)
        While Now < dtEnd
            If oCondition() Then Return True
            Thread.Sleep(200)
        End While
        Return oCondition()
    End Function
End Class
