' Checks whether a newer release of the executable is available, then runs the update or opens a
' list for going back to an older one. On load the form reads the installed version from the
' executable's file version. It gets a tab-separated version record either by downloading it from
' the URL in the XML settings file or, when offline, from a file in a folder the user picks. The
' record, the installed version and the chosen folder are kept in fields that buttonRun_Click
' passes to the progress dialog, and a non-empty folder field switches that handler to the local
' update. Every caption and message comes from the XML settings file, so strXmlFile must be set
' before any other step.
Imports System.IO
Imports System.Net

Public Class fRUUpdate


    ''' <summary>
    ''' Used only through the blocking DownloadString call, both on load and on each online update
    ''' click.
    ''' </summary>
    Private WithEvents downloadClient As New WebClient '更新に使うツール群
    ''' <summary>
    ''' Set on load from the command line, and read only after an online update finishes, to offer
    ''' restarting the executable.
    ''' </summary>
    Private S_AUTO As Boolean = False
    ''' <summary>
    ''' Path of the settings file that supplies every caption, every message and the version URL; it
    ''' is set again after each completed update.
    ''' </summary>
    Private strXmlFile As String = ""
    ''' <summary>
    ''' Tab-separated fields of the version record. Field 1 holds the dotted four-part new version
    ''' and field 3 the text shown in rtxtNewest, so the record needs at least four fields.
    ''' </summary>
    Private S_VERTEXT As String() = Nothing
    ''' <summary>
    ''' Installed file version as four dot-separated numbers; refreshed after each completed update.
    ''' </summary>
    Private S_OLDVER As String = ""
    ''' <summary>
    ''' Folder chosen in offline mode. It stays empty when online, and buttonRun_Click relies on
    ''' that emptiness to pick the online path.
    ''' </summary>
    Private S_FOLDER As String = ""

    Private Sub fRUUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The version put in the title is this program's own, not that of the executable being
        ' updated.
        Dim AsmVer As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
        PD_FILEVERSION = "Ver:" & AsmVer.FileVersion.ToString '自動発行の製品バージョンを画面インフォに出力するための変数に値を入れる

        'すべての動作のベースであるRakusoRun.xmlの設定経路
        If BasFile.PF_FILEEXISTS(My.Application.Info.DirectoryPath & "\TorbenorRun.xml") = True Then
            strXmlFile = My.Application.Info.DirectoryPath & "\TorbenorRun.xml"
        Else
            ' This fixed path is used when TorbenorRun.xml is not beside the executable. All screen
            ' texts and the version URL come from this file.
            strXmlFile = "C:\VS2013\APNet\bin\TorbenorRun.xml"
        End If

        'コマンドライン引数による処理分岐
        Dim CMDArgs() As String = System.Environment.GetCommandLineArgs()
        If 1 < CMDArgs.Length Then '自動でバージョンアップを行う場合の処理分岐用引数を受け取っているなら
            ' Index 0 is the program path, so the scan covers it too; ToLower makes the match
            ' ignore case.
            For Lc_CNT As Integer = 0 To CMDArgs.Length - 1
                If CMDArgs(Lc_CNT).ToLower = "/torbenor-ap-autoret" Then
                    S_AUTO = True
                End If
            Next Lc_CNT
        End If

        'フォーム表題を設定
        Me.Text = basXML.PF_GETXMLSELECTNODESINNERTEXT(strXmlFile, "DspMessage", Me.Name, "Form", "Text") & "(" & PD_FILEVERSION & ")"
        Me.Font = SystemFonts.MenuFont
        ' Enlarges the menu font by ten percent, so for example 9 points becomes 9.9.
        Me.Font = New Font(Me.Font.Name, Me.Font.Size * 1.1)

        '現在のバージョン(古いバージョン)を取得する
        Dim strExePath As String = My.Application.Info.DirectoryPath
        If BasFile.PF_FILEEXISTS(strExePath & "\Torbenor-AP.exe") = False Then
            ' The installed version is read from Torbenor-AP.exe, falling back to the fixed folder
            ' when it is not beside this program.
            strExePath = "C:\VS2013\ApNet\Bin"
        End If
        ' GetVersionInfo needs the file to exist, so when it is missing here the fallback folder
        ' above must contain it.
        Dim OldVER As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(strExePath & "\Torbenor-AP.exe")
        S_OLDVER = OldVER.FileVersion.ToString
        labelStatus.Text = basXML.PF_GETXMLSELECTNODESINNERTEXT(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("labelStatus"), "Text").Replace("_VERSION_", OldVER.FileVersion.ToString)
        buttonRun.Text = basXML.PF_GETXMLSELECTNODESINNERTEXT(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"), "Text")
        buttonDown.Text = basXML.PF_GETXMLSELECTNODESINNERTEXT(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonDoun"), "Text")

        'バージョン情報を取得する
        Dim VerFileURL As String = basXML.PF_GETXMLSELECTNODESINNERTEXT(strXmlFile, "DspMessage", "FMMain", "URL", "SystemCheck") 'XMLによってVBの動作を定義＝URL一括管理
        ' An empty URL ends the whole program with End right after the message, because every
        ' later step needs it.
        If VerFileURL = vbNullString Then
            basXML.ShowXmlMessageBox(strXmlFile, "DspMessage", Me.Name, "Form", "MsgBox" & basXML.PF_XMLSTRING_INDEX("LoadErr"))
            End
        End If

        ' Only the offline branch sets S_FOLDER, so this check fixes where the record comes from
        ' for the rest of the form's life.
        If basWeb.PF_WEBCHECK = False Then
            'オフラインなら　ローカルに保存されたテキストファイルから情報を取得する
            Dim FBD As New FolderBrowserDialog
            FBD.RootFolder = Environment.SpecialFolder.Desktop
            FBD.Description = basXML.PF_GETXMLSELECTNODESINNERTEXT(strXmlFile, "DspMessage", Me.Name, "Form", "Dialog", "Text")
            FBD.ShowDialog()
            Dim LocalFolder As String = FBD.SelectedPath
            ' A non-empty S_FOLDER is what later makes buttonRun_Click run the local update.
            S_FOLDER = LocalFolder
            'パスの文字列から先頭へ向かい　最初に発見した「/」から最後までの部分文字列を取得する
            Dim VerFileName As String = ""
            ' For a URL ending in /files/ver.txt the loop stops at the last slash and takes
            ' ver.txt; with no slash the name stays empty and only the folder path is checked.
            For Cnt As Integer = VerFileURL.Length - 1 To 0 Step -1
                If "/" = VerFileURL.Substring(Cnt, 1) Then
                    VerFileName = VerFileURL.Substring(Cnt + 1)
                    Exit For
                End If
            Next Cnt
            If BasFile.PF_FILEEXISTS(LocalFolder & "\" & VerFileName) = False Then
                basXML.ShowXmlMessageBox(strXmlFile, "DspMessage", Me.Name, "Form", "MsgBox" & basXML.PF_XMLSTRING_INDEX("LocalFileErr"))
                End
            End If
            ' The record file is decoded as Shift_JIS, so a file saved in another encoding may
            ' show wrong characters in rtxtNewest.
            Dim r As New StreamReader(LocalFolder & "\" & VerFileName, System.Text.Encoding.GetEncoding("shift_jis"))
            Dim str As String = r.ReadToEnd
            r.Close()
            S_VERTEXT = str.Split(vbTab)

            Dim Bf_NewVer As String() = S_VERTEXT(1).Split(".")
            Dim Bf_OldVer As String() = S_OLDVER.Split(".")
            Dim NewVer As String = Integer.Parse(Bf_NewVer(0)).ToString("000") & Integer.Parse(Bf_NewVer(1)).ToString("000") & Integer.Parse(Bf_NewVer(2)).ToString("000") & Integer.Parse(Bf_NewVer(3)).ToString("000")
            Dim OldVers As String = Integer.Parse(Bf_OldVer(0)).ToString("000") & Integer.Parse(Bf_OldVer(1)).ToString("000") & Integer.Parse(Bf_OldVer(2)).ToString("000") & Integer.Parse(Bf_OldVer(3)).ToString("000")
            ' A record that is not newer only brings up a message; the form still loads and the
            ' update button stays usable.
            If NewVer <= OldVers Then
                Call basXML.ShowXmlMessageBox(strXmlFile, "DspMessage", Me.Name, "Form", "MsgBox" & basXML.PF_XMLSTRING_INDEX("VerCheck"))
            End If
            rtxtNewest.Text = S_VERTEXT(3)
        Else
            'オンラインなら　インターネット上のテキストファイルから情報を取得する
            Dim VerURI As New System.Uri(VerFileURL)
            Try
                ' Any download failure ends the program after the message.
                S_VERTEXT = downloadClient.DownloadString(VerURI).Split(vbTab)
            Catch DLERR As Exception
                basXML.ShowXmlMessageBox(strXmlFile, "DspMessage", Me.Name, "Form", "MsgBox" & basXML.PF_XMLSTRING_INDEX("LoadErr"))
                End
            End Try
            ' Same padded comparison as in the offline branch.
            Dim Bf_NewVer As String() = S_VERTEXT(1).Split(".")
            Dim Bf_OldVer As String() = S_OLDVER.Split(".")
            Dim NewVer As String = Integer.Parse(Bf_NewVer(0)).ToString("000") & Integer.Parse(Bf_NewVer(1)).ToString("000") & Integer.Parse(Bf_NewVer(2)).ToString("000") & Integer.Parse(Bf_NewVer(3)).ToString("000")
            Dim OldVers As String = Integer.Parse(Bf_OldVer(0)).ToString("000") & Integer.Parse(Bf_OldVer(1)).ToString("000") & Integer.Parse(Bf_OldVer(2)).ToString("000") & Integer.Parse(Bf_OldVer(3)).ToString("000")
            If NewVer <= OldVers Then
                basXML.ShowXmlMessageBox(strXmlFile, "DspMessage", Me.Name, "Form", "MsgBox" & basXML.PF_XMLSTRING_INDEX("VerCheck"))
            End If
            rtxtNewest.Text = S_VERTEXT(3)
        End If
        'C:\SytemexData\Updateがなければソフトのバージョンダウンを無効にする
        If Not BasFile.PF_FOLDEREXISTS("C:\SytemexData\Update") Then
            buttonDown.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs the update through dRUProgres, choosing the local or online path by whether S_FOLDER is
    ''' set.
    ''' </summary>
    Private Sub buttonRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonRun.Click
        If "" <> S_FOLDER Then 'S_FOLDERに値があればローカルファイルの実行文であると判定
            ' Repeats the load-time check using the stored record; a record that is not newer
            ' again only warns.
            Dim Bf_NewVer As String() = S_VERTEXT(1).Split(".")
            Dim Bf_OldVer As String() = S_OLDVER.Split(".")
            Dim NewVer As String = Integer.Parse(Bf_NewVer(0)).ToString("000") & Integer.Parse(Bf_NewVer(1)).ToString("000") & Integer.Parse(Bf_NewVer(2)).ToString("000") & Integer.Parse(Bf_NewVer(3)).ToString("000")
            Dim OldVers As String = Integer.Parse(Bf_OldVer(0)).ToString("000") & Integer.Parse(Bf_OldVer(1)).ToString("000") & Integer.Parse(Bf_OldVer(2)).ToString("000") & Integer.Parse(Bf_OldVer(3)).ToString("000")
            If NewVer <= OldVers Then
                Call basXML.ShowXmlMessageBox(strXmlFile, "DspMessage", Me.Name, "Form", "MsgBox" & basXML.PF_XMLSTRING_INDEX("VerCheck"))
            End If
            ' Answering No to the confirmation leaves before any update starts.
            If MsgBoxResult.No = basXML.ShowXmlMessageBox(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Run")) Then
                Exit Sub
            End If
            Dim SyncForm As New dRUProgres
            SyncForm.csVerText = S_VERTEXT
            SyncForm.csOldVer = S_OLDVER
            SyncForm.csFolder = S_FOLDER
            ' customSyori tells dRUProgres which update to run, and only the local update also
            ' receives the folder holding the files.
            SyncForm.customSyori = "UpdateLocal"
            ' Only an OK result counts as a finished update. The settings path and installed
            ' version are then read again so the label shows the new version.
            If System.Windows.Forms.DialogResult.OK = SyncForm.ShowDialog Then
                'すべての動作のベースであるRakusoRun.xmlの設定経路
                If BasFile.PF_FILEEXISTS(My.Application.Info.DirectoryPath & "\TorbenorRun.xml") = True Then
                    strXmlFile = My.Application.Info.DirectoryPath & "\TorbenorRun.xml"
                Else
                    strXmlFile = "C:\VS2013\APNet\bin\TorbenorRun.xml"
                End If
                '現在のバージョン(古いバージョン)を取得する
                Dim strExePath As String = My.Application.Info.DirectoryPath
                If BasFile.PF_FILEEXISTS(strExePath & "\Torbenor-AP.exe") = False Then
                    strExePath = "C:\VS2013\ApNet\Bin"
                End If
                Dim OldVER As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(strExePath & "\Torbenor-AP.exe")
                S_OLDVER = OldVER.FileVersion.ToString
                labelStatus.Text = basXML.PF_GETXMLSELECTNODESINNERTEXT(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("labelStatus"), "Text").Replace("_VERSION_", OldVER.FileVersion.ToString)
            End If
        Else 'S_FOLDER値がブランクならインターネット上ファイルを対象とした実行文
            'バージョン情報を取得する
            Dim VerFileURL As String = basXML.PF_GETXMLSELECTNODESINNERTEXT(strXmlFile, "DspMessage", "FMMain", "URL", "SystemCheck") 'XMLによってVBの動作を定義＝URL一括管理
            ' Unlike on load, failures here only leave the handler and keep the form open.
            If VerFileURL = vbNullString Then
                basXML.ShowXmlMessageBox(strXmlFile, "DspMessage", Me.Name, "Form", "MsgBox" & basXML.PF_XMLSTRING_INDEX("LoadErr"))
                Exit Sub
            End If
            Dim VerURI As New System.Uri(VerFileURL)
            Try
                S_VERTEXT = downloadClient.DownloadString(VerURI).Split(vbTab)
            Catch DLERR As Exception
                basXML.ShowXmlMessageBox(strXmlFile, "DspMessage", Me.Name, "Form", "MsgBox" & basXML.PF_XMLSTRING_INDEX("LoadErr"))
                Exit Sub
            End Try
            Dim Bf_NewVer As String() = S_VERTEXT(1).Split(".")
            Dim Bf_OldVer As String() = S_OLDVER.Split(".")
            Dim NewVer As String = Integer.Parse(Bf_NewVer(0)).ToString("000") & Integer.Parse(Bf_NewVer(1)).ToString("000") & Integer.Parse(Bf_NewVer(2)).ToString("000") & Integer.Parse(Bf_NewVer(3)).ToString("000")
            Dim OldVers As String = Integer.Parse(Bf_OldVer(0)).ToString("000") & Integer.Parse(Bf_OldVer(1)).ToString("000") & Integer.Parse(Bf_OldVer(2)).ToString("000") & Integer.Parse(Bf_OldVer(3)).ToString("000")
            If NewVer <= OldVers Then
                Call basXML.ShowXmlMessageBox(strXmlFile, "DspMessage", Me.Name, "Form", "MsgBox" & basXML.PF_XMLSTRING_INDEX("VerCheck"))
            End If
            If MsgBoxResult.No = basXML.ShowXmlMessageBox(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Run")) Then
                Exit Sub
            End If
            Dim SyncForm As New dRUProgres
            SyncForm.csVerText = S_VERTEXT
            SyncForm.csOldVer = S_OLDVER
            ' The online update gets no folder; dRUProgres receives only the record and the
            ' installed version.
            SyncForm.customSyori = "Update"
            If System.Windows.Forms.DialogResult.OK = SyncForm.ShowDialog Then
                ' S_AUTO is true only when the form was started with /torbenor-ap-autoret.
                If True = S_AUTO Then
                    ' In auto mode a Yes restarts the executable with /UpdateSystem-Ret and closes
                    ' this program, skipping the refresh below.
                    If MsgBoxResult.Yes = basXML.ShowXmlMessageBox(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Auto")) Then
                        Process.Start(My.Application.Info.DirectoryPath & "\Torbenor-AP.exe", "/UpdateSystem-Ret")
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                'すべての動作のベースであるRakusoRun.xmlの設定経路
                If BasFile.PF_FILEEXISTS(My.Application.Info.DirectoryPath & "\TorbenorRun.xml") = True Then
                    strXmlFile = My.Application.Info.DirectoryPath & "\TorbenorRun.xml"
                Else
                    strXmlFile = "C:\VS2013\APNet\bin\TorbenorRun.xml"
                End If
                '現在のバージョン(古いバージョン)を取得する
                Dim strExePath As String = My.Application.Info.DirectoryPath
                If BasFile.PF_FILEEXISTS(strExePath & "\Torbenor-AP.exe") = False Then
                    strExePath = "C:\VS2013\ApNet\Bin"
                End If
                Dim OldVER As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(strExePath & "\Torbenor-AP.exe")
                S_OLDVER = OldVER.FileVersion.ToString
                labelStatus.Text = basXML.PF_GETXMLSELECTNODESINNERTEXT(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("labelStatus"), "Text").Replace("_VERSION_", OldVER.FileVersion.ToString)
            End If
        End If
        'C:\SytemexData\Updateがなければソフトのバージョンダウンを無効にする
        If Not BasFile.PF_FOLDEREXISTS("C:\SytemexData\Update") Then
            buttonDown.Enabled = False
        Else
            ' Enabled again here because the update may have created the folder; on load the
            ' button can only be disabled.
            buttonDown.Enabled = True
        End If
    End Sub

    Private Sub buttonDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonDown.Click
        ' Opens fRUDownList modally. No result is read back, and nothing on this form is refreshed
        ' afterwards.
        Dim ListForm As New fRUDownList
        ListForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' End stops the whole process at once instead of closing the form normally.
    ''' </summary>
    Private Sub buttonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonClose.Click
        End
    End Sub
End Class
