' Builds the binary config.raw image from parsed "key=value" settings lines, and from the form's
' menu, color, image and text dictionaries and two data grids. GenerateConfigRawFile appends
' everything to one growing byte array, MenuMapping, in a fixed sequence. First comes a settings
' block whose layout follows the order of the settings lines. Then come a menu header with one
' 84-byte record per menu, an image section and a multi-language text section, each led by its own
' total length and item count. The finished array is prefixed with its own length and then with
' its MD5 hash before it is written to disk. While packing feature bits it overwrites the shared
' m_iFeatureMask, and it reads m_dictMenuHexIDToTreeTag, the image and text hex-ID dictionaries
' and the custom pools.
Partial Public Class frmHsConfigFileGenerate
    Inherits Form

    ''' <summary>
    ''' Returns True only when config.raw exists in m_szFolderPath after the write. Fields are
    ''' appended with Array.Resize, which fills new bytes with zero, so any byte not written
    ''' explicitly stays 0. Each matched key appends its bytes at once, so the order of lines in
    ''' aszFileContent decides the output layout. Parse, lookup and file errors are not caught here
    ''' and reach the caller.
    ''' </summary>
    Private Function GenerateConfigRawFile(ByVal aszFileContent As ArrayList) As Boolean
        Dim stHsMenuInfo As New stHsMenuInfoStruct
        Dim iLineCount As Integer
        Dim aszSplitString As String()
        ' Starts as a 32-byte zero block. InfoVersion writes its text at offset 0, so the hotel
        ' name plus the version must encode to at most 32 UTF-8 bytes, or CopyTo throws. All later
        ' fields are appended after these bytes.
        Dim MenuMapping(31) As Byte
        Dim szHotelName As String = ""
        Dim bRet As Boolean = False
        Dim iTreeTag As Integer

        For iLineCount = 0 To aszFileContent.Count - 1
            ' Each entry is read as key=value. Splitting on '=' keeps only the text up to any
            ' second '=' in element 1. Keys that match no Case are ignored.
            aszSplitString = CStr(aszFileContent(iLineCount)).Split("=")
            Select Case aszSplitString(0)
                Case "setting.HotelName"
                    ' Only stored here; InfoVersion reads it, so HotelName must come before
                    ' InfoVersion for the name to be included.
                    szHotelName = aszSplitString(1)
                Case "setting.InfoVersion"
                    Dim szInfoVersion As String
                    szInfoVersion = szHotelName & " " & aszSplitString(1)
                    Dim iPalcePoint As Integer
                    ' Example: name "Sea" and version "1.2" give "Sea 1.2", 7 bytes at offset 0,
                    ' and the other 25 bytes of the block stay zero. The four bytes appended next
                    ' make this block 36 bytes.
                    System.Text.Encoding.UTF8.GetBytes(szInfoVersion).CopyTo(MenuMapping, 0)
                    iPalcePoint = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 4)
                    MenuMapping(MenuMapping.Length - 4) = Convert.ToByte(44)
                    MenuMapping(MenuMapping.Length - 3) = Convert.ToByte(0)
                    MenuMapping(MenuMapping.Length - 2) = Convert.ToByte(0)
                    MenuMapping(MenuMapping.Length - 1) = Convert.ToByte(0)
                Case "setting.HotelInfoMode"
                    Dim iPalcePoint As Integer
                    iPalcePoint = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 1)
                    ' ConvertEnumNameToEnumValue turns the enum name into its value, stored as one
                    ' byte; CByte throws for values outside 0 to 255.
                    MenuMapping(MenuMapping.Length - 1) = CByte(ConvertEnumNameToEnumValue(aszSplitString(1)))
                Case "setting.RestaurantInfoMode"
                    Dim iPalcePoint As Integer
                    iPalcePoint = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 1)
                    MenuMapping(MenuMapping.Length - 1) = CByte(ConvertEnumNameToEnumValue(aszSplitString(1)))
                Case "setting.LineMode"
                    Dim iPalcePoint As Integer
                    iPalcePoint = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 1)
                    MenuMapping(MenuMapping.Length - 1) = CByte(ConvertEnumNameToEnumValue(aszSplitString(1)))
                    ' LineMode adds its mode byte followed by one extra zero byte.
                    Array.Resize(MenuMapping, MenuMapping.Length + 1)
                    MenuMapping(MenuMapping.Length - 1) = Convert.ToByte(0)

                Case "setting.DisLangMask"
                    Dim iPalcePoint As Integer
                    iPalcePoint = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 2)
                    ' Decimal text is parsed as UInt16 (0 to 65535) and stored as two bytes in
                    ' machine byte order, little-endian on x86/x64, like every BitConverter field
                    ' in this method.
                    System.BitConverter.GetBytes(Convert.ToUInt16(aszSplitString(1))).CopyTo(MenuMapping, iPalcePoint)

                Case "setting.PageWiseMenu"
                    ' PageWiseMenu starts the first feature byte by clearing m_iFeatureMask. The
                    ' keys after it, up to DirectDialEndKey, each set one bit, and only
                    ' DirectDialEndKey appends the byte, so these lines must appear in that order.
                    ' Example: PageWiseMenu=yes, HomeButton=no, MenuIcon=yes gives 0x01 Or 0x08 =
                    ' 0x09.
                    m_iFeatureMask = &H0
                    If (aszSplitString(1).ToLower = "yes") Then
                        m_iFeatureMask = m_iFeatureMask Or &H1
                    Else
                        m_iFeatureMask = m_iFeatureMask And &HFFFFFFFE
                    End If
                Case "setting.HomeButton"
                    If (aszSplitString(1).ToLower = "yes") Then
                        m_iFeatureMask = m_iFeatureMask Or &H2
                    Else
                        m_iFeatureMask = m_iFeatureMask And &HFFFFFFFD
                    End If
                Case "setting.LangIcon"
                    If (aszSplitString(1).ToLower = "yes") Then
                        m_iFeatureMask = m_iFeatureMask Or &H4
                    Else
                        m_iFeatureMask = m_iFeatureMask And &HFFFFFFFB
                    End If
                Case "setting.MenuIcon"
                    If (aszSplitString(1).ToLower = "yes") Then
                        m_iFeatureMask = m_iFeatureMask Or &H8
                    Else
                        m_iFeatureMask = m_iFeatureMask And &HFFFFFFF7
                    End If
                Case "setting.InfoKeyMode"
                    ' Exact, case-sensitive comparison with the enum name, unlike the lower-cased
                    ' yes/no checks.
                    If (aszSplitString(1) = "MMC_INFO_KEY_MODE_SOS") Then
                        m_iFeatureMask = m_iFeatureMask Or &H10
                    Else
                        m_iFeatureMask = m_iFeatureMask And &HFFFFFFEF
                    End If
                Case "setting.DirectDial"
                    ' The three DirectDial keys set their bit when the value is "no", the reverse
                    ' of the "yes" keys above.
                    If (aszSplitString(1).ToLower = "no") Then
                        m_iFeatureMask = m_iFeatureMask Or &H20
                    Else
                        m_iFeatureMask = m_iFeatureMask And &HFFFFFFDF
                    End If
                Case "setting.DirectDialNumber"
                    If (aszSplitString(1).ToLower = "no") Then
                        m_iFeatureMask = m_iFeatureMask Or &H40
                    Else
                        m_iFeatureMask = m_iFeatureMask And &HFFFFFFBF
                    End If
                Case "setting.DirectDialEndKey"
                    If (aszSplitString(1).ToLower = "no") Then
                        m_iFeatureMask = m_iFeatureMask Or &H80
                    Else
                        m_iFeatureMask = m_iFeatureMask And &HFFFFFF7F
                    End If

                    ' Appends the low byte of the mask; bits 0x01 through 0x80 fill exactly one
                    ' byte.
                    Array.Resize(MenuMapping, MenuMapping.Length + 1)
                    MenuMapping(MenuMapping.Length - 1) = CByte(m_iFeatureMask)
                Case "setting.CallerID"
                    ' CallerID restarts the mask for the second feature byte, which runs through
                    ' AutoHangup and uses bits 0x01 to 0x10.
                    m_iFeatureMask = &H0
                    If (aszSplitString(1).ToLower = "yes") Then
                        m_iFeatureMask = m_iFeatureMask Or &H1
                    Else
                        m_iFeatureMask = m_iFeatureMask And &HFFFFFFFE
                    End If
                Case "setting.HotelIconMode"
                    ' Case-sensitive match with the enum name; any other value clears bit 0x02.
                    If (aszSplitString(1) = "MMC_HOTEL_ICON_MODE_LARGE") Then
                        m_iFeatureMask = m_iFeatureMask Or &H2
                    Else
                        m_iFeatureMask = m_iFeatureMask And &HFFFFFFFD
                    End If
                Case "setting.HotelInfoInSubmenu"
                    If (aszSplitString(1).ToLower = "yes") Then
                        m_iFeatureMask = m_iFeatureMask Or &H4
                    Else
                        m_iFeatureMask = m_iFeatureMask And &HFFFFFFFB
                    End If
                Case "setting.AutoAnswer"
                    If (aszSplitString(1).ToLower = "yes") Then
                        m_iFeatureMask = m_iFeatureMask Or &H8
                    Else
                        m_iFeatureMask = m_iFeatureMask And &HFFFFFFF7
                    End If
                Case "setting.AutoHangup"
                    If (aszSplitString(1).ToLower = "yes") Then
                        m_iFeatureMask = m_iFeatureMask Or &H10
                    Else
                        m_iFeatureMask = m_iFeatureMask And &HFFFFFFEF
                    End If

                    ' Appends the second feature byte and then four zero bytes.
                    Array.Resize(MenuMapping, MenuMapping.Length + 1)
                    MenuMapping(MenuMapping.Length - 1) = CByte(m_iFeatureMask)

                    Array.Resize(MenuMapping, MenuMapping.Length + 4)
                    MenuMapping(MenuMapping.Length - 4) = 0
                    MenuMapping(MenuMapping.Length - 3) = 0
                    MenuMapping(MenuMapping.Length - 2) = 0
                    MenuMapping(MenuMapping.Length - 1) = 0

                Case "setting.IconBar"
                    ' The color comes from m_dictHsColor under the matching name, not from the
                    ' line's value. "0x" is removed and the rest is parsed as hex UInt32 into four
                    ' bytes. Example: "0x00FF00" becomes 65280. A missing dictionary entry throws.
                    Dim x As String = m_dictHsColor("IconBar").Replace("0x", "")
                    Dim iPalcePoint As Integer
                    iPalcePoint = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 4)
                    System.BitConverter.GetBytes(Convert.ToUInt32(x, 16)).CopyTo(MenuMapping, iPalcePoint)
                Case "setting.IconBarBG"
                    Dim x As String = m_dictHsColor("IconBarBG").Replace("0x", "")
                    Dim iPalcePoint As Integer
                    iPalcePoint = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 4)
                    System.BitConverter.GetBytes(Convert.ToUInt32(x, 16)).CopyTo(MenuMapping, iPalcePoint)
                Case "setting.Body"
                    Dim x As String = m_dictHsColor("Body").Replace("0x", "")
                    Dim iPalcePoint As Integer
                    iPalcePoint = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 4)
                    System.BitConverter.GetBytes(Convert.ToUInt32(x, 16)).CopyTo(MenuMapping, iPalcePoint)
                Case "setting.BodyIcon"
                    Dim x As String = m_dictHsColor("BodyIcon").Replace("0x", "")
                    Dim iPalcePoint As Integer
                    iPalcePoint = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 4)
                    System.BitConverter.GetBytes(Convert.ToUInt32(x, 16)).CopyTo(MenuMapping, iPalcePoint)
                Case "setting.BodyBG"
                    Dim x As String = m_dictHsColor("BodyBG").Replace("0x", "")
                    Dim iPalcePoint As Integer
                    iPalcePoint = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 4)
                    System.BitConverter.GetBytes(Convert.ToUInt32(x, 16)).CopyTo(MenuMapping, iPalcePoint)
                Case "setting.MenuBar"
                    Dim x As String = m_dictHsColor("MenuBar").Replace("0x", "")
                    Dim iPalcePoint As Integer
                    iPalcePoint = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 4)
                    System.BitConverter.GetBytes(Convert.ToUInt32(x, 16)).CopyTo(MenuMapping, iPalcePoint)
                Case "setting.MenuBarBG"
                    Dim x As String = m_dictHsColor("MenuBarBG").Replace("0x", "")
                    Dim iPalcePoint As Integer
                    iPalcePoint = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 4)
                    System.BitConverter.GetBytes(Convert.ToUInt32(x, 16)).CopyTo(MenuMapping, iPalcePoint)


                    Dim iPalcePoint2 As Integer
                    iPalcePoint2 = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 4)
                    ' After the last color, the fixed value 72 is appended as a four-byte UInt32.
                    System.BitConverter.GetBytes(Convert.ToUInt32(72)).CopyTo(MenuMapping, iPalcePoint2)
                Case "setting.DefaultMenuID"
                    Dim iPalcePoint As Integer
                    iPalcePoint = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 2)
                    ' Writes the fixed value 0x8000 whatever the line's value is.
                    System.BitConverter.GetBytes(Convert.ToUInt16(&H8000)).CopyTo(MenuMapping, iPalcePoint)
                Case "setting.DefaultCallID"
                    Dim iPalcePoint As Integer
                    iPalcePoint = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 2)
                    ' MENU_DEFAULT is written as its enum value. Any other value is treated as a
                    ' tree tag and looked up in reverse: the key whose tree tag equals it is
                    ' written. That key must fit in UInt16.
                    If (aszSplitString(1) = "MENU_DEFAULT") Then
                        System.BitConverter.GetBytes(Convert.ToUInt16(ConvertEnumNameToEnumValue(aszSplitString(1)))).CopyTo(MenuMapping, iPalcePoint)
                    Else
                        For Each iTreeTag In Me.m_dictMenuHexIDToTreeTag.Keys
                            If (Me.m_dictMenuHexIDToTreeTag(iTreeTag) = aszSplitString(1)) Then
                                Exit For
                            End If
                        Next
                        System.BitConverter.GetBytes(Convert.ToUInt16(iTreeTag)).CopyTo(MenuMapping, iPalcePoint)

                    End If
                Case "setting.HotelIconID" 'show image name or image ID     'show image in menu creation
                    Dim iPalcePoint As Integer
                    iPalcePoint = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 2)
                    ' A value that is a known image name is replaced by its hex ID, the dictionary
                    ' key. Any other value is treated as an enum name.
                    If (m_dictImageHexIDToImageName.ContainsValue(aszSplitString(1))) Then
                        For Each iTreeTag In Me.m_dictImageHexIDToImageName.Keys
                            If (Me.m_dictImageHexIDToImageName(iTreeTag) = aszSplitString(1)) Then
                                Exit For
                            End If
                        Next
                        System.BitConverter.GetBytes(Convert.ToUInt16(iTreeTag)).CopyTo(MenuMapping, iPalcePoint)
                    Else
                        System.BitConverter.GetBytes(Convert.ToUInt16(ConvertEnumNameToEnumValue(aszSplitString(1)))).CopyTo(MenuMapping, iPalcePoint)
                    End If
                Case "setting.WallpaperIDNormal"
                    Dim iPalcePoint As Integer
                    iPalcePoint = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 2)
                    ' Same reverse lookup as HotelIconID, for the normal wallpaper.
                    If (m_dictImageHexIDToImageName.ContainsValue(aszSplitString(1))) Then
                        For Each iTreeTag In Me.m_dictImageHexIDToImageName.Keys
                            If (Me.m_dictImageHexIDToImageName(iTreeTag) = aszSplitString(1)) Then
                                Exit For
                            End If
                        Next
                        System.BitConverter.GetBytes(Convert.ToUInt16(iTreeTag)).CopyTo(MenuMapping, iPalcePoint)
                    Else
                        System.BitConverter.GetBytes(Convert.ToUInt16(ConvertEnumNameToEnumValue(aszSplitString(1)))).CopyTo(MenuMapping, iPalcePoint)

                    End If
                Case "setting.WallpaperIDCall"
                    Dim iPalcePoint As Integer
                    iPalcePoint = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 2)
                    ' Same reverse lookup as HotelIconID, for the in-call wallpaper.
                    If (m_dictImageHexIDToImageName.ContainsValue(aszSplitString(1))) Then
                        For Each iTreeTag In Me.m_dictImageHexIDToImageName.Keys
                            If (Me.m_dictImageHexIDToImageName(iTreeTag) = aszSplitString(1)) Then
                                Exit For
                            End If
                        Next
                        System.BitConverter.GetBytes(Convert.ToUInt16(iTreeTag)).CopyTo(MenuMapping, iPalcePoint)
                    Else
                        System.BitConverter.GetBytes(Convert.ToUInt16(ConvertEnumNameToEnumValue(aszSplitString(1)))).CopyTo(MenuMapping, iPalcePoint)

                    End If
                Case "setting.VoicemailMsgID"
                    Dim iPalcePoint As Integer
                    iPalcePoint = MenuMapping.Length
                    Array.Resize(MenuMapping, MenuMapping.Length + 2)

                    ' Text names are looked up in reverse in the text dictionary in the same way;
                    ' unknown values go through ConvertEnumNameToEnumValue.
                    If (m_dictTextHexIDToImageName.ContainsValue(aszSplitString(1))) Then
                        For Each iTreeTag In Me.m_dictTextHexIDToImageName.Keys
                            If (Me.m_dictTextHexIDToImageName(iTreeTag) = aszSplitString(1)) Then
                                Exit For
                            End If
                        Next
                        System.BitConverter.GetBytes(Convert.ToUInt16(iTreeTag)).CopyTo(MenuMapping, iPalcePoint)
                    Else
                        System.BitConverter.GetBytes(Convert.ToUInt16(ConvertEnumNameToEnumValue(aszSplitString(1)))).CopyTo(MenuMapping, iPalcePoint)

                    End If
                    iPalcePoint = MenuMapping.Length
                    ' Appends 56 zero bytes after the voicemail ID.
                    Array.Resize(MenuMapping, MenuMapping.Length + 56)
                    System.BitConverter.GetBytes(Convert.ToInt32(0)).CopyTo(MenuMapping, iPalcePoint)
                    System.BitConverter.GetBytes(Convert.ToInt32(0)).CopyTo(MenuMapping, iPalcePoint + 4)
                    System.BitConverter.GetBytes(Convert.ToInt32(0)).CopyTo(MenuMapping, iPalcePoint + 8)
                    System.BitConverter.GetBytes(Convert.ToInt32(0)).CopyTo(MenuMapping, iPalcePoint + 12)
                    System.BitConverter.GetBytes(Convert.ToInt32(0)).CopyTo(MenuMapping, iPalcePoint + 16)
                    System.BitConverter.GetBytes(Convert.ToInt32(0)).CopyTo(MenuMapping, iPalcePoint + 20)
                    System.BitConverter.GetBytes(Convert.ToInt32(0)).CopyTo(MenuMapping, iPalcePoint + 24)
                    System.BitConverter.GetBytes(Convert.ToInt32(0)).CopyTo(MenuMapping, iPalcePoint + 28)
                    System.BitConverter.GetBytes(Convert.ToInt32(0)).CopyTo(MenuMapping, iPalcePoint + 32)
                    System.BitConverter.GetBytes(Convert.ToInt32(0)).CopyTo(MenuMapping, iPalcePoint + 36)
                    System.BitConverter.GetBytes(Convert.ToInt32(0)).CopyTo(MenuMapping, iPalcePoint + 40)
                    System.BitConverter.GetBytes(Convert.ToInt32(0)).CopyTo(MenuMapping, iPalcePoint + 44)
                    System.BitConverter.GetBytes(Convert.ToInt32(0)).CopyTo(MenuMapping, iPalcePoint + 48)
                    System.BitConverter.GetBytes(Convert.ToInt32(0)).CopyTo(MenuMapping, iPalcePoint + 52)
                    ' Ends the settings loop. VoicemailMsgID is the last line processed and later
                    ' lines are never read, so it must follow every other setting.
                    Exit For
            End Select
        Next

        'how many module/menu in the menu
        Dim iMenuItems As Integer = m_dictMenuHexIDToTreeTag.Count

        'calculate MENU_STRUCT total size     84 byte for each menu
        Dim iHsMenuStructSize As Integer = iMenuItems * 84 + 8

        'write MENU_STRUCT total size  to raw file
        Dim iPalcePoint1 As Integer
        ' The 84 matches the record written below: 1 type + 1 pad + 2 title + 2 image + 2 selected
        ' image + 2 softkey + 40 type area + 34 tail. The 8 covers this size field, the count and
        ' the padding. Example: 5 menus give 5*84+8 = 428.
        iPalcePoint1 = MenuMapping.Length
        Array.Resize(MenuMapping, MenuMapping.Length + 4)
        System.BitConverter.GetBytes(Convert.ToUInt32(iHsMenuStructSize)).CopyTo(MenuMapping, iPalcePoint1)

        'write Menu count to raw file
        iPalcePoint1 = MenuMapping.Length
        Array.Resize(MenuMapping, MenuMapping.Length + 2)
        ' The count is stored as UInt16, so it must not exceed 65535.
        System.BitConverter.GetBytes(Convert.ToUInt16(iMenuItems)).CopyTo(MenuMapping, iPalcePoint1)

        'write padding to raw file
        iPalcePoint1 = MenuMapping.Length
        Array.Resize(MenuMapping, MenuMapping.Length + 2)
        System.BitConverter.GetBytes(Convert.ToUInt16(0)).CopyTo(MenuMapping, iPalcePoint1)

        '' write MENU_STRUCT to raw file
        Dim iMenuHexID As Integer

        ' Records are written in the key enumeration order of m_dictMenuHexIDToTreeTag. The child
        ' lists below refer to menus by these hex IDs.
        For Each iMenuHexID In Me.m_dictMenuHexIDToTreeTag.Keys
            ' Resolves hex ID to tree tag, tree tag to menu name, and menu name to menu info. Each
            ' step throws KeyNotFoundException when its entry is absent.
            stHsMenuInfo = Me.m_dictHsMenuNameToMenuInfo(Me.m_dictTreeTagToMenuName(Me.m_dictMenuHexIDToTreeTag(iMenuHexID)))

            'ucMenuType
            Array.Resize(MenuMapping, MenuMapping.Length + 1)
            MenuMapping(MenuMapping.Length - 1) = CByte(ConvertEnumNameToEnumValue(stHsMenuInfo.iMenuType.ToString))

            'bytepad
            Array.Resize(MenuMapping, MenuMapping.Length + 1)
            MenuMapping(MenuMapping.Length - 1) = Convert.ToByte(0)

            'iTitleID        0x00008000 filter use custom menu
            iPalcePoint1 = MenuMapping.Length
            Array.Resize(MenuMapping, MenuMapping.Length + 2)
            ' IDs below m_iTextPPoolIndexBase, and the default ID, are built-in enum members
            ' written through their name. A higher ID indexes m_dictHsMenuCustomTextPool. Its
            ' string is then looked up in reverse in m_dictTextHexIDToImageName, and the matching
            ' hex ID is written.
            If ((stHsMenuInfo.iTitleID < m_iTextPPoolIndexBase) Or (stHsMenuInfo.iTitleID = HsMenuTextID.MMC_TEXT_ID_DEFAULT)) Then

                System.BitConverter.GetBytes(Convert.ToUInt16(ConvertEnumNameToEnumValue(stHsMenuInfo.iTitleID.ToString))).CopyTo(MenuMapping, iPalcePoint1)
            Else
                'custom menu title id
                Dim iMenuImgID As Integer
                For Each iMenuImgID In m_dictTextHexIDToImageName.Keys
                    If (m_dictTextHexIDToImageName(iMenuImgID) = m_dictHsMenuCustomTextPool(stHsMenuInfo.iTitleID)) Then
                        Exit For
                    End If
                Next
                System.BitConverter.GetBytes(Convert.ToUInt16(iMenuImgID)).CopyTo(MenuMapping, iPalcePoint1)
            End If

            'iImage
            iPalcePoint1 = MenuMapping.Length
            Array.Resize(MenuMapping, MenuMapping.Length + 2)
            ' Same rule for images. IDs below m_iImagePoolIndexBase, or the default, are enum
            ' members; higher ones go through m_dictHsMenuCustomImagePool to the image hex ID.
            If ((stHsMenuInfo.iImage < m_iImagePoolIndexBase) Or (stHsMenuInfo.iImage = HsMenuImageID.MMC_IMAGE_ID_DEFAULT)) Then

                System.BitConverter.GetBytes(Convert.ToUInt16(ConvertEnumNameToEnumValue(stHsMenuInfo.iImage.ToString))).CopyTo(MenuMapping, iPalcePoint1)
            Else
                Dim iMenuImgID As Integer

                'search key by key value
                For Each iMenuImgID In m_dictImageHexIDToImageName.Keys
                    If (m_dictImageHexIDToImageName(iMenuImgID) = m_dictHsMenuCustomImagePool(stHsMenuInfo.iImage)) Then
                        Exit For
                    End If
                Next

                System.BitConverter.GetBytes(Convert.ToUInt16(iMenuImgID)).CopyTo(MenuMapping, iPalcePoint1)

            End If

            'iImageSel
            iPalcePoint1 = MenuMapping.Length
            Array.Resize(MenuMapping, MenuMapping.Length + 2)
            ' Same rule as iImage, for the selected-state image.
            If ((stHsMenuInfo.iImageSel < m_iImagePoolIndexBase) Or (stHsMenuInfo.iImageSel = HsMenuImageID.MMC_IMAGE_ID_DEFAULT)) Then

                System.BitConverter.GetBytes(Convert.ToUInt16(ConvertEnumNameToEnumValue(stHsMenuInfo.iImageSel.ToString))).CopyTo(MenuMapping, iPalcePoint1)
            Else
                Dim iMenuImgID As Integer

                'search key by key value
                For Each iMenuImgID In m_dictImageHexIDToImageName.Keys
                    If (m_dictImageHexIDToImageName(iMenuImgID) = m_dictHsMenuCustomImagePool(stHsMenuInfo.iImageSel)) Then
                        Exit For
                    End If
                Next
                System.BitConverter.GetBytes(Convert.ToUInt16(iMenuImgID)).CopyTo(MenuMapping, iPalcePoint1)

            End If

            ' Offset taken before the resize, so the softkey lands in the two bytes appended next.
            iPalcePoint1 = MenuMapping.Length


            'iSoftkeyID
            Array.Resize(MenuMapping, MenuMapping.Length + 2)
            System.BitConverter.GetBytes(Convert.ToUInt16(ConvertEnumNameToEnumValue(stHsMenuInfo.iSoftkeyID.ToString))).CopyTo(MenuMapping, iPalcePoint1)

            ' Marks the start of the 40-byte type area that the branches below fill from its first
            ' byte.
            iPalcePoint1 = MenuMapping.Length

            'reserved bytes
            Array.Resize(MenuMapping, MenuMapping.Length + 40)

            ' A child is any menu whose tree tag is this menu's tag, then "_", then digits only.
            ' Example: parent "2" takes "2_4" but not "2_4_1"; the trailing underscore in the
            ' prefix keeps "21_3" out. Each child takes 2 bytes, so at most 20 fit in the 40-byte
            ' area; a 21st CopyTo runs past the array end and throws.
            If ((stHsMenuInfo.iMenuType = HsMenuType.MENU_TYPE_SUBMENU) Or (stHsMenuInfo.iMenuType = HsMenuType.MENU_TYPE_FULLMENU)) Then
                For Each iMenuChildHexID As Integer In Me.m_dictMenuHexIDToTreeTag.Keys
                    Dim szTreeTagNumberOnly As String = m_dictMenuHexIDToTreeTag(iMenuChildHexID)
                    Dim szParentPrefix As String = Me.m_dictMenuHexIDToTreeTag(iMenuHexID) & "_"
                    Dim bIsUnderParent As Boolean = szTreeTagNumberOnly.StartsWith(szParentPrefix, StringComparison.Ordinal)
                    If bIsUnderParent Then szTreeTagNumberOnly = szTreeTagNumberOnly.Substring(szParentPrefix.Length)
                    If bIsUnderParent And szTreeTagNumberOnly.IndexOf("_") < 0 And IsNumeric(szTreeTagNumberOnly) Then
                        System.BitConverter.GetBytes(Convert.ToUInt16(iMenuChildHexID)).CopyTo(MenuMapping, iPalcePoint1)
                        iPalcePoint1 = iPalcePoint1 + 2
                    End If
                Next
            ElseIf ((stHsMenuInfo.iMenuType = HsMenuType.MENU_TYPE_PREDIAL_ROOM) Or (stHsMenuInfo.iMenuType = HsMenuType.MENU_TYPE_PREDIAL) Or (stHsMenuInfo.iMenuType = HsMenuType.MENU_TYPE_PREDIAL_LOCAL) Or (stHsMenuInfo.iMenuType = HsMenuType.MENU_TYPE_PREDIAL_IDD)) Then
                ' A predial message ID fills the first two bytes of the area, resolved by the same
                ' built-in or custom rule as the title.
                If ((stHsMenuInfo.iPredialMsgID < m_iTextPPoolIndexBase) Or (stHsMenuInfo.iPredialMsgID = HsMenuTextID.MMC_TEXT_ID_DEFAULT)) Then

                    System.BitConverter.GetBytes(Convert.ToUInt16(ConvertEnumNameToEnumValue(stHsMenuInfo.iPredialMsgID.ToString))).CopyTo(MenuMapping, iPalcePoint1)
                Else
                    Dim iMenuImgID As Integer
                    For Each iMenuImgID In m_dictTextHexIDToImageName.Keys
                        If (m_dictTextHexIDToImageName(iMenuImgID) = m_dictHsMenuCustomTextPool(stHsMenuInfo.iPredialMsgID)) Then
                            Exit For
                        End If
                    Next
                    System.BitConverter.GetBytes(Convert.ToUInt16(iMenuImgID)).CopyTo(MenuMapping, iPalcePoint1)
                End If
            ElseIf (stHsMenuInfo.iMenuType = HsMenuType.MENU_TYPE_DIAL) Then
                ' ASCII encoding turns non-ASCII characters into '?'. The number must fit in 40
                ' bytes, and the unused zero bytes after it end the string.
                System.Text.Encoding.ASCII.GetBytes(stHsMenuInfo.szDialNumber).CopyTo(MenuMapping, iPalcePoint1)
            ElseIf (stHsMenuInfo.iMenuType = HsMenuType.MENU_TYPE_SPDIAL) Then
                ' The speed-dial ID takes one byte; Convert.ToByte throws outside 0 to 255.
                MenuMapping(iPalcePoint1) = Convert.ToByte(stHsMenuInfo.iSpDialID)
            ElseIf ((stHsMenuInfo.iMenuType = HsMenuType.MENU_TYPE_RESTAURANTS) Or (stHsMenuInfo.iMenuType = HsMenuType.MENU_TYPE_VOICE_MESSAGE)) Then

            End If

            ' The final 34 zero bytes complete the 84-byte record.
            Array.Resize(MenuMapping, MenuMapping.Length + 34)
        Next

        'add image info according to [ImageInfo] section
        'image
        Dim dictImageInfo As New Dictionary(Of Integer, Byte())
        Dim iImageCount As Integer
        Dim bytImageFileContent As Byte()
        Dim iFileLen As Integer
        Dim iOuterPacketLen As Integer
        ' Image section: each grid row becomes one packet, a UInt32 packet length followed by the
        ' file bytes, padded with zeros to a multiple of 4.
        If dgvHsImageInfo.RowCount > 0 Then
            Dim iImageBinSize As Integer = 0
            For iImageCount = 0 To dgvHsImageInfo.RowCount - 1
                ' Column 3 of the row holds the path of the image file to embed.
                Dim Image As New IO.FileInfo(dgvHsImageInfo.Rows(iImageCount).Cells(3).Value.ToString)
                iFileLen = Image.Length
                Dim rdr As New System.IO.FileStream(dgvHsImageInfo.Rows(iImageCount).Cells(3).Value.ToString, _
                                                    System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Dim binReader As New System.IO.BinaryReader(rdr)
                ' Reads the whole file, since the byte count comes from FileInfo.Length.
                bytImageFileContent = binReader.ReadBytes(Convert.ToInt32(iFileLen))
                'now you have the bytes in file converted to byte array
                rdr.Close()
                rdr.Dispose()
                binReader.Close()
                binReader.Dispose()

                'calculate inner pocket size
                Dim bytImageData As Byte()

                Dim iInnerPacketLen As Integer

                ' Rounds the 4-byte header plus the data up to a multiple of 4. Example: a 10-byte
                ' file gives 14, 14 Mod 4 = 2, so 14-2+4 = 16. A 12-byte file gives exactly 16.
                If (iFileLen + 4) Mod 4 > 0 Then
                    iInnerPacketLen = iFileLen + 4 - ((iFileLen + 4) Mod 4) + 4
                Else
                    iInnerPacketLen = iFileLen + 4
                End If

                ' The stored length counts the header itself, so a reader can step from packet to
                ' packet.
                bytImageData = System.BitConverter.GetBytes(Convert.ToUInt32(iInnerPacketLen))

                Dim iPalcePoint As Integer = bytImageData.Length

                Array.Resize(bytImageData, iInnerPacketLen)
                bytImageFileContent.CopyTo(bytImageData, iPalcePoint)

                ' Keyed by row index, so the loop below writes the packets back in grid order.
                dictImageInfo.Add(iImageCount, bytImageData)

                iImageBinSize = iImageBinSize + bytImageData.Length

            Next

            'MENU_IMAGE_STRUCT: total length,image data
            iOuterPacketLen = iImageBinSize + 4 + 2 + 2

            ' The section total is the packets plus 4 (length), 2 (count) and 2 (padding).
            ' Example: packets of 16 and 24 bytes give 48.
            iPalcePoint1 = MenuMapping.Length
            Array.Resize(MenuMapping, MenuMapping.Length + 4)
            System.BitConverter.GetBytes(Convert.ToUInt32(iOuterPacketLen)).CopyTo(MenuMapping, iPalcePoint1)

            iPalcePoint1 = MenuMapping.Length
            Array.Resize(MenuMapping, MenuMapping.Length + 2)
            System.BitConverter.GetBytes(Convert.ToUInt16(dictImageInfo.Count)).CopyTo(MenuMapping, iPalcePoint1)

            'write padding to raw file
            Array.Resize(MenuMapping, MenuMapping.Length + 2)

            ' Appends each packet whole, with its header and padding.
            For iImageCount = 0 To dictImageInfo.Count - 1
                bytImageFileContent = dictImageInfo(iImageCount)
                iFileLen = bytImageFileContent.Length

                iPalcePoint1 = MenuMapping.Length
                Array.Resize(MenuMapping, MenuMapping.Length + bytImageFileContent.Length)

                bytImageFileContent.CopyTo(MenuMapping, iPalcePoint1)
            Next
        Else
            ' With no rows the section keeps the same header shape: total 8, count 0 and two
            ' padding bytes.
            iPalcePoint1 = MenuMapping.Length
            Array.Resize(MenuMapping, MenuMapping.Length + 4)
            System.BitConverter.GetBytes(Convert.ToUInt32(8)).CopyTo(MenuMapping, iPalcePoint1)

            iPalcePoint1 = MenuMapping.Length
            Array.Resize(MenuMapping, MenuMapping.Length + 2)
            System.BitConverter.GetBytes(Convert.ToUInt16(0)).CopyTo(MenuMapping, iPalcePoint1)

            Array.Resize(MenuMapping, MenuMapping.Length + 2)
        End If

        'add text/language info accroding to [LangInfo] section
        Dim iLangTextCount As Integer
        Dim dictLangText As New Dictionary(Of Integer, Byte())
        Dim iLangID As Integer
        Dim bytLangTextContent As Byte() = New Byte() {}
        Dim bytLangData As Byte() = New Byte() {}
        Dim bytOneLineLangText As Byte() = New Byte() {}
        Dim iLangBinSize As Integer = 0
        ' Text section: each grid row becomes one packet holding six zero-terminated strings, one
        ' per language, in grid columns 2 through 7.
        If (dgvHsLangTextInfo.Rows.Count > 0) Then
            For iLangTextCount = 0 To dgvHsLangTextInfo.Rows.Count - 1
                For iLangID = 1 To 6
                    ' The first language starts a fresh buffer for the row; the other five append
                    ' to it.
                    If (iLangID = 1) Then
                        'first language(English)
                        'test:if cell is empty, the  value return null 
                        If dgvHsLangTextInfo.Rows(iLangTextCount).Cells(iLangID + 1).Value Is Nothing Then

                            ' ReDim Preserve to one element shrinks the buffer left by the
                            ' previous row to a single byte, which is then zeroed. An empty first
                            ' language therefore contributes one 0 byte.
                            ReDim Preserve bytLangTextContent(0)
                            bytLangTextContent(0) = 0
                        Else
                            Dim szLangText As String = dgvHsLangTextInfo.Rows(iLangTextCount).Cells(iLangID + 1).Value.ToString
                            ' The two-character sequence backslash-n, not a real line break, marks
                            ' line splits. Lines are joined with byte 10 and the last one ends
                            ' with 0. Example: "A\nB" gives the bytes A, 10, B, 0.
                            If (szLangText.IndexOf("\n") > 0) Then
                                szLangText = szLangText.Replace("\n", vbLf)
                                Dim aszMultiLineText As String() = szLangText.Split(vbLf)
                                For iLineIndex As Integer = 0 To aszMultiLineText.Length - 1
                                    If (iLineIndex = 0) Then
                                        bytLangTextContent = System.Text.Encoding.UTF8.GetBytes(aszMultiLineText(iLineIndex))
                                        Dim iPalcePoint As Integer = bytLangTextContent.Length
                                        Array.Resize(bytLangTextContent, bytLangTextContent.Length + 1)
                                        bytLangTextContent(bytLangTextContent.Length - 1) = Convert.ToByte(10)
                                    ElseIf (iLineIndex = aszMultiLineText.Length - 1) Then
                                        'last line
                                        Dim iPalcePoint As Integer = bytLangTextContent.Length
                                        bytOneLineLangText = System.Text.Encoding.UTF8.GetBytes(aszMultiLineText(iLineIndex))
                                        Array.Resize(bytLangTextContent, bytLangTextContent.Length + bytOneLineLangText.Length)
                                        bytOneLineLangText.CopyTo(bytLangTextContent, iPalcePoint)

                                        Array.Resize(bytLangTextContent, bytLangTextContent.Length + 1)
                                        bytLangTextContent(bytLangTextContent.Length - 1) = Convert.ToByte(0)
                                    Else
                                        Dim iPalcePoint As Integer = bytLangTextContent.Length
                                        bytOneLineLangText = System.Text.Encoding.UTF8.GetBytes(aszMultiLineText(iLineIndex))
                                        Array.Resize(bytLangTextContent, bytLangTextContent.Length + bytOneLineLangText.Length)
                                        bytOneLineLangText.CopyTo(bytLangTextContent, iPalcePoint)
                                        Array.Resize(bytLangTextContent, bytLangTextContent.Length + 1)
                                        bytLangTextContent(bytLangTextContent.Length - 1) = Convert.ToByte(10)
                                    End If
                                Next
                            Else
                                ' A single line is its UTF-8 bytes plus a 0 terminator.
                                bytLangTextContent = System.Text.Encoding.UTF8.GetBytes(szLangText)
                                Dim iPalcePoint As Integer = bytLangTextContent.Length
                                Array.Resize(bytLangTextContent, bytLangTextContent.Length + 1)
                                bytLangTextContent(bytLangTextContent.Length - 1) = Convert.ToByte(0)
                            End If
                        End If

                    Else
                        If dgvHsLangTextInfo.Rows(iLangTextCount).Cells(iLangID + 1).Value Is Nothing Then

                            ' An empty cell adds only a 0 terminator, so a reader still finds six
                            ' strings per row.
                            Array.Resize(bytLangTextContent, bytLangTextContent.Length + 1)
                            bytLangTextContent(bytLangTextContent.Length - 1) = Convert.ToByte(0)
                        Else
                            Dim szLangText As String = dgvHsLangTextInfo.Rows(iLangTextCount).Cells(iLangID + 1).Value.ToString
                            If (szLangText.IndexOf("\n") > 0) Then
                                szLangText = szLangText.Replace("\n", vbLf)
                                Dim aszMultiLineText As String() = szLangText.Split(vbLf)
                                For iLineIndex As Integer = 0 To aszMultiLineText.Length - 1
                                    If (iLineIndex = aszMultiLineText.Length - 1) Then
                                        'last line
                                        Dim iPalcePoint As Integer = bytLangTextContent.Length
                                        bytOneLineLangText = System.Text.Encoding.UTF8.GetBytes(aszMultiLineText(iLineIndex))
                                        Array.Resize(bytLangTextContent, bytLangTextContent.Length + bytOneLineLangText.Length)
                                        bytOneLineLangText.CopyTo(bytLangTextContent, iPalcePoint)

                                        Array.Resize(bytLangTextContent, bytLangTextContent.Length + 1)
                                        bytLangTextContent(bytLangTextContent.Length - 1) = Convert.ToByte(0)

                                    Else
                                        Dim iPalcePoint As Integer = bytLangTextContent.Length
                                        bytOneLineLangText = System.Text.Encoding.UTF8.GetBytes(aszMultiLineText(iLineIndex))
                                        Array.Resize(bytLangTextContent, bytLangTextContent.Length + bytOneLineLangText.Length)
                                        bytOneLineLangText.CopyTo(bytLangTextContent, iPalcePoint)
                                        Array.Resize(bytLangTextContent, bytLangTextContent.Length + 1)
                                        bytLangTextContent(bytLangTextContent.Length - 1) = Convert.ToByte(10)
                                    End If
                                Next
                            Else
                                bytOneLineLangText = System.Text.Encoding.UTF8.GetBytes(dgvHsLangTextInfo.Rows(iLangTextCount).Cells(iLangID + 1).Value.ToString)
                                Dim iPalcePoint As Integer = bytLangTextContent.Length

                                ' The extra byte from the resize stays zero and serves as the
                                ' terminator.
                                Array.Resize(bytLangTextContent, bytLangTextContent.Length + bytOneLineLangText.Length + 1)
                                bytOneLineLangText.CopyTo(bytLangTextContent, iPalcePoint)
                            End If
                        End If
                    End If
                Next

                Dim iInnerPacketLen As Integer
                iFileLen = bytLangTextContent.Length

                ' Same padding rule as the images. Example: "Hi" in all six languages is 18 bytes;
                ' 18+4 = 22, 22 Mod 4 = 2, so the packet is 24.
                If (iFileLen + 4) Mod 4 > 0 Then
                    iInnerPacketLen = iFileLen + 4 - ((iFileLen + 4) Mod 4) + 4
                Else
                    iInnerPacketLen = iFileLen + 4
                End If
                bytLangData = System.BitConverter.GetBytes(Convert.ToUInt32(iInnerPacketLen))
                iPalcePoint1 = bytLangData.Length
                Array.Resize(bytLangData, iInnerPacketLen)
                bytLangTextContent.CopyTo(bytLangData, iPalcePoint1)

                ' Keyed by row index so the packets are written in grid order.
                dictLangText.Add(iLangTextCount, bytLangData)

                iLangBinSize = iLangBinSize + bytLangData.Length

            Next

            'total length,pointer table item count,pointer table padding,pointer table item == taotal length
            iOuterPacketLen = iLangBinSize + 4 + 2 + 2
            'total length
            iPalcePoint1 = MenuMapping.Length
            Array.Resize(MenuMapping, MenuMapping.Length + 4)
            ' Total = packets + 4 + 2 + 2, built the same way as the image section.
            System.BitConverter.GetBytes(Convert.ToUInt32(iOuterPacketLen)).CopyTo(MenuMapping, iPalcePoint1)
            'pointer table item count
            iPalcePoint1 = MenuMapping.Length
            Array.Resize(MenuMapping, MenuMapping.Length + 2)
            System.BitConverter.GetBytes(Convert.ToUInt16(dictLangText.Count)).CopyTo(MenuMapping, iPalcePoint1)
            'pointer table padding
            Array.Resize(MenuMapping, MenuMapping.Length + 2)

            ' Appends each text packet whole.
            For iLangTextCount = 0 To dictLangText.Count - 1
                bytLangTextContent = dictLangText(iLangTextCount)
                iFileLen = bytLangTextContent.Length

                iPalcePoint1 = MenuMapping.Length
                Array.Resize(MenuMapping, MenuMapping.Length + bytLangTextContent.Length)

                bytLangTextContent.CopyTo(MenuMapping, iPalcePoint1)
            Next
        Else
            ' The empty text section has the same 8-byte shape as the empty image section.
            iPalcePoint1 = MenuMapping.Length
            Array.Resize(MenuMapping, MenuMapping.Length + 4)
            System.BitConverter.GetBytes(Convert.ToUInt32(8)).CopyTo(MenuMapping, iPalcePoint1)

            iPalcePoint1 = MenuMapping.Length
            Array.Resize(MenuMapping, MenuMapping.Length + 2)
            System.BitConverter.GetBytes(Convert.ToUInt16(0)).CopyTo(MenuMapping, iPalcePoint1)

            Array.Resize(MenuMapping, MenuMapping.Length + 2)
        End If

        'add total length info
        Dim bytMenuMappingCopy As Byte() = System.BitConverter.GetBytes(Convert.ToUInt32(MenuMapping.Length + 4))
        ' The prefix gives the whole result's length, counting these 4 bytes. Example: a 1000-byte
        ' body is prefixed with 1004.
        iPalcePoint1 = bytMenuMappingCopy.Length
        Array.Resize(bytMenuMappingCopy, bytMenuMappingCopy.Length + MenuMapping.Length)
        MenuMapping.CopyTo(bytMenuMappingCopy, iPalcePoint1)

        'generate md5 
        Dim bytMd5Value As Byte()

        ' The hash covers the length prefix and the body; its 16 bytes are placed in front of
        ' them.
        Dim objMD5 As New System.Security.Cryptography.MD5CryptoServiceProvider

        bytMd5Value = objMD5.ComputeHash(bytMenuMappingCopy)

        iPalcePoint1 = bytMd5Value.Length
        Array.Resize(bytMd5Value, bytMd5Value.Length + bytMenuMappingCopy.Length)

        bytMenuMappingCopy.CopyTo(bytMd5Value, iPalcePoint1)

        ' Overwrites any existing config.raw; the output is the hash, then the length, then the
        ' body.
        My.Computer.FileSystem.WriteAllBytes(m_szFolderPath & "\" & "config.raw", bytMd5Value, False)


        ' The return value only confirms that the file exists after the write.
        If (IO.File.Exists(m_szFolderPath & "\" & "config.raw")) Then
            bRet = True
        End If

        Return bRet
    End Function

End Class
