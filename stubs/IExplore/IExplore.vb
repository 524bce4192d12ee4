' Stand-in for the host programs that the screens start by name, built twice from this file:
' - Internet Explorer (IExplore.exe, IExplore.vbproj), which both DocumentationButton_Click handlers start with
'   the documentation address;
' - Excel (EXCEL.EXE, ../Excel/Excel.vbproj), which CLS_EXCEL_SUPPORT.showExcelFile starts with the file to open.
' It prints what it was asked to open and appends it as one line to the file named by <PROGRAM>_LOG
' (IEXPLORE_LOG, EXCEL_LOG; default: iexplore.log, excel.log in the temp folder).
Module HostStandIn
    Sub Main(args As String())
        Dim opened = String.Join(" ", args)
        Console.WriteLine(opened)
        Dim program = Reflection.Assembly.GetEntryAssembly().GetName().Name.ToLowerInvariant()
        Dim logFile = Environment.GetEnvironmentVariable(program.ToUpperInvariant() & "_LOG")
        If String.IsNullOrEmpty(logFile) Then logFile = Path.Combine(Path.GetTempPath(), program & ".log")
        File.AppendAllText(logFile, opened & Environment.NewLine)
    End Sub
End Module
