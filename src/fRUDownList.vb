' Lists update backup folders that hold a log, showing each one's run time and version, and on
' confirmation copies the chosen backup's UpdateBefore contents over the install folder. Captions
' and message boxes come from an XML message file whose path Load finds and keeps in strXmlFile,
' so Load must run before either button handler. The full path of each backup travels in a third
' column that the Run handler reads back. Close ends the dialog with No.
Imports System.Windows.Forms

Public Class fRUDownList

    ''' <summary>
    ''' Path of the XML message file, set once in Load and read again by buttonRun_Click for its
    ''' message boxes.
    ''' </summary>
    Dim strXmlFile As String = Nothing

    ''' <summary>
    ''' Uses the XML file beside the program when it exists, otherwise a fixed fallback path, then
    ''' fills captions and the backup list.
    ''' </summary>
    Private Sub fRUDownList_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        '------------------------------------
        '●現在のフォルダをセット
        ''-------------------------------------
        If PF_FILEEXISTS(My.Application.Info.DirectoryPath & "\" & "TorbenorRun.xml") Then
            strXmlFile = My.Application.Info.DirectoryPath & "\" & "TorbenorRun.xml"
        Else
            strXmlFile = "C:\VS2013\APNet\bin\" & "TorbenorRun.xml"
        End If

        ' The form caption is looked up under the form's name with "Form"; each control's key is
        ' "Item" joined with what PF_XMLSTRING_INDEX returns for that control's name.
        Me.Text = PF_GETXMLSELECTNODESINNERTEXT(strXmlFile, _
                                                               "DspMessage", _
                                                               Me.Name, _
                                                               "Form", _
                                                               "Text")
        Me.Font = SystemFonts.MenuFont
        ' Scales the menu font by 1.1, so a 9-point menu font becomes 9.9 points.
        Me.Font = New Font(Me.Font.Name, Me.Font.Size * 1.1)
        labelHint.Text = PF_GETXMLSELECTNODESINNERTEXT(strXmlFile, _
                                                       "DspMessage", _
                                                       Me.Name, _
                                                       "Control", _
                                                       "Item" & PF_XMLSTRING_INDEX("labelHint"), _
                                                       "Text")
        buttonRun.Text = PF_GETXMLSELECTNODESINNERTEXT(strXmlFile, _
                                                       "DspMessage", _
                                                       Me.Name, _
                                                       "Control", _
                                                       "Item" & PF_XMLSTRING_INDEX("buttonRun"), _
                                                       "Text")
        buttonClose.Text = PF_GETXMLSELECTNODESINNERTEXT(strXmlFile, _
                                                         "DspMessage", _
                                                         Me.Name, _
                                                         "Control", _
                                                         "Item" & PF_XMLSTRING_INDEX("buttonClose"), _
                                                         "Text")

        Dim strFolderName As String = Nothing
        Dim itmFolder As ListViewItem
        ' Each backup folder name needs at least 16 characters: characters 0-13 are the run time
        ' as yyyyMMddHHmmss, 14-15 are skipped, and the rest is the version. A shorter name makes
        ' Substring throw. Only folders holding _Update.log are listed; with no backup folder yet
        ' the list stays empty.
        If Not PF_FOLDEREXISTS("C:\SytemexData\Update") Then Exit Sub
        For Each foundDir As String In System.IO.Directory.GetDirectories("C:\SytemexData\Update")
            If PF_FILEEXISTS(foundDir & "\_Update.log") Then
                strFolderName = System.IO.Path.GetFileName(foundDir)
                ' The item text is the run time as yyyy/MM/dd HH:mm:ss. Sub-item 1 is the version
                ' from character 16 on, so a 21-character name gives its last 5 characters.
                ' Sub-item 2 is the full folder path, which the Run handler reads as SubItems(2).
                itmFolder = New ListViewItem
                ':::::楽送－ＡＰの実行日時
                itmFolder.Text = strFolderName.Substring(0, 4) & "/" & strFolderName.Substring(4, 2) & "/" & strFolderName.Substring(6, 2) & " " & _
                    strFolderName.Substring(8, 2) & ":" & strFolderName.Substring(10, 2) & ":" & strFolderName.Substring(12, 2)
                ':::::楽送－ＡＰのシステムVer
                itmFolder.SubItems.Add(strFolderName.Substring(16))
                ':::::フォルダのフルパスを隠し列として追加
                itmFolder.SubItems.Add(foundDir)
                ':::::listにセット
                listFolder.Items.Add(itmFolder)
            End If
        Next

        ' Because the item text is zero-padded from year down to second, text order matches
        ' run-time order.
        listFolder.Sort()

    End Sub

    Private Sub buttonClose_Click(sender As Object, e As EventArgs) Handles buttonClose.Click
        ' On a form shown with ShowDialog, setting DialogResult closes it and returns No to the
        ' caller.
        Me.DialogResult = Windows.Forms.DialogResult.No
    End Sub

    Private Sub buttonRun_Click(sender As Object, e As EventArgs) Handles buttonRun.Click
        Dim udtRet As PD_XML_MSGBOX_TYPE

        ' Moves focus to the list and repaints the form before any message box appears.
        listFolder.Focus()
        Me.Refresh()

        ' With nothing selected, a message is shown and no copy happens.
        If listFolder.SelectedItems.Count = 0 Then
            ShowXmlMessageBox(strXmlFile, _
                        "DspMessage", _
                        Me.Name, _
                        "Control", _
                        "Item" & PF_XMLSTRING_INDEX("buttonRun"), _
                        "MsgBox" & PF_XMLSTRING_INDEX("SelectNothing"))
            Exit Sub
        End If

        udtRet = GetXmlMessageBox(strXmlFile, _
                                "DspMessage", _
                                Me.Name, _
                                "Control", _
                                "Item" & PF_XMLSTRING_INDEX("buttonRun"), _
                                "MsgBox" & PF_XMLSTRING_INDEX("Run"))
        ' The selected backup's run time is put in front of the confirmation text. Only a No
        ' answer stops here; any other result goes on to the copy. Only the first selected item is
        ' used.
        udtRet.sMSGTEXT = listFolder.SelectedItems.Item(0).Text & udtRet.sMSGTEXT
        If MsgBoxResult.No = MsgBox(udtRet.sMSGTEXT, udtRet.sMSGSTYLE, udtRet.sMSGTITLE) Then
            Exit Sub
        End If


        Dim strUpdPath As String = My.Application.Info.DirectoryPath
        ' The install folder is the program's own folder when Torbenor-AP.exe is there, otherwise
        ' the fixed path.
        If Not PF_FILEEXISTS(strUpdPath & "\Torbenor-AP.exe") Then
            strUpdPath = "C:\Program Files\Sytemex\楽送－ＡＰ"
        End If

        ' The backup's IxriVia.exe is deleted before the copy so it never reaches the install
        ' folder. It is gone from the backup afterwards.
        If PF_FILEEXISTS(listFolder.SelectedItems.Item(0).SubItems(2).Text & "\UpdateBefore\IxriVia.exe") Then
            My.Computer.FileSystem.DeleteFile(listFolder.SelectedItems.Item(0).SubItems(2).Text & "\UpdateBefore\IxriVia.exe")
        End If


        ' A user cancel raises OperationCanceledException, which ends here without the completion
        ' message below. AllDialogs lets Windows ask about overwrites.
        Try
            ' Copies the selected backup's UpdateBefore folder into the install folder found
            ' above, merging it into the folder's existing contents.
            My.Computer.FileSystem.CopyDirectory(listFolder.SelectedItems.Item(0).SubItems(2).Text & "\UpdateBefore", _
                                                 strUpdPath, _
                                                 FileIO.UIOption.AllDialogs, _
                                                 FileIO.UICancelOption.ThrowException)
        Catch ex As OperationCanceledException
            Exit Sub
        End Try


        ' Reached only after CopyDirectory returns without a cancel.
        ShowXmlMessageBox(strXmlFile, _
                            "DspMessage", _
                            Me.Name, _
                            "Control", _
                            "Item" & PF_XMLSTRING_INDEX("buttonRun"), _
                            "MsgBox" & PF_XMLSTRING_INDEX("Complet"))

    End Sub
End Class
