''' <summary>
''' Lets the user choose which device models get admin logins and enter one password per model
''' generation. Load copies the global model dictionary into a private working copy, fills a
''' checklist filtered by the scan approach, and lists the selected models under generation 1 or the
''' other generation. Checklist clicks change only that copy and the two listboxes. Apply checks the
''' passwords, writes them to the globals, rebuilds the global dictionary from the working copy and
''' saves the selected names to the settings file, while Cancel or Escape drops the copy. A timer
''' keeps Apply enabled only while every non-empty list has a password.
''' </summary>
Public Class frmEnterModelsLoginPwd

    ''' <summary>
    ''' Holds new clsModel objects built in Load, so checkbox edits leave the global models
    ''' unchanged until Apply. It is Nothing before Load and emptied by Cancel and Apply.
    ''' </summary>
    Private m_dicTempModelList As Dictionary(Of String, clsModel) = Nothing

    Private Sub frmEnterModelsLoginPwd_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' Both groups and Apply start disabled, and each group is enabled below only when its
        ' generation has at least one selected model.
        Me.chklstAllModels.ColumnWidth = 160
        Me.gpGen1.Enabled = False
        Me.gpGen2.Enabled = False
        Me.cmdPhoneLoginPwdApply.Enabled = False

        Me.lstPhoneLoginCtmClSeries.Items.Clear()
        Me.lstPhoneLoginLsSeries.Items.Clear()
        Me.txtPhoneLoginCtmClSeriesPwd.Text = g_szLoginCtmClSeriesAdminPwd
        Me.txtPhoneLoginLsSeriesPwd.Text = g_szLoginLSSeriesAdminPwd


        'Show all models into checklist with default item checked status----------
        GuiAddAllModelsToCheckedList()

        'Add target models into corresponding listbox depends on generation number-----------
        For Each kvp As KeyValuePair(Of String, clsModel) In g_dicAllModel
            If kvp.Value.m_bIsSelected = True Then
                ' Generation 1 goes to the first list, and any other generation value, not only 2,
                ' goes to the second.
                If kvp.Value.m_iGeneration = 1 Then
                    Me.lstPhoneLoginCtmClSeries.Items.Add(kvp.Value.m_szName)
                Else
                    Me.lstPhoneLoginLsSeries.Items.Add(kvp.Value.m_szName)
                End If
            End If
        Next
        If Me.lstPhoneLoginCtmClSeries.Items.Count > 0 Then
            Me.gpGen1.Enabled = True
            Me.cmdPhoneLoginPwdApply.Enabled = True
        End If
        If Me.lstPhoneLoginLsSeries.Items.Count > 0 Then
            Me.gpGen2.Enabled = True
            Me.cmdPhoneLoginPwdApply.Enabled = True
        End If

        ' Built only after the checklist is filled, so the load-time ItemCheck events must be
        ' ignored, because this dictionary is still Nothing while they fire.
        Me.m_dicTempModelList = New Dictionary(Of String, clsModel)
        For Each kvp As KeyValuePair(Of String, clsModel) In g_dicAllModel
            Dim szKey = kvp.Key
            Dim modelValue = New clsModel(kvp.Value.m_szName, kvp.Value.m_iGeneration, kvp.Value.m_bIsSelected)
            Me.m_dicTempModelList.Add(szKey, modelValue)
        Next

        ' From here on, each Tick recomputes whether Apply is enabled, overriding the enabling
        ' done above.
        Me.tmrEnableAppyButton.Start()

        ' Focus goes to the first password box whenever its list has models, otherwise to the
        ' second box, and to neither if both lists are empty.
        If Me.lstPhoneLoginCtmClSeries.Items.Count > 0 And Me.lstPhoneLoginLsSeries.Items.Count > 0 Then
            Me.txtPhoneLoginCtmClSeriesPwd.Select()
        ElseIf Me.lstPhoneLoginCtmClSeries.Items.Count > 0 And Me.lstPhoneLoginLsSeries.Items.Count = 0 Then
            Me.txtPhoneLoginCtmClSeriesPwd.Select()
        ElseIf Me.lstPhoneLoginCtmClSeries.Items.Count = 0 And Me.lstPhoneLoginLsSeries.Items.Count > 0 Then
            Me.txtPhoneLoginLsSeriesPwd.Select()
        End If

    End Sub

    ''' <summary>
    ''' Gen2Gen1 and Gen1Gen2 list every model, Gen1, Gen1Http and Gen1Https list only generation 1,
    ''' and any other approach lists only generation 2. Selected models are then checked by name,
    ''' and a selected model that was filtered out gets index -1 and stays unchecked.
    ''' </summary>
    Private Sub GuiAddAllModelsToCheckedList()

        Me.chklstAllModels.Items.Clear()

        For Each kvp As KeyValuePair(Of String, clsModel) In g_dicAllModel
            If g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen2Gen1 Or g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen1Gen2 Then
                Me.chklstAllModels.Items.Add(kvp.Value.m_szName)
            ElseIf g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen1 Or g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen1Http _
                                                                  Or g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen1Https Then
                If kvp.Value.m_iGeneration = 1 Then
                    Me.chklstAllModels.Items.Add(kvp.Value.m_szName)
                End If
            Else
                If kvp.Value.m_iGeneration = 2 Then
                    Me.chklstAllModels.Items.Add(kvp.Value.m_szName)
                End If
            End If

            If kvp.Value.m_bIsSelected = True Then
                Dim iIndex = Me.chklstAllModels.Items.IndexOf(kvp.Value.m_szName)
                If iIndex >= 0 Then
                    Me.chklstAllModels.SetItemChecked(iIndex, True)
                End If
            End If

        Next

    End Sub

    Private Sub chklstAllModels_ItemCheck(sender As System.Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles chklstAllModels.ItemCheck

        ' ItemCheck also fires for the SetItemChecked calls made while loading. Focus() returns
        ' False before the form is shown on Windows, and no item is selected while loading, so
        ' those calls are ignored here and only user clicks change the lists. As a side effect,
        ' this call moves focus to the checklist.
        If Me.chklstAllModels.Focus() = False OrElse Me.chklstAllModels.SelectedItem Is Nothing Then Exit Sub

        ' The displayed name is used as the key into the working copy, so a model whose key
        ' differs from its name is not found and the click changes nothing.
        Dim szSelectedModelName = ""
        szSelectedModelName = CStr(Me.chklstAllModels.SelectedItem)

        'Add selected item into corresponding listbox according to generatio number of device
        If e.NewValue = CheckState.Checked Then  'Item is checked

            If Me.m_dicTempModelList.ContainsKey(szSelectedModelName) Then
                Me.m_dicTempModelList(szSelectedModelName).m_bIsSelected = True
                If Me.m_dicTempModelList(szSelectedModelName).m_iGeneration = 1 Then
                    ' The Contains checks keep a name from being listed twice.
                    If Me.lstPhoneLoginCtmClSeries.Items.Contains(szSelectedModelName) = False Then
                        Me.gpGen1.Enabled = True
                        Me.lstPhoneLoginCtmClSeries.Items.Add(szSelectedModelName)
                        Me.txtPhoneLoginCtmClSeriesPwd.Focus()
                    End If
                Else
                    If Me.lstPhoneLoginLsSeries.Items.Contains(szSelectedModelName) = False Then
                        Me.gpGen2.Enabled = True
                        Me.lstPhoneLoginLsSeries.Items.Add(szSelectedModelName)
                        Me.txtPhoneLoginLsSeriesPwd.Focus()
                    End If
                End If
            End If

        Else    'Item is unchecked

            If Me.m_dicTempModelList.ContainsKey(szSelectedModelName) Then
                Me.m_dicTempModelList(szSelectedModelName).m_bIsSelected = False
                If Me.m_dicTempModelList(szSelectedModelName).m_iGeneration = 1 Then
                    If Me.lstPhoneLoginCtmClSeries.Items.Contains(szSelectedModelName) Then
                        Me.lstPhoneLoginCtmClSeries.Items.Remove(szSelectedModelName)
                    End If
                Else
                    If Me.lstPhoneLoginLsSeries.Items.Contains(szSelectedModelName) Then
                        Me.lstPhoneLoginLsSeries.Items.Remove(szSelectedModelName)
                    End If
                End If
            End If

        End If

        ' A list emptied by unchecking disables its group and clears its password, so Apply
        ' neither asks for that password nor keeps a stale one.
        If Me.lstPhoneLoginCtmClSeries.Items.Count = 0 Then
            Me.gpGen1.Enabled = False
            Me.txtPhoneLoginCtmClSeriesPwd.Clear()
        End If
        If Me.lstPhoneLoginLsSeries.Items.Count = 0 Then
            Me.gpGen2.Enabled = False
            Me.txtPhoneLoginLsSeriesPwd.Clear()
        End If

    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click

        ' Only the working copy is discarded, so the globals keep their values from before the
        ' dialog opened.
        Me.m_dicTempModelList.Clear()
        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub cmdPhoneLoginPwdApply_Click(sender As System.Object, e As System.EventArgs) Handles cmdPhoneLoginPwdApply.Click

        ' A password is required only for a generation whose list has models.
        If Me.gpGen1.Enabled = True And Me.lstPhoneLoginCtmClSeries.Items.Count > 0 Then
            If Me.txtPhoneLoginCtmClSeriesPwd.Text = "" Then
                MsgBox("Password field must be filled.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Me.txtPhoneLoginCtmClSeriesPwd.Focus()
                Exit Sub
            End If
        End If
        If Me.gpGen2.Enabled = True And Me.lstPhoneLoginLsSeries.Items.Count > 0 Then
            If Me.txtPhoneLoginLsSeriesPwd.Text = "" Then
                MsgBox("Password field must be filled.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Me.txtPhoneLoginLsSeriesPwd.Focus()
                Exit Sub
            End If
        End If

        ' Both values are written. A list emptied in this dialog writes an empty password, while a
        ' group that was empty since Load writes back the value it loaded.
        g_szLoginCtmClSeriesAdminPwd = Me.txtPhoneLoginCtmClSeriesPwd.Text
        g_szLoginLSSeriesAdminPwd = Me.txtPhoneLoginLsSeriesPwd.Text

        g_dicAllModel.Clear()
        ' Builds a comma-separated list of selected names in dictionary order, for example
        ' selected A and C give "A,C".
        Dim szSelectedModels = ""
        For Each kvp As KeyValuePair(Of String, clsModel) In Me.m_dicTempModelList
            Dim szKey = kvp.Key
            Dim modelValue = New clsModel(kvp.Value.m_szName, kvp.Value.m_iGeneration, kvp.Value.m_bIsSelected)
            g_dicAllModel.Add(szKey, modelValue)
            If kvp.Value.m_bIsSelected = True Then
                If szSelectedModels = "" Then
                    szSelectedModels = kvp.Value.m_szName
                Else
                    szSelectedModels = szSelectedModels & "," & kvp.Value.m_szName
                End If
            End If
        Next

        ' Emptied after its entries were copied into new objects in g_dicAllModel, so the global
        ' models share no objects with this form.
        Me.m_dicTempModelList.Clear()

        'Save selected models for admin login information----------------------------
        SaveFileSetting(g_szShpToolFilePath, "ModelsForAdminLogin", szSelectedModels)

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub frmEnterModelsLoginPwd_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then
            Me.cmdCancel_Click(Nothing, Nothing)
        End If

    End Sub

    Private Delegate Sub m_delEnableApplyButton(bEnabled As Boolean)
    ''' <summary>
    ''' When called off the button's thread, it re-invokes itself on the form's thread through the
    ''' delegate, and only that call sets Enabled.
    ''' </summary>
    Private Sub DoEnableApplyButton(bEnabled As Boolean)

        If cmdPhoneLoginPwdApply.InvokeRequired = True Then
            Me.Invoke(New m_delEnableApplyButton(AddressOf DoEnableApplyButton), bEnabled)
            Exit Sub
        End If

        Me.cmdPhoneLoginPwdApply.Enabled = bEnabled

    End Sub

    ''' <summary>
    ''' Any list that has models but an empty password disables Apply at once. Otherwise Apply is
    ''' enabled if at least one list has a password. For example, a generation 1 list with a
    ''' password and an empty second list enable it, and adding a model to the second list while its
    ''' box is empty disables it again. Both lists empty disables it.
    ''' </summary>
    Private Sub tmrEnableAppyButton_Tick(sender As System.Object, e As System.EventArgs) Handles tmrEnableAppyButton.Tick

        Dim bCtmClPwdExist = False
        Dim bLsClPwdExist = False

        If Me.lstPhoneLoginCtmClSeries.Items.Count > 0 Then
            If Me.txtPhoneLoginCtmClSeriesPwd.Text.Length > 0 Then
                bCtmClPwdExist = True
            Else
                Me.DoEnableApplyButton(False)
                Exit Sub
            End If
        End If

        If Me.lstPhoneLoginLsSeries.Items.Count > 0 Then
            If Me.txtPhoneLoginLsSeriesPwd.Text.Length > 0 Then
                bLsClPwdExist = True
            Else
                Me.DoEnableApplyButton(False)
                Exit Sub
            End If
        End If

        If bCtmClPwdExist Or bLsClPwdExist Then
            Me.DoEnableApplyButton(True)
        Else
            Me.DoEnableApplyButton(False)
        End If

    End Sub

End Class
