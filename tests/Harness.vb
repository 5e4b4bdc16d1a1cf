Imports System.Net
Imports System.Reflection

''' <summary>
''' Base of the tests: loads IxriVia from the laid-out program folder (IXRIVIA_RUN/app, as
''' build.sh makes it), works in a fresh working folder that stands for drive C:, starts the
''' update server stand-in, answers the program's message boxes and folder dialog as a user
''' would, and puts the program folder back afterwards.
''' </summary>
Public MustInherit Class Harness
    Implements IDisposable

    Public Shared ReadOnly RunDir As String = Environment.GetEnvironmentVariable("IXRIVIA_RUN")
    Public Shared ReadOnly AppDir As String = Path.Combine(RunDir, "app")
    Private Shared ReadOnly Pristine As String = Path.Combine(RunDir, "app-pristine")
    Protected ReadOnly WorkDir As String = Path.Combine(Path.GetTempPath(), "ixrivia-c-" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly Served As String
    Protected ReadOnly Boxes As New List(Of String)
    Private ReadOnly Steps As New List(Of Func(Of Boolean))
    Private ReadOnly OldDir As String = Environment.CurrentDirectory
    Private WithEvents Ticker As New Timer With {.Interval = 100}
    Private Server As Process

    Shared Sub New()
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:8765")
        Environment.SetEnvironmentVariable("no_proxy", "127.0.0.1,localhost")
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(s, e) If(New AssemblyName(e.Name).Name = "IxriVia", Assembly.LoadFrom(Path.Combine(AppDir, "IxriVia.exe")), Nothing)
        If Directory.Exists(Pristine) Then Return
        Directory.CreateDirectory(Pristine)
        For Each f As String In Directory.GetFiles(AppDir)
            File.Copy(f, Path.Combine(Pristine, Path.GetFileName(f)))
        Next
    End Sub

    Protected Sub New()
        Directory.CreateDirectory(WorkDir)
        Environment.CurrentDirectory = WorkDir
        Served = Path.Combine(WorkDir, "served")
        Directory.CreateDirectory(Served)
        For Each f As String In Directory.GetFiles(Path.Combine(RunDir, "package"))
            File.Copy(f, Path.Combine(Served, Path.GetFileName(f)))
        Next
        Ticker.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Stop()
        StopServer()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        Environment.CurrentDirectory = OldDir
        For Each f As String In Directory.GetFiles(AppDir)
            If Not File.Exists(Path.Combine(Pristine, Path.GetFileName(f))) Then File.Delete(f)
        Next
        For Each f As String In Directory.GetFiles(Pristine)
            If Path.GetFileName(f) <> "IxriVia.exe" Then File.Copy(f, Path.Combine(AppDir, Path.GetFileName(f)), True)
        Next
        Directory.Delete(WorkDir, True)
    End Sub

    ''' <summary>The update server stand-in on port 8765, serving the folder Served.</summary>
    Protected Sub StartServer()
        Server = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(RunDir, "server", "UpdateServer.exe") & """ """ & Served & """ 8765") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Server.StandardOutput.ReadLine()
        WaitFor(Function() Answers("http://127.0.0.1:8765/"))
    End Sub

    Protected Sub StopServer()
        If Server IsNot Nothing AndAlso Not Server.HasExited Then Server.Kill() : Server.WaitForExit()
        Server = Nothing
    End Sub

    Private Shared Function Answers(url As String) As Boolean
        Try
            DirectCast(WebRequest.Create(url), HttpWebRequest).GetResponse().Close()
            Return True
        Catch ex As WebException
            Return False
        End Try
    End Function

    ''' <summary>Writes the version file offered, tab-separated and in Shift_JIS, as the program reads it.</summary>
    Protected Sub Offer(version As String, notes As String)
        File.WriteAllText(Path.Combine(Served, "TorbenorVer.txt"), "Torbenor" & vbTab & version & vbTab & "2026/12/15" & vbTab & notes & vbTab & "Torbenor-AP" & vbTab & "TorbenorRun", Text.Encoding.GetEncoding("shift_jis"))
    End Sub

    Protected Shared Function Installed() As String
        Return FileVersionInfo.GetVersionInfo(Path.Combine(AppDir, "Torbenor-AP.exe")).FileVersion
    End Function

    ''' <summary>The text of a node of TorbenorRun.xml, as the program looks it up.</summary>
    Protected Shared Function Msg(screen As String, ParamArray nodes As String()) As String
        Dim doc As New Xml.XmlDocument
        doc.Load(Path.Combine(AppDir, "TorbenorRun.xml"))
        Return doc.SelectSingleNode("/DspMessage/" & screen & "/" & String.Join("/", nodes)).InnerText
    End Function

    ''' <summary>Queues the answers to give, in order, each when its window is open.</summary>
    Protected Sub Answer(ParamArray answers As Func(Of Boolean)())
        For Each a In answers
            Steps.Add(a)
        Next
    End Sub

    ''' <summary>Presses the button of the open message box, recording its text in Boxes.</summary>
    Protected Function Box(button As String) As Func(Of Boolean)
        Return Function()
                   Dim f As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.GetType().Name = "MessageBoxForm" AndAlso x.Visible)
                   If f Is Nothing Then Return False
                   Boxes.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                   Find(Of Button)(f, button).PerformClick()
                   Return True
               End Function
    End Function

    ''' <summary>Clicks a button of an open screen, from the message loop, since the click may
    ''' open a modal window in which Mono fires no further tick of a timer still in its handler.</summary>
    Protected Shared Function Press(screen As String, button As String) As Func(Of Boolean)
        Return Function()
                   Dim f As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Name = screen AndAlso x.Visible)
                   If f Is Nothing Then Return False
                   f.BeginInvoke(New Action(AddressOf Find(Of Button)(f, button).PerformClick))
                   Return True
               End Function
    End Function

    ''' <summary>Chooses a folder under the desktop in the open folder dialog and presses OK.</summary>
    Protected Shared Function Folder(name As String) As Func(Of Boolean)
        Return Function()
                   Dim f As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso Find(Of TreeView)(x, Nothing) IsNot Nothing)
                   If f Is Nothing Then Return False
                   Dim tree As TreeView = Find(Of TreeView)(f, Nothing)
                   tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = name)
                   Find(Of Button)(f, "OK").PerformClick()
                   Return True
               End Function
    End Function

    ''' <summary>The control of that type with that name or text (any, when Nothing).</summary>
    Protected Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso (name Is Nothing OrElse c.Name = name OrElse c.Text = name) Then Return DirectCast(c, T)
            Dim inner As T = Find(Of T)(c, name)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Private Sub Ticker_Tick(sender As Object, e As EventArgs) Handles Ticker.Tick
        ' A step may open a modal window, inside which this runs again for the next step.
        ' A box that no step expects is recorded and closed with its first button, so that
        ' the test fails on Boxes instead of hanging.
        If Steps.Count = 0 Then Box(Nothing)() : Return
        Dim [step] As Func(Of Boolean) = Steps(0)
        Steps.RemoveAt(0)
        If Not [step]() Then Steps.Insert(0, [step])
    End Sub

    ''' <summary>Starts the real IxriVia.exe in a child process, for the paths that end the process.</summary>
    Protected Function StartProgram(ParamArray args As String()) As Process
        Return Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDir, "IxriVia.exe") & """ " & String.Join(" ", args)) With {.UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = WorkDir})
    End Function

    ''' <summary>Clicks the shown X window (a form, box or button of a child process) of this name.</summary>
    Protected Shared Sub XClick(name As String)
        Dim limit As Date = Now.AddSeconds(20)
        Do
            For Each id As String In XDo("search --onlyvisible --name .").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                If XDo("getwindowname " & id).TrimEnd() = name Then
                    XDo("mousemove --window " & id & " 4 4 click 1")
                    Return
                End If
            Next
            If Now > limit Then Throw New TimeoutException(name)
            Threading.Thread.Sleep(200)
        Loop
    End Sub

    Private Shared Function XDo(args As String) As String
        Dim p As Process = Process.Start(New ProcessStartInfo("env", "LANG=C.UTF-8 LD_PRELOAD= xdotool " & args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8})
        Dim out As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return out
    End Function

    ''' <summary>Runs the message loop until the condition holds (20 s at most).</summary>
    Protected Shared Sub WaitFor(condition As Func(Of Boolean))
        Dim limit As Date = Now.AddSeconds(20)
        Do Until condition()
            If Now > limit Then Throw New TimeoutException()
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>The backup folders under C:\SytemexData\Update of this working folder.</summary>
    Protected Function Backups() As String()
        Dim root As String = Path.Combine(WorkDir, "C:", "SytemexData", "Update")
        Return If(Directory.Exists(root), Directory.GetDirectories(root), New String() {})
    End Function
End Class
