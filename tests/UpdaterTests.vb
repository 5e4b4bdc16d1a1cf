<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>One test a job of the updater, through its screens as the program joins them.</summary>
Public Class UpdaterTests
    Inherits Harness

    ''' <summary>
    ''' Japanese notes, so the equality checks on rtxtNewest pass only if Offer's Shift_JIS file is
    ''' read back in the same encoding.
    ''' </summary>
    Private Const Notes As String = "画面の表示を改善しました。"
    ''' <summary>
    ''' Reads the backup log with the same encoding Offer writes, so its fields compare equal to the
    ''' served version file.
    ''' </summary>
    Private ReadOnly SJis As Text.Encoding = Text.Encoding.GetEncoding("shift_jis")

    ''' <summary>
    ''' Showing the screen runs its load logic, which can open message boxes at once, so any answers
    ''' must be queued with Answer before calling this.
    ''' </summary>
    Private Function Screen() As Form
        Dim f As New IxriVia.fRUUpdate
        f.Show()
        Return f
    End Function

    ''' <summary>
    ''' The click runs synchronously; modal boxes it opens are answered by the Ticker steps queued
    ''' beforehand, and the call returns when the handler ends.
    ''' </summary>
    Private Sub Click(f As Form, button As String)
        Find(Of Button)(f, button).PerformClick()
    End Sub

    <Fact>
    Public Sub Screen_shows_installed_and_offered_versions_and_warns_when_offer_is_not_newer()
        Offer("1.1.0.0", Notes)
        StartServer()
        ' PF_UPDATECHECK is called directly, outside the screen, so the settings it reads are
        ' filled in by hand first: checking on, and the message file in the program folder.
        IxriVia.BasConst.PD_SYSTEM_SETTING.sUpdateCheck = True
        IxriVia.BasConst.PD_SYSTEM_SETTING.sRunMessageXML = Path.Combine(AppDir, "TorbenorRun.xml")
        Assert.True(IxriVia.basWeb.PF_UPDATECHECK())
        Dim f = Screen()
        ' The status label is the XML template with _VERSION_ replaced by the installed 1.0.0.0.
        Assert.Equal(Msg("fRUUpdate", "Control", "Item[@Index='labelStatus']", "Text").Replace("_VERSION_", "1.0.0.0"), Find(Of Label)(f, "labelStatus").Text)
        Assert.Equal(Notes, Find(Of RichTextBox)(f, "rtxtNewest").Text)
        ' No backup exists yet in the fresh working folder, so going down a version is not
        ' offered; after an update the same button is enabled.
        Assert.False(Find(Of Button)(f, "buttonDown").Enabled)
        Assert.Empty(Boxes)

        ' Offering the installed version makes the offer not newer, so opening the screen raises
        ' the VerCheck box, answered OK.
        Offer("1.0.0.0", Notes)
        Answer(Box("OK"))
        Screen()
        Assert.Equal({Msg("fRUUpdate", "Form", "MsgBox[@Index='VerCheck']", "Text")}, Boxes)
    End Sub

    <Fact>
    Public Sub Online_update_backs_up_renames_installs_and_logs_and_a_failed_download_says_ErrDownLoad()
        ' No Offer call, so the package folder's own version file is served; the install assertion
        ' below shows it offers 1.1.0.0.
        StartServer()
        Dim f = Screen()
        Answer(Box("No"))
        Click(f, "buttonRun")
        ' Answering No to the confirmation must leave no backup folder behind.
        Assert.Empty(Backups())

        Answer(Box("Yes"), Box("OK"))
        Click(f, "buttonRun")
        Dim backup As String = Backups().Single()
        ' Fourteen digits of timestamp, then _V and the version replaced.
        Assert.Matches("^\d{14}_V1\.0\.0\.0$", Path.GetFileName(backup))
        Assert.Equal("1.0.0.0", FileVersionInfo.GetVersionInfo(Path.Combine(backup, "UpdateBefore", "Torbenor-AP.exe")).FileVersion)
        ' The updater itself is not part of the backup.
        Assert.False(File.Exists(Path.Combine(backup, "UpdateBefore", "IxriVia.exe")))
        Assert.True(File.Exists(Path.Combine(backup, "DownLoad", "Torbenor-Update", "TorbenorRun.xml")))
        Assert.Equal("1.1.0.0", Installed())
        Dim log As String() = File.ReadAllLines(Path.Combine(backup, "_Update.log"), SJis)
        ' The log's first line is skipped; every later line is one tab-separated field of the
        ' served version file.
        Assert.Equal(File.ReadAllText(Path.Combine(Served, "TorbenorVer.txt"), SJis).Split(CChar(vbTab)), log.Skip(1).ToArray())
        Assert.Equal(Msg("dRUProgres", "Form", "MsgBox[@Index='Complet']", "Text"), Boxes.Last())
        Assert.Contains("1.1.0.0", Find(Of Label)(f, "labelStatus").Text)
        Assert.True(Find(Of Button)(f, "buttonDown").Enabled)

        ' Without the package the download fails.
        File.Delete(Path.Combine(Served, "Torbenor-Update.zip"))
        ' Boxes are answered in the order they appear; the last OK closes the ErrDownLoad box,
        ' which may carry more text after the XML message.
        Answer(Box("OK"), Box("OK"), Box("Yes"), Box("OK"))
        f = Screen()
        Click(f, "buttonRun")
        Assert.StartsWith(Msg("dRUProgres", "Form", "MsgBox[@Index='ErrDownLoad']", "Text"), Boxes.Last())
        ' A failed download leaves the installed version untouched.
        Assert.Equal("1.1.0.0", Installed())
    End Sub

    <Fact>
    Public Sub Offline_start_reads_the_version_file_from_the_chosen_folder_and_updates_from_it()
        Dim name As String = "ixrivia-" & Guid.NewGuid().ToString("N")
        ' A unique name under the desktop, because Folder picks the node by its text among the
        ' children of the tree's first node.
        Dim chosen As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), name)
        Directory.CreateDirectory(chosen)
        Try
            Offer("1.1.0.0", Notes)
            File.Copy(Path.Combine(Served, "TorbenorVer.txt"), Path.Combine(chosen, "TorbenorVer.txt"))
            File.Copy(Path.Combine(Served, "Torbenor-Update"), Path.Combine(chosen, "Torbenor-Update"))
            ' No server runs, so the version file must come from the folder chosen in the dialog.
            Answer(Folder(name))
            Dim f = Screen()
            Assert.Equal(Notes, Find(Of RichTextBox)(f, "rtxtNewest").Text)

            Answer(Box("Yes"), Box("OK"))
            Click(f, "buttonRun")
            Assert.Equal("1.1.0.0", Installed())
            Assert.True(File.Exists(Path.Combine(Backups().Single(), "_Update.log")))
            Assert.Contains("1.1.0.0", Find(Of Label)(f, "labelStatus").Text)
        Finally
            ' The chosen folder lies outside WorkDir, which Dispose removes, so it is deleted
            ' here.
            Directory.Delete(chosen, True)
        End Try
    End Sub

    <Fact>
    Public Sub Close_button_ends_the_program()
        StartServer()
        ' These paths end the process, so the real program runs as a child and is driven by
        ' clicking its X windows.
        Dim p As Process = StartProgram()
        XClick("終了")
        Assert.True(p.WaitForExit(20000))
    End Sub

    <Fact>
    Public Sub LoadErr_ends_the_program_when_the_version_file_is_not_served_or_its_URL_is_missing()
        ' With no version file served, the start fails with LoadErr and the program exits after
        ' OK.
        File.Delete(Path.Combine(Served, "TorbenorVer.txt"))
        StartServer()
        Dim p As Process = StartProgram()
        XClick(Msg("fRUUpdate", "Form", "MsgBox[@Index='LoadErr']", "Title"))
        XClick("OK")
        Assert.True(p.WaitForExit(20000))

        Dim xml As String = Path.Combine(AppDir, "TorbenorRun.xml")
        ' Removing the SystemCheck element leaves no URL to ask; Dispose later copies the original
        ' XML back from the pristine folder.
        File.WriteAllText(xml, Text.RegularExpressions.Regex.Replace(File.ReadAllText(xml), "<SystemCheck>.*</SystemCheck>", ""))
        p = StartProgram()
        XClick(Msg("fRUUpdate", "Form", "MsgBox[@Index='LoadErr']", "Title"))
        XClick("OK")
        Assert.True(p.WaitForExit(20000))
    End Sub

    <Fact>
    Public Sub Versions_compare_by_number_whatever_their_width()
        Offer("01.00.00.01", Notes)
        StartServer()
        Screen()
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub Missing_xml_nodes_give_Nothing_silently_and_a_message_box_an_error_box_answered_No()
        Dim xml As String = Path.Combine(AppDir, "TorbenorRun.xml")
        Assert.Null(IxriVia.basXML.PF_GETXMLSELECTNODESINNERTEXT(xml, "DspMessage", "fRUUpdate", "Form", "Missing"))
        Assert.Empty(Boxes)
        Answer(Box("OK"))
        ' A missing message node shows an error box and the call returns No.
        Assert.Equal(MsgBoxResult.No, IxriVia.basXML.ShowXmlMessageBox(xml, "DspMessage", "fRUUpdate", "Form", "MsgBox[@Index='Missing']"))
        Assert.StartsWith("メッセージボックス内容の取得に失敗しました。", Boxes.Single())

        Dim settings As String = Path.Combine(WorkDir, "Setting.xml")
        File.WriteAllText(settings, "<System_Setting><AppEnd>ON</AppEnd></System_Setting>")
        IxriVia.BasConst.PD_SYSTEM_SETTING.sSettingXML = settings
        ' The settings file has no Font node, so the system menu font's values are expected, and
        ' afterwards exactly one PrintMenu node exists, though two lookups were made.
        Dim size As String = IxriVia.basXML.PF_GETXMLSTRING(settings, "System_Setting", "Font", "PrintMenu", "Size")
        Assert.Equal(SystemFonts.MenuFont.SizeInPoints.ToString, size)
        Assert.Equal(SystemFonts.MenuFont.Name, IxriVia.basXML.PF_GETXMLSTRING(settings, "System_Setting", "Font", "PrintMenu", "Name"))
        Assert.Equal(1, System.Xml.Linq.XDocument.Load(settings).Descendants("PrintMenu").Count)
    End Sub

    <Fact>
    Public Sub Update_started_with_autoret_restarts_the_main_program_with_UpdateSystem_Ret()
        StartServer()
        Dim p As Process = StartProgram("/torbenor-ap-autoret")
        XClick("バージョンアップ実行")
        XClick("Yes")
        XClick("OK")
        XClick("Yes")
        Assert.True(p.WaitForExit(20000))
        Assert.Contains("Torbenor-AP 1.1.0.0 /UpdateSystem-Ret", p.StandardOutput.ReadToEnd())
    End Sub

    <Fact>
    Public Sub Offline_start_without_the_version_file_in_the_chosen_folder_says_LocalFileErr_and_ends()
        ' No server and no folder holding a version file, so the start ends with LocalFileErr.
        Dim p As Process = StartProgram()
        XClick("OK")
        XClick(Msg("fRUUpdate", "Form", "MsgBox[@Index='LocalFileErr']", "Title"))
        XClick("OK")
        Assert.True(p.WaitForExit(20000))
    End Sub

    ''' <summary>
    ''' The previous hold's task, kept so the next hold can wait for its listener to close.
    ''' </summary>
    Private Held As Threading.Tasks.Task

    ''' <summary>Serves the package on port 8766 and holds the second half until released; waits
    ''' first until the listener of the hold before is closed, as Mono takes a prefix only once.</summary>
    Private Function HeldDownload() As Threading.ManualResetEvent
        If Held IsNot Nothing Then Assert.True(Held.Wait(30000))
        Dim release As New Threading.ManualResetEvent(False)
        Dim listener As New Net.HttpListener
        listener.Prefixes.Add("http://127.0.0.1:8766/")
        listener.Start()
        Held = Threading.Tasks.Task.Run(
            Sub()
                Dim context As Net.HttpListenerContext = listener.GetContext()
                Dim data As Byte() = File.ReadAllBytes(Path.Combine(Served, "Torbenor-Update.zip"))
                Try
                    context.Response.ContentLength64 = data.Length
                    ' Half the package is sent and flushed so the program is mid-download when
                    ' Cancel is pressed; the rest waits for release or 30 seconds.
                    context.Response.OutputStream.Write(data, 0, data.Length \ 2)
                    context.Response.OutputStream.Flush()
                    release.WaitOne(30000)
                    ' Exceptions from writing, as when the program has already stopped the
                    ' download, are ignored so the listener is still closed.
                    context.Response.OutputStream.Write(data, data.Length \ 2, data.Length - data.Length \ 2)
                    context.Response.Close()
                Catch ex As Exception
                End Try
                listener.Close()
            End Sub)
        Return release
    End Function

    <Fact>
    Public Sub Cancel_during_a_download_stops_it_on_Yes_and_lets_it_finish_on_No()
        Dim xml As String = Path.Combine(AppDir, "TorbenorRun.xml")
        ' Points the package URL at the held server on 8766, so the download is still running when
        ' the cancel step comes.
        File.WriteAllText(xml, File.ReadAllText(xml).Replace("127.0.0.1:8765/Torbenor-Update.zip", "127.0.0.1:8766/Torbenor-Update.zip"))
        StartServer()
        Dim f = Screen()

        Dim release = HeldDownload()
        ' Yes confirms the update, Cancel is pressed through the message loop, Yes confirms the
        ' cancel, OK closes the final box.
        Answer(Box("Yes"), Press("dRUProgres", "buttonCancel"), Box("Yes"), Box("OK"))
        Click(f, "buttonRun")
        ' Release only after the cancel is confirmed, so the server thread can finish and free its
        ' prefix.
        WaitFor(Function() Boxes.Count = 3)
        release.Set()
        Assert.Equal(Msg("dRUProgres", "Control", "Item[@Index='buttonCancel']", "MsgBox[@Index='Cancel']", "Text"), Boxes.Last())
        ' A cancelled update keeps its backup folder but writes no log and installs nothing.
        Assert.False(File.Exists(Path.Combine(Backups().Single(), "_Update.log")))
        Assert.Equal("1.0.0.0", Installed())

        Boxes.Clear()
        release = HeldDownload()
        ' release.Set returns True, so that step counts as done; after No the download completes
        ' and the Complet box is answered.
        Answer(Box("Yes"), Press("dRUProgres", "buttonCancel"), Box("No"), Function() release.Set(), Box("OK"))
        f = Screen()
        Click(f, "buttonRun")
        Assert.Equal(Msg("dRUProgres", "Form", "MsgBox[@Index='Complet']", "Text"), Boxes.Last())
        Assert.Equal("1.1.0.0", Installed())
    End Sub

    <Fact>
    Public Sub Version_down_lists_logged_backups_newest_first_and_restores_the_chosen_one()
        Dim errors As New List(Of Exception)
        ' Exceptions from form event handlers go to ThreadException; collecting them lets an empty
        ' backup list fail the test instead of passing silently.
        AddHandler Application.ThreadException, Sub(s, e) errors.Add(e.Exception)
        Using empty As New IxriVia.fRUDownList
            empty.Show()
            Assert.Empty(Find(Of ListView)(empty, "listFolder").Items)
        End Using
        Assert.Empty(errors)

        StartServer()
        Dim f = Screen()
        Answer(Box("Yes"), Box("OK"))
        Click(f, "buttonRun")
        Dim root As String = Path.GetDirectoryName(Backups().Single())
        Directory.CreateDirectory(Path.Combine(root, "20200101000000_V0.9.0.0", "UpdateBefore"))
        File.WriteAllText(Path.Combine(root, "20200101000000_V0.9.0.0", "_Update.log"), "")
        Directory.CreateDirectory(Path.Combine(root, "20991231000000_V9.9.9.9", "UpdateBefore"))
        Answer(Box("OK"))
        f = Screen()

        Dim listed As New List(Of String)
        Dim list As ListView = Nothing
        ' Records the list, then presses Run with nothing selected to raise SelectNothing; the
        ' next step selects the newest and runs, answered No, then Yes.
        Answer(Function()
                   Dim d As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Name = "fRUDownList" AndAlso x.Visible)
                   If d Is Nothing Then Return False
                   list = Find(Of ListView)(d, "listFolder")
                   listed.AddRange(list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.SubItems(1).Text))
                   Return Press("fRUDownList", "buttonRun")()
               End Function, Box("OK"),
               Function()
                   list.Items(0).Selected = True
                   Return Press("fRUDownList", "buttonRun")()
               End Function, Box("No"),
               Press("fRUDownList", "buttonRun"), Box("Yes"), Box("OK"), Press("fRUDownList", "buttonClose"))
        Boxes.Clear()
        Click(f, "buttonDown")

        Assert.Equal(2, listed.Count)
        ' Newest first, each shown as the folder's timestamp in date-time form followed by its
        ' version.
        Assert.Matches("^\d{4}/\d\d/\d\d \d\d:\d\d:\d\d 1\.0\.0\.0$", listed(0))
        Assert.Equal("2020/01/01 00:00:00 0.9.0.0", listed(1))
        Dim run As String = Msg("fRUDownList", "Control", "Item[@Index='buttonRun']", "MsgBox[@Index='Run']", "Text")
        ' The confirmation text is the first 19 characters, the date and time, followed by the Run
        ' message, once for No and once for Yes.
        Assert.Equal({Msg("fRUDownList", "Control", "Item[@Index='buttonRun']", "MsgBox[@Index='SelectNothing']", "Text"),
                      listed(0).Substring(0, 19) & run, listed(0).Substring(0, 19) & run,
                      Msg("fRUDownList", "Control", "Item[@Index='buttonRun']", "MsgBox[@Index='Complet']", "Text")}, Boxes)
        Assert.Equal("1.0.0.0", Installed())
        ' Restoring must not remove the updater from the program folder.
        Assert.True(File.Exists(Path.Combine(AppDir, "IxriVia.exe")))
    End Sub
End Class
