Imports System.Reflection

''' <summary>
''' EjecutaReportes through its own Sub Main: the report's rows in the result window, the count in
''' RP100010, the messages of the error paths. Branches that reach End run in a child process (DialogRunner).
''' </summary>
Public Class ReportTests
    ''' <summary>
    ''' Report ids and session numbers are drawn at random so that runs against the same database
    ''' are unlikely to collide.
    ''' </summary>
    Private Shared ReadOnly Rnd As New Random

    Public Sub New()
        TestDb.Init()
        ' Main keeps its module fields (report id, filters, session...) between calls in one process.
        For Each f In GetType(EjecutaReportes.Main).GetFields(BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
            If Not f.IsLiteral AndAlso (f.FieldType Is GetType(Integer) OrElse f.FieldType Is GetType(String)) Then f.SetValue(Nothing, Nothing)
        Next
    End Sub

    ''' <summary>A report with a new id and the given query; its name is "Reporte &lt;id&gt;".</summary>
    Private Shared Function NewReport(ByVal query As String) As Integer
        ' The id ranges from 9001 to 1000008999, which fits in an Integer.
        Dim id As Integer = 9000 + Rnd.Next(1, 1000000000)
        TestDb.Exec("insert into dbREPORTES (REPORT_ID, NOMBRE, QUERY) values (@p0, @p1, @p2)", id, "Reporte " & id, query)
        Return id
    End Function

    ''' <summary>A user with password "pw", the given name and initials; returns the login.</summary>
    Private Shared Function NewUser(ByVal name As String, ByVal initials As String) As String
        ' The login is "u" followed by eight hex characters, with Unique's space removed.
        Dim login As String = TestDb.Unique("u").Replace(" ", "")
        TestDb.Exec("insert into dbUSUARIOS (LOGIN, PASSWORD, NOMBRE, INICIALES) values (@p0, 'pw', @p1, @p2)", login, name, initials)
        Return login
    End Function

    ''' <summary>Runs Main; returns the rows shown in the window of report id (cells joined by |), then the text of
    ''' RP100010's lblRegistros, or Nothing when no such window opened.</summary>
    Private Shared Function Run(ByVal d As Dialogs, ByVal id As Integer, ByVal ParamArray args() As String) As List(Of String)
        Dim shown As List(Of String) = Nothing
        ' The handler matches the window by its text, "Reporte <id>", which NewReport's name
        ' gives. It runs from the Dialogs timer while the window is open, reads the grid rows and
        ' RP100010's count, and then closes the window.
        d.OnForm("Reporte " & id, Sub(f)
                                      ' Cells are joined with "|", and an empty cell adds nothing
                                      ' between the separators.
                                      shown = UI.Find(Of DataGridView)(f, "grdReporte").Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))).ToList
                                      shown.Add(Application.OpenForms.OfType(Of EjecutaReportes.RP100010).Single.lblRegistros.Text)
                                      f.Close()
                                  End Sub)
        EjecutaReportes.Main.Main(args)
        ' Main returns before this line, so shown stays Nothing if no report window opened.
        Return shown
    End Function

    <Fact>
    Public Sub RunsReportWithTheFiltersOfTheCommandLine()
        Dim tag As String = TestDb.Unique("Filtros")
        ' Two users have initials A and one has B, all sharing the same unique name, so only the
        ' first two pass the filters.
        Dim a As String = NewUser(tag, "A"), b As String = NewUser(tag, "A")
        NewUser(tag, "B")
        Dim id As Integer = NewReport("select LOGIN, INICIALES from dbUSUARIOS where NOMBRE = @FILTRO1 and INICIALES = @FILTRO2 and @FILTRO3 is null order by LOGIN")
        Using d As New Dialogs
            ' The expected logins are sorted ordinally, to match the report's order by LOGIN.
            Dim expected = {a & "|A", b & "|A"}.OrderBy(Function(s) s, StringComparer.Ordinal).Concat({"Registros: 2"})
            ' The arguments are login, password, report id, then FILTRO1 and FILTRO2. FILTRO3 is
            ' not given, so the query expects it to be null.
            Assert.Equal(expected, Run(d, id, a, "pw", CStr(id), tag, "A"))
            Assert.Empty(d.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ReporteAndNumDocArgumentReachTheQuery()
        Dim doc As Integer = Rnd.Next(100000, 1000000000)
        ' Two sessions, doc and doc+1, show that NUM_DOC selects only its own row.
        TestDb.Exec("insert into dbSESS_VARS (SESSION_ID, VAR_NAME, VAR_VALUE) values (@p0, 'X', 'del documento'), (@p1, 'Y', 'de otro')", doc, doc + 1)
        Dim id As Integer = NewReport("select VAR_NAME, VAR_VALUE from dbSESS_VARS where SESSION_ID = @NUM_DOC")
        Using d As New Dialogs
            Assert.Equal({"X|del documento", "Registros: 1"}, Run(d, id, NewUser("Argumento", "R"), "pw", "REPORTE=" & id & "&NUM_DOC=" & doc))
        End Using
    End Sub

    <Fact>
    Public Sub PlainIdArgumentRunsTheReport()
        ' The LORVAVEX user exists because Init signs it in.
        Dim id As Integer = NewReport("select LOGIN from dbUSUARIOS where LOGIN = 'LORVAVEX'")
        Using d As New Dialogs
            Assert.Equal({"LORVAVEX", "Registros: 1"}, Run(d, id, NewUser("Argumento", "R"), "pw", CStr(id)))
        End Using
    End Sub

    <Fact>
    Public Sub SessionGivesReportAndFilters()
        Dim tag As String = TestDb.Unique("Sesion")
        Dim a As String = NewUser(tag, "S")
        Dim id As Integer = NewReport("select LOGIN from dbUSUARIOS where NOMBRE = @FILTRO1")
        Dim session As Integer = Rnd.Next(100000, 1000000000)
        TestDb.Exec("insert into dbSESS_VARS (SESSION_ID, VAR_NAME, VAR_VALUE) values (@p0, 'REPORTE.REPORT_ID', @p1), (@p0, 'REPORTE.FILTER_RESP01', @p2)", session, CStr(id), tag)
        Using d As New Dialogs
            ' No login or password is passed: the session supplies both the report id and the
            ' first filter.
            Assert.Equal({a, "Registros: 1"}, Run(d, id, "SESSIONID=" & session))
        End Using
    End Sub

    <Fact>
    Public Sub WrongPasswordRunsNothingAndUnknownReportGivesMessage()
        Dim id As Integer = NewReport("select LOGIN from dbUSUARIOS")
        Dim user As String = NewUser("Errores", "R")
        Using d As New Dialogs
            ' A wrong password opens no window and gives the same message as an unknown user.
            Assert.Null(Run(d, id, user, "otra", CStr(id)))
            Assert.Equal({"El usuario no existe"}, d.Messages)
        End Using
        ' This id is drawn from the same range as NewReport's but never inserted.
        Dim unknown As Integer = 9000 + Rnd.Next(1, 1000000000)
        Using d As New Dialogs
            Assert.Null(Run(d, unknown, user, "pw", CStr(unknown)))
            Assert.Equal({"No existe el reporte " & unknown}, d.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub FailingQueryGivesMessage()
        Dim id As Integer = NewReport("select * from dbNO_EXISTE")
        Using d As New Dialogs
            Assert.Null(Run(d, id, NewUser("Errores", "R"), "pw", CStr(id)))
            Assert.StartsWith("Error al ejecutar el reporte: ", d.Messages.Single)
        End Using
    End Sub

    <Fact>
    Public Sub NoArgumentsGiveMessage()
        Using d As New Dialogs
            EjecutaReportes.Main.Main(New String() {})
            Assert.Equal({"No recibí como parámetro el número de reporte"}, d.Messages)
        End Using
    End Sub

    ''' <summary>REPORTE=abc ends the program (End): run in a child process that prints what it shows.</summary>
    <Fact>
    Public Sub BadReporteArgumentEndsWithMessage()
        ' DialogRunner calls Main in a child process, because End would stop this test process. It
        ' prints each message as "MSG text", which is read back from standard output.
        Dim p As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DialogRunner.exe") & """ " & NewUser("Errores", "R") & " pw REPORTE=abc") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using proc As Process = Process.Start(p)
            Dim output As String = proc.StandardOutput.ReadToEnd
            proc.WaitForExit()
            Assert.Equal("MSG No se recibió el número de reporte correctamente: REPORTE=abc", output.Trim)
        End Using
    End Sub

End Class
