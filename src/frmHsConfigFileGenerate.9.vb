' Helper routines for the HS configuration generator form. They convert enum names to integer
' values and combo-box positions, and number the menu tree, image grid and text grid with
' consecutive IDs held in dictionaries keyed by those IDs. They track which languages are disabled
' in a bit mask, switch buttons and panels between the idle, add, edit and generate modes, and
' compress config.raw into config.zip with an external lzma.exe. ButtonControl and
' VisibleHsMenuInfo both read m_lastMenuTypeSelected, so that field must hold the selected menu's
' type before either is called with Idle.
Imports SpreadsheetLight
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing.Text
Imports System.Web


Partial Public Class frmHsConfigFileGenerate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only Idle, AddMenu and EditMenu change anything in ButtonControl and VisibleHsMenuInfo,
    ''' and GenerateFile in ButtonControl. Passing any other state leaves the controls as they are.
    ''' </summary>
    Enum GeneratorState

        Idle
        AddMenu
        EditMenu
        SaveMenu
        UpdateMenu
        GenerateFile

    End Enum


    ''' <summary>
    ''' One menu entry's settings. It is a class, so assigning one variable to another shares the
    ''' same object rather than copying the fields.
    ''' </summary>
    Class stHsMenuInfoStruct

        Public szMenuName As String
        Public iMenuType As modGlobal.HsMenuType   ' Predial, Dial, Spdial
        Public iTitleID As modGlobal.HsMenuTextID
        Public iImage As modGlobal.HsMenuImageID
        Public iImageSel As modGlobal.HsMenuImageID
        Public iSoftkeyID As modGlobal.HsMenuTextID
        Public iPredialMsgID As modGlobal.HsMenuTextID
        Public iSpDialID As Integer
        Public szDialNumber As String

    End Class


    ''' <summary>
    ''' Compresses config.raw into config.zip, both in m_szFolderPath, by running lzma.exe from
    ''' g_szDataPath. It returns True only when the tool exits with code 0 and the zip file exists
    ''' afterwards.
    ''' </summary>
    Private Function PackFileIntoZip() As Boolean

        Dim si As New ProcessStartInfo ' Create the process info object.

        si.FileName = g_szDataPath + "\lzma.exe"
        si.WorkingDirectory = g_szDataPath
        ' Both paths are wrapped in quotes so that folder names containing spaces still reach the
        ' tool as single arguments.
        si.Arguments = "e """ + m_szFolderPath + "\config.raw"" """ + m_szFolderPath + "\config.zip"" -d12"

        Dim oProc As Process = Process.Start(si) ' Starts the process and put output file into the code folder.
        ' Blocks the calling thread until compression ends, so the exit code and output file
        ' checked below are final.
        oProc.WaitForExit()

        If oProc.ExitCode = 0 AndAlso File.Exists(m_szFolderPath + "\config.zip") Then
            Return True
        Else
            Return False

        End If
    End Function

    ''' <summary>
    ''' Looks up a name across eight enums in a fixed order: HsMenuType, HsMenuTextID,
    ''' HsMenuImageID, HsHotelInfoMode, HsRestaurantInfoMode, HsSystemLineMode, HsInfoKeyMode,
    ''' HsHotelIconMode. It returns the integer value of the first member whose ToString equals the
    ''' name, so a name that appears in two enums resolves to the earlier enum. If nothing matches,
    ''' control falls off the end and the function returns Integer's default, 0, which cannot be
    ''' told apart from a real member whose value is 0.
    ''' </summary>
    Private Function ConvertEnumNameToEnumValue(ByVal szName As String) As Integer

        Dim objEnumList As Array

        objEnumList = [Enum].GetValues(GetType(modGlobal.HsMenuType))

        For Each obj In objEnumList

            Dim objMenuType As modGlobal.HsMenuType
            objMenuType = CType(obj, modGlobal.HsMenuType)

            If szName = objMenuType.ToString Then
                Return CType(objMenuType, Integer)
            End If

        Next

        objEnumList = [Enum].GetValues(GetType(modGlobal.HsMenuTextID))

        For Each obj In objEnumList

            Dim objMenuTextID As modGlobal.HsMenuTextID
            objMenuTextID = CType(obj, HsMenuTextID)

            If szName = objMenuTextID.ToString Then
                Return CType(objMenuTextID, Integer)
            End If

        Next


        objEnumList = [Enum].GetValues(GetType(modGlobal.HsMenuImageID))

        For Each obj In objEnumList

            Dim objMenuImageID As modGlobal.HsMenuImageID
            objMenuImageID = CType(obj, HsMenuImageID)

            If szName = objMenuImageID.ToString Then
                Return CType(objMenuImageID, Integer)
            End If

        Next

        objEnumList = [Enum].GetValues(GetType(modGlobal.HsHotelInfoMode))

        For Each obj In objEnumList

            Dim objHsHotelInfoMode As modGlobal.HsHotelInfoMode
            objHsHotelInfoMode = CType(obj, HsHotelInfoMode)

            If szName = objHsHotelInfoMode.ToString Then
                Return CType(objHsHotelInfoMode, Integer)
            End If

        Next


        objEnumList = [Enum].GetValues(GetType(modGlobal.HsRestaurantInfoMode))

        For Each obj In objEnumList

            Dim objHsRestaurantInfoMode As modGlobal.HsRestaurantInfoMode
            objHsRestaurantInfoMode = CType(obj, HsRestaurantInfoMode)

            If szName = objHsRestaurantInfoMode.ToString Then
                Return CType(objHsRestaurantInfoMode, Integer)
            End If

        Next


        objEnumList = [Enum].GetValues(GetType(modGlobal.HsSystemLineMode))

        For Each obj In objEnumList

            Dim objHsSystemLineMode As modGlobal.HsSystemLineMode
            objHsSystemLineMode = CType(obj, HsSystemLineMode)

            If szName = objHsSystemLineMode.ToString Then
                Return CType(objHsSystemLineMode, Integer)
            End If

        Next


        objEnumList = [Enum].GetValues(GetType(modGlobal.HsInfoKeyMode))

        For Each obj In objEnumList

            Dim objHsInfoKeyMode As modGlobal.HsInfoKeyMode
            objHsInfoKeyMode = CType(obj, HsInfoKeyMode)

            If szName = objHsInfoKeyMode.ToString Then
                Return CType(objHsInfoKeyMode, Integer)
            End If

        Next


        objEnumList = [Enum].GetValues(GetType(modGlobal.HsHotelIconMode))

        For Each obj In objEnumList

            Dim objHsHotelIconMode As modGlobal.HsHotelIconMode
            objHsHotelIconMode = CType(obj, HsHotelIconMode)

            If szName = objHsHotelIconMode.ToString Then
                Return CType(objHsHotelIconMode, Integer)
            End If

        Next

    End Function

    ''' <summary>
    ''' Maps a check box to the literal strings "YES" or "NO".
    ''' </summary>
    Private Function CheckBoxState(ByVal oCheck As CheckBox) As String

        If oCheck.Checked Then
            Return "YES"
        Else
            Return "NO"
        End If

    End Function


    ''' <summary>
    ''' Numbers a tree depth-first in pre-order. Each node gets the current m_iMenuIDBase, and then
    ''' each child subtree is numbered in order. For example, with base n, a root whose children are
    ''' A (with child A1) and B gets n, A gets n+1, A1 gets n+2 and B gets n+3.
    ''' </summary>
    Private Sub AssignHsMenuHexID(ByVal parentNode As TreeNode)

        ' Unlike the image and text versions, this dictionary is not cleared here and the counter
        ' keeps advancing, so both must be reset before numbering the tree again.
        m_dictMenuHexIDToTreeTag.Add(m_iMenuIDBase, parentNode.Tag)
        m_iMenuIDBase = m_iMenuIDBase + 1

        For Each node In parentNode.Nodes

            AssignHsMenuHexID(node)

        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the image map from scratch: grid row i gets key m_iImageIDBase + i and the text of
    ''' its second column.
    ''' </summary>
    Private Sub AssignHsImageHexID()


        m_dictImageHexIDToImageName.Clear()

        If dgvHsImageInfo.Rows.Count > 0 Then
            For i = 0 To dgvHsImageInfo.Rows.Count - 1
                ' Every row's second cell must hold a value, because calling ToString on a Nothing
                ' Value throws.
                m_dictImageHexIDToImageName.Add(m_iImageIDBase + i, dgvHsImageInfo.Rows(i).Cells(1).Value.ToString)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Uses the same row-order numbering as AssignHsImageHexID, applied to the language text grid
    ''' and its own dictionary, which is also cleared first.
    ''' </summary>
    Private Sub AssignHsTextHexID()

        m_dictTextHexIDToImageName.Clear()

        If dgvHsLangTextInfo.Rows.Count > 0 Then
            For i = 0 To dgvHsLangTextInfo.Rows.Count - 1
                m_dictTextHexIDToImageName.Add(m_iImageIDBase + i, dgvHsLangTextInfo.Rows(i).Cells(1).Value.ToString)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Returns the position of the first combo-box item whose text equals the name.
    ''' </summary>
    Private Function ConvertHsMenuTypeToComboboxIndex(ByVal szEnumName As String) As Integer


        Dim bFound As Boolean
        Dim iIndex As Integer

        bFound = False
        iIndex = 0
        For Each obj In cboHsMenuType.Items

            If obj.ToString = szEnumName Then
                bFound = True
                Exit For
            End If

            iIndex = iIndex + 1

        Next

        ' An unknown name yields 0, so the first item gets selected rather than no item.
        If bFound Then
            Return iIndex
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Despite the name, this takes an HsMenuType member name, not an index, and returns its
    ''' integer value; an unknown name returns the default 0.
    ''' </summary>
    Private Function ConvertHsComboboxIndexToMenuTypeValue(ByVal szTargetName As String) As Integer

        Dim objEnumList As Array

        objEnumList = [Enum].GetValues(GetType(modGlobal.HsMenuType))

        For Each obj In objEnumList

            Dim objMenuType As modGlobal.HsMenuType
            objMenuType = CType(obj, modGlobal.HsMenuType)

            If objMenuType.ToString = szTargetName Then
                Return CType(objMenuType, Integer)
            End If

        Next

    End Function

    ''' <summary>
    ''' Same lookup as above for HsMenuTextID; an unknown name returns 0.
    ''' </summary>
    Private Function ConvertHsComboboxIndexToTextIDValue(ByVal szTargetName As String) As Integer


        Dim objEnumList As Array

        objEnumList = [Enum].GetValues(GetType(modGlobal.HsMenuTextID))

        For Each obj In objEnumList

            Dim objTextID As modGlobal.HsMenuTextID
            objTextID = CType(obj, modGlobal.HsMenuTextID)

            If objTextID.ToString = szTargetName Then
                Return CType(objTextID, Integer)
            End If

        Next


    End Function

    ''' <summary>
    ''' Same lookup for HsMenuImageID; an unknown name returns 0.
    ''' </summary>
    Private Function ConvertHsComboboxIndexToImageValue(ByVal szTargetName As String) As Integer


        Dim objEnumList As Array

        objEnumList = [Enum].GetValues(GetType(modGlobal.HsMenuImageID))

        For Each obj In objEnumList

            Dim objImageID As modGlobal.HsMenuImageID
            objImageID = CType(obj, modGlobal.HsMenuImageID)

            If objImageID.ToString = szTargetName Then
                Return CType(objImageID, Integer)
            End If

        Next


    End Function


    Private Sub PrintAllChildNode(ByVal parentNode As TreeNode)

        For Each node In parentNode.Nodes
            PrintAllChildNode(node)
        Next


    End Sub


    ''' <summary>
    ''' Each language owns one bit in m_iDisableLangMask: English 1, Simplified Chinese 2,
    ''' Traditional Chinese 4, Japanese 8, Korean &amp;H10, Portuguese &amp;H20. A set bit means the
    ''' language is disabled, so checking the box clears the bit and unchecking it sets the bit. For
    ''' example, with only English and Korean unchecked, the mask is &amp;H11 (17).
    ''' </summary>
    Private Sub chkHsEnglishEnable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHsEnglishEnable.CheckedChanged

        If chkHsEnglishEnable.Checked Then

            m_iDisableLangMask = m_iDisableLangMask And Not 1

        Else

            m_iDisableLangMask = m_iDisableLangMask Or 1

        End If


    End Sub

    Private Sub chkHsSChineseEnable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHsSChineseEnable.CheckedChanged

        If chkHsSChineseEnable.Checked Then

            m_iDisableLangMask = m_iDisableLangMask And Not 2

        Else

            m_iDisableLangMask = m_iDisableLangMask Or 2

        End If

    End Sub

    Private Sub cmdHsTChineseEnable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHsTChineseEnable.CheckedChanged

        If cmdHsTChineseEnable.Checked Then

            m_iDisableLangMask = m_iDisableLangMask And Not 4

        Else

            m_iDisableLangMask = m_iDisableLangMask Or 4

        End If

    End Sub

    Private Sub chkHsJapaneseEnable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHsJapaneseEnable.CheckedChanged

        If chkHsJapaneseEnable.Checked Then
            m_iDisableLangMask = m_iDisableLangMask And Not 8
        Else
            m_iDisableLangMask = m_iDisableLangMask Or 8
        End If

    End Sub

    Private Sub chkHsKoreanEnable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHsKoreanEnable.CheckedChanged
        If chkHsKoreanEnable.Checked Then
            m_iDisableLangMask = m_iDisableLangMask And Not &H10
        Else
            m_iDisableLangMask = m_iDisableLangMask Or &H10
        End If
    End Sub

    Private Sub chkHsPortugueseEnable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHsPortugueseEnable.CheckedChanged
        If chkHsPortugueseEnable.Checked Then
            m_iDisableLangMask = m_iDisableLangMask And Not &H20
        Else
            m_iDisableLangMask = m_iDisableLangMask Or &H20
        End If
    End Sub

    ''' <summary>
    ''' True only when every bit of iMask is set in iValue. For example, IsBitSet(&amp;H11,
    ''' &amp;H10) is True, but IsBitSet(&amp;H11, 3) is False because bit 2 is clear. A mask of 0
    ''' always gives True.
    ''' </summary>
    Private Function IsBitSet(ByVal iValue As Integer, ByVal iMask As Integer) As Boolean

        If (iValue And iMask) = iMask Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Only the Idle state re-enables the tree buttons, so after AddMenu, EditMenu or GenerateFile
    ''' the caller must pass Idle to restore them.
    ''' </summary>
    Private Sub ButtonControl(ByVal iState As GeneratorState)

        If iState = GeneratorState.Idle Then

            ' Only submenu and full-menu entries can hold children, so the add-child button is
            ' hidden for every other type.
            If m_lastMenuTypeSelected = modGlobal.HsMenuType.MENU_TYPE_SUBMENU Or m_lastMenuTypeSelected = modGlobal.HsMenuType.MENU_TYPE_FULLMENU Then
                cmdHsAddSubMenu.Visible = True
            Else
                cmdHsAddSubMenu.Visible = False
            End If

            cmdHsEditSubMenu.Visible = True
            cmdHsRemoveSubMenu.Visible = True
            cmdHsMenuGenerate.Visible = True
            cmdSaveMenu.Visible = False
            cmdUpdateMenu.Visible = False


            cmdHsAddSubMenu.Enabled = True
            cmdHsEditSubMenu.Enabled = True
            cmdHsRemoveSubMenu.Enabled = True
            cmdHsMenuGenerate.Enabled = True

        ElseIf iState = GeneratorState.AddMenu Then

            ' Save and Update occupy the same spot, and each mode shows one and hides the other.
            cmdSaveMenu.Location = New Point(21, 460)
            cmdSaveMenu.Visible = True
            cmdUpdateMenu.Visible = False

            cmdHsAddSubMenu.Enabled = False
            cmdHsEditSubMenu.Enabled = False
            cmdHsRemoveSubMenu.Enabled = False
            cmdHsMenuGenerate.Enabled = False

        ElseIf iState = GeneratorState.EditMenu Then

            cmdUpdateMenu.Location = New Point(21, 460)
            cmdUpdateMenu.Visible = True
            cmdSaveMenu.Visible = False

            cmdHsAddSubMenu.Enabled = False
            cmdHsEditSubMenu.Enabled = False
            cmdHsRemoveSubMenu.Enabled = False
            cmdHsMenuGenerate.Enabled = False

        ElseIf iState = GeneratorState.GenerateFile Then

            ' The tree buttons stay disabled while the config file is written and packed.
            cmdHsAddSubMenu.Enabled = False
            cmdHsEditSubMenu.Enabled = False
            cmdHsRemoveSubMenu.Enabled = False
            cmdHsMenuGenerate.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Swaps between the read-only "show" panels (Idle) and the editable "config" panels (AddMenu,
    ''' EditMenu).
    ''' </summary>
    Private Sub VisibleHsMenuInfo(ByVal iState As GeneratorState)

        If iState = GeneratorState.Idle Then

            lblHsMenuType.Visible = True
            txtHsMenuType.Visible = True
            pHsMenuShowRecordPanel.Visible = True

            ' The type picks the single detail panel. Submenu, restaurants, voice message and full
            ' menu show none; the four predial types show the pre-dial message panel; DIAL shows
            ' the dial number panel; SPDIAL shows the special-dial panel. Any other type leaves
            ' these three panels as they were.
            If m_lastMenuTypeSelected = modGlobal.HsMenuType.MENU_TYPE_SUBMENU Or m_lastMenuTypeSelected = modGlobal.HsMenuType.MENU_TYPE_RESTAURANTS Or m_lastMenuTypeSelected = modGlobal.HsMenuType.MENU_TYPE_VOICE_MESSAGE Or m_lastMenuTypeSelected = modGlobal.HsMenuType.MENU_TYPE_FULLMENU Then
                pHsMenuShowPreDialMsgIDPanel.Visible = False
                pHsMenuShowDialNumPanel.Visible = False
                pHsMenuShowSpDialIDPanel.Visible = False
            ElseIf m_lastMenuTypeSelected = modGlobal.HsMenuType.MENU_TYPE_PREDIAL Or m_lastMenuTypeSelected = modGlobal.HsMenuType.MENU_TYPE_PREDIAL_ROOM Or m_lastMenuTypeSelected = modGlobal.HsMenuType.MENU_TYPE_PREDIAL_LOCAL Or m_lastMenuTypeSelected = modGlobal.HsMenuType.MENU_TYPE_PREDIAL_IDD Then
                pHsMenuShowPreDialMsgIDPanel.Visible = True
                pHsMenuShowDialNumPanel.Visible = False
                pHsMenuShowSpDialIDPanel.Visible = False
            ElseIf m_lastMenuTypeSelected = modGlobal.HsMenuType.MENU_TYPE_DIAL Then
                pHsMenuShowPreDialMsgIDPanel.Visible = False
                pHsMenuShowDialNumPanel.Visible = True
                pHsMenuShowSpDialIDPanel.Visible = False
            ElseIf m_lastMenuTypeSelected = modGlobal.HsMenuType.MENU_TYPE_SPDIAL Then
                pHsMenuShowPreDialMsgIDPanel.Visible = False
                pHsMenuShowDialNumPanel.Visible = False
                pHsMenuShowSpDialIDPanel.Visible = True

            End If

            ' Idle is the only state that hides the config detail panels; add and edit modes leave
            ' them untouched.
            pHsMenuConfigTypePanel.Visible = False
            pHsMenuConfigPanel.Visible = False
            pHsMenuConfigPreDialMsgIDPanel.Visible = False
            pHsMenuConfigDialNumPanel.Visible = False
            pHsMenuConfigSpDialID.Visible = False

        ElseIf iState = GeneratorState.AddMenu Then

            lblHsMenuType.Visible = False
            txtHsMenuType.Visible = False
            pHsMenuShowRecordPanel.Visible = False
            pHsMenuShowDialNumPanel.Visible = False
            pHsMenuShowPreDialMsgIDPanel.Visible = False
            pHsMenuShowSpDialIDPanel.Visible = False

            ' In add mode the type selector sits above the config panel, which is placed lower to
            ' make room for it.
            pHsMenuConfigTypePanel.Location = New Point(24, 155)
            pHsMenuConfigTypePanel.Visible = True
            pHsMenuConfigPanel.Location = New Point(24, 231)
            pHsMenuConfigPanel.Visible = True


        ElseIf iState = GeneratorState.EditMenu Then

            ' In edit mode the type stays as a read-only label and the selector is hidden, so the
            ' config panel moves up into its place.
            lblHsMenuType.Visible = True
            txtHsMenuType.Visible = True
            pHsMenuShowRecordPanel.Visible = False
            pHsMenuShowDialNumPanel.Visible = False
            pHsMenuShowPreDialMsgIDPanel.Visible = False
            pHsMenuShowSpDialIDPanel.Visible = False
            pHsMenuConfigTypePanel.Visible = False
            pHsMenuConfigPanel.Location = New Point(21, 183)
            pHsMenuConfigPanel.Visible = True

        End If

    End Sub


End Class
