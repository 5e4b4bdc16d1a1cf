' Stand-in for the main program Torbenor-AP.exe, a host program that is not rebuilt here. The
' updater reads its file version and restarts it; started, it prints its version and arguments.
Module Program
    Sub Main(ByVal args As String())
        Dim version As String = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly().Location).FileVersion
        Console.WriteLine("Torbenor-AP " & version & " " & String.Join(" ", args))
    End Sub
End Module
