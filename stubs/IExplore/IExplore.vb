' Stand-in for Internet Explorer (IExplore.exe), which both DocumentationButton_Click handlers start
' with the documentation address: it prints the address and appends it as one line to the file
' named by IEXPLORE_LOG (default: iexplore.log in the temp folder).
Module IExplore
    Sub Main(args As String())
        Dim url = String.Join(" ", args)
        Console.WriteLine(url)
        Dim logFile = Environment.GetEnvironmentVariable("IEXPLORE_LOG")
        If String.IsNullOrEmpty(logFile) Then logFile = Path.Combine(Path.GetTempPath(), "iexplore.log")
        File.AppendAllText(logFile, url & Environment.NewLine)
    End Sub
End Module
