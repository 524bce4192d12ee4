Imports System.IO

''' <summary>
''' frmExcelImportCommon (import an Excel file with a common template), acted on as a user does. The sheet of
''' Data/ExcelImport.xls: Cliente (text), Importe (numbers), Fecha (dates), three rows.
''' </summary>
Public Class ExcelImportTests

    ''' <summary>
    ''' The sheet is looked up next to the test binaries, under Data.
    ''' </summary>
    Private ReadOnly Xls As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "ExcelImport.xls")
    ''' <summary>
    ''' The template name is unique for each test instance, so the F4 help search finds only this
    ''' test's template.
    ''' </summary>
    Private ReadOnly Template As String = TestDb.Unique("Plantilla")
    ''' <summary>
    ''' The prefix is "T" followed by five hex characters. It serves as the template's PREFIJO and
    ''' as part of the help table names. Since every book name made from the template starts with
    ''' it, book names differ between tests.
    ''' </summary>
    Private ReadOnly Prefix As String = "T" & Guid.NewGuid.ToString("N").Substring(0, 5)

    ''' <summary>The setting, and a common template whose two prompts, Region and Sucursal, have helps over small tables.</summary>
    Public Sub New()
        TestDb.Init()
        ' Deleting before inserting keeps exactly one row for the IMPORTEXCEL_BOOK setting,
        ' however many tests have run.
        TestDb.Exec("delete from dbCONF_SISTEMA where CLAVE = @p0; insert into dbCONF_SISTEMA values (@p0, '1')", "IMPORTEXCEL_BOOK")
        Dim doc As Integer = TestDb.Scalar("insert into dbCONF_DOC (DESC_DOC, COMMON_TEMPLATE, PREFIJO) values (@p0, 1, @p1); " &
                                           "select CAST(SCOPE_IDENTITY() AS int)", Template, Prefix)
        ' Each entry reads "prompt|column|value1|value2". Region's help lists Norte and Sur;
        ' Sucursal's help lists 7 and A12.
        Dim helps() As String = {"Region|NOMBRE|Norte|Sur", "Sucursal|CLAVE|7|A12"}
        For i As Integer = 0 To 1
            Dim h() As String = helps(i).Split("|"c)
            Dim table As String = "AYU" & Prefix & i
            ' Help table AYU<prefix><i> has NUM_DOC and one text column, holding the two values as
            ' documents 1 and 2.
            TestDb.Exec("create table " & table & " (NUM_DOC int, " & h(1) & " varchar(20)); insert into " & table &
                        " values (1, @p0); insert into " & table & " values (2, @p1)", h(2), h(3))
            ' The dbTAB_EST row ties the help's description to its table and column. Its new id is
            ' what the prompt refers to.
            Dim help As Integer = TestDb.Scalar("insert into dbTAB_EST (DESCRIPCION, TABLA, CAMPO1) values (@p0, @p1, @p2); " &
                                                "select CAST(SCOPE_IDENTITY() AS int)", h(0), table, h(1))
            ' The template's prompts are ordered 1 and 2, matching txtField1 and txtField2 on the
            ' screen.
            TestDb.Exec("insert into dbCONF_IMPORTEXCEL values (@p0, @p1, @p2, @p3)", doc, i + 1, h(0), help)
        Next
    End Sub

    Private Shared Function Box(ByVal f As Form, ByVal name As String) As TextBox
        Return UI.Find(Of TextBox)(f, name)
    End Function

    ''' <summary>The file named and the template picked with F4; the prompts filled from their helps when given.</summary>
    Private Sub Prepare(ByVal f As Form, ByVal d As Dialogs, ByVal file As String, ByVal ParamArray values() As String)
        ' The form is shown before any key is sent, so the F4 helps open over a visible form.
        f.Show()
        Box(f, "txtFileName").Text = file
        d.PickInHelp(Template)
        ' The template is picked first because the prompts depend on it. Each value after it is
        ' picked in the help of txtField(i+1); with no values, the prompts stay empty.
        UI.Key(Box(f, "txtTemplate"), Keys.F4)
        For i As Integer = 0 To values.Length - 1
            d.PickInHelp(values(i))
            UI.Key(Box(f, "txtField" & (i + 1)), Keys.F4)
        Next
    End Sub

    Private Shared Sub Click(ByVal f As Form, ByVal button As String)
        UI.Find(Of Button)(f, button).PerformClick()
        ' Pump runs DoEvents five times, so work the click queued is done before the test reads
        ' the form.
        UI.Pump()
    End Sub

    <Fact>
    Public Sub NewBookIsCreatedFromTheTemplateAndHoldsTheSheetRows()
        Using f As Form = LORVAVEX.eBOOK.Start.NewScreen({"frmExcelImportCommon"}), d As New Dialogs
            ' Region gets Norte and Sucursal gets 7. The book name is then Nort7 after the prefix,
            ' since each prompt contributes at most four characters and the name appears trimmed
            ' in the message.
            Prepare(f, d, Xls, "Norte", "7")
            ' The template has two prompts, so the third box stays hidden.
            Assert.False(Box(f, "txtField3").Visible)
            ' btnCalcs fills DataGrid2 with one row per sheet column, naming its type as deduced
            ' from the data.
            Click(f, "btnCalcs")
            Dim defs As DataView = UI.Find(Of DataGrid)(f, "DataGrid2").DataSource
            Assert.Equal({"Cliente:Texto", "Importe:Numero", "Fecha:Fecha"}, defs.Cast(Of DataRowView).Select(Function(r) r("Nombre Campo") & ":" & r("Tipo")))
            Click(f, "btnImport")
            Assert.Equal({"Se importaron 3 registros al book '" & Prefix & "Nort7'"}, d.Messages)
        End Using

        Dim book As DataRow = TestDb.Query("select B.CVE_BLOQ, B.CVE_DOC, B.EXCEL, B.FOL_ACT, B.PARTIALNAME1, M.TAB_ENC from dbCONF_BLOQ B " &
                                           "join dbMAESTRA M on M.CVE_BLOQ = B.CVE_BLOQ where B.DES_BLOQ = @p0", Prefix & "Nort7").Rows(0)
        ' EXCEL marks the book as imported, FOL_ACT is the row count (3), and PARTIALNAME1 is
        ' Region's four-character part.
        Assert.Equal({"1", "3", "Nort"}, {book("EXCEL").ToString, book("FOL_ACT").ToString, book("PARTIALNAME1").ToString})
        Dim fields As DataTable = TestDb.Query("select COLUMNA, TIPOCAMPO, LETRA from dbCONF_CAMPOS where ID_DOC = @p0 order by TAB_INDEX", book("CVE_DOC"))
        ' The fields follow the sheet's order. LETRA is "A" only for the numeric column.
        Assert.Equal({"Cliente:TEXTO:", "Importe:NUMERO:A", "Fecha:FECHA:"}, fields.Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & r(1) & ":" & r(2).ToString))
        Dim rows As DataTable = TestDb.Query("select * from " & book("TAB_ENC").ToString & " order by cve_enc")
        Assert.Equal({1500.5, 20.0, 7.25}, rows.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("Importe"))))
        Assert.Equal(New DateTime(2024, 3, 31), rows.Rows(2)("Fecha"))
        ' Every imported row has num_doc equal to cve_enc; the last row is the one checked.
        Assert.Equal(rows.Rows(2)("cve_enc"), rows.Rows(2)("num_doc"))
        ' Cliente comes back padded, so it is trimmed before comparing.
        Assert.Equal("Gama", rows.Rows(2)("Cliente").ToString.Trim)
    End Sub

    <Fact>
    Public Sub ExistingBookWithZapHasItsRowsReplaced()
        ' This book is created by hand, with EXCEL set, three field definitions matching the
        ' sheet's columns, and one old row.
        Dim book As New LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_BLOQUE With {.DES_BLOQ = TestDb.Unique("Existente"), .EXCEL = True}
        book.CVE_DOC = TestDb.Scalar("insert into dbCONF_DOC (DESC_DOC) values (@p0); select CAST(SCOPE_IDENTITY() AS int)", book.DES_BLOQ)
        book.insert()
        TestDb.Exec("insert into dbCONF_CAMPOS (ID_DOC, NOMBRE, COLUMNA, TIPOCAMPO) values (@p0, 'Cliente', 'Cliente', 'TEXTO'); " &
                    "insert into dbCONF_CAMPOS (ID_DOC, NOMBRE, COLUMNA, TIPOCAMPO) values (@p0, 'Importe', 'Importe', 'NUMERO'); " &
                    "insert into dbCONF_CAMPOS (ID_DOC, NOMBRE, COLUMNA, TIPOCAMPO) values (@p0, 'Fecha', 'Fecha', 'FECHA')", book.CVE_DOC)
        TestDb.Exec("create table " & book.TAB_ENC & " (" & book.sqlCamposENC & ", Cliente char(50) null, Importe float null, Fecha datetime null); " &
                    "insert into " & book.TAB_ENC & " (Cliente, Importe) values ('Viejo', 1)")

        Using f As Form = LORVAVEX.eBOOK.Start.NewScreen({"frmExcelImportCommon"}), d As New Dialogs
            f.Show()
            Box(f, "txtFileName").Text = Xls
            ' Choosing the update option makes the book box, not the template box, the one that
            ' takes the F4 pick.
            UI.Find(Of RadioButton)(f, "rdoUpdateBook").Checked = True
            d.PickInHelp(book.DES_BLOQ)
            UI.Key(Box(f, "txtBook"), Keys.F4)
            ' With chkApplyZap set, the old row ('Viejo') is removed, so only the three sheet rows
            ' remain.
            UI.Find(Of CheckBox)(f, "chkApplyZap").Checked = True
            Click(f, "btnImport")
            Assert.Equal({"Se importaron 3 registros al book '" & book.DES_BLOQ & "'"}, d.Messages)
        End Using
        Dim rows As DataTable = TestDb.Query("select Cliente, Importe from " & book.TAB_ENC & " order by cve_enc")
        ' The float 20.0 prints as "20", hence "Beta:20".
        Assert.Equal({"Acme:1500.5", "Beta:20", "Gama:7.25"}, rows.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString.Trim & ":" & r(1).ToString))
    End Sub

    <Fact>
    Public Sub BookNameIsThePrefixAndFourCharactersPerPrompt()
        Using f As Form = LORVAVEX.eBOOK.Start.NewScreen({"frmExcelImportCommon"}), d As New Dialogs
            Prepare(f, d, Xls)
            ' The prompts are typed directly, without a help, and the book name still follows.
            Box(f, "txtField1").Text = "Norte"
            Box(f, "txtField2").Text = "7"
            ' "Norte" becomes "Nort" and "7" becomes "7" plus three spaces. The rest of the twenty
            ' characters after the prefix are spaces.
            Assert.Equal(Prefix & "Nort" & "7   " & Space(12), Box(f, "txtBookName").Text)
        End Using
    End Sub

    ''' <summary>A template with a third prompt, picked after the one with two, shows the third box again; its help
    ''' lists dates, and the date it puts in the box is a valid value for the book.</summary>
    <Fact>
    Public Sub NextTemplateShowsItsPromptsAndTheDateItsHelpPutsInTheBoxIsAccepted()
        Dim other As String = TestDb.Unique("Plantilla")
        Dim table As String = "AYU" & Prefix & "F"
        ' The help table's only value is a datetime, so the help lists a date.
        TestDb.Exec("create table " & table & " (NUM_DOC int, FECHA datetime); insert into " & table & " values (1, @p0)", New DateTime(2024, 3, 31))
        Dim doc As Integer = TestDb.Scalar("insert into dbCONF_DOC (DESC_DOC, COMMON_TEMPLATE, PREFIJO) values (@p0, 1, @p1); " &
                                           "select CAST(SCOPE_IDENTITY() AS int)", other, Prefix)
        Dim help As Integer = TestDb.Scalar("insert into dbTAB_EST (DESCRIPCION, TABLA, CAMPO1) values ('Corte', @p0, 'FECHA'); " &
                                            "select CAST(SCOPE_IDENTITY() AS int)", table)
        ' The new template copies the first template's two prompts (order, prompt, help) and adds
        ' a third, Corte, over the date help. It also shares the same prefix.
        TestDb.Exec("insert into dbCONF_IMPORTEXCEL select @p0, LISTORDER, PROMPT, HELPID from dbCONF_IMPORTEXCEL where ID_DOC = " &
                    "(select ID_DOC from dbCONF_DOC where DESC_DOC = @p1); insert into dbCONF_IMPORTEXCEL values (@p0, 3, 'Corte', @p2)", doc, Template, help)
        Using f As Form = LORVAVEX.eBOOK.Start.NewScreen({"frmExcelImportCommon"}), d As New Dialogs
            Prepare(f, d, Xls)
            Assert.False(Box(f, "txtField3").Visible)
            d.PickInHelp(other)
            UI.Key(Box(f, "txtTemplate"), Keys.F4)
            Assert.True(Box(f, "txtField3").Visible)
            ' The search text "2024" matches the date's row. The box then holds the date as CStr
            ' writes it in the current culture.
            d.PickInHelp("2024")
            UI.Key(Box(f, "txtField3"), Keys.F4)
            Assert.Equal(CStr(New DateTime(2024, 3, 31)), Box(f, "txtField3").Text)
            Box(f, "txtField1").Text = "Norte"
            Box(f, "txtField2").Text = "7"
            Click(f, "btnCalcs")
            Click(f, "btnImport")
            ' The third part of the name is the first four characters of that date text, after
            ' "Nort7" and three spaces.
            Assert.Equal({"Se importaron 3 registros al book '" & Prefix & "Nort7   " & Left(CStr(New DateTime(2024, 3, 31)), 4) & "'"}, d.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ImportIsRefusedWithTheMessageOfEachCheck()
        ' The file has an .xls name but holds plain text, which gives the format error.
        Dim text As String = Path.Combine(Path.GetTempPath(), Prefix & ".xls")
        File.WriteAllText(text, "Cliente,Importe" & vbLf & "Acme,1" & vbLf & "ocupa mas de treinta y dos bytes")
        ' A book already named Prefix & "Nort7" makes the final attempt fail on the name check.
        ' Its CVE_DOC is 0, so the count after the Using block does not include it.
        TestDb.Exec("insert into dbCONF_BLOQ (DES_BLOQ, CVE_DOC) values (@p0, 0)", Prefix & "Nort7")
        Using f As Form = LORVAVEX.eBOOK.Start.NewScreen({"frmExcelImportCommon"}), d As New Dialogs
            ' Preparing with an empty file name and no prompt values makes the first click fail on
            ' the file check.
            Prepare(f, d, "")
            Click(f, "btnImport")
            Box(f, "txtFileName").Text = text
            Click(f, "btnImport")
            Box(f, "txtFileName").Text = Xls
            Click(f, "btnImport")
            ' Oeste is not in Region's help, so the typed value is refused as invalid.
            Box(f, "txtField1").Text = "Oeste"
            Click(f, "btnImport")
            d.PickInHelp("Norte")
            UI.Key(Box(f, "txtField1"), Keys.F4)
            d.PickInHelp("7")
            ' Sucursal's help is opened by double-click here, instead of F4.
            UI.DoubleClick(Box(f, "txtField2"))
            Click(f, "btnImport")
            Assert.Equal({"Por favor especifique el nombre del archivo Excel o DBF a visualizar",
                          "El archivo especificado no tiene un formato valido. Debe ser Excel 97-2003 o DBF",
                          "Favor de especificar valor de 'Region'",
                          "El valor de 'Region' es invalido. Favor de revisar",
                          "Ya existe un book con ese mismo nombre. Favor de revisar"}, d.Messages)
        End Using
        File.Delete(text)
        ' None of the five refusals may have created a book from this test's template.
        Assert.Equal(0, CInt(TestDb.Scalar("select count(*) from dbCONF_BLOQ B join dbCONF_DOC T on T.ID_DOC = B.CVE_DOC where T.DESC_DOC = @p0", Template)))
    End Sub

End Class
