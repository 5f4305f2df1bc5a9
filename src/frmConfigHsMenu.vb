' Lets the user build a handset menu selection from a menu definition text file, save it under a
' name, browse saved selections, and copy one into place as the active custom menu file. A
' definition file is parsed into the shared g_dictHsMenuNameToIndexValue, which drives both the
' three-level checkbox tree and the drop-down of alternative names. Saving walks the tree and
' writes the menu, the checked items and per-level mask indexes to a timestamped file, then
' appends a name-to-file line to a tab-separated linkup table. Selecting a saved name rebuilds the
' tree from that file as read-only. m_bCanUpdateCheck gates every check change and the drop-down,
' and m_bMenuSaved blocks tab switches while a loaded menu is unsaved.
Imports System.IO

Public Class frmConfigHsMenu

    ''' <summary>
    ''' Built in code rather than placed on the form; Load positions it and wires its check and
    ''' select events by hand, so every handler below that uses it depends on Load having run first.
    ''' </summary>
    Private tvHsMenuTreeView As New clsCustomTreeView
    ''' <summary>
    ''' Maps Tag to text for every checked node and is refilled by GetAllCheckedChildState on each
    ''' save; SaveHsMenuSpecificSettingsFile reads this field directly when it matches mask indexes.
    ''' </summary>
    Private m_dictHsMenuConfigCheckedSettings As New Dictionary(Of String, String)
    ''' <summary>
    ''' Maps Tag to text for every node under the root, checked or not, and becomes the
    ''' [HS_MENU_START] section of the saved file.
    ''' </summary>
    Private m_dictHsMenuConfigAllTagToName As New Dictionary(Of String, String)
    ''' <summary>
    ''' Set after the first successful file pick, so that the open dialog starts in that file's
    ''' folder the next time.
    ''' </summary>
    Private m_bHsMenuFile As Boolean
    ''' <summary>
    ''' False only between loading a definition file and saving it; while it is False, tab switches
    ''' are cancelled and Cancel asks for confirmation.
    ''' </summary>
    Private m_bMenuSaved As Boolean = True
    Private m_bInit As Boolean = False
    ''' <summary>
    ''' While False, BeforeCheck cancels every check change and AfterSelect shows no name drop-down,
    ''' which makes a reloaded saved menu read-only. It is True after a definition file is loaded,
    ''' and briefly during HsMenuTreeReload so that saved checks can be restored.
    ''' </summary>
    Private m_bCanUpdateCheck As Boolean = False

    Private Sub frmConfigHsMenu_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim oLine As String
        Dim oSplitToken As String()
        Dim oReader As StreamReader

        Me.Text = "HS Menu Configuration"

        ' The guard keeps the tree control and its three handlers from being added to the form
        ' more than once.
        If m_bInit = False Then
            m_bInit = True

            ' Create a TreeView
            tvHsMenuTreeView.Left = 12
            tvHsMenuTreeView.Top = 62
            tvHsMenuTreeView.Width = 372
            tvHsMenuTreeView.Height = 595
            tvHsMenuTreeView.Font = New System.Drawing.Font("Microsoft Sans Serif", 10)
            AddHandler tvHsMenuTreeView.AfterCheck, New TreeViewEventHandler(AddressOf tvHsMenuTreeView_AfterCheck)
            AddHandler tvHsMenuTreeView.BeforeCheck, New TreeViewCancelEventHandler(AddressOf tvHsMenuTreeView_BeforeCheck)
            AddHandler tvHsMenuTreeView.AfterSelect, New TreeViewEventHandler(AddressOf tvHsMenuTreeView_AfterSelect)
            Me.Controls.Add(tvHsMenuTreeView)
        End If
        ' Each time the form is shown, it resets to the saved-menus tab with an empty tree, blank
        ' version and description, and saving disabled.
        tvHsMenuTreeView.Nodes.Clear()
        tcLoadHsMenu.SelectedTab = tpExistingMenu
        txtHsMenuVersion.Text = ""
        txtHsMenuDesc.Text = ""
        cmdSaveHsMenu.Enabled = False
        m_bMenuSaved = True

        lstReloadHsMenuList.Items.Clear()

        ' Each non-blank line of the linkup table is 'name<tab>file', and only the name column is
        ' listed; without the table the list stays empty.
        If frmMain.CheckFileExist(g_szHsMenuLinkupTableFilePath) Then
            oReader = New StreamReader(g_szHsMenuLinkupTableFilePath)

            While Not oReader.EndOfStream
                oLine = Trim(oReader.ReadLine())

                If oLine <> "" Then
                    oSplitToken = oLine.Split(vbTab)
                    lstReloadHsMenuList.Items.Add(oSplitToken(0))
                End If
            End While
            oReader.Close()
            oReader.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Parses a menu definition file and builds the checkbox tree under a root 'HS Menu': level-one
    ''' keys hs_menuN, their children hs_menuN_M, and grandchildren hs_menuN_M_K. Each node's text
    ''' is its first alternative name and its Tag is the key, which later lookups and saves rely on.
    ''' A missing file shows a message and closes the form.
    ''' </summary>
    Private Sub HsMenuTreeInit(szFilePath As String)

        Dim oMainNode1 As New TreeNode("HS Menu")
        Dim oMainNode2 As TreeNode
        Dim oSubNode As TreeNode
        Dim dictNameToIndexValue As New Dictionary(Of Integer, String)
        Dim oBoldFont As New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Bold)

        If Not frmMain.CheckFileExist(szFilePath) Then
            MsgBox("HS menu config file not found.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            Me.Close()
            Exit Sub
        End If

        ' Stored globally because AfterSelect and GetMenuMaskComponentIndex read the parsed
        ' entries later.
        g_dictHsMenuNameToIndexValue = ImportHsMenuTextFile(szFilePath)
        tvHsMenuTreeView.Nodes.Clear()

        ' Each level probes indices from 1 up to one less than the total number of parsed keys, so
        ' a key is placed only if its number falls in that range; with 12 parsed keys, for
        ' example, hs_menu1 through hs_menu11 are tried.
        For Num1 = 1 To g_dictHsMenuNameToIndexValue.Count - 1
            If g_dictHsMenuNameToIndexValue.ContainsKey("hs_menu" & Num1) Then
                dictNameToIndexValue = g_dictHsMenuNameToIndexValue("hs_menu" & Num1)
                oMainNode2 = New TreeNode(dictNameToIndexValue(0))
                oMainNode2.Tag = "hs_menu" & Num1
                ' A node with more than one comma-separated alternative is shown bold, marking it
                ' as one whose name can be changed from the drop-down.
                If dictNameToIndexValue.Count > 1 Then
                    oMainNode2.NodeFont = oBoldFont
                End If

                For Num2 = 1 To g_dictHsMenuNameToIndexValue.Count - 1
                    If g_dictHsMenuNameToIndexValue.ContainsKey("hs_menu" & Num1 & "_" & Num2) Then
                        dictNameToIndexValue = g_dictHsMenuNameToIndexValue("hs_menu" & Num1 & "_" & Num2)
                        oSubNode = oMainNode2.Nodes.Add(dictNameToIndexValue(0))
                        oSubNode.Tag = "hs_menu" & Num1 & "_" & Num2
                        If dictNameToIndexValue.Count > 1 Then
                            oSubNode.NodeFont = oBoldFont
                        End If

                        For Num3 = 1 To g_dictHsMenuNameToIndexValue.Count - 1
                            If g_dictHsMenuNameToIndexValue.ContainsKey("hs_menu" & Num1 & "_" & Num2 & "_" & Num3) Then
                                dictNameToIndexValue = g_dictHsMenuNameToIndexValue("hs_menu" & Num1 & "_" & Num2 & "_" & Num3)
                                ' Third-level nodes attach to the second-level node just added,
                                ' which is the last child of the current top-level node.
                                oSubNode = oMainNode2.Nodes(oMainNode2.Nodes.Count - 1).Nodes.Add(dictNameToIndexValue(0))
                                oSubNode.Tag = "hs_menu" & Num1 & "_" & Num2 & "_" & Num3
                                If dictNameToIndexValue.Count > 1 Then
                                    oSubNode.NodeFont = oBoldFont
                                End If
                            End If
                        Next
                    End If
                Next
                oMainNode1.Nodes.Add(oMainNode2)
            End If
        Next

        tvHsMenuTreeView.Nodes.Add(oMainNode1)
        tvHsMenuTreeView.ExpandAll()
        tvHsMenuTreeView.SelectedNode = tvHsMenuTreeView.Nodes(0)
        tvHsMenuTreeView.Select()
        ' Checkboxes are switched on only after the tree has been filled.
        tvHsMenuTreeView.CheckBoxes = True
    End Sub

    ''' <summary>
    ''' Reads 'key = value' lines into a map from key to (index to alternative name). For example,
    ''' hs_menu2_1 = "Ring, Tone" becomes hs_menu2_1 -&gt; {0:'Ring', 1:'Tone'}. Only the first
    ''' occurrence of a key is kept. As a side effect, it fills the version and description boxes.
    ''' </summary>
    Private Function ImportHsMenuTextFile(szFilePath As String) As Dictionary(Of String, Dictionary(Of Integer, String))
        Dim oLine As String
        Dim oSplitToken As String()
        Dim dictNameToIndexValue As New Dictionary(Of String, Dictionary(Of Integer, String))
        Dim szTmp As String
        Dim oSplitBySpliter As String()
        Dim dictIndexToMenuValue As Dictionary(Of Integer, String)
        Dim oReader As StreamReader

        oReader = New StreamReader(szFilePath)
        While Not oReader.EndOfStream
            szTmp = Trim(oReader.ReadLine())

            ' Only the first character is tested for '#', so a '#' later in a line stays part of
            ' the value.
            If szTmp = "" OrElse szTmp.Substring(0, 1) = "#" Then Continue While

            oSplitToken = szTmp.Split("=")
            ' Only the text between the first and second '=' is kept, trimmed and with double
            ' quotes removed.
            oLine = Trim(oSplitToken(1)).Replace("""", "")
            If Trim(oSplitToken(0)) = "hs_menu_ver" Then
                txtHsMenuVersion.Text = oLine
            End If
            If Trim(oSplitToken(0)) = "hs_menu_desc" Then
                txtHsMenuDesc.Text = oLine
            End If

            ' Version and description are split and stored like menu entries;
            ' GetMenuMaskComponentIndex skips those two keys.
            oSplitBySpliter = oLine.Split(",")
            dictIndexToMenuValue = New Dictionary(Of Integer, String)
            For num = 0 To oSplitBySpliter.Length - 1
                dictIndexToMenuValue.Add(num, Trim(oSplitBySpliter(num)))
            Next
            If Not dictNameToIndexValue.ContainsKey(Trim(oSplitToken(0))) Then
                dictNameToIndexValue.Add(Trim(oSplitToken(0)), dictIndexToMenuValue)
            End If


        End While
        oReader.Close()
        oReader.Dispose()
        Return dictNameToIndexValue
    End Function

    ''' <summary>
    ''' Reads every line containing '=' into a key-to-value map without trimming around the '='. The
    ''' first occurrence of a key wins, and any text after a second '=' is dropped.
    ''' </summary>
    Public Function ReadCustomHsMenu(szFilePath As String) As Dictionary(Of String, String)
        Dim oReader As StreamReader = New StreamReader(szFilePath)
        Dim oLine As String
        Dim oSplitToken As String()
        Dim dictSettings As New Dictionary(Of String, String)

        While Not oReader.EndOfStream
            oLine = Trim(oReader.ReadLine())

            If oLine.IndexOf("=") > -1 Then
                oSplitToken = oLine.Split("=")

                If Not dictSettings.ContainsKey(oSplitToken(0)) Then
                    dictSettings.Add(oSplitToken(0), oSplitToken(1))
                End If
            End If
        End While

        oReader.Close()
        oReader.Dispose()
        Return dictSettings
    End Function

    ''' <summary>
    ''' Looks up a saved menu name in the linkup table, reads its settings file, rebuilds the tree
    ''' from the saved tag-to-text pairs, and re-checks the saved items. Returns True only when the
    ''' name was found and the tree was rebuilt; otherwise a message is shown.
    ''' </summary>
    Private Function HsMenuTreeReload(szHsMenuSpecificName As String) As Boolean
        HsMenuTreeReload = False

        If Not frmMain.CheckFileExist(g_szHsMenuLinkupTableFilePath) Then
            MsgBox("Linked table does not found.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            Exit Function
        End If

        ' Opened here so that the programmatic checks made at the end are not cancelled by
        ' BeforeCheck; it is closed again on both paths below.
        m_bCanUpdateCheck = True

        Dim oReaderLinkedTable As StreamReader = New StreamReader(g_szHsMenuLinkupTableFilePath)
        Dim oLine As String
        Dim oSplitToken As String()
        Dim szConfigFileName As String = ""
        Dim bNameFound As Boolean = False
        Dim bIsMenuSession As Boolean = False
        Dim dictHsMenuConfig As New Dictionary(Of String, String)
        Dim dictHsMenuCheckedConfig As New Dictionary(Of String, String)

        While Not oReaderLinkedTable.EndOfStream
            oLine = Trim(oReaderLinkedTable.ReadLine())
            ' The first line whose first tab-separated column equals the name decides the file, so
            ' later duplicates are ignored.
            If oLine <> "" AndAlso oLine.Split(vbTab)(0) = szHsMenuSpecificName Then
                oSplitToken = oLine.Split(vbTab)
                szConfigFileName = oSplitToken(1)
                bNameFound = True
                Exit While
            End If
        End While
        oReaderLinkedTable.Close()
        oReaderLinkedTable.Dispose()

        If bNameFound Then
            ' Settings files live in g_szHsCustomMenuConfigFolderPath, under the name taken from
            ' the table's second column.
            Dim oReaderSpecificSettingFile As StreamReader = New StreamReader(g_szHsCustomMenuConfigFolderPath & "\" & szConfigFileName)
            While Not oReaderSpecificSettingFile.EndOfStream
                oLine = Trim(oReaderSpecificSettingFile.ReadLine())

                If oLine <> "" Then
                    ' Version and description are matched anywhere in a line, and take the
                    ' untrimmed text after the first '='.
                    If oLine.IndexOf("hs_menu_ver") > -1 Then
                        oSplitToken = oLine.Split("=")
                        txtHsMenuVersion.Text = oSplitToken(1)
                    ElseIf oLine.IndexOf("hs_menu_desc") > -1 Then
                        oSplitToken = oLine.Split("=")
                        txtHsMenuDesc.Text = oSplitToken(1)
                    ElseIf oLine.IndexOf("[HS_MENU_START]") > -1 Then
                        bIsMenuSession = True
                    ElseIf oLine.IndexOf("[HS_MENU_END]") > -1 Then
                        Exit While
                    End If

                    ' Only key=value lines after the [HS_MENU_START] marker are collected. The
                    ' marker itself has no '=' and is skipped, and reading stops at [HS_MENU_END].
                    If bIsMenuSession AndAlso oLine.IndexOf("=") > -1 Then
                        oSplitToken = oLine.Split("=")
                        If Not dictHsMenuConfig.ContainsKey(oSplitToken(0)) Then
                            dictHsMenuConfig.Add(oSplitToken(0), oSplitToken(1))
                        End If
                    End If
                End If
            End While
            oReaderSpecificSettingFile.Close()

            bIsMenuSession = False
            ' A second pass over the same file collects the [ITEM_CHECKED_START] section, which
            ' SaveHsMenuSpecificSettingsFile writes after the menu section.
            Dim oReader2 As StreamReader = New StreamReader(g_szHsCustomMenuConfigFolderPath & "\" & szConfigFileName)
            While Not oReader2.EndOfStream
                oLine = Trim(oReader2.ReadLine())

                If oLine <> "" Then
                    If oLine.IndexOf("[ITEM_CHECKED_START]") > -1 Then
                        bIsMenuSession = True
                    ElseIf oLine.IndexOf("[ITEM_CHECKED_END]") > -1 Then
                        Exit While
                    End If

                    If bIsMenuSession AndAlso oLine.IndexOf("=") > -1 Then
                        oSplitToken = oLine.Split("=")
                        If Not dictHsMenuCheckedConfig.ContainsKey(oSplitToken(0)) Then
                            dictHsMenuCheckedConfig.Add(oSplitToken(0), oSplitToken(1))
                        End If
                    End If
                End If
            End While
            oReader2.Close()


            ' Reload the treeview.
            Dim oMainNode As New TreeNode("HS Menu")
            Dim oMainSubNode As TreeNode
            Dim iIndex1 As Integer
            Dim iIndex2 As Integer
            Dim iIndex3 As Integer

            tvHsMenuTreeView.Nodes.Clear()

            ' Uses the same three-level probing as HsMenuTreeInit, but the first level runs up to
            ' the key count itself, and nodes show the saved text directly without bold marking.
            For iIndex1 = 1 To dictHsMenuConfig.Count
                If dictHsMenuConfig.ContainsKey("hs_menu" & iIndex1) Then

                    oMainSubNode = New TreeNode(dictHsMenuConfig("hs_menu" & iIndex1))
                    oMainSubNode.Tag = "hs_menu" & iIndex1

                    For iIndex2 = 1 To dictHsMenuConfig.Count - 1
                        If dictHsMenuConfig.ContainsKey("hs_menu" & iIndex1 & "_" & iIndex2) Then

                            oMainSubNode.Nodes.Add(dictHsMenuConfig("hs_menu" & iIndex1 & "_" & iIndex2)).Tag = "hs_menu" & iIndex1 & "_" & iIndex2

                            For iIndex3 = 1 To dictHsMenuConfig.Count - 1
                                If dictHsMenuConfig.ContainsKey("hs_menu" & iIndex1 & "_" & iIndex2 & "_" & iIndex3) Then
                                    oMainSubNode.Nodes(oMainSubNode.Nodes.Count - 1).Nodes.Add(dictHsMenuConfig("hs_menu" & iIndex1 & "_" & iIndex2 & "_" & iIndex3)).Tag = "hs_menu" & iIndex1 & "_" & iIndex2 & "_" & iIndex3
                                End If
                            Next
                        End If
                    Next
                    oMainNode.Nodes.Add(oMainSubNode)
                End If
            Next

            tvHsMenuTreeView.Nodes.Add(oMainNode)
            tvHsMenuTreeView.ExpandAll()
            tvHsMenuTreeView.SelectedNode = tvHsMenuTreeView.Nodes(0)
            tvHsMenuTreeView.Select()
            tvHsMenuTreeView.CheckBoxes = True

            ' Update checked value
            For Each oKey In dictHsMenuCheckedConfig.Keys
                UpdateNodeText(tvHsMenuTreeView.Nodes, oKey, dictHsMenuCheckedConfig(oKey), True, False)
            Next

            ' Closed again so that the restored tree cannot be edited.
            m_bCanUpdateCheck = False
            Return True
        Else
            MsgBox("The specific HS menu name does not found.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            m_bCanUpdateCheck = False
        End If
    End Function

    ''' <summary>
    ''' Cancels any check change, whether by the user or by code, while m_bCanUpdateCheck is False.
    ''' </summary>
    Private Sub tvHsMenuTreeView_BeforeCheck(sender As Object, e As TreeViewCancelEventArgs)
        If Not m_bCanUpdateCheck Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The handler detaches itself while it sets Checked on other nodes, so that those changes do
    ''' not re-enter it, and reattaches at the end.
    ''' </summary>
    Private Sub tvHsMenuTreeView_AfterCheck(sender As Object, e As TreeViewEventArgs)
        RemoveHandler tvHsMenuTreeView.AfterCheck, AddressOf tvHsMenuTreeView_AfterCheck

        ' Descendants take the node's new state. All ancestors are then checked, even when the
        ' node was unchecked, and the Else branch below undoes that where needed.
        Call CheckAllChildNodes(e.Node)
        Call CheckAllParentNodes(e.Node)

        ' When the node is checked, a parent whose descendants are all checked is set checked, and
        ' the test repeats upward.
        If e.Node.Checked Then
            If Not e.Node.Parent Is Nothing Then
                Dim CheckValue As Boolean = True
                IsEveryChildChecked(e.Node.Parent, CheckValue)
                If CheckValue Then
                    e.Node.Parent.Checked = True
                    ShouldParentsBeChecked(e.Node.Parent)
                End If
            End If
        Else
            ' When the node is unchecked, this climbs from the parent and unchecks each ancestor
            ' until one still has a checked child. Example: a parent has children A and B, both
            ' checked; unchecking A leaves the parent checked because B still is, and unchecking B
            ' as well unchecks the parent and moves the test to its parent.
            Dim oNode As TreeNode = e.Node.Parent
            Dim bNodeIsChecked As Boolean = False
            While Not oNode Is Nothing
                For Each oChildNode As TreeNode In oNode.Nodes
                    bNodeIsChecked = oChildNode.Checked
                    If bNodeIsChecked Then Exit For
                Next

                If bNodeIsChecked Then Exit While
                oNode.Checked = False
                oNode = oNode.Parent
            End While
        End If

        AddHandler tvHsMenuTreeView.AfterCheck, AddressOf tvHsMenuTreeView_AfterCheck
    End Sub

    ''' <summary>
    ''' Recursive; each descendant takes the state of its own parent, so the whole subtree ends up
    ''' matching parentNode.
    ''' </summary>
    Private Sub CheckAllChildNodes(ByVal parentNode As TreeNode)
        For Each oNode As TreeNode In parentNode.Nodes
            oNode.Checked = parentNode.Checked
            CheckAllChildNodes(oNode)
        Next
    End Sub

    ''' <summary>
    ''' Checks every ancestor up to the root.
    ''' </summary>
    Private Sub CheckAllParentNodes(ByVal parentNode As TreeNode)
        If Not parentNode.Parent Is Nothing Then
            parentNode.Parent.Checked = True
            CheckAllParentNodes(parentNode.Parent)
        End If
    End Sub

    ''' <summary>
    ''' Walks all descendants depth-first and clears checkValue if any of them is unchecked. The
    ''' caller must set checkValue to True first, because this method never sets it back to True.
    ''' </summary>
    Private Sub IsEveryChildChecked(ByVal parentNode As TreeNode, ByRef checkValue As Boolean)
        For Each subNode As TreeNode In parentNode.Nodes
            IsEveryChildChecked(subNode, checkValue)
            If Not subNode.Checked Then
                checkValue = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Repeats the all-descendants-checked test level by level upward, and stops at the first
    ''' parent that has an unchecked descendant.
    ''' </summary>
    Private Sub ShouldParentsBeChecked(ByVal startNode As TreeNode)
        If Not startNode.Parent Is Nothing Then
            Dim CheckValue As Boolean = True
            IsEveryChildChecked(startNode.Parent, CheckValue)
            If CheckValue Then
                startNode.Parent.Checked = True
                ShouldParentsBeChecked(startNode.Parent)
            End If
        End If
    End Sub

    ''' <summary>
    ''' For a selected node whose Tag names an entry with more than one alternative, this fills the
    ''' drop-down with all alternatives, places it 30 pixels to the right of the node's text, and
    ''' opens it. The root node's Tag is never set, so it compares equal to an empty string and is
    ''' skipped.
    ''' </summary>
    Private Sub tvHsMenuTreeView_AfterSelect(sender As Object, e As TreeViewEventArgs)
        Dim dictSettings As Dictionary(Of Integer, String)

        If e.Node.Tag <> "" AndAlso m_bCanUpdateCheck Then
            dictSettings = New Dictionary(Of Integer, String)
            ' The tag is stored globally so that the drop-down's selection handler knows which
            ' node to rename.
            g_szHsMenuCurrentTag = e.Node.Tag
            If g_dictHsMenuNameToIndexValue.ContainsKey(g_szHsMenuCurrentTag) Then
                dictSettings = g_dictHsMenuNameToIndexValue(g_szHsMenuCurrentTag)

                If dictSettings.Count > 1 Then
                    cboHsMenuNameSelect.Items.Clear()
                    For num = 0 To dictSettings.Count - 1
                        cboHsMenuNameSelect.Items.Add(dictSettings(num))
                    Next
                    cboHsMenuNameSelect.Text = e.Node.Text
                    cboHsMenuNameSelect.BringToFront()
                    cboHsMenuNameSelect.Visible = True

                    Dim iPositionX As Integer = tvHsMenuTreeView.SelectedNode.Bounds.X + tvHsMenuTreeView.SelectedNode.Bounds.Width + 30
                    Dim iPositionY As Integer = tvHsMenuTreeView.SelectedNode.Bounds.Y
                    cboHsMenuNameSelect.Location = New System.Drawing.Point(iPositionX, iPositionY)

                    ' Opening is handed to a background thread that marshals back through Invoke.
                    ' The invoked call can only run after the UI thread finishes this handler, so
                    ' the drop-down opens once the selection has settled.
                    Dim oThreadDropdown As New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf _threadDropdown))
                    oThreadDropdown.IsBackground = True
                    oThreadDropdown.Start()
                Else
                    cboHsMenuNameSelect.Items.Clear()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides the drop-down whether or not a name was picked.
    ''' </summary>
    Private Sub cboHsMenuNameSelect_DropDownClosed(sender As Object, e As EventArgs) Handles cboHsMenuNameSelect.DropDownClosed
        cboHsMenuNameSelect.Visible = False
    End Sub

    Private Sub _threadDropdown()
        GuiSelectionDroppedDown()
    End Sub

    Private Delegate Sub m_delGuiSelectionDroppedDown()
    ''' <summary>
    ''' Sets DroppedDown on the UI thread, calling itself through Invoke when it is reached from
    ''' another thread.
    ''' </summary>
    Public Sub GuiSelectionDroppedDown()
        If Me.cboHsMenuNameSelect.InvokeRequired Then
            Me.Invoke(New m_delGuiSelectionDroppedDown(AddressOf GuiSelectionDroppedDown))
        Else
            Me.cboHsMenuNameSelect.DroppedDown = True
        End If
    End Sub

    ''' <summary>
    ''' Renames the node recorded by AfterSelect without changing its check state.
    ''' </summary>
    Private Sub cboHsMenuNameSelect_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboHsMenuNameSelect.SelectedIndexChanged
        UpdateNodeText(tvHsMenuTreeView.Nodes, g_szHsMenuCurrentTag, cboHsMenuNameSelect.Text, False, False)
        cboHsMenuNameSelect.Visible = False
    End Sub

    ''' <summary>
    ''' Searches depth-first for the node whose Tag equals szTag, then sets its text, optionally
    ''' checks it if it is a leaf, and optionally highlights it. Within one collection the loop
    ''' stops at the first match, and only the subtrees of non-matching nodes are searched.
    ''' </summary>
    Private Sub UpdateNodeText(oNodes As TreeNodeCollection, szTag As String, szNewText As String, bNeedCheck As Boolean, bNeedHighLight As Boolean)
        For Each oNode As TreeNode In oNodes
            If oNode.Tag = szTag Then
                oNode.Text = szNewText
                If bNeedCheck AndAlso oNode.Nodes.Count = 0 Then oNode.Checked = True
                If bNeedHighLight Then oNode.BackColor = Color.LightGoldenrodYellow
                Exit For
            Else
                If oNode.Nodes.Count > 0 Then UpdateNodeText(oNode.Nodes, szTag, szNewText, bNeedCheck, bNeedHighLight)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Recurses over every node under parentNode, recording each node's Tag and current text in the
    ''' all-nodes map and, if the node is checked, in the checked map. Both maps must be cleared
    ''' first, because Add rejects a Tag that is already present.
    ''' </summary>
    Private Sub GetAllCheckedChildState(parentNode As TreeNode)
        For Each oNode As TreeNode In parentNode.Nodes
            If oNode.Checked Then
                m_dictHsMenuConfigCheckedSettings.Add(oNode.Tag, oNode.Text)
            End If
            m_dictHsMenuConfigAllTagToName.Add(oNode.Tag, oNode.Text)
            GetAllCheckedChildState(oNode)
        Next
    End Sub

    ''' <summary>
    ''' Numbers every alternative name of the parsed definition per level, keyed as 'tag=name'. The
    ''' level comes from the count of underscore-separated parts: hs_menu3 has 2, hs_menu3_1 has 3,
    ''' and hs_menu3_1_2 has 4. Numbering starts at 1 and runs on across all keys of a level in
    ''' dictionary order. Example: hs_menu1 = 'A, B' and hs_menu2 = 'C' give hs_menu1=A -&gt; 1,
    ''' hs_menu1=B -&gt; 2 and hs_menu2=C -&gt; 3 at level one.
    ''' </summary>
    Private Function GetMenuMaskComponentIndex() As Dictionary(Of Integer, Dictionary(Of String, Integer))
        Dim dictIndexToMenuValue As Dictionary(Of Integer, String)
        Dim iLevel1 As Integer = 1
        Dim iLevel2 As Integer = 1
        Dim iLevel3 As Integer = 1
        Dim oSplitToken As String()
        Dim dictLevel1_MenuValueToMenuIndex As New Dictionary(Of String, Integer)
        Dim dictLevel2_MenuValueToMenuIndex As New Dictionary(Of String, Integer)
        Dim dictLevel3_MenuValueToMenuIndex As New Dictionary(Of String, Integer)
        Dim dictReturn As New Dictionary(Of Integer, Dictionary(Of String, Integer))

        For Each szKey In g_dictHsMenuNameToIndexValue.Keys
            If szKey = "hs_menu_ver" Or szKey = "hs_menu_desc" Then Continue For

            oSplitToken = szKey.Split("_")
            dictIndexToMenuValue = g_dictHsMenuNameToIndexValue(szKey)
            If oSplitToken.Length = 2 Then
                For num = 0 To dictIndexToMenuValue.Count - 1
                    dictLevel1_MenuValueToMenuIndex.Add(szKey & "=" & dictIndexToMenuValue(num), iLevel1)
                    iLevel1 += 1
                Next
            ElseIf oSplitToken.Length = 3 Then
                For num = 0 To dictIndexToMenuValue.Count - 1
                    dictLevel2_MenuValueToMenuIndex.Add(szKey & "=" & dictIndexToMenuValue(num), iLevel2)
                    iLevel2 += 1
                Next
            ElseIf oSplitToken.Length = 4 Then
                For num = 0 To dictIndexToMenuValue.Count - 1
                    dictLevel3_MenuValueToMenuIndex.Add(szKey & "=" & dictIndexToMenuValue(num), iLevel3)
                    iLevel3 += 1
                Next
            End If
        Next

        ' Keys 0, 1 and 2 hold levels one, two and three.
        dictReturn.Add(0, dictLevel1_MenuValueToMenuIndex)
        dictReturn.Add(1, dictLevel2_MenuValueToMenuIndex)
        dictReturn.Add(2, dictLevel3_MenuValueToMenuIndex)
        Return dictReturn
    End Function

    Private Sub cmdLoadHsMenuFile_Click(sender As Object, e As EventArgs) Handles cmdLoadHsMenuFile.Click
        ' After a first successful pick, the dialog starts in that file's folder; before that, no
        ' initial directory is given.
        objOpenHsMenuFileDialog.InitialDirectory = If(m_bHsMenuFile, Path.GetDirectoryName(objOpenHsMenuFileDialog.FileName), "")
        objOpenHsMenuFileDialog.Title = "Select a HS menu file"
        objOpenHsMenuFileDialog.Filter = "Text Documents (*.txt)|*.txt"
        objOpenHsMenuFileDialog.RestoreDirectory = True
        If objOpenHsMenuFileDialog.ShowDialog() = DialogResult.OK Then
            txtLoadHsMenuFilePath.Text = objOpenHsMenuFileDialog.FileName
            m_bHsMenuFile = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True if any non-blank line without a '#' anywhere in it contains szCheckString.
    ''' Lines holding a '#' are ignored entirely, even when the text appears before the '#'.
    ''' </summary>
    Private Function CheckFileFormat(szFilePath As String, szCheckString As String) As Boolean
        CheckFileFormat = False

        Dim oLine As String
        Dim oReader As StreamReader

        oReader = New StreamReader(szFilePath)
        While Not oReader.EndOfStream
            oLine = Trim(oReader.ReadLine())

            If oLine <> "" AndAlso oLine.IndexOf("#") < 0 Then
                If oLine.IndexOf(szCheckString) > -1 Then
                    CheckFileFormat = True
                    Exit While
                End If
            End If
        End While

        oReader.Close()
        oReader.Dispose()
    End Function


    ''' <summary>
    ''' Accepts the file only if some line contains 'hs_menu_ver =', with a space before the '='. On
    ''' success the tree becomes editable and is marked unsaved, which blocks tab changes until a
    ''' save.
    ''' </summary>
    Private Sub cmdLoadTreeView_Click(sender As Object, e As EventArgs) Handles cmdLoadTreeView.Click
        If frmMain.CheckFileExist(txtLoadHsMenuFilePath.Text) Then
            If CheckFileFormat(txtLoadHsMenuFilePath.Text, "hs_menu_ver =") Then
                g_szHsMenuFilePath = txtLoadHsMenuFilePath.Text
                HsMenuTreeInit(g_szHsMenuFilePath)
                cmdSaveHsMenu.Enabled = True
                m_bMenuSaved = False
                m_bCanUpdateCheck = True
            Else
                MsgBox("The HS menu file is not valid.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            End If
        Else
            MsgBox("The file does not exist.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
        End If
    End Sub

    ''' <summary>
    ''' Collects the tree state and requires at least one checked item and a name not already
    ''' listed. It then writes a settings file named after the current time, appends the name to the
    ''' linkup table, and shows the saved menu read-only. The file is written before the table line,
    ''' so a failed file write adds no name.
    ''' </summary>
    Private Sub cmdSaveHsMenu_Click(sender As Object, e As EventArgs) Handles cmdSaveHsMenu.Click
        ' Get user input name.
        Dim iIndex As Integer
        Dim bIsMenuNameDuplicate As Boolean = False
        Dim szHsMenuSpecificName As String = ""
        Dim szSavedFileName As String

        ' Get the setting value.
        m_dictHsMenuConfigCheckedSettings.Clear()
        m_dictHsMenuConfigAllTagToName.Clear()

        ' The loop passes the root, so its children and all deeper nodes are recorded while the
        ' root itself is not.
        For Each oNode As TreeNode In tvHsMenuTreeView.Nodes
            Call GetAllCheckedChildState(oNode)
        Next

        If m_dictHsMenuConfigCheckedSettings.Count = 0 Then
            MsgBox("Please select menu items.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            Exit Sub
        End If

        frmHsMenuInputBox.ShowDialog()
        If frmHsMenuInputBox.m_bOk Then
            szHsMenuSpecificName = frmHsMenuInputBox.txtHsMenuConfigName.Text
            ' Check file name is duplicated or not.
            For iIndex = 0 To lstReloadHsMenuList.Items.Count - 1
                If lstReloadHsMenuList.Items(iIndex).ToString() = szHsMenuSpecificName Then
                    bIsMenuNameDuplicate = True
                    Exit For
                End If
            Next

            If bIsMenuNameDuplicate Then
                MsgBox("The HS menu name is duplicated. Please re-enter the name.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Exit Sub
            End If

            ' Append file name for check item, and save the setting value.
            szSavedFileName = Now.ToString("yyyyMMddHHmmss", oCIintl) & ".txt"
            If Not SaveHsMenuSpecificSettingsFile(g_szHsCustomMenuConfigFolderPath & "\" & szSavedFileName, m_dictHsMenuConfigAllTagToName, m_dictHsMenuConfigCheckedSettings) Then
                MsgBox("Save specific HS menu fail.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Exit Sub
            End If
            If Not UpdateLinkupTable(szHsMenuSpecificName, szSavedFileName) Then
                MsgBox("Update linked table fail.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Exit Sub
            End If

            ' Marked as saved before the tab switch below; otherwise the Selecting handler would
            ' cancel the switch to the saved-menus tab.
            m_bMenuSaved = True
            m_bCanUpdateCheck = False

            ' Reload the file name.
            lstReloadHsMenuList.Items.Add(szHsMenuSpecificName)
            tcLoadHsMenu.SelectedTab = tpExistingMenu
            lstReloadHsMenuList.SelectedIndex = lstReloadHsMenuList.Items.Count - 1
            HsMenuTreeReload(szHsMenuSpecificName)
            cmdSaveHsMenu.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Appends one 'name&lt;tab&gt;file' line, creating the table if it is absent; any exception
    ''' makes the function return False.
    ''' </summary>
    Private Function UpdateLinkupTable(szHsMenuSpecificName As String, szHsMenuSavedFileName As String) As Boolean
        Dim bResult As Boolean = False

        Try
            If Not System.IO.File.Exists(g_szHsMenuLinkupTableFilePath) Then
                ' The stream returned by Create is disposed at once so that the writer below can
                ' open the file.
                System.IO.File.Create(g_szHsMenuLinkupTableFilePath).Dispose()
            End If

            Dim oWriter As New StreamWriter(g_szHsMenuLinkupTableFilePath, True)
            oWriter.WriteLine(szHsMenuSpecificName & vbTab & szHsMenuSavedFileName)
            oWriter.Close()
            bResult = True
        Catch ex As Exception

        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Writes the version, the description, the [HS_MENU_START] tag=text list of all nodes, and the
    ''' [ITEM_CHECKED_START] list of checked nodes. It ends with a [MENU_MASK_START] block holding
    ''' the version and comma-separated mask indexes per level. Returns False if anything throws.
    ''' </summary>
    Private Function SaveHsMenuSpecificSettingsFile(szFilePath As String,
                                                   dictHsMenuConfigAllTagToName As Dictionary(Of String, String),
                                                   dictHsMenuConfigCheckedSettings As Dictionary(Of String, String)) As Boolean

        SaveHsMenuSpecificSettingsFile = False

        Try
            Using oWriter As New StreamWriter(szFilePath, True)
            Dim oKey As Object
            Dim szKey As String
            Dim dictLevel1_MenuValueToMenuIndex As Dictionary(Of String, Integer)
            Dim dictLevel2_MenuValueToMenuIndex As Dictionary(Of String, Integer)
            Dim dictLevel3_MenuValueToMenuIndex As Dictionary(Of String, Integer)

            oWriter.WriteLine("hs_menu_ver=" & txtHsMenuVersion.Text)
            oWriter.WriteLine("hs_menu_desc=" & txtHsMenuDesc.Text)

            oWriter.WriteLine("[HS_MENU_START]")
            For Each oKey In dictHsMenuConfigAllTagToName.Keys
                szKey = DirectCast(oKey, String)
                oWriter.WriteLine(szKey & "=" & dictHsMenuConfigAllTagToName(szKey))
            Next

            oWriter.WriteLine("[HS_MENU_END]")
            oWriter.WriteLine("")

            oWriter.WriteLine("[ITEM_CHECKED_START]")
            For Each oKey In dictHsMenuConfigCheckedSettings.Keys
                szKey = DirectCast(oKey, String)
                oWriter.WriteLine(szKey & "=" & dictHsMenuConfigCheckedSettings(szKey))
            Next
            oWriter.WriteLine("[ITEM_CHECKED_END]")
            oWriter.WriteLine("")

            Dim dictMenuMaskComponent As New Dictionary(Of Integer, Dictionary(Of String, Integer))
            dictLevel1_MenuValueToMenuIndex = New Dictionary(Of String, Integer)
            dictLevel2_MenuValueToMenuIndex = New Dictionary(Of String, Integer)
            dictLevel3_MenuValueToMenuIndex = New Dictionary(Of String, Integer)

            ' The mask block repeats the version taken from the text box as its first line.
            Dim szMenuMaskVerLine As String = "hs_settings.menu_mask.handset_version=" & txtHsMenuVersion.Text
            Dim szMenuMaskLevel1Line As String = "hs_settings.menu_mask.level1="
            Dim szMenuMaskLevel2Line As String = "hs_settings.menu_mask.level2="
            Dim szMenuMaskLevel3Line As String = "hs_settings.menu_mask.level3="

            dictMenuMaskComponent = GetMenuMaskComponentIndex()
            dictLevel1_MenuValueToMenuIndex = dictMenuMaskComponent(0)
            dictLevel2_MenuValueToMenuIndex = dictMenuMaskComponent(1)
            dictLevel3_MenuValueToMenuIndex = dictMenuMaskComponent(2)

            oWriter.WriteLine("[MENU_MASK_START]")
            ' Each checked node's 'tag=text' is looked up at level one, then two, then three, and
            ' a text not among the parsed alternatives adds nothing. Example: with the numbering
            ' shown for GetMenuMaskComponentIndex, checked nodes hs_menu1=B and hs_menu2=C build
            ' 'level1=2,3,' before trimming.
            For Each oKey In dictHsMenuConfigCheckedSettings.Keys
                szKey = DirectCast(oKey, String)

                If dictLevel1_MenuValueToMenuIndex.ContainsKey(szKey & "=" & m_dictHsMenuConfigCheckedSettings(szKey)) Then
                    szMenuMaskLevel1Line &= dictLevel1_MenuValueToMenuIndex(szKey & "=" & m_dictHsMenuConfigCheckedSettings(szKey)) & ","
                ElseIf dictLevel2_MenuValueToMenuIndex.ContainsKey(szKey & "=" & m_dictHsMenuConfigCheckedSettings(szKey)) Then
                    szMenuMaskLevel2Line &= dictLevel2_MenuValueToMenuIndex(szKey & "=" & m_dictHsMenuConfigCheckedSettings(szKey)) & ","
                ElseIf dictLevel3_MenuValueToMenuIndex.ContainsKey(szKey & "=" & m_dictHsMenuConfigCheckedSettings(szKey)) Then
                    szMenuMaskLevel3Line &= dictLevel3_MenuValueToMenuIndex(szKey & "=" & m_dictHsMenuConfigCheckedSettings(szKey)) & ","
                End If

            Next

            ' The trailing comma is removed; a level with no matches stays as the bare prefix
            ' ending in '='.
            If szMenuMaskLevel1Line.Substring(szMenuMaskLevel1Line.Length - 1, 1) = "," Then
                szMenuMaskLevel1Line = szMenuMaskLevel1Line.Substring(0, szMenuMaskLevel1Line.Length - 1)
            End If
            If szMenuMaskLevel2Line.Substring(szMenuMaskLevel2Line.Length - 1, 1) = "," Then
                szMenuMaskLevel2Line = szMenuMaskLevel2Line.Substring(0, szMenuMaskLevel2Line.Length - 1)
            End If
            If szMenuMaskLevel3Line.Substring(szMenuMaskLevel3Line.Length - 1, 1) = "," Then
                szMenuMaskLevel3Line = szMenuMaskLevel3Line.Substring(0, szMenuMaskLevel3Line.Length - 1)
            End If

            oWriter.WriteLine(szMenuMaskVerLine)
            oWriter.WriteLine(szMenuMaskLevel1Line)
            oWriter.WriteLine(szMenuMaskLevel2Line)
            oWriter.WriteLine(szMenuMaskLevel3Line)
            oWriter.WriteLine("[MENU_MASK_END]")

            oWriter.Close()
            SaveHsMenuSpecificSettingsFile = True
            End Using
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Finds the selected name's file in the linkup table and copies it to the push or option 66
    ''' target path, chosen by g_iHsMenuConfigMode, then closes the form.
    ''' </summary>
    Private Sub cmdHsMenuApply_Click(sender As Object, e As EventArgs) Handles cmdHsMenuApply.Click
        If lstReloadHsMenuList.Items.Count = 0 Then
            MsgBox("The HS menu list is empty.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            Exit Sub
        End If

        If Not frmMain.CheckFileExist(g_szHsMenuLinkupTableFilePath) Then
            MsgBox("Fail to retrieve HS menu.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            Exit Sub
        End If

        If lstReloadHsMenuList.SelectedItems.Count = 0 Then
            MsgBox("Please select a HS menu for configuration.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            Exit Sub
        End If

        Dim oReaderLinkedTable As StreamReader = New StreamReader(g_szHsMenuLinkupTableFilePath)
        Dim oLine As String
        Dim oSplitToken As String()
        Dim szConfigFileName As String = ""
        Dim bNameFound As Boolean = False
        Dim szSelectedHsMenuName As String
        Dim szTargetHsCustomMenuFilePath As String = ""

        ' As in HsMenuTreeReload, the first matching name in the table wins.
        szSelectedHsMenuName = lstReloadHsMenuList.SelectedItem
        While Not oReaderLinkedTable.EndOfStream
            oLine = Trim(oReaderLinkedTable.ReadLine())
            If oLine <> "" AndAlso oLine.Split(vbTab)(0) = szSelectedHsMenuName Then
                oSplitToken = oLine.Split(vbTab)
                szConfigFileName = oSplitToken(1)
                bNameFound = True
                Exit While
            End If
        End While
        oReaderLinkedTable.Close()
        oReaderLinkedTable.Dispose()

        ' PushConfig targets the push file; any other value targets the option 66 file.
        If g_iHsMenuConfigMode = HsMenuConfigMode.PushConfig Then
            szTargetHsCustomMenuFilePath = g_szHsCustomMenuForPushConfigFilePath
        Else
            szTargetHsCustomMenuFilePath = g_szHsCustomMenuForOption66ConfigFilePath
        End If

        If bNameFound Then
            If frmMain.CheckFileExist(szTargetHsCustomMenuFilePath) Then
                Try
                    ' An existing target is deleted first because File.Copy without the overwrite
                    ' flag throws when the destination exists; if the delete fails, the method
                    ' returns without copying.
                    File.Delete(szTargetHsCustomMenuFilePath)
                Catch ex As Exception
                    MsgBox("The HS menu config file cannot be accessed.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                    Exit Sub
                End Try
            End If

            File.Copy(g_szHsCustomMenuConfigFolderPath & "\" & szConfigFileName, szTargetHsCustomMenuFilePath)

            Me.Close()
        Else
            MsgBox("The specific HS menu name does not found.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
        End If
    End Sub

    Private Sub lstReloadHsMenuList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstReloadHsMenuList.SelectedIndexChanged
        ' Each selection change rebuilds the tree from that saved file as read-only.
        HsMenuTreeReload(lstReloadHsMenuList.SelectedItem)
    End Sub

    ''' <summary>
    ''' Asks for confirmation when a loaded menu is unsaved, or when a saved menu is selected but
    ''' may not have been applied; otherwise it closes at once.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        If m_bMenuSaved = False Then
            If MsgBox("Warning: The HS menu does not saved." + vbNewLine + vbNewLine + "Confirm to exit?", MsgBoxStyle.YesNo, g_szMsgBoxTitle) = MsgBoxResult.Yes Then
                Me.Close()
            End If
        Else
            If lstReloadHsMenuList.SelectedItems.Count > 0 Then
                If MsgBox("Warning: Please click 'Apply' button to activate for HS configuration." + vbNewLine + vbNewLine + "Confirm to exit?", MsgBoxStyle.YesNo, g_szMsgBoxTitle) = MsgBoxResult.Yes Then
                    Me.Close()
                End If
            Else
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancels any tab switch while the loaded menu is unsaved.
    ''' </summary>
    Private Sub tcLoadHsMenu_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles tcLoadHsMenu.Selecting
        If m_bMenuSaved = False Then
            MsgBox("Please save the HS menu.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            e.Cancel = True
        End If
    End Sub
End Class
