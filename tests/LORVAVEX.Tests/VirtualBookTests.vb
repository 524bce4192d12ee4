Imports System.IO
Imports System.Text
Imports LORVAVEX.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

''' <summary>
''' frmFileVirtualBook (a virtual book made from an Excel 97-2003 or DBF file), driven through the wizard's
''' pages with its NextButton as a user does, and the file checks and DBF reading it relies on.
''' </summary>
Public Class VirtualBookTests
    Implements IDisposable

    ''' <summary>
    ''' Each instance, and so each test, gets its own folder named with 8 hex characters of a new
    ''' Guid. Dispose deletes it along with everything written there.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "vbtests_" & Guid.NewGuid.ToString("N").Substring(0, 8))

    Public Sub New()
        TestDb.Init()
        ' The old row is deleted first, so repeated runs leave exactly one IMPORTEXCEL_BOOK row,
        ' holding '1'.
        TestDb.Exec("delete from dbCONF_SISTEMA where CLAVE = @p0; insert into dbCONF_SISTEMA (CLAVE, VALOR) values (@p0, '1')", "IMPORTEXCEL_BOOK")
        Directory.CreateDirectory(folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' A dBASE III file with CLAVE C(6), NOMBRE C(20), IMPORTE N(10,2), FECHA D, ACTIVO L and three records, the
    ''' second one deleted; the header names no code page, so the text is Latin-1.
    ''' </summary>
    Private Function WriteDbf(ByVal name As String) As String
        ' Each field tuple is (name, type letter, width). The first item of each record is its
        ' deletion flag: " " for a live record and "*" for a deleted one.
        Dim fields = {("CLAVE", "C", 6), ("NOMBRE", "C", 20), ("IMPORTE", "N", 10), ("FECHA", "D", 8), ("ACTIVO", "L", 1)}
        Dim recs = {({" ", "A1", "Peña", "123.45", "20240131", "T"}), ({"*", "X9", "Borrado", "1", "20240101", "F"}),
                    ({" ", "B2", "Lopez", "-7", "", "?"})}
        ' In Latin-1 every character is one byte. So "Peña" is 4 bytes and pads to exactly the
        ' 20-byte width.
        Dim latin = Encoding.GetEncoding(28591)
        Dim ms As New MemoryStream, w As New BinaryWriter(ms)
        ' After the first four bytes come the record count (3) as a little-endian Int32 and then
        ' the header length. The header length is 32 + 32×5 + 1 = 193: a 32-byte header, one
        ' 32-byte descriptor per field and one terminator. The record length follows it: 1 flag
        ' byte + 6 + 20 + 10 + 8 + 1 = 46.
        w.Write(New Byte() {3, 124, 1, 31}) : w.Write(recs.Length) : w.Write(CShort(32 + 32 * fields.Length + 1)) : w.Write(CShort(46))
        ' Twenty zero bytes bring the header to 32 bytes: 4 + 4 + 2 + 2 + 20.
        w.Write(New Byte(19) {})
        For Each f In fields
            ' Each descriptor is 11 + 1 + 4 + 1 + 1 + 14 = 32 bytes. It holds the zero-padded
            ' name, the type letter, four zeros, the width, the decimal count (2 only for N) and
            ' 14 zeros.
            w.Write(latin.GetBytes(f.Item1.PadRight(11, ChrW(0)))) : w.Write(latin.GetBytes(f.Item2)) : w.Write(New Byte(3) {})
            w.Write(CByte(f.Item3)) : w.Write(CByte(If(f.Item2 = "N", 2, 0))) : w.Write(New Byte(13) {})
        Next
        ' This is the single byte after the descriptors that the header length's +1 counts.
        w.Write(CByte(13))
        For Each r In recs
            ' N values are right-aligned, so "-7" becomes eight spaces then "-7". All other values
            ' are left-aligned, so the empty date becomes eight spaces. Padding never truncates,
            ' so every value must already fit its width.
            w.Write(latin.GetBytes(r(0) & String.Concat(fields.Select(Function(fl, i) If(fl.Item2 = "N", r(i + 1).PadLeft(fl.Item3), r(i + 1).PadRight(fl.Item3))))))
        Next
        ' This marker after the last record ends the file.
        w.Write(CByte(26))
        Dim file As String = Path.Combine(folder, name)
        IO.File.WriteAllBytes(file, ms.ToArray)
        Return file
    End Function

    ''' <summary>Opens the screen and steps it past page 1 with the book name and file given.</summary>
    Private Function OpenWith(ByVal book As String, ByVal file As String) As frmFileVirtualBook
        ' The first click moves onto the page with the name and file boxes, which is
        ' Paso1WizardPage, where a missing file keeps the wizard. The second click submits those
        ' boxes.
        Dim f As New frmFileVirtualBook
        f.Show()
        UI.Pump()
        NextPage(f)
        UI.Find(Of TextBox)(f, "txtTemplate").Text = book
        UI.Find(Of TextBox)(f, "txtFileName").Text = file
        NextPage(f)
        Return f
    End Function

    ''' <summary>Steps the screen to the column grid (page 3) on the first sheet.</summary>
    Private Function OpenAtColumns(ByVal book As String, ByVal file As String) As frmFileVirtualBook
        Dim f = OpenWith(book, file)
        NextPage(f)
        Return f
    End Function

    Private Sub NextPage(ByVal f As Form)
        UI.Find(Of Button)(f, "NextButton").PerformClick()
        UI.Pump()
    End Sub

    ''' <summary>Presses the key in the editor of a cell of the column grid, as a user does on that cell.</summary>
    Private Sub KeyInCell(ByVal f As Form, ByVal row As Integer, ByVal col As Integer, ByVal k As Keys)
        ' The cell is made current first so the key reaches that cell's editor. The column style
        ' must be a DataGridTextBoxColumn, or DirectCast throws.
        Dim grid = UI.Find(Of DataGrid)(f, "DataGrid2")
        grid.CurrentCell = New DataGridCell(row, col)
        UI.Key(DirectCast(grid.TableStyles(0).GridColumnStyles(col), DataGridTextBoxColumn).TextBox, k)
    End Sub

    ''' <summary>Finishes the wizard on page 3 and returns the new book's key from the closing message.</summary>
    Private Function Finish(ByVal d As Dialogs, ByVal f As Form) As Integer
        Dim shown As Form = Nothing
        ' Any form named xEBC100013 that opens during the final step is recorded and closed at
        ' once, so the step can go on. If the wizard fails to close, the messages shown become the
        ' failure text.
        d.OnForm("xEBC100013", Sub(x)
                                   shown = x
                                   x.Close()
                               End Sub)
        NextPage(f)
        Assert.True(f.IsDisposed, String.Join(" / ", d.Messages))
        Assert.NotNull(shown)
        ' The closing message must end with the book key as its last space-separated word.
        Return CInt(d.Messages.Last.Split(" "c).Last)
    End Function

    <Fact>
    Public Sub Excel_file_makes_a_virtual_book_with_the_chosen_columns()
        Using d As New Dialogs
            Dim name As String = TestDb.Unique("Virtual XLS")
            Dim xls As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "Data", "virtual.xls")
            Dim f = OpenAtColumns(name, Path.GetFullPath(xls))
            Assert.Equal({"Clientes", "Notas"}, UI.Find(Of ListBox)(f, "lstSheet").Items.Cast(Of String).ToArray)
            Dim grid = UI.Find(Of DataGrid)(f, "DataGrid2")
            ' Grid columns used here are 1 for include, 2 for name, 3 for type and 4 for key.
            ' Space on A's key makes it SI, Space on B's include makes it N, and N on C's type
            ' makes it N. The space in "Clave Cliente" comes back as an underscore, as the row
            ' check below shows.
            grid(0, 2) = "Clave Cliente"
            KeyInCell(f, 0, 4, Keys.Space)
            KeyInCell(f, 1, 1, Keys.Space)
            KeyInCell(f, 2, 3, Keys.N)
            Dim id As Integer = Finish(d, f)

            Dim table As DataTable = TestDb.Query("select * from dbENCV" & id)
            Assert.Equal(GetType(String), table.Columns("Clave_Cliente").DataType)
            Assert.Equal(GetType(Double), table.Columns("C").DataType)
            Assert.False(table.Columns.Contains("B"))
            ' The new block is stored as a virtual book whose FOL_ACT is 1.
            Assert.Equal(1, TestDb.Scalar("select FOL_ACT from dbCONF_BLOQ where CVE_BLOQ = @p0 and DES_BLOQ = @p1 and BOOKVIRTUAL = 1", id, name))
            Assert.Equal("dbDETV" & id, TestDb.Scalar("select TAB_DET from dbMAESTRA where CVE_BLOQ = @p0", id))
            Assert.Equal("Clientes", TestDb.Scalar("select UWORK_SHEET from dbCONF_TRANSFVIRTUAL where UCVE_BLOQ = @p0 and UKEYCOL = 'Clave_Cliente'", id))
            Dim cols As DataTable = TestDb.Query("select ORIGINAL_NAME, COLUMN_NAME, COLUMN_TYPE, INCLUDE_COL, KEY_COL from dbCONF_FILEVIRTUAL_COL " &
                                                 "where CVE_BLOQ = @p0 order by COL_NUM", id)
            ' Each string is one row's five values joined with "|". B stays configured even though
            ' its table column is left out.
            Assert.Equal({"A|Clave_Cliente|T|I|SI", "B|B|T|N|NO", "C|C|N|I|NO"},
                         cols.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray)
        End Using
    End Sub

    <Fact>
    Public Sub Dbf_file_makes_a_virtual_book_from_its_fields()
        Using d As New Dialogs
            Dim f = OpenAtColumns(TestDb.Unique("Virtual DBF"), WriteDbf("clientes.dbf"))
            ' A DBF file is listed as a single sheet named "Default".
            Assert.Equal({"Default"}, UI.Find(Of ListBox)(f, "lstSheet").Items.Cast(Of String).ToArray)
            ' S on CLAVE's key cell makes it the key. F on FECHA's type cell gives that column
            ' DateTime type in the table.
            KeyInCell(f, 0, 4, Keys.S)
            KeyInCell(f, 3, 3, Keys.F)
            Dim id As Integer = Finish(d, f)

            Dim table As DataTable = TestDb.Query("select * from dbENCV" & id)
            Assert.Equal(GetType(DateTime), table.Columns("FECHA").DataType)
            Assert.True(table.Columns.Contains("ACTIVO"))
            Assert.Equal("Default", TestDb.Scalar("select WORK_SHEET from dbCONF_FILEVIRTUAL where CVE_BLOQ = @p0", id))
            Assert.Equal("CLAVE", TestDb.Scalar("select UKEYCOL from dbCONF_TRANSFVIRTUAL where UCVE_BLOQ = @p0", id))
        End Using
    End Sub

    <Theory>
    <InlineData("empty", "Los nombres de las columnas no pueden estar vacios")>
    <InlineData("reserved", "El nombre de la columna 'num_doc' es reservado. Por favor cambielo")>
    <InlineData("repeated", "El nombre de la columna 'clave' esta repetido. Por favor cambielo")>
    <InlineData("none included", "Debe incluir por lo menos una columna")>
    <InlineData("no key", "Debe incluir por lo menos una columna llave")>
    Public Sub Column_grid_rules_keep_the_wizard_on_the_columns(ByVal fault As String, ByVal message As String)
        Using d As New Dialogs
            Dim name As String = TestDb.Unique("Virtual Mal")
            Dim f = OpenAtColumns(name, WriteDbf("reglas.dbf"))
            Dim grid = UI.Find(Of DataGrid)(f, "DataGrid2")
            ' In every case except "no key", NOMBRE is marked as key, so only the named fault
            ' stops the wizard.
            If fault <> "no key" Then KeyInCell(f, 1, 4, Keys.S)
            Select Case fault
                Case "empty" : grid(0, 2) = " "
                Case "reserved" : grid(1, 2) = "num_doc"
                ' Names differing only in case still count as repeated.
                Case "repeated" : grid(0, 2) = "clave" : grid(2, 2) = "Clave"
                Case "none included"
                    ' Rows 0 to 4 are the file's five fields, and each one is set to not included.
                    For r As Integer = 0 To 4
                        KeyInCell(f, r, 1, Keys.N)
                    Next
            End Select
            NextPage(f)
            Assert.Equal(message, d.Messages.Last)
            Assert.True(UI.Find(Of Control)(f, "Paso3WizardPage").Visible)
            ' A refused grid writes no block row.
            Assert.Equal(0, CInt(TestDb.Scalar("select count(*) from dbCONF_BLOQ where DES_BLOQ = @p0", name)))
            f.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub Missing_file_keeps_the_wizard_on_the_first_step()
        Using d As New Dialogs
            Dim f = OpenWith(TestDb.Unique("Virtual"), Path.Combine(folder, "falta.dbf"))
            ' A missing file gives these two messages, in this order.
            Assert.Equal({"El archivo '" & Path.Combine(folder, "falta.dbf") & "' no existe", "No es posible continuar sin un archivo existente"}, d.Messages)
            Assert.True(UI.Find(Of Control)(f, "Paso1WizardPage").Visible)
            f.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub Abrir_archivo_opens_the_file_in_Excel_and_a_missing_file_opens_nothing()
        Dim log As String = Path.Combine(folder, "excel.log")
        ' EXCEL_LOG tells the stub Excel where to log the files it is asked to open.
        Environment.SetEnvironmentVariable("EXCEL_LOG", log)
        Try
            Using d As New Dialogs, f As New frmFileVirtualBook
                f.Show()
                UI.Pump()
                NextPage(f)
                Dim file As TextBox = UI.Find(Of TextBox)(f, "txtFileName")
                file.Text = Path.Combine(folder, "falta.dbf")
                UI.Find(Of Button)(f, "btnViewFile").PerformClick()
                Assert.Equal({"El archivo '" & file.Text & "' no existe"}, d.Messages)
                file.Text = WriteDbf("mis clientes.dbf")
                UI.Find(Of Button)(f, "btnViewFile").PerformClick()
                Assert.StartsWith("A continuacion se abrira el archivo de Excel o DBF.", d.Messages.Last)
            End Using
            ' The log holds only the existing file's path, spaces included. The missing file
            ' opened nothing.
            Assert.Equal(Path.Combine(folder, "mis clientes.dbf") & Environment.NewLine, UI.LogOf("Excel", log))
        Finally
            Environment.SetEnvironmentVariable("EXCEL_LOG", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub Only_xls_with_the_OLE2_signature_and_dbf_with_a_fitting_header_are_valid()
        Dim dbf As String = WriteDbf("valido.dbf")
        Dim text As String = Path.Combine(folder, "texto.xls")
        File.WriteAllText(text, "esto no es un libro de Excel 97-2003")
        Dim cut As String = Path.Combine(folder, "cortado.dbf")
        ' The first 150 bytes are fewer than the 193-byte header the file declares.
        File.WriteAllBytes(cut, File.ReadAllBytes(dbf).Take(150).ToArray)
        Dim xls As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "Data", "virtual.xls")

        Assert.True(CLS_EXCEL_SUPPORT.isValidExcelOrDbfFile(dbf))
        Assert.True(CLS_EXCEL_SUPPORT.isValidExcelOrDbfFile(xls))
        Assert.False(CLS_EXCEL_SUPPORT.isValidExcelOrDbfFile(text))
        Assert.False(CLS_EXCEL_SUPPORT.isValidExcelOrDbfFile(cut))
        ' A path that does not exist gives False rather than an error.
        Assert.False(CLS_EXCEL_SUPPORT.isValidExcelOrDbfFile(Path.Combine(folder, "no existe.dbf")))
    End Sub

    <Fact>
    Public Sub QueryDBF_reads_typed_fields_and_leaves_out_deleted_records()
        WriteDbf("datos.dbf")
        ' The file is named without its extension, and the folder is given separately.
        Dim dt As DataTable = CLS_EXCEL_SUPPORT.QueryDBF("datos", folder)
        Assert.Equal({"CLAVE", "NOMBRE", "IMPORTE", "FECHA", "ACTIVO"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray)
        ' Only two rows come back, because the "*" record is skipped.
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal({"A1", "Peña", "123.45", "2024-01-31", "True"},
                     {dt.Rows(0)(0), dt.Rows(0)(1), CDbl(dt.Rows(0)(2)).ToString(Globalization.CultureInfo.InvariantCulture),
                      CDate(dt.Rows(0)(3)).ToString("yyyy-MM-dd"), dt.Rows(0)(4).ToString})
        Assert.Equal(-7.0, dt.Rows(1)("IMPORTE"))
        ' The blank date and the "?" logical both read as DBNull.
        Assert.True(IsDBNull(dt.Rows(1)("FECHA")) AndAlso IsDBNull(dt.Rows(1)("ACTIVO")))
    End Sub

End Class
