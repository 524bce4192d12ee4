Imports LORVAVEX.MINETRA.CoreFoundation.eBook

''' <summary>
''' Consolidation of charts of accounts (frmConsolidation), by hand and unattended.
''' </summary>
Public Class ConsolidationTests

    Private Const ChartColumns As String = "cuenta char(50) null, depto char(50) null, desdepto varchar(1000) null, " &
        "cuentadepto char(50) null, descuenta varchar(1000) null, tipoinf char(50) null, nivel char(50) null, cta1 varchar(1000) null, " &
        "cta2 varchar(1000) null, cta3 varchar(1000) null, cta4 varchar(1000) null, cta5 varchar(1000) null, cta6 varchar(1000) null, " &
        "cta7 varchar(1000) null, cta8 varchar(1000) null"

    ''' <summary>
    ''' xUnit builds a new instance for each test, so Init runs before every test and each one
    ''' starts with the settings read and the system user signed in.
    ''' </summary>
    Public Sub New()
        TestDb.Init()
    End Sub

    ''' <summary>A chart-of-accounts book with the accounts given as "cuenta|descuenta|nivel|tipoinf".</summary>
    Private Shared Function NewChart(ByVal ParamArray accounts() As String) As Integer
        ' The book's name is unique, so a chart never clashes with one left by an earlier run. The
        ' returned id is its CVE_BLOQ, which Rows turns into the table name dbENC<id>.
        Dim name As String = TestDb.Unique("Catalogo")
        Dim book As New CLS_BLOQUE With {.DES_BLOQ = name, .CVE_DOC = 0}
        Dim id As Integer = book.insert()
        ' The table gets the book's standard header columns first and the chart columns after
        ' them, so the program finds both kinds of column in one table.
        TestDb.Exec("create table " & book.TAB_ENC & " (" & book.sqlCamposENC & ", " & ChartColumns & ")")
        For Each account As String In accounts
            ' Each account must have four fields split on "|" (cuenta, descuenta, nivel, tipoinf).
            ' Fewer fields throw an index error.
            Dim f() As String = account.Split("|"c)
            ' Only five columns are set, so depto, cuentadepto and cta1..cta8 are null in every
            ' seeded row.
            TestDb.Exec("insert into " & book.TAB_ENC & " (cve_bloq, cuenta, descuenta, nivel, tipoinf) values (@p0, @p1, @p2, @p3, @p4)", id, f(0), f(1), f(2), f(3))
        Next
        Return id
    End Function

    ''' <summary>
    ''' Both charts in each test start from these rows: ACTIVO(1) &gt; CAJA(2) and INGRESOS(1) &gt;
    ''' INGRESOS HOTEL(2) &gt; HABITACIONES(5). The only difference between master and slave is then
    ''' the extra accounts a test adds.
    ''' </summary>
    Private Shared ReadOnly Parents() As String = {"10000000|ACTIVO|1|1", "10100000|CAJA|2|1", "40000000|INGRESOS|1|4",
        "40100000|INGRESOS HOTEL|2|4", "40101000|HABITACIONES|5|4"}

    Private Shared Function Rows(ByVal book As Integer, ByVal where As String) As DataTable
        ' The where text is spliced in as it is, so callers pass literal conditions only.
        Return TestDb.Query("select * from dbENC" & book & " where " & where & " order by cve_enc")
    End Function

    <Fact>
    Public Sub UnattendedMergeInsertsNewLeafAccountsPerDepartment()
        Dim master As Integer = NewChart(Parents)
        ' The slave adds a level-8 income account (RENTA), a level-8 balance account (CAJA CHICA)
        ' and a repeat of INGRESOS, which the master already has.
        Dim slave As Integer = NewChart(Parents.Concat({"40101001|RENTA|8|4", "10100001|CAJA CHICA|8|1", "40000000|INGRESOS|1|4"}).ToArray)
        ' eBook.exe gets the form name and the two book ids, and runs the merge without a user.
        ' Only the tables are checked afterwards; the exit code is not.
        Dim start As New ProcessStartInfo("mono", String.Join(" ", {"eBook.exe", "frmConsolidation", CStr(master), CStr(slave)})) With {
            .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory, .UseShellExecute = False}
        Using p As Process = Process.Start(start)
            ' The test fails if the program has not exited within 60 seconds.
            Assert.True(p.WaitForExit(60000))
        End Using

        Dim renta As DataTable = Rows(master, "cuenta = '40101001'")
        ' RENTA (tipoinf 4) is written once per department, 32 rows in all.
        Assert.Equal(32, renta.Rows.Count)
        Dim first As DataRow = renta.Rows(0)
        ' cta1..cta7 hold the descriptions of the row's ancestors at their own levels: 1, 2 and 5
        ' here. Levels with no ancestor stay empty.
        Assert.Equal({"INGRESOS", "INGRESOS HOTEL", "", "", "HABITACIONES", "", ""},
                     {first("cta1"), first("cta2"), first("cta3"), first("cta4"), first("cta5"), first("cta6"), first("cta7")}.Select(Function(v) v.ToString.Trim))
        ' The expected values show how cuentadepto is built: account 40101001 in department 1
        ' gives 4010100101. cta8 holds that code followed by the account's name.
        Assert.Equal("4010100101 RENTA", first("cta8").ToString.Trim)
        Assert.Equal("1", first("depto").ToString.Trim)
        Assert.Equal("4010100101", first("cuentadepto").ToString.Trim)
        Assert.Equal("LVX", first("usuario").ToString.Trim)

        Dim caja As DataTable = Rows(master, "cuenta = '10100001'")
        ' CAJA CHICA (tipoinf 1) is not spread over departments: it gets one row, described as
        ' BALANCE GENERAL.
        Assert.Equal(1, caja.Rows.Count)
        Assert.Equal("BALANCE GENERAL", caja.Rows(0)("desdepto").ToString.Trim)
        Assert.Equal(0, Rows(master, "num_doc is null or num_doc <> cve_enc").Rows.Count)
        ' The master starts with FOL_ACT 0 and ends with 33: the 32 RENTA rows plus the single
        ' CAJA CHICA row.
        Assert.Equal(33, CInt(TestDb.Scalar("select FOL_ACT from dbCONF_BLOQ where CVE_BLOQ = @p0", master)))
    End Sub

    <Fact>
    Public Sub BooksPickedWithF4AreMergedAndTheGridShowsTheInsertedAccounts()
        ' BANCOS is level 8 with tipoinf 2, so it is expected to be inserted once, not once per
        ' department.
        Dim master As Integer = NewChart(Parents)
        Dim slave As Integer = NewChart(Parents.Concat({"10100002|BANCOS|8|2"}).ToArray)
        ' The rows are ordered by CVE_BLOQ, and master was created first, so row 0 is the master's
        ' name and row 1 is the slave's.
        Dim names As DataTable = TestDb.Query("select DES_BLOQ from dbCONF_BLOQ where CVE_BLOQ in (@p0, @p1) order by CVE_BLOQ", master, slave)
        Using f As Form = LORVAVEX.eBOOK.Start.NewScreen({"frmConsolidation"}), d As New Dialogs
            f.Show()
            ' Each PickInHelp is queued just before the key or double-click that opens the help.
            ' Dialogs serves matching handlers in the order they were added, so each help window
            ' gets the pick meant for it.
            d.PickInHelp(names.Rows(0)(0).ToString)
            UI.Key(UI.Find(Of TextBox)(f, "txtMasterName"), Keys.F4)
            ' Help opened again and cancelled: the master chosen before stays.
            d.OnForm("FRM_AYUDA_F4", Sub(h) UI.Find(Of Button)(h, "btnCancelar").PerformClick())
            UI.DoubleClick(UI.Find(Of TextBox)(f, "txtMasterName"))
            d.PickInHelp(names.Rows(1)(0).ToString)
            UI.DoubleClick(UI.Find(Of TextBox)(f, "txtSlaveName"))
            ' Button1 starts the merge. Only one message is expected, and the grid then lists the
            ' rows inserted into the master.
            UI.Find(Of Button)(f, "Button1").PerformClick()

            Assert.Equal({"Catalogo actualizado correctamente. A continuacion se muestran las cuentas insertadas"}, d.Messages)
            Dim grid As DataGrid = UI.Find(Of DataGrid)(f, "DataGrid1")
            Assert.True(grid.Visible)
            Assert.Equal("10100002", DirectCast(grid.DataSource, DataTable).Rows(0)("cuenta").ToString.Trim)
            Assert.Equal(1, Rows(master, "cuenta = '10100002'").Rows.Count)
        End Using
    End Sub

    ''' <summary>The master's unique key on cuentadepto refuses one of the 32 department rows (account 401010011 in
    ''' department 0 already holds 4010100110): the merge is one transaction, so nothing is inserted and FOL_ACT stays.</summary>
    <Fact>
    Public Sub AnInsertThatFailsLeavesTheMasterAsItWas()
        Dim master As Integer = NewChart(Parents)
        ' The clashing row is seeded before the slave exists.
        TestDb.Exec("create unique index UX_dbENC" & master & " on dbENC" & master & " (cuentadepto); " &
                    "insert into dbENC" & master & " (cve_bloq, cuenta, depto, cuentadepto) values (@p0, '401010011', '0', '4010100110')", master)
        Dim slave As Integer = NewChart(Parents.Concat({"40101001|RENTA|8|4"}).ToArray)
        ' Passing the two ids to NewScreen makes the merge run as the form is shown, with no
        ' click. The expected error therefore comes during Show.
        Using f As Form = LORVAVEX.eBOOK.Start.NewScreen({"frmConsolidation", CStr(master), CStr(slave)}), d As New Dialogs
            f.Show()
            Assert.StartsWith("Error en funcion insertNewAccounts: ", d.Messages.Single)
        End Using
        Assert.Equal(0, Rows(master, "cuenta = '40101001'").Rows.Count)
        Assert.Equal(0, CInt(TestDb.Scalar("select FOL_ACT from dbCONF_BLOQ where CVE_BLOQ = @p0", master)))
    End Sub

    <Fact>
    Public Sub MissingOrRepeatedBooksAreRefused()
        ' The same book is used for both master and slave, to reach the third check.
        Dim book As Integer = NewChart(Parents)
        Dim name As String = TestDb.Scalar("select DES_BLOQ from dbCONF_BLOQ where CVE_BLOQ = @p0", book)
        Using f As Form = LORVAVEX.eBOOK.Start.NewScreen({"frmConsolidation"}), d As New Dialogs
            f.Show()
            Dim continuar As Button = UI.Find(Of Button)(f, "Button1")
            ' There are three clicks: with nothing picked, with only the master picked, and with
            ' the same book picked for both. The messages are recorded in that order.
            continuar.PerformClick()
            d.PickInHelp(name)
            UI.Key(UI.Find(Of TextBox)(f, "txtMasterName"), Keys.F4)
            continuar.PerformClick()
            d.PickInHelp(name)
            UI.Key(UI.Find(Of TextBox)(f, "txtSlaveName"), Keys.F4)
            continuar.PerformClick()
            Assert.Equal({"Debe especificar el nombre del book maestro. Presione <F4> para ayuda",
                          "Debe especificar el nombre del book a insertar. Presione <F4> para ayuda",
                          "No se puede especificar el mismo book para ser maestro y book a insertar"}, d.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub NonLeafAccountsMissingFromTheMasterStopTheMergeAndMarkTheCompany()
        Dim master As Integer = NewChart(Parents)
        ' GASTOS is level 1 and missing from the master. Its presence is enough to stop the whole
        ' merge, so even the level-8 LUZ is not inserted.
        Dim slave As Integer = NewChart(Parents.Concat({"50000000|GASTOS|1|4", "50100001|LUZ|8|4"}).ToArray)
        ' The company book carries CLAVEHOTEL and the two mark columns, ConsolidaCtas and
        ' FhaConsolCtas, which the merge writes to.
        Dim company As New CLS_BLOQUE With {.DES_BLOQ = TestDb.Unique("Empresas"), .CVE_DOC = 0}
        company.insert()
        TestDb.Exec("create table " & company.TAB_ENC & " (" & company.sqlCamposENC & ", CLAVEHOTEL char(50) null, ConsolidaCtas varchar(1000) null, FhaConsolCtas datetime null)")
        ' There are two companies so that the test can show only the one named on the command
        ' line, H01, is marked.
        TestDb.Exec("insert into " & company.TAB_ENC & " (num_doc, CLAVEHOTEL) values (1, 'H01'); insert into " & company.TAB_ENC & " (num_doc, CLAVEHOTEL) values (2, 'H02')")

        ' The fifth argument picks the company row by CLAVEHOTEL.
        Using f As Form = LORVAVEX.eBOOK.Start.NewScreen({"frmConsolidation", CStr(master), CStr(slave), CStr(company.CVE_BLOQ), "H01"}), d As New Dialogs
            f.Show()
            ' On this failure the form closes and disposes itself during Show.
            Assert.True(f.IsDisposed)
            Assert.Equal({"Se encontró por lo menos una cuenta de nivel diferente a 8"}, d.Messages)
        End Using
        Assert.Equal(0, Rows(master, "cuenta like '50%'").Rows.Count)
        Dim marks As DataTable = TestDb.Query("select CLAVEHOTEL, ConsolidaCtas, FhaConsolCtas from " & company.TAB_ENC & " order by CLAVEHOTEL")
        ' The rows are ordered by CLAVEHOTEL, so row 0 is H01, which gets ERROR and a date. H02 in
        ' row 1 keeps a null mark.
        Assert.Equal("ERROR", marks.Rows(0)("ConsolidaCtas").ToString)
        Assert.False(IsDBNull(marks.Rows(0)("FhaConsolCtas")))
        Assert.True(IsDBNull(marks.Rows(1)("ConsolidaCtas")))
    End Sub

End Class
