Imports System.Net
Imports System.ComponentModel
Imports System.IO
Imports System.IO.Compression
Imports System.Text

Public Class dRUProgres
    'WebClientオブジェクト
    Private WithEvents downloadClient As WebClient = New WebClient
    ''' <summary>
    ''' Folder that holds the local update archive; only the local path reads it, copying the file
    ''' "Torbenor-Update" from this folder into the work folder as the zip.
    ''' </summary>
    Public Property csFolder As String = ""
    ''' <summary>
    ''' Only entries from index 4 onward are treated as extracted file names to rename; the whole
    ''' array, including the first four entries, is written to the update log.
    ''' </summary>
    Public Property csVerText As String()
    ''' <summary>
    ''' Appended after "_V" in the work folder name, so each backup records the version it replaced.
    ''' </summary>
    Public Property csOldVer As String = ""
    ''' <summary>
    ''' Chosen in Load: "Update" downloads the archive, "UpdateLocal" uses the copy in csFolder, and
    ''' any other value leaves the form showing its texts without starting anything.
    ''' </summary>
    Public Property customSyori As String = ""
    ''' <summary>
    ''' Timestamped work folder set by both update paths; the download-completed handler relies on
    ''' S_RET_UPDATE having set it before the download began.
    ''' </summary>
    Dim S_FOLDER As String = ""
    Dim S_CANCEL As Boolean = False
    Dim S_URL As String = ""
    ''' <summary>
    ''' Message and label XML file chosen in Load; every caption and message box in this form is
    ''' read from it, so it must be set before any update path runs.
    ''' </summary>
    Dim strXmlFile As String = ""
    ''' <summary>
    ''' Formats a value as text: with setType True, "" becomes Null and anything else is wrapped in
    ''' single quotes (abc gives 'abc'); with False, "" becomes 0 and anything else is returned
    ''' unchanged.
    ''' </summary>
    Private Function S_VAL(ByVal strText As String, ByVal setType As Boolean) As String
        If (setType) Then
            If ("" = strText) Then
                Return "Null"
            Else
                Return "'" & strText & "'"
            End If
        Else
            If ("" = strText) Then
                Return "0"
            Else
                Return strText
            End If
        End If
    End Function

    ''' <summary>
    ''' Runs the update synchronously from a local archive: copy the zip, back up the installed
    ''' system, extract, rename, copy over the install folder, write the log, then close.
    ''' </summary>
    Private Sub S_RET_UPDATELOCAL()
        Dim sPath As String
        Dim sNewName As String
        Dim sZipPath As String
        Dim sExtractFolder As String

        'キャンセルは不可
        Me.buttonCancel.Enabled = False

        ' Folder name is the current time as yyyyMMddHHmmss plus "_V" and the old version, so each
        ' run gets a separate folder.
        S_FOLDER = "C:\SytemexData\Update\" & Now().ToString("yyyyMMddHHmmss") & "_V" & csOldVer
        System.IO.Directory.CreateDirectory(S_FOLDER & "\" & "DownLoad")

        Try
            'アップデートファイルをコピーする
            sPath = S_FOLDER & "\" & "DownLoad\TorbenorUpdate.zip"
            System.IO.File.Copy(csFolder & "\Torbenor-Update", sPath, True)

            Me.labelBackup.Text = "現システム退避"
            'システムをまず退避する
            sPath = My.Application.Info.DirectoryPath
            ' If the main executable is not beside the running program, the fixed install folder
            ' under Program Files (x86) is backed up and updated instead.
            If BasFile.PF_FILEEXISTS(sPath & "\Torbenor-AP.exe") = False Then
                sPath = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86) & "\Sytemex\楽送"
            End If
            ' With ThrowException, a user cancel in the copy dialog raises an exception, so the
            ' Catch below is reached and no file is extracted or copied.
            My.Computer.FileSystem.CopyDirectory(sPath, S_FOLDER & "\UpdateBefore", FileIO.UIOption.AllDialogs, FileIO.UICancelOption.ThrowException)
            ' IxriVia.exe is removed from the backup copy only; the installed file is untouched.
            If BasFile.PF_FILEEXISTS(S_FOLDER & "\UpdateBefore\IxriVia.exe") Then
                My.Computer.FileSystem.DeleteFile(S_FOLDER & "\UpdateBefore\IxriVia.exe")
            End If

            'ファイルを解凍する
            Me.labelBackup.Text = "ファイル解凍"
            sZipPath = S_FOLDER & "\" & "DownLoad\TorbenorUpdate.zip"
            sExtractFolder = "DownLoad"
            ' Entry names are decoded as shift_jis; the zip is expected to hold a Torbenor-Update
            ' folder, which the rename and copy steps below read from.
            ZipFile.ExtractToDirectory(sZipPath, S_FOLDER & "\" & sExtractFolder, System.Text.Encoding.GetEncoding("shift_jis"))

            sNewName = Nothing
            ' Archive files carry no extension, so each listed name gets one here: for example
            ' "Torbenor-CV" becomes "Torbenor-CV.exe", and any name not matched becomes name.xml.
            ' A listed name that is absent from the archive is skipped.
            For i As Integer = 4 To csVerText.Length - 1
                Select Case csVerText(i)
                    Case "Torbenor-AP", "Torbenor-CV", "Torbenor-JB"
                        sNewName = csVerText(i) & ".exe"
                    Case "楽送"
                        sNewName = csVerText(i) & ".mdb"
                    Case "楽送マニュアル", "楽送DMEditionマニュアル"
                        sNewName = csVerText(i) & ".pdf"
                    Case "VBBarCode4.BarCode.2", "VBBarCode4.BarCode.4"
                        sNewName = csVerText(i) & ".dll"
                    Case Else
                        sNewName = csVerText(i) & ".xml"
                End Select
                If BasFile.PF_FILEEXISTS(S_FOLDER & "\" & sExtractFolder & "\Torbenor-Update\" & csVerText(i)) = True Then
                    My.Computer.FileSystem.RenameFile(S_FOLDER & "\" & sExtractFolder & "\Torbenor-Update\" & csVerText(i), sNewName)
                End If
            Next

            '更新
            Me.labelBackup.Text = "システムアップデート"
            ' sPath still holds the install folder chosen above, so the extracted files are copied
            ' over the live system; DoNothing means a cancel here does not raise an exception.
            My.Computer.FileSystem.CopyDirectory(S_FOLDER & "\" & sExtractFolder & "\Torbenor-Update", sPath, FileIO.UIOption.OnlyErrorDialogs, FileIO.UICancelOption.DoNothing)

            'ログ
            Dim sLog As New StreamWriter(S_FOLDER & "\_Update.log", False, System.Text.Encoding.GetEncoding("shift_jis"))
            sLog.WriteLine(DateTime.Now.ToString)
            For i As Integer = 0 To csVerText.Length - 1
                sLog.WriteLine(csVerText(i))
            Next
            sLog.Close()

            'アップデートが済んだよ
            basXML.ShowXmlMessageBox(strXmlFile, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("Complet"))
            ' OK is set only when every step succeeded, so the caller can tell a completed update
            ' from a cancel or failure.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            ' On any failure the message is shown and the form closes without an OK result; the
            ' backup in UpdateBefore stays in the work folder.
            MsgBox(Err.Description)
        End Try
        Close()
    End Sub
    ''' <summary>
    ''' Only starts an asynchronous download and returns; the backup and install work continues in
    ''' downloadClient_DownloadFileCompleted.
    ''' </summary>
    Private Sub S_RET_UPDATE()
        Dim sPath As String


        Me.labelBackup.Text = "ダウンロード中"
        S_FOLDER = "C:\SytemexData\Update\" & Now().ToString("yyyyMMddHHmmss") & "_V" & csOldVer
        System.IO.Directory.CreateDirectory(S_FOLDER & "\" & "DownLoad")

        'URLを取得する
        S_URL = PF_GETXMLSELECTNODESINNERTEXT(strXmlFile, "DspMessage", "FMMain", "URL", "SystemFile")

        'ファイルのダウンロード
        sPath = S_FOLDER & "\" & "DownLoad\TorbenorUpdate.zip"
        Dim fileURL As New Uri(S_URL)
        'ダウンロード（非同期、webclient.DownloadFileAsyncメソッド）
        Me.progressBar1.Value = 0
        Me.progressBar1.Visible = True
        downloadClient.DownloadFileAsync(fileURL, sPath)

    End Sub
    Private Sub downloadClient_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles downloadClient.DownloadProgressChanged
        'プログレスバーの値を変更
        Me.progressBar1.Value = e.ProgressPercentage
    End Sub

    ''' <summary>
    ''' Handles the end of the download in three cases: cancelled by S_RET_CANCEL, failed with an
    ''' error, or finished, after which the same steps as S_RET_UPDATELOCAL run on the downloaded
    ''' zip.
    ''' </summary>
    Private Sub downloadClient_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles downloadClient.DownloadFileCompleted
        Dim sPath As String
        Dim sNewName As String
        Dim sZipPath As String
        Dim sExtractFolder As String

        ' Reached after CancelAsync in S_RET_CANCEL; only the cancel message is shown here.
        If e.Cancelled Then
            basXML.ShowXmlMessageBox(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonCancel"), "MsgBox" & PF_XMLSTRING_INDEX("Cancel"))
        ElseIf Not e.Error Is Nothing Then
            Dim tmpXML As basXML.PD_XML_MSGBOX_TYPE
            tmpXML = basXML.GetXmlMessageBox(strXmlFile, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrDownLoad"))
            MsgBox(tmpXML.sMSGTEXT & vbCrLf & "エラー内容:" & e.Error.Message, tmpXML.sMSGSTYLE, tmpXML.sMSGTITLE)
            Me.Close()
        Else
            'キャンセルは不可
            Me.buttonCancel.Enabled = False

            Me.labelBackup.Text = "現システム退避"
            Try
                'システムをまず退避する
                sPath = My.Application.Info.DirectoryPath
                If BasFile.PF_FILEEXISTS(sPath & "\Torbenor-AP.exe") = False Then
                    sPath = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86) & "\Sytemex\楽送"
                End If
                ' sPath is reused below as the copy target, so the backup source and the update
                ' target are always the same folder.
                My.Computer.FileSystem.CopyDirectory(sPath, S_FOLDER & "\UpdateBefore", FileIO.UIOption.AllDialogs, FileIO.UICancelOption.ThrowException)
                If BasFile.PF_FILEEXISTS(S_FOLDER & "\UpdateBefore\IxriVia.exe") Then
                    My.Computer.FileSystem.DeleteFile(S_FOLDER & "\UpdateBefore\IxriVia.exe")
                End If

                'ファイルを解凍する
                Me.labelBackup.Text = "ファイル解凍"
                sZipPath = S_FOLDER & "\" & "DownLoad\TorbenorUpdate.zip"
                sExtractFolder = "DownLoad"
                ZipFile.ExtractToDirectory(sZipPath, S_FOLDER & "\" & sExtractFolder, System.Text.Encoding.GetEncoding("shift_jis"))

                sNewName = Nothing
                For i As Integer = 4 To csVerText.Length - 1
                    Select Case csVerText(i)
                        Case "Torbenor-AP", "Torbenor-CV", "Torbenor-JB"
                            sNewName = csVerText(i) & ".exe"
                        Case "楽送"
                            sNewName = csVerText(i) & ".mdb"
                        Case "楽送マニュアル", "楽送DMEditionマニュアル"
                            sNewName = csVerText(i) & ".pdf"
                        Case "VBBarCode4.BarCode.2", "VBBarCode4.BarCode.4"
                            sNewName = csVerText(i) & ".dll"
                        Case Else
                            sNewName = csVerText(i) & ".xml"
                    End Select
                    If BasFile.PF_FILEEXISTS(S_FOLDER & "\" & sExtractFolder & "\Torbenor-Update\" & csVerText(i)) = True Then
                        My.Computer.FileSystem.RenameFile(S_FOLDER & "\" & sExtractFolder & "\Torbenor-Update\" & csVerText(i), sNewName)
                    End If
                Next

                '更新
                Me.labelBackup.Text = "システムアップデート"
                My.Computer.FileSystem.CopyDirectory(S_FOLDER & "\" & sExtractFolder & "\Torbenor-Update", sPath, FileIO.UIOption.OnlyErrorDialogs, FileIO.UICancelOption.DoNothing)

                'ログ
                Dim sLog As New StreamWriter(S_FOLDER & "\_Update.log", False, System.Text.Encoding.GetEncoding("shift_jis"))
                sLog.WriteLine(DateTime.Now.ToString)
                For i As Integer = 0 To csVerText.Length - 1
                    sLog.WriteLine(csVerText(i))
                Next
                sLog.Close()

                'アップデートが済んだよ
                basXML.ShowXmlMessageBox(strXmlFile, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("Complet"))
                Me.DialogResult = System.Windows.Forms.DialogResult.OK

            Catch ex As Exception
                MsgBox(Err.Description)
            End Try
        End If
        ' Closes the form in every branch; DialogResult is OK only when the update completed.
        Close()
    End Sub


    ''' <summary>
    ''' Loads captions from the XML file, shows the form, then starts the path chosen by
    ''' customSyori.
    ''' </summary>
    Private Sub dRUProgres_Load(sender As Object, e As EventArgs) Handles Me.Load
        'KeyPreviewをTrueにしておく
        Me.KeyPreview = True

        Me.Font = BasConst.PD_FONT_POPUP

        'Basic情報を読み込み
        Me.progressBar1.Visible = False
        ' Uses the XML beside the running program if it exists, otherwise the fixed fallback path.
        If BasFile.PF_FILEEXISTS(My.Application.Info.DirectoryPath & "\TorbenorRun.xml") = True Then
            strXmlFile = My.Application.Info.DirectoryPath & "\TorbenorRun.xml"
        Else
            strXmlFile = "C:\VS2013\APNet\bin\TorbenorRun.xml"
        End If
        Me.Text = basXML.PF_GETXMLSELECTNODESINNERTEXT(strXmlFile, "DspMessage", Me.Name, "Form", "Text")
        Me.labelBackup.Text = basXML.PF_GETXMLSELECTNODESINNERTEXT(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelBackup"), "Text")
        Me.ToolTip1.SetToolTip(Me.buttonCancel, basXML.PF_GETXMLSELECTNODESINNERTEXT(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonCancel"), "ToolTip"))
        Me.buttonCancel.Text = basXML.PF_GETXMLSELECTNODESINNERTEXT(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonCancel"), "Text")
        ' The form is made visible before starting, so the labels can show progress while the
        ' local update runs synchronously inside Load.
        Me.Visible = True

        Select Case customSyori
            Case "Update"
                S_RET_UPDATE()
            Case "UpdateLocal"
                S_RET_UPDATELOCAL()
        End Select
    End Sub

    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        S_RET_CANCEL()
    End Sub

    ''' <summary>
    ''' Asks for confirmation first; a No answer leaves everything running.
    ''' </summary>
    Private Sub S_RET_CANCEL()
        If MsgBoxResult.No = basXML.ShowXmlMessageBox(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonCancel"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
            Return
        End If
        ' While a download is in progress, this makes DownloadFileCompleted run with Cancelled
        ' set.
        downloadClient.CancelAsync()
        Me.progressBar1.Visible = False
        Me.progressBar1.Value = 1
        Me.Close()

    End Sub


End Class
