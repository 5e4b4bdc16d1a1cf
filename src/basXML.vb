' Reads and writes values in XML files by a path of element names: a root plus up to ten nested
' levels, where the first empty or Nothing name ends the path. Lookups use either LINQ to XML
' element chains (PF_GETXMLSTRING, PF_SETXMLSTRING) or XmlDocument with an XPath string built from
' the names (PF_GETXMLSELECTNODES and the functions modelled on it). Each reading or writing call
' loads the file afresh, and writers save at once, so no document is held between calls.
' PF_GETXMLSTRING answers a missing setting with a default and stores it through PF_SETXMLSTRING,
' whose Catch block creates absent elements for a fixed set of keys. The message functions read
' the Title, Text and Style children of one selected node into a message box.
Imports System.Xml

''' <summary>
''' A Module, so every member is shared and can be called without qualification from the rest of the
''' program.
''' </summary>
Module basXML

    '***メッセージＸＭＬ
    Public Function GetXmlMessageBox(lpFileName As String, lpRootName As String, lpNestName1 As String, Optional lpNestName2 As String = Nothing _
                                , Optional lpNestName3 As String = Nothing, Optional lpNestName4 As String = Nothing, Optional lpNestName5 As String = Nothing _
                                , Optional lpNestName6 As String = Nothing, Optional lpNestName7 As String = Nothing, Optional lpNestName8 As String = Nothing _
                                , Optional lpNestName9 As String = Nothing, Optional lpNestName10 As String = Nothing) As PD_XML_MSGBOX_TYPE
        ' Any error below jumps to ERR_PROC. This includes a path that selects nothing, where
        ' XN_MSG is Nothing and reading ChildNodes throws, and a Style text that CInt cannot
        ' convert.
        On Error GoTo ERR_PROC
        ' Filled field by field. A field whose child element is absent keeps its default: Nothing
        ' for the strings and 0 (OkOnly) for the style.
        Dim R_MSG As New PD_XML_MSGBOX_TYPE
        Dim XN_MSG As XmlNode

        ' The path is passed through unchanged, so the first-empty-name rule and XPath building of
        ' PF_GETXMLSELECTNODES apply. If the file cannot be loaded, that function shows its own
        ' message and returns Nothing, which then fails here as well, so two messages appear.
        XN_MSG = PF_GETXMLSELECTNODES(lpFileName, lpRootName, lpNestName1, lpNestName2, lpNestName3, lpNestName4, lpNestName5, lpNestName6, lpNestName7, lpNestName8, lpNestName9, lpNestName10)

        ' Only direct children are examined, and they are matched by element name. If a name
        ' appears twice, the later child overwrites the earlier value. Text and comment children
        ' match no Case and are skipped.
        For I_CNT As Integer = 0 To XN_MSG.ChildNodes.Count - 1
            Select Case XN_MSG.ChildNodes.Item(I_CNT).Name
                Case "Title"
                    R_MSG.sMSGTITLE = XN_MSG.ChildNodes.Item(I_CNT).InnerText
                Case CN_XML_ELEMENT_TEXT
                    R_MSG.sMSGTEXT = XN_MSG.ChildNodes.Item(I_CNT).InnerText
                Case CN_XML_ELEMENT_CONTROLSTYLE
                    ' Style holds the MsgBoxStyle as a number, e.g. <Style>4</Style> gives YesNo.
                    ' A non-numeric value raises an error here.
                    R_MSG.sMSGSTYLE = CInt(XN_MSG.ChildNodes.Item(I_CNT).InnerText)
            End Select
        Next
        ' Every success path returns before the label, so ERR_PROC is reached only through an
        ' error.
        Return R_MSG
' The handler lists every argument, so the path that failed can be read from the message.
ERR_PROC:
        MsgBox("下記設定取得エラー" & vbCrLf _
               & "lpFileName = " & lpFileName & vbCrLf _
               & "lpRootName = " & lpRootName & vbCrLf _
               & "lpNestName1 = " & lpNestName1 & vbCrLf _
               & "lpNestName2 = " & lpNestName2 & vbCrLf _
               & "lpNestName3 = " & lpNestName3 & vbCrLf _
               & "lpNestName4 = " & lpNestName4 & vbCrLf _
               & "lpNestName5 = " & lpNestName5 & vbCrLf _
               & "lpNestName6 = " & lpNestName6 & vbCrLf _
               & "lpNestName7 = " & lpNestName7 & vbCrLf _
               & "lpNestName8 = " & lpNestName8 & vbCrLf _
               & "lpNestName9 = " & lpNestName9 & vbCrLf _
               & "lpNestName10 = " & lpNestName10 _
               , MsgBoxStyle.Critical, PD_APPTITLE & " PF_GETXMLSTRING")
        Err.Clear()
        ' Returning Nothing from a function that returns a Structure gives its default value. The
        ' caller therefore gets Nothing strings and style 0, the same result as a node that has no
        ' children.
        Return Nothing
    End Function

    ''' <summary>
    ''' Does the same lookup as GetXmlMessageBox but shows the box itself and returns the button the
    ''' user pressed.
    ''' </summary>
    Public Function ShowXmlMessageBox(lpFileName As String, lpRootName As String, lpNestName1 As String, Optional lpNestName2 As String = Nothing _
                                , Optional lpNestName3 As String = Nothing, Optional lpNestName4 As String = Nothing, Optional lpNestName5 As String = Nothing _
                                , Optional lpNestName6 As String = Nothing, Optional lpNestName7 As String = Nothing, Optional lpNestName8 As String = Nothing _
                                , Optional lpNestName9 As String = Nothing, Optional lpNestName10 As String = Nothing) As MsgBoxResult
        On Error GoTo ERR_PROC
        Dim R_MSGTEXT As String = Nothing
        Dim R_MSGTITLE As String = Nothing
        ' OkOnly is the fallback when the node has no Style child. Text and title fall back to
        ' Nothing.
        Dim R_MSGSTYLE As MsgBoxStyle = MsgBoxStyle.OkOnly

        Dim XN_MSG As XmlNode
        XN_MSG = PF_GETXMLSELECTNODES(lpFileName, lpRootName, lpNestName1, lpNestName2, lpNestName3, lpNestName4, lpNestName5, lpNestName6, lpNestName7, lpNestName8, lpNestName9, lpNestName10)

        ' Uses the same child matching as GetXmlMessageBox: a later duplicate wins and non-element
        ' children are skipped.
        For I_CNT As Integer = 0 To XN_MSG.ChildNodes.Count - 1
            Select Case XN_MSG.ChildNodes.Item(I_CNT).Name
                Case "Title"
                    R_MSGTITLE = XN_MSG.ChildNodes.Item(I_CNT).InnerText
                Case CN_XML_ELEMENT_TEXT
                    R_MSGTEXT = XN_MSG.ChildNodes.Item(I_CNT).InnerText
                Case CN_XML_ELEMENT_CONTROLSTYLE
                    R_MSGSTYLE = CInt(XN_MSG.ChildNodes.Item(I_CNT).InnerText)
            End Select
        Next
        ' The result of the shown box is passed straight back, e.g. a Style of 4 (YesNo) yields
        ' Yes or No.
        Return MsgBox(R_MSGTEXT, R_MSGSTYLE, R_MSGTITLE)
ERR_PROC:
        MsgBox("メッセージボックス内容の取得に失敗しました。" & vbCrLf _
                & "lpFileNameにあるXMLファイルの確認をお願いいたします。" & vbCrLf _
                & "lpFileName = " & lpFileName & vbCrLf _
                & "lpRootName = " & lpRootName & vbCrLf _
                & "lpNestName1 = " & lpNestName1 & vbCrLf _
                & "lpNestName2 = " & lpNestName2 & vbCrLf _
                & "lpNestName3 = " & lpNestName3 & vbCrLf _
                & "lpNestName4 = " & lpNestName4 & vbCrLf _
                & "lpNestName5 = " & lpNestName5 & vbCrLf _
                & "lpNestName6 = " & lpNestName6 & vbCrLf _
                & "lpNestName7 = " & lpNestName7 & vbCrLf _
                & "lpNestName8 = " & lpNestName8 & vbCrLf _
                & "lpNestName9 = " & lpNestName9 & vbCrLf _
                & "lpNestName10 = " & lpNestName10 _
               , MsgBoxStyle.Information, PD_APPTITLE & " PF_XMLMSGBOX")
        Err.Clear()
        ' A failure returns No, the same value a user gets by choosing No in a YesNo box. A caller
        ' that acts only on Yes therefore treats a missing message as a refusal.
        Return MsgBoxResult.No

    End Function

    '***パスとＲＯＯＴ＆１枚目のノードとテキストボックスさえ渡せばテキストを返す
    Public Function PF_GETXMLNODESTRING(lpFileName As String, lpRootName As String, lpNestName1 As String, Optional lpNestName2 As String = Nothing _
                                 , Optional lpNestName3 As String = Nothing, Optional lpNestName4 As String = Nothing, Optional lpNestName5 As String = Nothing _
                                 , Optional lpNestName6 As String = Nothing, Optional lpNestName7 As String = Nothing, Optional lpNestName8 As String = Nothing _
                                 , Optional lpNestName9 As String = Nothing, Optional lpNestName10 As String = Nothing) As String
        On Error GoTo ERR_PROC

        Dim XN_MSG As XmlNode
        XN_MSG = PF_GETXMLSELECTNODES(lpFileName, lpRootName, lpNestName1, lpNestName2, lpNestName3, lpNestName4, lpNestName5, lpNestName6, lpNestName7, lpNestName8, lpNestName9, lpNestName10)

        ' ChildNodes(0) is the first child node of the selected node, not its full text. For
        ' <Name>abc</Name> it is the text node "abc". When the first child is an element, its
        ' InnerText is returned instead. No match, or a node without children, raises an error and
        ' leads to the empty string below.
        Return XN_MSG.ChildNodes(0).InnerText
ERR_PROC:

        MsgBox("ＸＭＬファイル取得に失敗しました。" & vbCrLf _
                & "lpFileNameをご確認ください。" _
                & "lpFileName = " & lpFileName & vbCrLf _
                & "lpRootName = " & lpRootName & vbCrLf _
                & "lpNestName1 = " & lpNestName1 & vbCrLf _
                & "lpNestName2 = " & lpNestName2 & vbCrLf _
                & "lpNestName3 = " & lpNestName3 & vbCrLf _
                & "lpNestName4 = " & lpNestName4 & vbCrLf _
                & "lpNestName5 = " & lpNestName5 & vbCrLf _
                & "lpNestName6 = " & lpNestName6 & vbCrLf _
                & "lpNestName7 = " & lpNestName7 & vbCrLf _
                & "lpNestName8 = " & lpNestName8 & vbCrLf _
                & "lpNestName9 = " & lpNestName9 & vbCrLf _
                & "lpNestName10 = " & lpNestName10 _
                , MsgBoxStyle.Information, PD_APPTITLE & " PF_GETXMLNODESTRING")
        Err.Clear()
        ' The empty string returned on failure equals the text of an empty element, so the result
        ' alone does not show which case happened.
        Return ""

    End Function

    '***パスとＲＯＯＴ＆１枚目のノードとテキストボックスさえ渡せばテキストを変更する
    Public Function PF_SETXMLSTRING(lpSetValue As String, lpFileName As String, lpRootName As String, lpNestName1 As String _
                                    , Optional lpNestName2 As String = Nothing, Optional lpNestName3 As String = Nothing, Optional lpNestName4 As String = Nothing _
                                    , Optional lpNestName5 As String = Nothing, Optional lpNestName6 As String = Nothing, Optional lpNestName7 As String = Nothing _
                                    , Optional lpNestName8 As String = Nothing, Optional lpNestName9 As String = Nothing, Optional lpNestName10 As String = Nothing) As Boolean

        ' Stays True on every path except the repair block's Case Else. True therefore means the
        ' value was set or a repair branch ran, including branches whose own errors are swallowed.
        Dim R_CHK As Boolean = True

        Dim XD_SETTING As XDocument
        Dim XE_SETTING As XElement

        ' Loaded outside the Try, so a missing or malformed file raises to the caller instead of
        ' reaching the repair code.
        XD_SETTING = XDocument.Load(lpFileName)

        Try
            ' The deepest non-empty name picks the branch. VB compares a String with Nothing as if
            ' it were "", so an empty name also counts as absent. For example, names Font,
            ' PrintMenu and Name run the lpNestName3 branch.
            If lpNestName10 <> Nothing Then
                ' XContainer.Element returns Nothing for a missing child, so any missing step
                ' makes the next call or the Value assignment throw, and control moves to the
                ' Catch. Setting Value replaces all content of the final element with the given
                ' text.
                XD_SETTING.Element(lpRootName).Element(lpNestName1).Element(lpNestName2).Element(lpNestName3).Element(lpNestName4).Element(lpNestName5).Element(lpNestName6).Element(lpNestName7).Element(lpNestName8).Element(lpNestName9).Element(lpNestName10).Value() = lpSetValue
            ElseIf lpNestName9 <> Nothing Then
                XD_SETTING.Element(lpRootName).Element(lpNestName1).Element(lpNestName2).Element(lpNestName3).Element(lpNestName4).Element(lpNestName5).Element(lpNestName6).Element(lpNestName7).Element(lpNestName8).Element(lpNestName9).Value() = lpSetValue
            ElseIf lpNestName8 <> Nothing Then
                XD_SETTING.Element(lpRootName).Element(lpNestName1).Element(lpNestName2).Element(lpNestName3).Element(lpNestName4).Element(lpNestName5).Element(lpNestName6).Element(lpNestName7).Element(lpNestName8).Value() = lpSetValue
            ElseIf lpNestName7 <> Nothing Then
                XD_SETTING.Element(lpRootName).Element(lpNestName1).Element(lpNestName2).Element(lpNestName3).Element(lpNestName4).Element(lpNestName5).Element(lpNestName6).Element(lpNestName7).Value() = lpSetValue
            ElseIf lpNestName6 <> Nothing Then
                XD_SETTING.Element(lpRootName).Element(lpNestName1).Element(lpNestName2).Element(lpNestName3).Element(lpNestName4).Element(lpNestName5).Element(lpNestName6).Value() = lpSetValue
            ElseIf lpNestName5 <> Nothing Then
                XD_SETTING.Element(lpRootName).Element(lpNestName1).Element(lpNestName2).Element(lpNestName3).Element(lpNestName4).Element(lpNestName5).Value() = lpSetValue
            ElseIf lpNestName4 <> Nothing Then
                XD_SETTING.Element(lpRootName).Element(lpNestName1).Element(lpNestName2).Element(lpNestName3).Element(lpNestName4).Value() = lpSetValue
            ElseIf lpNestName3 <> Nothing Then
                XD_SETTING.Element(lpRootName).Element(lpNestName1).Element(lpNestName2).Element(lpNestName3).Value() = lpSetValue
            ElseIf lpNestName2 <> Nothing Then
                XD_SETTING.Element(lpRootName).Element(lpNestName1).Element(lpNestName2).Value() = lpSetValue
            Else
                XD_SETTING.Element(lpRootName).Element(lpNestName1).Value() = lpSetValue
            End If
            ' Saves only after the assignment succeeds. A failed lookup leaves the file untouched
            ' unless a repair branch saves its own change.
            XD_SETTING.Save(lpFileName)
        Catch exc As Exception
            ' The repair key joins file name, root and first level with colons. It matches only
            ' when lpFileName is exactly the string held in PD_LicenseXML or
            ' PD_SYSTEM_SETTING.sSettingXML, so the same file written as a different path string
            ' falls to Case Else.
            Select Case lpFileName + ":" + lpRootName + ":" + lpNestName1
                ' Appends <Kushizashi> holding the value as a new child of the root. Any failure
                ' of that append or save is ignored, and True is still returned.
                Case PD_LicenseXML + ":Root:Kushizashi"
                    Try
                        XE_SETTING = New XElement(lpNestName1, lpSetValue)
                        ' Elements(lpRootName) on the document yields the root only when its name
                        ' matches, and Last throws on an empty sequence. A root with another name
                        ' therefore ends in the empty Catch.
                        XD_SETTING.Elements(lpRootName).Last.Add(XE_SETTING)
                        XD_SETTING.Save(lpFileName)

                    Catch exc1 As Exception

                    End Try

                    R_CHK = True

                ' MenuColor is a group. The first attempt adds the child named lpNestName2 to the
                ' last existing MenuColor. When no MenuColor exists, Last throws and the inner
                ' Catch creates MenuColor with that child already inside, holding the value.
                Case PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:MenuColor"
                    Try
                        XE_SETTING = New XElement(lpNestName2, lpSetValue)
                        XD_SETTING.Elements(lpRootName).Elements(lpNestName1).Last.Add(XE_SETTING)
                        XD_SETTING.Save(lpFileName)
                    Catch exc1 As Exception
                        XE_SETTING = New XElement(lpNestName1, New XElement(lpNestName2, lpSetValue))
                        XD_SETTING.Elements(lpRootName).Last.Add(XE_SETTING)
                        XD_SETTING.Save(lpFileName)
                    End Try
                    R_CHK = True
                ' These flat settings sit directly under System_Setting. For example,
                ' PF_SETXMLSTRING("ON", PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "AppEnd")
                ' on a file without AppEnd fails at the Value assignment, lands here and appends
                ' <AppEnd>ON</AppEnd> as the root's last child.
                Case PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:BlankLine", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:PreviewMenu", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:SaveComplet", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:AppEnd", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:WindowMax", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:MainMenu", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:MenuWidth", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:MenuHeight", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:PreviewSize", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:PrintMenu", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:UpdateCheck", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:UpdateNext", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:YbcodeCheck", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:YbcodeNext", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:PsetNocheck", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:PsetNoCopy", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:MdbChangeBounds", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:TextBoxClick", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:ReferenceFind", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:CustomerBar", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:DMProcess"
                    Try
                        XE_SETTING = New XElement(lpNestName1, lpSetValue)
                        XD_SETTING.Elements(lpRootName).Last.Add(XE_SETTING)
                        XD_SETTING.Save(lpFileName)
                    Catch exc1 As Exception

                    End Try
                    ' Errors in the append are swallowed, so True is returned even when nothing
                    ' was written.
                    R_CHK = True
                ' A Font path has three levels below the root, Font, a group and a property, so
                ' lpNestName2 and lpNestName3 are both needed here. This branch has no Try, so an
                ' error in it leaves the Catch and reaches the caller. R_CHK is not changed and
                ' stays True.
                Case PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:Font"
                    ' A missing Font element is added first. A missing Font group such as PrintMenu
                    ' is then created together with its child, Name or Size, and a child of an
                    ' existing group is appended to the last group of that name.
                    If Not XD_SETTING.Elements(lpRootName).Elements(lpNestName1).Any Then XD_SETTING.Elements(lpRootName).Last.Add(New XElement(lpNestName1))
                    ' Each test reads the tree again after the previous step, so a Font element
                    ' added on the line above is already found here.
                    If Not XD_SETTING.Elements(lpRootName).Elements(lpNestName1).Elements(lpNestName2).Any Then
                        XE_SETTING = New XElement(lpNestName2, New XElement(lpNestName3, lpSetValue))
                        XD_SETTING.Elements(lpRootName).Elements(lpNestName1).Last.Add(XE_SETTING)
                        XD_SETTING.Save(lpFileName)
                    Else
                        XE_SETTING = New XElement(lpNestName3, lpSetValue)
                        XD_SETTING.Elements(lpRootName).Elements(lpNestName1).Elements(lpNestName2).Last.Add(XE_SETTING)
                        XD_SETTING.Save(lpFileName)
                    End If

                ' Keys outside the lists are not repaired, and the file is left as loaded. Err
                ' carries the caught exception's description because VB fills Err on entering a
                ' Catch block.
                Case Else
                    MsgBox(Err.Description)
                    Err.Clear()
                    R_CHK = False
            End Select
        End Try

        Return R_CHK

    End Function

    ''' <summary>
    ''' Reads the text of the element at root/nest1/.../nestN, choosing the chain the same way
    ''' PF_SETXMLSTRING does. A missing setting sends control to ERR_PROC. For known keys, the
    ''' handler writes a default through PF_SETXMLSTRING and returns it, so the next read finds the
    ''' value in the file.
    ''' </summary>
    Public Function PF_GETXMLSTRING(lpFileName As String, lpRootName As String, lpNestName1 As String, Optional lpNestName2 As String = Nothing _
                                    , Optional lpNestName3 As String = Nothing, Optional lpNestName4 As String = Nothing, Optional lpNestName5 As String = Nothing _
                                    , Optional lpNestName6 As String = Nothing, Optional lpNestName7 As String = Nothing, Optional lpNestName8 As String = Nothing _
                                    , Optional lpNestName9 As String = Nothing, Optional lpNestName10 As String = Nothing) As String
        ' Both a load failure and a missing element (Element returning Nothing, then a member
        ' access on it) jump to ERR_PROC. Every branch of the If returns, so the label is never
        ' reached by falling through.
        On Error GoTo ERR_PROC

        Dim XD_SETTING As XDocument = XDocument.Load(lpFileName)

        If lpNestName10 <> Nothing Then
            Return XD_SETTING.Element(lpRootName).Element(lpNestName1).Element(lpNestName2).Element(lpNestName3).Element(lpNestName4).Element(lpNestName5).Element(lpNestName6).Element(lpNestName7).Element(lpNestName8).Element(lpNestName9).Element(lpNestName10).Value()
        ElseIf lpNestName9 <> Nothing Then
            Return XD_SETTING.Element(lpRootName).Element(lpNestName1).Element(lpNestName2).Element(lpNestName3).Element(lpNestName4).Element(lpNestName5).Element(lpNestName6).Element(lpNestName7).Element(lpNestName8).Element(lpNestName9).Value()
        ElseIf lpNestName8 <> Nothing Then
            Return XD_SETTING.Element(lpRootName).Element(lpNestName1).Element(lpNestName2).Element(lpNestName3).Element(lpNestName4).Element(lpNestName5).Element(lpNestName6).Element(lpNestName7).Element(lpNestName8).Value()
        ElseIf lpNestName7 <> Nothing Then
            Return XD_SETTING.Element(lpRootName).Element(lpNestName1).Element(lpNestName2).Element(lpNestName3).Element(lpNestName4).Element(lpNestName5).Element(lpNestName6).Element(lpNestName7).Value()
        ElseIf lpNestName6 <> Nothing Then
            Return XD_SETTING.Element(lpRootName).Element(lpNestName1).Element(lpNestName2).Element(lpNestName3).Element(lpNestName4).Element(lpNestName5).Element(lpNestName6).Value()
        ElseIf lpNestName5 <> Nothing Then
            Return XD_SETTING.Element(lpRootName).Element(lpNestName1).Element(lpNestName2).Element(lpNestName3).Element(lpNestName4).Element(lpNestName5).Value()
        ElseIf lpNestName4 <> Nothing Then
            Return XD_SETTING.Element(lpRootName).Element(lpNestName1).Element(lpNestName2).Element(lpNestName3).Element(lpNestName4).Value()
        ElseIf lpNestName3 <> Nothing Then
            Return XD_SETTING.Element(lpRootName).Element(lpNestName1).Element(lpNestName2).Element(lpNestName3).Value()
        ElseIf lpNestName2 <> Nothing Then
            Return XD_SETTING.Element(lpRootName).Element(lpNestName1).Element(lpNestName2).Value()
        Else
            ' Value is the joined text of the element and all its descendants, and "" for an empty
            ' element.
            Return XD_SETTING.Element(lpRootName).Element(lpNestName1).Value()
        End If

' An error raised inside this handler, for example by a repair write, is not caught again while
' the handler is active and passes to the caller.
ERR_PROC:

        ' Uses the same colon-joined key as PF_SETXMLSTRING, so the two key lists must stay in
        ' step. A key given a default here but missing from the setter's Case lists would reach
        ' its Case Else and show an error instead of being created.
        Select Case lpFileName + ":" + lpRootName + ":" + lpNestName1
            Case PD_LicenseXML + ":Root:Kushizashi"
                Err.Clear()
                ' Writes OFF as the stored default and returns the same text, so the first read
                ' agrees with later reads from the file.
                PF_SETXMLSTRING("OFF", PD_LicenseXML, "Root", lpNestName1)
                Return "OFF"
            Case PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:MenuColor"

                Err.Clear()
                ' MenuColor gets a fixed fallback, but nothing is written. The file stays without
                ' MenuColor, and every read comes back here until a value is set.
                Return "-986896"
            ' These settings default to ON. The write goes through PF_SETXMLSTRING, whose chain
            ' fails the same way and whose Catch appends the element, so control does not loop
            ' back here.
            Case PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:PreviewMenu", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:SaveComplet", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:AppEnd"
                PF_SETXMLSTRING("ON", PD_SYSTEM_SETTING.sSettingXML, "System_Setting", lpNestName1)
                Err.Clear()
                Return "ON"
            ' BlankLine is also listed in the next Case. Select Case takes the first matching
            ' clause, so BlankLine defaults to OFF.
            Case PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:BlankLine", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:WindowMax", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:TextBoxClick", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:ReferenceFind", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:CustomerBar"
                Err.Clear()
                PF_SETXMLSTRING("OFF", PD_SYSTEM_SETTING.sSettingXML, "System_Setting", lpNestName1)
                Return "OFF"
            ' These numeric settings default to 0, written and returned as text.
            Case PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:BlankLine", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:MainMenu", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:MenuWidth", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:MenuHeight", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:DMProcess"
                Err.Clear()
                PF_SETXMLSTRING("0", PD_SYSTEM_SETTING.sSettingXML, "System_Setting", lpNestName1)
                Return "0"
            ' These check flags default to OFF and are stored so that later reads find them.
            Case PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:UpdateCheck", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:PsetNocheck", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:YbcodeCheck", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:PsetNoCopy"
                Err.Clear()
                PF_SETXMLSTRING("OFF", PD_SYSTEM_SETTING.sSettingXML, "System_Setting", lpNestName1)
                Return "OFF"
            ' UpdateNext and YbcodeNext default to an empty string, stored as an empty element.
            Case PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:UpdateNext", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:YbcodeNext"
                Err.Clear()
                PF_SETXMLSTRING("", PD_SYSTEM_SETTING.sSettingXML, "System_Setting", lpNestName1)
                Return ""
            Case PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:PreviewSize", PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:PrintMenu"
                Err.Clear()
                PF_SETXMLSTRING("0", PD_SYSTEM_SETTING.sSettingXML, "System_Setting", lpNestName1)
                Return "0"
            ' Writes under the literal name MdbChangeBounds, which equals lpNestName1 for this
            ' key.
            Case PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:MdbChangeBounds"
                PF_SETXMLSTRING("", PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "MdbChangeBounds")
                Return ""
            ' The Font default depends on group and property. Both groups take the system menu
            ' font: Name comes from SystemFonts.MenuFont.Name, and Size from its SizeInPoints
            ' turned into text by ToString. The stored size therefore follows the current
            ' culture's number format.
            Case PD_SYSTEM_SETTING.sSettingXML + ":System_Setting:Font"
                Select Case lpNestName2 + ":" + lpNestName3
                    Case "PrintMenu:Name"
                        ' Passing all three names makes the setter try Font/group/property, fail,
                        ' and take its Font repair branch. That branch creates whichever of Font
                        ' and the group are missing.
                        PF_SETXMLSTRING(System.Drawing.SystemFonts.MenuFont.Name, PD_SYSTEM_SETTING.sSettingXML, "System_Setting", lpNestName1, lpNestName2, lpNestName3)
                        Return System.Drawing.SystemFonts.MenuFont.Name
                    Case "PrintMenu:Size"
                        PF_SETXMLSTRING(System.Drawing.SystemFonts.MenuFont.SizeInPoints.ToString, PD_SYSTEM_SETTING.sSettingXML, "System_Setting", lpNestName1, lpNestName2, lpNestName3)
                        Return System.Drawing.SystemFonts.MenuFont.SizeInPoints.ToString
                    Case "Reference:Name"
                        PF_SETXMLSTRING(System.Drawing.SystemFonts.MenuFont.Name, PD_SYSTEM_SETTING.sSettingXML, "System_Setting", lpNestName1, lpNestName2, lpNestName3)
                        Return System.Drawing.SystemFonts.MenuFont.Name
                    Case "Reference:Size"
                        PF_SETXMLSTRING(System.Drawing.SystemFonts.MenuFont.SizeInPoints.ToString, PD_SYSTEM_SETTING.sSettingXML, "System_Setting", lpNestName1, lpNestName2, lpNestName3)
                        Return System.Drawing.SystemFonts.MenuFont.SizeInPoints.ToString
                    ' Any other Font group or property returns nothing here. Control leaves the
                    ' function without a Return, so the caller receives Nothing.
                    Case Else

                End Select
            ' Keys without a default are not written. The full path is shown, and Nothing is
            ' returned.
            Case Else
                MsgBox("下記設定取得エラー" & vbCrLf _
                & "lpFileName = " & lpFileName & vbCrLf _
                & "lpRootName = " & lpRootName & vbCrLf _
                & "lpNestName1 = " & lpNestName1 & vbCrLf _
                & "lpNestName2 = " & lpNestName2 & vbCrLf _
                & "lpNestName3 = " & lpNestName3 & vbCrLf _
                & "lpNestName4 = " & lpNestName4 & vbCrLf _
                & "lpNestName5 = " & lpNestName5 & vbCrLf _
                & "lpNestName6 = " & lpNestName6 & vbCrLf _
                & "lpNestName7 = " & lpNestName7 & vbCrLf _
                & "lpNestName8 = " & lpNestName8 & vbCrLf _
                & "lpNestName9 = " & lpNestName9 & vbCrLf _
                & "lpNestName10 = " & lpNestName10 _
               , MsgBoxStyle.Critical, PD_APPTITLE & " PF_GETXMLSTRING")
                Err.Clear()
                Return Nothing
        End Select

    End Function


    ''' <summary>
    ''' Counts the child nodes of the first node matched by root/nest1/.../nestN. ChildNodes
    ''' includes text nodes, so an element holding only text counts 1, and
    ''' &lt;List&gt;&lt;A/&gt;&lt;B/&gt;&lt;/List&gt; counts 2. A path with no match and an empty
    ''' element both give 0.
    ''' </summary>
    Public Function PF_GETXMLCHILDCOUNT(lpFileName As String, lpRootName As String, lpNestName1 As String, Optional lpNestName2 As String = Nothing _
                                     , Optional lpNestName3 As String = Nothing, Optional lpNestName4 As String = Nothing, Optional lpNestName5 As String = Nothing _
                                     , Optional lpNestName6 As String = Nothing, Optional lpNestName7 As String = Nothing, Optional lpNestName8 As String = Nothing _
                                     , Optional lpNestName9 As String = Nothing, Optional lpNestName10 As String = Nothing) As Integer
        Dim document As New System.Xml.XmlDocument
        ' With XmlResolver set to Nothing, the load does not fetch external DTDs or entities
        ' referenced by the file.
        document.XmlResolver = Nothing
        ' Loaded before the Try, so a missing or malformed file raises to the caller rather than
        ' returning 0.
        document.Load(lpFileName)
        Try
            ' ノードを選択する
            If lpNestName10 <> Nothing Then
                ' The path is relative to the document node, so it selects from the root element
                ' just like an absolute path. Item(0) is Nothing when nothing matches, and reading
                ' ChildNodes then throws into the Catch.
                Return document.SelectNodes(lpRootName + "/" + lpNestName1 + "/" + lpNestName2 + "/" + lpNestName3 + "/" + lpNestName4 + "/" + lpNestName5 + "/" + lpNestName6 + "/" + lpNestName7 + "/" + lpNestName8 + "/" + lpNestName9 + "/" + lpNestName10).Item(0).ChildNodes.Count
            ElseIf lpNestName9 <> Nothing Then
                Return document.SelectNodes(lpRootName + "/" + lpNestName1 + "/" + lpNestName2 + "/" + lpNestName3 + "/" + lpNestName4 + "/" + lpNestName5 + "/" + lpNestName6 + "/" + lpNestName7 + "/" + lpNestName8 + "/" + lpNestName9).Item(0).ChildNodes.Count
            ElseIf lpNestName8 <> Nothing Then
                Return document.SelectNodes(lpRootName + "/" + lpNestName1 + "/" + lpNestName2 + "/" + lpNestName3 + "/" + lpNestName4 + "/" + lpNestName5 + "/" + lpNestName6 + "/" + lpNestName7 + "/" + lpNestName8).Item(0).ChildNodes.Count
            ElseIf lpNestName7 <> Nothing Then
                Return document.SelectNodes(lpRootName + "/" + lpNestName1 + "/" + lpNestName2 + "/" + lpNestName3 + "/" + lpNestName4 + "/" + lpNestName5 + "/" + lpNestName6 + "/" + lpNestName7).Item(0).ChildNodes.Count
            ElseIf lpNestName6 <> Nothing Then
                Return document.SelectNodes(lpRootName + "/" + lpNestName1 + "/" + lpNestName2 + "/" + lpNestName3 + "/" + lpNestName4 + "/" + lpNestName5 + "/" + lpNestName6).Item(0).ChildNodes.Count
            ElseIf lpNestName5 <> Nothing Then
                Return document.SelectNodes(lpRootName + "/" + lpNestName1 + "/" + lpNestName2 + "/" + lpNestName3 + "/" + lpNestName4 + "/" + lpNestName5).Item(0).ChildNodes.Count
            ElseIf lpNestName4 <> Nothing Then
                Return document.SelectNodes(lpRootName + "/" + lpNestName1 + "/" + lpNestName2 + "/" + lpNestName3 + "/" + lpNestName4).Item(0).ChildNodes.Count
            ElseIf lpNestName3 <> Nothing Then
                Return document.SelectNodes(lpRootName + "/" + lpNestName1 + "/" + lpNestName2 + "/" + lpNestName3).Item(0).ChildNodes.Count
            ElseIf lpNestName2 <> Nothing Then
                Return document.SelectNodes(lpRootName + "/" + lpNestName1 + "/" + lpNestName2).Item(0).ChildNodes.Count
            Else
                Return document.SelectNodes(lpRootName + "/" + lpNestName1).Item(0).ChildNodes.Count
            End If
        Catch exc As Exception
            Return 0
        End Try


    End Function

    ''' <summary>
    ''' Walks down by tag name from the document element and ignores lpRootName. It returns the list
    ''' found at the deepest given level. Each level searches descendants at any depth and continues
    ''' only from the first element of the previous list, because the Return inside every loop ends
    ''' the walk on its first pass. With nest1 Item and nest2 Name, it returns all Name elements
    ''' under the first Item.
    ''' </summary>
    Public Function PF_GETXMLNODELIST(lpFileName As String, lpRootName As String, lpNestName1 As String, Optional lpNestName2 As String = Nothing _
                                 , Optional lpNestName3 As String = Nothing, Optional lpNestName4 As String = Nothing, Optional lpNestName5 As String = Nothing _
                                 , Optional lpNestName6 As String = Nothing, Optional lpNestName7 As String = Nothing, Optional lpNestName8 As String = Nothing _
                                 , Optional lpNestName9 As String = Nothing, Optional lpNestName10 As String = Nothing) As XmlNodeList
        On Error GoTo ERR_PROC
        Dim document As New System.Xml.XmlDocument
        document.XmlResolver = Nothing
        document.Load(lpFileName)
        ' ルート要素を取得する
        Dim root As System.Xml.XmlElement = document.DocumentElement

        '■ドキュメントルートのTEST要素を取得する。　昇順に記述する
        Dim nodes1 As System.Xml.XmlNodeList = root.GetElementsByTagName(lpNestName1)
        ' A comparison with Nothing is also true for "", so the first empty name ends the walk.
        ' The list gathered so far is returned, and later names are ignored.
        If lpNestName2 = Nothing Then
            Return nodes1
        End If
        ' When a list is empty, its loop body never runs. Control then leaves all the loops and
        ' falls into the ERR_PROC code below, which shows the messages and returns Nothing even
        ' though no error was raised.
        For Each leaf1 As System.Xml.XmlElement In nodes1
            Dim nodes2 As System.Xml.XmlNodeList = leaf1.GetElementsByTagName(lpNestName2)
            If lpNestName3 = Nothing Then
                Return nodes2
            End If

            For Each leaf2 As System.Xml.XmlElement In nodes2
                Dim nodes3 As System.Xml.XmlNodeList = leaf2.GetElementsByTagName(lpNestName3)
                If lpNestName4 = Nothing Then
                    Return nodes3
                End If
                For Each leaf3 As System.Xml.XmlElement In nodes3
                    Dim nodes4 As System.Xml.XmlNodeList = leaf3.GetElementsByTagName(lpNestName4)
                    If lpNestName5 = Nothing Then
                        Return nodes4
                    End If
                    For Each leaf4 As System.Xml.XmlElement In nodes4
                        Dim nodes5 As System.Xml.XmlNodeList = leaf4.GetElementsByTagName(lpNestName5)
                        If lpNestName6 = Nothing Then
                            Return nodes5
                        End If
                        For Each leaf5 As System.Xml.XmlElement In nodes5
                            Dim nodes6 As System.Xml.XmlNodeList = leaf5.GetElementsByTagName(lpNestName6)
                            If lpNestName7 = Nothing Then
                                Return nodes6
                            End If
                            For Each leaf6 As System.Xml.XmlElement In nodes6
                                Dim nodes7 As System.Xml.XmlNodeList = leaf6.GetElementsByTagName(lpNestName7)
                                If lpNestName8 = Nothing Then
                                    Return nodes7
                                End If
                                For Each leaf7 As System.Xml.XmlElement In nodes7
                                    Dim nodes8 As System.Xml.XmlNodeList = leaf7.GetElementsByTagName(lpNestName8)
                                    If lpNestName9 = Nothing Then
                                        Return nodes8
                                    End If
                                    For Each leaf8 As System.Xml.XmlElement In nodes8
                                        Dim nodes9 As System.Xml.XmlNodeList = leaf8.GetElementsByTagName(lpNestName9)
                                        If lpNestName10 = Nothing Then
                                            Return nodes9
                                        End If
                                        For Each leaf9 As System.Xml.XmlElement In nodes9
                                            Dim nodes10 As System.Xml.XmlNodeList = leaf9.GetElementsByTagName(lpNestName10)
                                            ' Ten levels is the deepest case. The list is taken
                                            ' from the first element of level nine.
                                            Return nodes10
                                        Next

                                    Next
                                Next
                            Next
                        Next
                    Next
                Next
            Next
        Next

ERR_PROC:
        ' Err.Description is empty when this code is reached by falling out of the loops rather
        ' than through an error.
        MsgBox(Err.Description)
        MsgBox("下記設定取得エラー" & vbCrLf _
               & "lpFileName = " & lpFileName & vbCrLf _
               & "lpRootName = " & lpRootName & vbCrLf _
               & "lpNestName1 = " & lpNestName1 & vbCrLf _
               & "lpNestName2 = " & lpNestName2 & vbCrLf _
               & "lpNestName3 = " & lpNestName3 & vbCrLf _
               & "lpNestName4 = " & lpNestName4 & vbCrLf _
               & "lpNestName5 = " & lpNestName5 & vbCrLf _
               & "lpNestName6 = " & lpNestName6 & vbCrLf _
               & "lpNestName7 = " & lpNestName7 & vbCrLf _
               & "lpNestName8 = " & lpNestName8 & vbCrLf _
               & "lpNestName9 = " & lpNestName9 & vbCrLf _
               & "lpNestName10 = " & lpNestName10 _
               , MsgBoxStyle.Critical, PD_APPTITLE & " PF_GETXMLSTRING")
        Err.Clear()
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first node at the absolute XPath /root/nest1/.../nestN, or Nothing when nothing
    ''' matches. GetXmlMessageBox, ShowXmlMessageBox, PF_GETXMLNODESTRING and
    ''' PF_GETXMLSELECTNODESINNERTEXT each build on it. For root DspMessage with names Form and
    ''' Title, the query is /DspMessage/Form/Title.
    ''' </summary>
    Public Function PF_GETXMLSELECTNODES(lpFileName As String, lpRootName As String, lpNestName1 As String, Optional lpNestName2 As String = Nothing _
                                      , Optional lpNestName3 As String = Nothing, Optional lpNestName4 As String = Nothing, Optional lpNestName5 As String = Nothing _
                                      , Optional lpNestName6 As String = Nothing, Optional lpNestName7 As String = Nothing, Optional lpNestName8 As String = Nothing _
                                      , Optional lpNestName9 As String = Nothing, Optional lpNestName10 As String = Nothing) As XmlNode
        On Error GoTo ERR_PROC

        Dim document As New System.Xml.XmlDocument
        ' As in PF_GETXMLCHILDCOUNT, external DTDs and entities are not resolved while loading.
        document.XmlResolver = Nothing
        document.Load(lpFileName)

        ' Names are pasted into the XPath as they are, so a name may carry a predicate. For
        ' example, "Item" & PF_XMLSTRING_INDEX("3") becomes /Root/Item[@Index='3']. A name that
        ' XPath cannot parse raises an error into ERR_PROC.
        Dim selectstring As String = "/" + lpRootName + "/" + lpNestName1

        ' The nesting stops at the first empty or Nothing name, because VB treats Nothing as "" in
        ' this comparison. Later names are ignored even if they are set.
        If lpNestName2 <> "" Then
            selectstring = selectstring + "/" + lpNestName2
            If lpNestName3 <> "" Then
                selectstring = selectstring + "/" + lpNestName3
                If lpNestName4 <> "" Then
                    selectstring = selectstring + "/" + lpNestName4
                    If lpNestName5 <> "" Then
                        selectstring = selectstring + "/" + lpNestName5
                        If lpNestName6 <> "" Then
                            selectstring = selectstring + "/" + lpNestName6
                            If lpNestName7 <> "" Then
                                selectstring = selectstring + "/" + lpNestName7
                                If lpNestName8 <> "" Then
                                    selectstring = selectstring + "/" + lpNestName8
                                    If lpNestName9 <> "" Then
                                        selectstring = selectstring + "/" + lpNestName9
                                        If lpNestName10 <> "" Then
                                            selectstring = selectstring + "/" + lpNestName10
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' SelectSingleNode returns Nothing for no match without raising. The message below appears
        ' only for a load or XPath error, not for a missing node.
        Return document.SelectSingleNode(selectstring)
ERR_PROC:
        MsgBox("下記設定取得エラー" & vbCrLf _
               & "lpFileName = " & lpFileName & vbCrLf _
               & "lpRootName = " & lpRootName & vbCrLf _
               & "lpNestName1 = " & lpNestName1 & vbCrLf _
               & "lpNestName2 = " & lpNestName2 & vbCrLf _
               & "lpNestName3 = " & lpNestName3 & vbCrLf _
               & "lpNestName4 = " & lpNestName4 & vbCrLf _
               & "lpNestName5 = " & lpNestName5 & vbCrLf _
               & "lpNestName6 = " & lpNestName6 & vbCrLf _
               & "lpNestName7 = " & lpNestName7 & vbCrLf _
               & "lpNestName8 = " & lpNestName8 & vbCrLf _
               & "lpNestName9 = " & lpNestName9 & vbCrLf _
               & "lpNestName10 = " & lpNestName10 _
              , MsgBoxStyle.Critical, PD_APPTITLE & " PF_GETXMLSTRING")
        Err.Clear()
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the InnerText of the selected node, which is the joined text of the node and all its
    ''' descendants, or Nothing when no node matches.
    ''' </summary>
    Public Function PF_GETXMLSELECTNODESINNERTEXT(lpFileName As String, lpRootName As String, lpNestName1 As String, Optional lpNestName2 As String = Nothing _
                                    , Optional lpNestName3 As String = Nothing, Optional lpNestName4 As String = Nothing, Optional lpNestName5 As String = Nothing _
                                    , Optional lpNestName6 As String = Nothing, Optional lpNestName7 As String = Nothing, Optional lpNestName8 As String = Nothing _
                                    , Optional lpNestName9 As String = Nothing, Optional lpNestName10 As String = Nothing) As String
        On Error GoTo ERR_PROC
        Dim XN_NODES As XmlNode = PF_GETXMLSELECTNODES(lpFileName, lpRootName, lpNestName1, lpNestName2 _
                                                       , lpNestName3, lpNestName4, lpNestName5 _
                                                       , lpNestName6, lpNestName7, lpNestName8 _
                                                       , lpNestName9, lpNestName10)

        ' This check is needed because a missing node is not an error in PF_GETXMLSELECTNODES,
        ' which just returns Nothing.
        If XN_NODES Is Nothing Then
            Return Nothing
        End If

        Return XN_NODES.InnerText
ERR_PROC:
        MsgBox("下記設定取得エラー" & vbCrLf _
               & "lpFileName = " & lpFileName & vbCrLf _
               & "lpRootName = " & lpRootName & vbCrLf _
               & "lpNestName1 = " & lpNestName1 & vbCrLf _
               & "lpNestName2 = " & lpNestName2 & vbCrLf _
               & "lpNestName3 = " & lpNestName3 & vbCrLf _
               & "lpNestName4 = " & lpNestName4 & vbCrLf _
               & "lpNestName5 = " & lpNestName5 & vbCrLf _
               & "lpNestName6 = " & lpNestName6 & vbCrLf _
               & "lpNestName7 = " & lpNestName7 & vbCrLf _
               & "lpNestName8 = " & lpNestName8 & vbCrLf _
               & "lpNestName9 = " & lpNestName9 & vbCrLf _
               & "lpNestName10 = " & lpNestName10 _
              , MsgBoxStyle.Critical, PD_APPTITLE & " PF_GETXMLSTRING")
        Err.Clear()
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the same XPath as PF_GETXMLSELECTNODES but returns every matching node. No match
    ''' gives an empty list, not Nothing; Nothing comes back only after a load or query error.
    ''' </summary>
    Public Function PF_GETXMLSELECTNODELIST(lpFileName As String, lpRootName As String, lpNestName1 As String, Optional lpNestName2 As String = Nothing _
                                      , Optional lpNestName3 As String = Nothing, Optional lpNestName4 As String = Nothing, Optional lpNestName5 As String = Nothing _
                                      , Optional lpNestName6 As String = Nothing, Optional lpNestName7 As String = Nothing, Optional lpNestName8 As String = Nothing _
                                      , Optional lpNestName9 As String = Nothing, Optional lpNestName10 As String = Nothing) As XmlNodeList
        On Error GoTo ERR_PROC
        Dim document As New System.Xml.XmlDocument
        document.XmlResolver = Nothing
        document.Load(lpFileName)

        Dim selectstring As String = "/" + lpRootName + "/" + lpNestName1

        If lpNestName2 <> "" Then
            selectstring = selectstring + "/" + lpNestName2
            If lpNestName3 <> "" Then
                selectstring = selectstring + "/" + lpNestName3
                If lpNestName4 <> "" Then
                    selectstring = selectstring + "/" + lpNestName4
                    If lpNestName5 <> "" Then
                        selectstring = selectstring + "/" + lpNestName5
                        If lpNestName6 <> "" Then
                            selectstring = selectstring + "/" + lpNestName6
                            If lpNestName7 <> "" Then
                                selectstring = selectstring + "/" + lpNestName7
                                If lpNestName8 <> "" Then
                                    selectstring = selectstring + "/" + lpNestName8
                                    If lpNestName9 <> "" Then
                                        selectstring = selectstring + "/" + lpNestName9
                                        If lpNestName10 <> "" Then
                                            selectstring = selectstring + "/" + lpNestName10
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' The nodes in the list belong to a document that is not saved. Changing them has no
        ' effect on the file unless a caller saves their OwnerDocument.
        Return document.SelectNodes(selectstring)
ERR_PROC:
        MsgBox("下記設定取得エラー" & vbCrLf _
               & "lpFileName = " & lpFileName & vbCrLf _
               & "lpRootName = " & lpRootName & vbCrLf _
               & "lpNestName1 = " & lpNestName1 & vbCrLf _
               & "lpNestName2 = " & lpNestName2 & vbCrLf _
               & "lpNestName3 = " & lpNestName3 & vbCrLf _
               & "lpNestName4 = " & lpNestName4 & vbCrLf _
               & "lpNestName5 = " & lpNestName5 & vbCrLf _
               & "lpNestName6 = " & lpNestName6 & vbCrLf _
               & "lpNestName7 = " & lpNestName7 & vbCrLf _
               & "lpNestName8 = " & lpNestName8 & vbCrLf _
               & "lpNestName9 = " & lpNestName9 & vbCrLf _
               & "lpNestName10 = " & lpNestName10 _
              , MsgBoxStyle.Critical, PD_APPTITLE & " PF_GETXMLSTRING")
        Err.Clear()
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the first node at /root/nest1/.../nestN, removes the elements named delName beneath
    ''' it, then saves the file. For example, delName Item with path Root/List clears the Item
    ''' children of the first &lt;List&gt;.
    ''' </summary>
    Public Sub PS_DELXMLSELECTNODELIST(delName As String, lpFileName As String, lpRootName As String, lpNestName1 As String, Optional lpNestName2 As String = Nothing _
                                    , Optional lpNestName3 As String = Nothing, Optional lpNestName4 As String = Nothing, Optional lpNestName5 As String = Nothing _
                                    , Optional lpNestName6 As String = Nothing, Optional lpNestName7 As String = Nothing, Optional lpNestName8 As String = Nothing _
                                    , Optional lpNestName9 As String = Nothing, Optional lpNestName10 As String = Nothing)
        On Error GoTo ERR_PROC
        Dim document As New System.Xml.XmlDocument
        document.XmlResolver = Nothing
        document.Load(lpFileName)

        Dim selectstring As String = "/" + lpRootName + "/" + lpNestName1

        If lpNestName2 <> "" Then
            selectstring = selectstring + "/" + lpNestName2
            If lpNestName3 <> "" Then
                selectstring = selectstring + "/" + lpNestName3
                If lpNestName4 <> "" Then
                    selectstring = selectstring + "/" + lpNestName4
                    If lpNestName5 <> "" Then
                        selectstring = selectstring + "/" + lpNestName5
                        If lpNestName6 <> "" Then
                            selectstring = selectstring + "/" + lpNestName6
                            If lpNestName7 <> "" Then
                                selectstring = selectstring + "/" + lpNestName7
                                If lpNestName8 <> "" Then
                                    selectstring = selectstring + "/" + lpNestName8
                                    If lpNestName9 <> "" Then
                                        selectstring = selectstring + "/" + lpNestName9
                                        If lpNestName10 <> "" Then
                                            selectstring = selectstring + "/" + lpNestName10
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' With no match, the method leaves before Save, so the file is not rewritten.
        If document.SelectNodes(selectstring).Count = 0 Then
            Exit Sub
        End If

        ' Only the first match is edited. Other nodes matching the same path keep their delName
        ' children.
        Dim targetNode As XmlElement = document.SelectNodes(selectstring)(0)

        ' GetElementsByTagName matches delName at any depth below targetNode, not only direct
        ' children.
        Dim delNodes As System.Xml.XmlNodeList = targetNode.GetElementsByTagName(delName)

        If delNodes.Count > 0 Then
            For i As Integer = 0 To delNodes.Count - 1
                ' The list from GetElementsByTagName is live, so each removal shifts the rest
                ' down. Removing Item(0) Count times empties it, where Item(i) would skip every
                ' second node. RemoveChild only accepts direct children of targetNode.
                targetNode.RemoveChild(delNodes.Item(0))
            Next
        End If

        ' Save runs only after all removals. An error partway through, such as RemoveChild on a
        ' deeper match, jumps past it and leaves the file on disk unchanged.
        document.Save(lpFileName)
        Exit Sub
ERR_PROC:
        MsgBox("下記設定取得エラー" & vbCrLf _
               & "lpFileName = " & lpFileName & vbCrLf _
               & "lpRootName = " & lpRootName & vbCrLf _
               & "lpNestName1 = " & lpNestName1 & vbCrLf _
               & "lpNestName2 = " & lpNestName2 & vbCrLf _
               & "lpNestName3 = " & lpNestName3 & vbCrLf _
               & "lpNestName4 = " & lpNestName4 & vbCrLf _
               & "lpNestName5 = " & lpNestName5 & vbCrLf _
               & "lpNestName6 = " & lpNestName6 & vbCrLf _
               & "lpNestName7 = " & lpNestName7 & vbCrLf _
               & "lpNestName8 = " & lpNestName8 & vbCrLf _
               & "lpNestName9 = " & lpNestName9 & vbCrLf _
               & "lpNestName10 = " & lpNestName10 _
              , MsgBoxStyle.Critical, PD_APPTITLE & " PS_DELXMLSELECTNODELIST")
        Err.Clear()
    End Sub

    '***ＸＭＬの絞込構文
    Public Function PF_XMLSTRING_INDEX(lpSelectString As String) As String
        ' Builds an XPath predicate on the Index attribute, e.g. "3" gives [@Index='3'], to append
        ' to a name passed to the path-building functions. The value goes between single quotes
        ' unchanged, so it must not contain a single quote itself.
        Return "[@Index='" & lpSelectString & "']"
    End Function

    '***メッセージＸＭＬファイルレイアウト
    Public Const CN_XML_ERRMESSAGE As String = "TorbenorErr.xml"
    Public Const CN_XML_ERRMESSAGEROOT As String = "ErrMessage"

    '***表示ＸＭＬファイルレイアウト
    Public Const CN_XML_DSPMESSAGE As String = "TorbenorSetting.xml"
    ''' <summary>
    ''' These are bare file names with no folder, so a load resolves them against the process's
    ''' current directory unless a caller adds a path.
    ''' </summary>
    Public Const CN_XML_RUNMESSAGE As String = "TorbenorRun.xml"
    Public Const CN_XML_MENULIST As String = "TorbenorMenu.xml"


    Public Const CN_XML_DSPMESSAGEROOT As String = "DspMessage"

    ''' <summary>
    ''' XPath-based lookups return Nothing without a message when a name does not match, so a
    ''' misspelled element name shows up only as an empty or missing value.
    ''' </summary>
    Public Const CN_XML_ELEMENT_FORM As String = "Form"
    Public Const CN_XML_ELEMENT_FONT As String = "Font"
    Public Const CN_XML_ELEMENT_SIZE As String = "Size"
    Public Const CN_XML_ELEMENT_COUNT As String = "Count"

    Public Const CN_XML_ELEMENT_DATAGRIDVIEW As String = "DataGridView"
    Public Const CN_XML_ELEMENT_LISTVIEW As String = "ListView"
    Public Const CN_XML_ELEMENT_DATAFIELD As String = "Field"
    Public Const CN_XML_ELEMENT_SOURCE As String = "Source"

    Public Const CN_XML_ELEMENT_CONTROL As String = "Control"
    ''' <summary>
    ''' Style is the child whose number both message functions read into MsgBoxStyle.
    ''' </summary>
    Public Const CN_XML_ELEMENT_CONTROLSTYLE As String = "Style"

    Public Const CN_XML_ELEMENT_CONTROLTEXTBOX As String = "TextBox"
    Public Const CN_XML_ELEMENT_CONTROLLABEL As String = "Label"
    Public Const CN_XML_ELEMENT_CONTROLCOMBOBOX As String = "ComboBox"
    Public Const CN_XML_ELEMENT_COMBOBOXLIST As String = "ComboBoxList"
    Public Const CN_XML_ELEMENT_CONTROLCHECKBOX As String = "CheckBox"
    Public Const CN_XML_ELEMENT_CONTROLBUTTON As String = "Button"
    Public Const CN_XML_ELEMENT_CONTROLGROUPBOX As String = "GroupBox"
    Public Const CN_XML_ELEMENT_CONTROLRADIOBUTTON As String = "RadioButton"

    Public Const CN_XML_ELEMENT_FUNCTION As String = "Function"
    Public Const CN_XML_ELEMENT_STATUSTEXT As String = "StatusText"

    Public Const CN_XML_ELEMENT_POPMENU As String = "PopMenu"
    Public Const CN_XML_ELEMENT_ITEM As String = "Item"
    Public Const CN_XML_ELEMENT_DROPDOWN As String = "DropDownItem"

    Public Const CN_XML_ELEMENT_INDEX As String = "Index"
    Public Const CN_XML_ELEMENT_NAME As String = "Name"

    ''' <summary>
    ''' Text is the child both message functions read as the message body. Title is matched as a
    ''' literal string instead of a constant.
    ''' </summary>
    Public Const CN_XML_ELEMENT_TEXT As String = "Text"

    Public Const CN_XML_ELEMENT_LOCATIONBASIS As String = "Basis"
    Public Const CN_XML_ELEMENT_DIGIT As String = "Digit"

    Public Const CN_XML_ELEMENT_LOCATIONTOP As String = "Top"
    Public Const CN_XML_ELEMENT_LOCATIONLEFT As String = "Left"
    Public Const CN_XML_ELEMENT_ALIGNMENT As String = "Alignment"

    Public Const CN_XML_ELEMENT_FORMAT As String = "Format"

    Public Const CN_XML_ELEMENT_MAPPING As String = "Mapping"
    Public Const CN_XML_ELEMENT_TOOLTIP As String = "ToolTip"

    Public Const CN_XML_ELEMENT_READONLY As String = "ReadOnly"

    Public Const CN_XML_ELEMENT_KEYCODE As String = "KeyCode"
    Public Const CN_XML_ELEMENT_INPUT As String = "Input"
    Public Const CN_XML_ELEMENT_TYPE As String = "Type"

    Public Const CN_XML_ELEMENT_ICON As String = "Icon"
    Public Const CN_XML_ELEMENT_RUN As String = "Run"
    Public Const CN_XML_ELEMENT_MSGBOX As String = "MsgBox"

    Public Const CN_XML_ELEMENT_MESSAGE As String = "Message"

    Public Const CN_XML_ELEMENT_TARGET As String = "Target"

    ''' <summary>
    ''' Filled by GetXmlMessageBox. As a Structure it is copied on assignment and is never Nothing,
    ''' so a failed read shows up as every field at its default.
    ''' </summary>
    Public Structure PD_XML_MSGBOX_TYPE
        Public sMSGTITLE As String
        Public sMSGTEXT As String
        ''' <summary>
        ''' Holds the number from the Style text after CInt, e.g. 4 for YesNo, 16 for Critical, or
        ''' 20 for the two combined.
        ''' </summary>
        Public sMSGSTYLE As MsgBoxStyle
    End Structure

End Module
