<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>One test a job of the updater, through its screens as the program joins them.</summary>
Public Class UpdaterTests
    Inherits Harness

    Private Const Notes As String = "画面の表示を改善しました。"
    Private ReadOnly SJis As Text.Encoding = Text.Encoding.GetEncoding("shift_jis")

    Private Function Screen() As Form
        Dim f As New IxriVia.fRUUpdate
        f.Show()
        Return f
    End Function

    Private Sub Click(f As Form, button As String)
        Find(Of Button)(f, button).PerformClick()
    End Sub

    <Fact>
    Public Sub Screen_shows_installed_and_offered_versions_and_warns_when_offer_is_not_newer()
        Offer("1.1.0.0", Notes)
        StartServer()
        Dim f = Screen()
        Assert.Equal(Msg("fRUUpdate", "Control", "Item[@Index='labelStatus']", "Text").Replace("_VERSION_", "1.0.0.0"), Find(Of Label)(f, "labelStatus").Text)
        Assert.Equal(Notes, Find(Of RichTextBox)(f, "rtxtNewest").Text)
        Assert.False(Find(Of Button)(f, "buttonDown").Enabled)
        Assert.Empty(Boxes)

        Offer("1.0.0.0", Notes)
        Answer(Box("OK"))
        Screen()
        Assert.Equal({Msg("fRUUpdate", "Form", "MsgBox[@Index='VerCheck']", "Text")}, Boxes)
    End Sub

    <Fact>
    Public Sub Online_update_backs_up_renames_installs_and_logs_and_a_failed_download_says_ErrDownLoad()
        StartServer()
        Dim f = Screen()
        Answer(Box("No"))
        Click(f, "buttonRun")
        Assert.Empty(Backups())

        Answer(Box("Yes"), Box("OK"))
        Click(f, "buttonRun")
        Dim backup As String = Backups().Single()
        Assert.Matches("^\d{14}_V1\.0\.0\.0$", Path.GetFileName(backup))
        Assert.Equal("1.0.0.0", FileVersionInfo.GetVersionInfo(Path.Combine(backup, "UpdateBefore", "Torbenor-AP.exe")).FileVersion)
        Assert.False(File.Exists(Path.Combine(backup, "UpdateBefore", "IxriVia.exe")))
        Assert.True(File.Exists(Path.Combine(backup, "DownLoad", "Torbenor-Update", "TorbenorRun.xml")))
        Assert.Equal("1.1.0.0", Installed())
        Dim log As String() = File.ReadAllLines(Path.Combine(backup, "_Update.log"), SJis)
        Assert.Equal(File.ReadAllText(Path.Combine(Served, "TorbenorVer.txt"), SJis).Split(CChar(vbTab)), log.Skip(1).ToArray())
        Assert.Equal(Msg("dRUProgres", "Form", "MsgBox[@Index='Complet']", "Text"), Boxes.Last())
        Assert.Contains("1.1.0.0", Find(Of Label)(f, "labelStatus").Text)
        Assert.True(Find(Of Button)(f, "buttonDown").Enabled)

        File.Delete(Path.Combine(Served, "Torbenor-Update.zip"))
        Answer(Box("OK"), Box("OK"), Box("Yes"), Box("OK"))
        f = Screen()
        Click(f, "buttonRun")
        Assert.StartsWith(Msg("dRUProgres", "Form", "MsgBox[@Index='ErrDownLoad']", "Text"), Boxes.Last())
        Assert.Equal("1.1.0.0", Installed())
    End Sub

    <Fact>
    Public Sub Offline_start_reads_the_version_file_from_the_chosen_folder_and_updates_from_it()
        Dim name As String = "ixrivia-" & Guid.NewGuid().ToString("N")
        Dim chosen As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), name)
        Directory.CreateDirectory(chosen)
        Try
            Offer("1.1.0.0", Notes)
            File.Copy(Path.Combine(Served, "TorbenorVer.txt"), Path.Combine(chosen, "TorbenorVer.txt"))
            File.Copy(Path.Combine(Served, "Torbenor-Update"), Path.Combine(chosen, "Torbenor-Update"))
            Answer(Folder(name))
            Dim f = Screen()
            Assert.Equal(Notes, Find(Of RichTextBox)(f, "rtxtNewest").Text)

            Answer(Box("Yes"), Box("OK"))
            Click(f, "buttonRun")
            Assert.Equal("1.1.0.0", Installed())
            Assert.True(File.Exists(Path.Combine(Backups().Single(), "_Update.log")))
            Assert.Contains("1.1.0.0", Find(Of Label)(f, "labelStatus").Text)
        Finally
            Directory.Delete(chosen, True)
        End Try
    End Sub

    <Fact>
    Public Sub Close_button_ends_the_program()
        StartServer()
        Dim p As Process = StartProgram()
        XClick("終了")
        Assert.True(p.WaitForExit(20000))
    End Sub

    <Fact>
    Public Sub LoadErr_ends_the_program_when_the_server_has_no_version_file()
        File.Delete(Path.Combine(Served, "TorbenorVer.txt"))
        StartServer()
        Dim p As Process = StartProgram()
        XClick(Msg("fRUUpdate", "Form", "MsgBox[@Index='LoadErr']", "Title"))
        XClick("OK")
        Assert.True(p.WaitForExit(20000))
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
End Class
