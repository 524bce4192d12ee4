Imports System.IO
Imports LORVAVEX.eBOOK

''' <summary>
''' frmUpdateBookFromBook (update one book from another) and its documentation button, acted on as
''' a user does: books, keys and fields picked with F4, then Continuar.
''' </summary>
Public Class UpdateBookTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for every test, so TestDb.Init runs before each
    ''' test.
    ''' </summary>
    Public Sub New()
        TestDb.Init()
    End Sub

    ''' <summary>
    ''' A book whose template has the given header fields ("Name:TYPE"; the column is the name in capitals, float for
    ''' NUMERO) and whose header table holds the rows; returns the book's key.
    ''' </summary>
    Private Function NewBook(ByVal name As String, ByVal fields() As String, ByVal ParamArray rows As Object()()) As Integer
        ' The document row, the block tied to it and the dbMAESTRA row are inserted in that order,
        ' because each insert needs the key made by the one before it. The header table is named
        ' "dbENC" plus the block key, and that key is the value returned.
        Dim doc As Integer = TestDb.Scalar("insert into dbCONF_DOC (DESC_DOC) values (@p0); select CAST(SCOPE_IDENTITY() AS int)", name)
        Dim id As Integer = TestDb.Scalar("insert into dbCONF_BLOQ (DES_BLOQ, CVE_DOC) values (@p0, @p1); select CAST(SCOPE_IDENTITY() AS int)", name, doc)
        TestDb.Exec("insert into dbMAESTRA (CVE_BLOQ, ID_DOC, TAB_ENC) values (@p0, @p1, @p2)", id, doc, "dbENC" & id)
        Dim columns As New List(Of String)
        For i As Integer = 0 To fields.Length - 1
            Dim p() As String = fields(i).Split(":"c)
            ' A spec without a colon has no p(1) and throws here. Every field goes in the header
            ' section 'E', and its TAB_INDEX is its position in the array.
            TestDb.Exec("insert into dbCONF_CAMPOS (ID_DOC, NOMBRE, COLUMNA, TIPOCAMPO, TIPOSEC, TAB_INDEX) values (@p0, @p1, @p2, @p3, 'E', @p4)",
                        doc, p(0), p(0).ToUpper, p(1), i)
            columns.Add(p(0).ToUpper)
        Next
        ' Only specs ending in ":NUMERO" become float, and all others become varchar(50). For
        ' example, "Importe:NUMERO" gives "IMPORTE float". cve_enc fills itself, so the row
        ' inserts below leave it out.
        TestDb.Exec("create table dbENC" & id & " (cve_enc int identity(1,1) primary key, " &
                    String.Join(", ", columns.Select(Function(c, i) c & If(fields(i).EndsWith(":NUMERO"), " float", " varchar(50)"))) & ")")
        ' The column list always names every field, but the value list has one @p per row item. So
        ' each row must give exactly one value per field, in field order.
        For Each r As Object() In rows
            TestDb.Exec("insert into dbENC" & id & " (" & String.Join(", ", columns) & ") values (" &
                        String.Join(", ", Enumerable.Range(0, r.Length).Select(Function(i) "@p" & i)) & ")", r)
        Next
        Return id
    End Function

    ''' <summary>One step of the screen: book, key and field picked with F4 in the help, then Continuar.</summary>
    Private Sub DoStep(ByVal d As Dialogs, ByVal f As Form, ByVal target As Boolean, ByVal book As String, ByVal key As String, ByVal field As String)
        ' target picks the second step's controls ("txtTarget…" boxes and btnContinuar2) rather
        ' than the first step's ("txt…" and btnContinuar1).
        Dim side As String = If(target, "txtTarget", "txt")
        Dim boxes() As String = {"BookName", "KeyFieldName", "FieldName"}
        Dim texts() As String = {book, key, field}
        ' The text for the help to pick is set before F4 is pressed on each box, and the boxes are
        ' filled in the order book, key, field.
        For i As Integer = 0 To 2
            d.PickInHelp(texts(i))
            UI.Key(UI.Find(Of TextBox)(f, side & boxes(i)), Keys.F4)
        Next
        UI.Find(Of Button)(f, "btnContinuar" & If(target, "2", "1")).PerformClick()
        UI.Pump()
    End Sub

    ''' <summary>A book with a key, a value and, in its detail section, a field that its header table lacks.</summary>
    Private Function Source() As String
        ' The header holds A01=150, B02=250 and C03=350. 'Partida' is added to the same document
        ' in the detail section 'D', so dbENC never gets a column for it.
        Dim name As String = TestDb.Unique("Origen")
        Dim id As Integer = NewBook(name, {"Clave:TEXTO", "Importe:NUMERO"}, {"A01", 150}, {"B02", 250}, {"C03", 350})
        TestDb.Exec("insert into dbCONF_CAMPOS (ID_DOC, NOMBRE, COLUMNA, TIPOCAMPO, TIPOSEC) select CVE_DOC, 'Partida', 'PARTIDA', 'TEXTO', 'D' " &
                    "from dbCONF_BLOQ where CVE_BLOQ = @p0", id)
        Return name
    End Function

    <Fact>
    Public Sub Update_gives_matching_target_rows_the_source_value()
        Dim src As String = Source()
        Dim tgt As String = TestDb.Unique("Destino")
        ' Target keys A01, C03 and Z99 hold 1, 3 and 9. Only A01 and C03 have a source row, so the
        ' result ordered by CODIGO is 150, 350, 9.
        Dim id As Integer = NewBook(tgt, {"Codigo:TEXTO", "Saldo:NUMERO"}, {"A01", 1}, {"C03", 3}, {"Z99", 9})
        Using d As New Dialogs, f As New frmUpdateBookFromBook
            f.Show()
            DoStep(d, f, False, src, "Clave", "Importe")
            ' The grid shows one row per source header row, which makes three.
            Assert.Equal(3, UI.Find(Of DataGrid)(f, "DataGrid3").DataSource.Rows.Count)
            DoStep(d, f, True, tgt, "Codigo", "Saldo")
            Assert.Equal({"Proceso terminado correctamente"}, d.Messages)
            ' The form closes itself after a successful update.
            Assert.True(f.IsDisposed)
        End Using
        Dim rows As DataTable = TestDb.Query("select CODIGO, SALDO from dbENC" & id & " order by CODIGO")
        Assert.Equal({150.0, 350.0, 9.0}, rows.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("SALDO"))).ToArray)
    End Sub

    <Fact>
    Public Sub Source_with_a_repeated_key_stays_in_step_one()
        Dim src As String = TestDb.Unique("Repetido")
        ' A01 appears twice, so the first step must refuse the key.
        NewBook(src, {"Clave:TEXTO", "Importe:NUMERO"}, {"A01", 1}, {"A01", 2}, {"B02", 3})
        Using d As New Dialogs, f As New frmUpdateBookFromBook
            f.Show()
            DoStep(d, f, False, src, "Clave", "Importe")
            Assert.Equal({"Los valores del campo 'Llave' en el book Origen no son unicos. Favor de revisar"}, d.Messages)
            ' Because the second step's panel stays disabled, the target side cannot be reached.
            Assert.False(UI.Find(Of Panel)(f, "pnlAreaTrabajo2").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Key_or_field_types_that_differ_are_refused()
        Dim src As String = Source()
        Dim tgt As String = TestDb.Unique("Tipos")
        Dim id As Integer = NewBook(tgt, {"Codigo:TEXTO", "Numero:NUMERO", "Descr:TEXTO"}, {"A01", 1, "uno"})
        Using d As New Dialogs, f As New frmUpdateBookFromBook
            f.Show()
            DoStep(d, f, False, src, "Clave", "Importe")
            ' Numero (NUMERO) as the key differs from the source key Clave (TEXTO).
            DoStep(d, f, True, tgt, "Numero", "Numero")
            ' The key Codigo matches, but Descr (TEXTO) differs from Importe (NUMERO). Neither
            ' attempt changes data, so DESCR still reads "uno".
            DoStep(d, f, True, tgt, "Codigo", "Descr")
            Assert.Equal({"Los tipos de datos del campo Llave no coinciden. Favor de revisar",
                          "Los tipos de datos del campo a actualizar no coinciden. Favor de revisar"}, d.Messages)
            Assert.False(f.IsDisposed)
        End Using
        Assert.Equal("uno", TestDb.Scalar("select DESCR from dbENC" & id))
    End Sub

    <Fact>
    Public Sub Documentation_button_opens_the_screen_documentation_in_the_browser()
        Dim log As String = Path.GetTempFileName()
        ' The temp file is deleted so that any log found later was written during this test.
        File.Delete(log)
        Dim oldPath As String = Environment.GetEnvironmentVariable("PATH")
        ' The path climbs five levels from the test output to the folder holding stubs. That
        ' folder is put first in PATH, so a lookup through PATH finds the stub browser before any
        ' other.
        Dim browser As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "IExplore", "bin", "Debug", "net48"))
        Environment.SetEnvironmentVariable("IEXPLORE_LOG", log)
        Environment.SetEnvironmentVariable("PATH", browser & Path.PathSeparator & oldPath)
        Try
            Using d As New Dialogs, f As New frmUpdateBookFromBook
                f.Show()
                DoStep(d, f, False, Source(), "Clave", "Importe")
                UI.Find(Of Button)(f, "DocumentationButton").PerformClick()
            End Using
            ' The expected query string names the form's assembly as MN and the form class as FN.
            Dim mn As String = GetType(frmUpdateBookFromBook).Assembly.GetName().Name
            Assert.Contains("?MN=" & mn & "&FN=frmUpdateBookFromBook", UI.LogOf("browser", log))
        Finally
            Environment.SetEnvironmentVariable("PATH", oldPath)
            Environment.SetEnvironmentVariable("IEXPLORE_LOG", Nothing)
            File.Delete(log)
        End Try
    End Sub

End Class
