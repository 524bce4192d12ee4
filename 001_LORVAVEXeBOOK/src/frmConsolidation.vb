' Merges the accounts of one book into another. After the user picks a master book and a second
' book, either through F4 or double-click help or through sMasterBook and sNewBook set before
' Load, startProcess reads each book's header table name. It rejects the run if the second book
' holds accounts outside level 8 that the master lacks. Otherwise it collects the level-8 accounts
' missing from the master, fills their ancestor descriptions from the second book, and inserts
' them into the master in one transaction. The table names and master book key are form fields
' that startProcess sets and the SQL-building methods read, so those methods only work after it
' has set them. When both book ids arrive through the public fields and resolve to named books,
' Load runs the whole process without informational message boxes and then disposes the form.
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
''' <summary>
''' Consolidates chart of accounts from two books (catalogo de cuentas).
''' The slave book headers are compared with the master book headers one by
''' one, if there is an account that does not exist in the master, it is 
''' inserted in the master and is assigned the account descriptions of its ancestors.
''' The purpose is to have and accumulate account hierachy in the master book,
''' so it can be used to consolidate financial statements.
''' 
''' It requires the master book id (cat empresas) and the slave (ultimo catalogo)
''' </summary>
''' <remarks></remarks>
Public Class frmConsolidation

    Inherits LORVAVEX.PROCNASA.Forms.Generic.FRM_EBook_Grl1
    ''' <summary>
    ''' Header table names of the master and second book, filled by startProcess from GetBook and
    ''' concatenated into every query below, so they must be set before any SQL method runs.
    ''' </summary>
    Dim masterTableName As String = ""
    Dim newTableName As String = ""
    ''' <summary>
    ''' Master book key taken from txtMasterName.Tag; it is written as cve_bloq of each inserted row
    ''' and selects the dbCONF_BLOQ row whose FOL_ACT counter is raised.
    ''' </summary>
    Dim masterBookId As Integer = 0
    Public sMasterBook As String = "" 'book id required as master

    Public sNewBook As String = ""    'book id required to be consolidated
    ''' <summary>
    ''' Optional pair used only when the level check fails: catEmpresa is a book key whose header
    ''' table gets the row with CLAVEHOTEL equal to cveEmpresa marked ConsolidaCtas = 'ERROR'; if
    ''' either is blank, nothing is marked.
    ''' </summary>
    Public catEmpresa As String = ""
    Public cveEmpresa As String = ""


    ''' <summary>
    ''' Book ids parsed from sMasterBook and sNewBook in Load; zero means none was given or the
    ''' value could not be converted.
    ''' </summary>
    Private MasterBookIdReq As Integer
    Private NewBookIdReq As Integer
    ''' <summary>
    ''' Set by Load when both books were preloaded; it hides the 'nothing to insert' and success
    ''' messages, while error messages still appear.
    ''' </summary>
    Private nonInteractiveMode As Boolean = False

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The result code of startProcess is not used here; outcomes are reported through message
        ' boxes and the grid.
        startProcess()
    End Sub

    '==================================================================================
    '   startProcess()  
    '   The process is very simple in essence:
    '
    '   1. Find the accounts in the new book that not exist in the master
    '   2. Insert these accounts in the master
    '==================================================================================
    Private Function startProcess() As Integer

        ' Filled ByRef by verifyNewCatalog with the rejected accounts so the grid can list them.
        Dim dtNewAccounts As DataTable = Nothing
        Try
            Me.Cursor = Cursors.WaitCursor
            '---
            DataGrid1.Visible = False

            If txtMasterName.Text = "" Then
                MessageBox.Show("Debe especificar el nombre del book maestro. Presione <F4> para ayuda")
                txtMasterName.Focus()
                Return -1
            End If

            If txtSlaveName.Text = "" Then
                MessageBox.Show("Debe especificar el nombre del book a insertar. Presione <F4> para ayuda")
                txtSlaveName.Focus()
                Return -1
            End If
            ' Names are compared, not keys, so two different books that share a name are also
            ' rejected.
            If txtMasterName.Text = txtSlaveName.Text Then
                MessageBox.Show("No se puede especificar el mismo book para ser maestro y book a insertar")
                txtMasterName.Focus()
                Return -1
            End If

            Dim objBookMaster As New BusinessLayer.CLS_Book
            Dim masterObjBook As EntityObjects.CLS_BookInfo
            Dim newObjBook As EntityObjects.CLS_BookInfo

            ' The Tag of each text box holds the book key set by the F4 help or by Load; the Text
            ' is only the display name.
            masterObjBook = objBookMaster.GetBook(CInt(txtMasterName.Tag))
            newObjBook = objBookMaster.GetBook(CInt(txtSlaveName.Tag))

            masterTableName = masterObjBook.HeaderTableName
            newTableName = newObjBook.HeaderTableName
            ' Taken from the Tag object by implicit conversion, the same key passed to GetBook
            ' above.
            masterBookId = txtMasterName.Tag

            ' The level check must pass before any account is collected; on failure the grid lists
            ' the offending accounts and nothing is inserted.
            If verifyNewCatalog(dtNewAccounts) = False Then
                DataGrid1.DataSource = dtNewAccounts
                DataGrid1.CaptionText = "Cuentas con nivel diferente a 8 encontradas"
                DataGrid1.Visible = True

                Return -1
            End If

            Dim dt As DataTable = findNewAccounts()
            ' Nothing means findNewAccounts or getAccAncestors already showed an error, so the run
            ' ends with 0 and nothing is inserted.
            If dt Is Nothing Then
                Return 0
            ElseIf dt.Rows.Count = 0 Then
                If Not nonInteractiveMode Then
                    MessageBox.Show("Todas las cuentas ya estan incluidas en el catalogo maestro", "Aviso")
                End If
                Return 0
            End If
            '-----------------------------------------------------------------------------------------
            insertNewAccounts(dt)
            '-----------------------------------------------------------------------------------------
            DataGrid1.DataSource = dt
            ' The same table, now with ancestor columns, is shown as the inserted accounts; it
            ' lists source accounts, not the 1 or 32 rows each produced, and it is shown whatever
            ' insertNewAccounts reported.
            DataGrid1.CaptionText = "Cuentas insertadas"
            DataGrid1.Visible = True
            Return 0
        Catch ex As Exception
            ' Any exception from the steps above lands here with code -1, including a non-numeric
            ' tipoinf raised inside insertNewAccounts; the Finally block restores the cursor in
            ' every case.
            MessageBox.Show("Error en StartProcess: " & ex.Message)
            Return -1
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Function
    '==================================================================================
    '   verifyNewCatalog()  
    '
    '   Verify if there are accounts of level different than 8 to make sure
    '   the new catalog is (supposed) to contain only leaf accounts.
    '==================================================================================
    Private Function verifyNewCatalog(ByRef dt As DataTable) As Boolean
        ' Selects accounts of the second book that the master lacks and whose level is neither 8
        ' nor blank; blank-level accounts pass this check and are also skipped by findNewAccounts,
        ' which takes only level 8.
        Dim sqlSelect As String = "select cuenta as cuenta, descuenta as descripcion, nivel as nivel " _
                                & "from " & newTableName & " where (nivel<>8) and (nivel<>'') and (cuenta not in (select cuenta from " & masterTableName & "))"
        Try
            dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sqlSelect, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
            ' An empty result means every missing account is a level-8 leaf, so the consolidation
            ' may go on.
            If dt.Rows.Count = 0 Then
                Return True
            Else

                ' The company record is marked only when both values are non-blank after trimming.
                If catEmpresa.Trim <> "" And cveEmpresa.Trim <> "" Then
                    Dim objBookMaster As New BusinessLayer.CLS_Book
                    Dim objBook As EntityObjects.CLS_BookInfo
                    '----
                    objBook = objBookMaster.GetBook(catEmpresa.Trim)
                    '---
                    If objBook.HeaderTableName.Length = 0 Then
                        MessageBox.Show(Application.ProductName & ": El Catalogo de Empresas (parametro 1) está vacío")
                        ' Exit Try leaves the outer Try and skips the level message; the function
                        ' then ends without a Return, which yields False.
                        Exit Try
                    End If

                    Dim sHeaderTable As String = objBook.HeaderTableName
                    Dim sqlUpdate As String
                    Dim indices As String
                    indices = " CLAVEHOTEL"
                    Dim campos As String = ""


                    ' Marks the company's record as failed and stamps it with the server time.
                    campos = "ConsolidaCtas = 'ERROR', FhaConsolCtas = GETDATE()"

                    ' Only the CLAVEHOTEL value is quoted, with single quotes doubled; the NUM_DOC
                    ' > 0 condition restricts which of the matching rows are marked.
                    sqlUpdate = "UPDATE " & sHeaderTable & " " & "SET " & campos & " WHERE" & indices & "= '" & Replace(cveEmpresa, "'", "''") & "' AND NUM_DOC > 0;"

                    ' Errors in the marking update are shown, but they do not stop the level
                    ' message and the False result that follow.
                    Try
                        Dim regsProc As Integer = PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sqlUpdate, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
                        If regsProc <> 0 Then
                            MessageBox.Show("Error el ejecutar query " & sHeaderTable)
                        End If
                    Catch ex As Exception
                        MessageBox.Show("Error el ejecutar query " & sqlUpdate & ex.Message)
                    End Try
                End If
                '---
                MessageBox.Show("Se encontró por lo menos una cuenta de nivel diferente a 8", _
                    "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' False makes startProcess show the rejected accounts and stop before collecting
                ' anything.
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show("Error en funcion verifyNewCatalog: " & ex.Message)
            Return False
        End Try
    End Function

    '==================================================================================
    '   findNewAccounts()  
    '   Find any account that is in the new book that is not in the master book.
    '   Only leaf accounts are returned, with their ancestors added by getAccAncestors
    '==================================================================================
    Private Function findNewAccounts() As DataTable
        ' Only level-8 accounts missing from the master are taken, and the master is matched on
        ' account code alone.
        Dim sqlSelect As String = "select cuenta, descuenta, tipoinf, nivel from " & newTableName & _
                                  " where nivel=8 and cuenta not in (select cuenta from " & masterTableName & ")"
        Dim dt As DataTable

        Try
            dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sqlSelect, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
            ' Eight text columns receive the ancestor descriptions; getAccAncestors fills cta1 to
            ' cta7 and leaves cta8 blank, and insertNewAccounts later builds cta8 itself.
            dt.Columns.Add("cta1")
            dt.Columns.Add("cta2")
            dt.Columns.Add("cta3")
            dt.Columns.Add("cta4")
            dt.Columns.Add("cta5")
            dt.Columns.Add("cta6")
            dt.Columns.Add("cta7")
            dt.Columns.Add("cta8")
            ' getAccAncestors shows its own errors and then sets dt to Nothing, so no account is
            ' inserted with partial descriptions.
            getAccAncestors(dt)
            Return dt
        Catch ex As Exception
            MessageBox.Show("Error en funcion findNewAccounts: " & ex.Message)
            Return Nothing
        End Try

    End Function

    '==================================================================================
    '   getAccAncestors()  
    '
    '   This function operates on the 'dtNewAcc' probe by adding  its account ancestors
    '   to each account.  Ancestors are found in table 'newTableName'.
    '==================================================================================
    Private Sub getAccAncestors(ByRef dtNewAcc As DataTable)
        ' The whole second book is loaded once and searched in memory for every account; Select
        ' below sorts by cuenta itself, so the cve_enc order does not affect the result.
        Dim sqlSelect As String = "select * from " & newTableName & " order by cve_enc;"
        Dim dt As DataTable

        Try
            dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sqlSelect, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)

            Dim i, lev, levret As Integer
            Dim acc As String
            ' Holds the description found for each level; it is cleared for each account so values
            ' from the previous account cannot carry over.
            Dim aDesdoc(7) As String


            For i = 1 To dtNewAcc.Rows.Count
                acc = dtNewAcc.Rows(i - 1)("cuenta").ToString.Trim
                aDesdoc(0) = ""
                aDesdoc(1) = ""
                aDesdoc(2) = ""
                aDesdoc(3) = ""
                aDesdoc(4) = ""
                aDesdoc(5) = ""
                aDesdoc(6) = ""
                aDesdoc(7) = ""
                ' The search starts one level above the leaf.
                lev = 7
                Do
                    ' Walks upward: it takes the greatest account code below the current one whose
                    ' level is at most lev, records that row's description at its own level, and
                    ' then searches below that account for lower levels. For example, leaf
                    ' 11010101 might find 110101 at level 5, leaving cta6 and cta7 blank, then
                    ' 1101 at level 3, then 11 at level 1, where the walk stops. This relies on
                    ' each parent code sorting before its children.
                    Dim query As String = "cuenta<" & acc & " and nivel<=" & lev
                    Dim rows() As DataRow = dt.Select(query, "cuenta", DataViewRowState.CurrentRows)
                    If rows.Length > 0 Then
                        ' The level found can skip levels, so any level without an ancestor keeps
                        ' its blank.
                        levret = CInt(rows(rows.Length - 1)("nivel").ToString.Trim)
                        aDesdoc(levret) = rows(rows.Length - 1)("descuenta").ToString.Trim
                        If levret = 1 Then Exit Do
                        lev = levret - 1
                        acc = rows(rows.Length - 1)("cuenta").ToString.Trim
                    Else
                        ' No account at or below lev precedes the current one, so the walk ends
                        ' with the remaining levels blank.
                        aDesdoc(lev) = ""
                        Exit Do
                    End If
                Loop
                ' Each level's description goes to the cta column with the same number; cta8 is
                ' always blank at this stage.
                dtNewAcc.Rows(i - 1)("cta1") = aDesdoc(1)
                dtNewAcc.Rows(i - 1)("cta2") = aDesdoc(2)
                dtNewAcc.Rows(i - 1)("cta3") = aDesdoc(3)
                dtNewAcc.Rows(i - 1)("cta4") = aDesdoc(4)
                dtNewAcc.Rows(i - 1)("cta5") = aDesdoc(5)
                dtNewAcc.Rows(i - 1)("cta6") = aDesdoc(6)
                dtNewAcc.Rows(i - 1)("cta7") = aDesdoc(7)
                dtNewAcc.Rows(i - 1)("cta8") = ""
            Next
        Catch ex As Exception
            MessageBox.Show("Error en funcion getAccAncestors: " & ex.Message)
            dtNewAcc = Nothing
        End Try
    End Sub

    '==================================================================================
    '   insertNewAccounts()  
    '
    '   This function insertsnew accounts into masterTableName. New Accounts are passed
    '   in datatable 'dt'.
    '==================================================================================

    Private Sub insertNewAccounts(ByVal dt As DataTable)
        Dim i As Integer
        ' All inserts and both updates are sent as one batch wrapped in BEGIN TRAN and commit
        ' TRAN with XACT_ABORT on, so they run as a single transaction that any error rolls back.
        Dim sqlInsert As String = "SET XACT_ABORT ON;BEGIN TRAN;"
        Dim sqlStmnt As String
        Dim strFieldNames As String = ""
        ' Column list for the insert; the values appended below are positional, so their order
        ' must match this array.
        Dim sArrFieldNames(14) As String
        Dim aFieldTypes(14) As String

        Dim lngTotInsert As Integer

        sArrFieldNames(0) = "cuenta"
        aFieldTypes(0) = "Clave"
        sArrFieldNames(1) = "depto"
        aFieldTypes(1) = "Clave"
        sArrFieldNames(2) = "desdepto"
        aFieldTypes(2) = "Texto"
        sArrFieldNames(3) = "cuentadepto"
        aFieldTypes(3) = "Clave"
        sArrFieldNames(4) = "descuenta"
        aFieldTypes(4) = "Texto"
        sArrFieldNames(5) = "tipoinf"
        aFieldTypes(5) = "Clave"
        sArrFieldNames(6) = "nivel"
        aFieldTypes(6) = "Clave"
        sArrFieldNames(7) = "cta1"
        aFieldTypes(7) = "Texto"
        sArrFieldNames(8) = "cta2"
        aFieldTypes(8) = "Texto"
        sArrFieldNames(9) = "cta3"
        aFieldTypes(9) = "Texto"
        sArrFieldNames(10) = "cta4"
        aFieldTypes(10) = "Texto"
        sArrFieldNames(11) = "cta5"
        aFieldTypes(11) = "Texto"
        sArrFieldNames(12) = "cta6"
        aFieldTypes(12) = "Texto"
        sArrFieldNames(13) = "cta7"
        aFieldTypes(13) = "Texto"
        sArrFieldNames(14) = "cta8"
        aFieldTypes(14) = "Texto"

        ' Builds the list with a leading comma, such as ',cuenta,depto,...,cta8', so it can be
        ' appended right after cont_enc.
        For i = 1 To sArrFieldNames.Length
            strFieldNames = strFieldNames & "," & sArrFieldNames(i - 1)
        Next
        lngTotInsert = 0
        ' Each source account yields one insert per entry in rg, so lngTotInsert counts rows, not
        ' accounts.
        For i = 1 To dt.Rows.Count
            Dim cuenta As String = dt.Rows(i - 1)("cuenta").ToString.Trim
            ' Account code, level and tipoinf have single quotes doubled, while the description
            ' and cta texts have them removed instead.
            Dim cuentaLit As String = Replace(cuenta, "'", "''")
            Dim acc, desacc, appmx As String
            Dim descuenta As String = dt.Rows(i - 1)("descuenta").ToString.Trim
            Dim tipoinf As String = dt.Rows(i - 1)("tipoinf").ToString.Trim
            Dim nivel As String = "'" & Replace(dt.Rows(i - 1)("nivel").ToString.Trim, "'", "''") & "'"
            Dim cta1 As String = "'" & Replace(dt.Rows(i - 1)("cta1").ToString.Trim, "'", "") & "'"
            Dim cta2 As String = "'" & Replace(dt.Rows(i - 1)("cta2").ToString.Trim, "'", "") & "'"
            Dim cta3 As String = "'" & Replace(dt.Rows(i - 1)("cta3").ToString.Trim, "'", "") & "'"
            Dim cta4 As String = "'" & Replace(dt.Rows(i - 1)("cta4").ToString.Trim, "'", "") & "'"
            Dim cta5 As String = "'" & Replace(dt.Rows(i - 1)("cta5").ToString.Trim, "'", "") & "'"
            Dim cta6 As String = "'" & Replace(dt.Rows(i - 1)("cta6").ToString.Trim, "'", "") & "'"
            Dim cta7 As String = "'" & Replace(dt.Rows(i - 1)("cta7").ToString.Trim, "'", "") & "'"
            Dim cta8 As String = "'" & Replace(dt.Rows(i - 1)("cta8").ToString.Trim, "'", "") & "'"
            Dim rg(), va() As String
            ' CDbl throws on an empty or non-numeric tipoinf; this sits outside the Try below, so
            ' the exception reaches startProcess before any SQL is sent. Types 1 to 3 get the
            ' single suffix 50, and any other type gets the 32 suffixes listed next.
            If CDbl(tipoinf) = 1 Or CDbl(tipoinf) = 2 Or CDbl(tipoinf) = 3 Then
                ReDim rg(0), va(0)
                rg(0) = "50"
                va(0) = "BALANCE GENERAL"
            Else
                ' Fixed list of 32 two-digit suffixes paired with descriptions; an account whose
                ' tipoinf is not 1 to 3 is copied once per suffix.
                ReDim rg(31), va(31)
                '---------------  
                rg(0) = "01"
                va(0) = "PNO SLWZO"
                rg(1) = "02"
                va(1) = "PNO CJSZO"
                rg(2) = "03"
                va(2) = "PNO TLCZO"
                rg(3) = "04"
                va(3) = "PNO MTYZO"
                rg(4) = "05"
                va(4) = "PNO REXHA"
                rg(5) = "06"
                va(5) = "PNO QROHA"
                rg(6) = "07"
                va(6) = "PNO MTYGA"
                rg(7) = "08"
                va(7) = "PNO SLWHA"
                rg(8) = "09"
                va(8) = "PNO TCHHA"
                rg(9) = "10"
                va(9) = "HABITACIONES"
                rg(10) = "11"
                va(10) = "ALIMENTOS"
                rg(11) = "12"
                va(11) = "BEBIDAS"
                rg(12) = "13"
                va(12) = "TELEFONOS"
                rg(13) = "14"
                va(13) = "OTROS INGRESOS Y GTS OPERATIVOS"
                rg(14) = "15"
                va(14) = "SNACK"
                rg(15) = "20"
                va(15) = "ADMINISTRACION"
                rg(16) = "21"
                va(16) = "VENTAS"
                rg(17) = "22"
                va(17) = "MANTENIMIENTO"
                rg(18) = "23"
                va(18) = "ENERGETICOS"
                rg(19) = "24"
                va(19) = "OTROS INGRESOS Y GTS NO OPERATIVOS"
                rg(20) = "30"
                va(20) = "SERVICIOS HOTELERIA 3 %"
                rg(21) = "31"
                va(21) = "SERVICIOS ADMINISTRACION 1 %"
                rg(22) = "32"
                va(22) = "SERVCIOS MERCADEO 0.5 %"
                rg(23) = "33"
                va(23) = "FEE DE DESARROLLOS 6 %"
                rg(24) = "34"
                va(24) = "CLUB PRISMA"
                rg(25) = "35"
                va(25) = "CLUB HAMPTON"
                rg(26) = "36"
                va(26) = "CLUB HOLIDAY INN"
                rg(27) = "37"
                va(27) = "MERCADEO PRISMA 2 %"
                rg(28) = "38"
                va(28) = "VENTAS HAMPTON 2 %"
                rg(29) = "39"
                va(29) = "VTAS MKT HIEX 1 %"
                rg(30) = "40"
                va(30) = "SUP Y MTTO HOTELES"
                rg(31) = "49"
                va(31) = "GASTOS NO DISTRIBUIDOS"
            End If
            tipoinf = "'" & Replace(tipoinf, "'", "''") & "'"
            Dim x As Integer
            For x = 1 To rg.Length
                ' CInt drops the leading zero, so suffix '01' is stored as depto '1' while
                ' cuentadepto keeps '01'.
                appmx = "'" & CInt(rg(x - 1)) & "'"
                desacc = "'" & va(x - 1) & "'"
                ' Example: account 11010101 with suffix 50 gives cuentadepto '1101010150' and cta8
                ' '1101010150 ' followed by the account description.
                acc = "'" & cuentaLit & rg(x - 1) & "'"
                cta8 = "'" & cuentaLit & rg(x - 1) & " " & Replace(descuenta, "'", "") & "'"
                ' Fixed columns: cve_bloq is the master book key, fha_alta the server time and
                ' usuario the current user's initials; actualizado, numdocpadre and blqpadre are
                ' 0, and cont_enc is 1.
                sqlStmnt = "insert into " & masterTableName & " (cve_bloq, fha_alta, usuario,actualizado,numdocpadre,blqpadre,cont_enc" & strFieldNames & ") values (" & _
                                masterBookId & ",getDate(),'" & Replace(Configuracion.gUSUARIO.Iniciales, "'", "''") & "',0,0,0,1,'" & cuentaLit _
                                & "'," & appmx & "," & desacc & "," & acc & ",'" & Replace(descuenta, "'", "") & "'," _
                                & tipoinf & "," _
                                & nivel & "," _
                                & cta1 & "," _
                                & cta2 & "," _
                                & cta3 & "," _
                                & cta4 & "," _
                                & cta5 & "," _
                                & cta6 & "," _
                                & cta7 & "," _
                                & cta8 & ");" & vbCrLf
                lngTotInsert = lngTotInsert + 1
                sqlInsert = sqlInsert & sqlStmnt
            Next
        Next
        ' Copies cve_enc into num_doc for every row of the master table, not only the new ones.
        sqlInsert = sqlInsert & "Update " & masterTableName & " set num_doc=cve_enc;"
        ' Raises the master book's FOL_ACT counter by the number of rows inserted.
        sqlInsert = sqlInsert & "UPDATE dbCONF_BLOQ set FOL_ACT=FOL_ACT+" & lngTotInsert & " Where cve_bloq=" & masterBookId & ";"
        sqlInsert = sqlInsert & "commit TRAN;"

        Try
            ' The whole batch runs in a single call; success is reported only when the call
            ' returns 0.
            Dim regsProc As Integer = PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sqlInsert, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
            If regsProc = 0 Then
                If Not nonInteractiveMode Then
                    MessageBox.Show("Catalogo actualizado correctamente. A continuacion se muestran las cuentas insertadas",
                                    "Aviso", MessageBoxButtons.OK, MessageBoxIcon.None)
                End If
            Else
                MessageBox.Show("Hubo un error al tratar de actualizar el catalogo",
                                "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If
        Catch ex As Exception
            ' The full batch text is shown with the error message.
            MessageBox.Show("Error en funcion insertNewAccounts: " & ex.Message & vbCrLf & "QUERY=" & sqlInsert)
        End Try

    End Sub

    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        Me.Dispose()
    End Sub
    Private Sub txtMasterName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMasterName.TextChanged

    End Sub
    Private Sub txtMasterName_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMasterName.GotFocus
        ' Shows the F4 hint while a book box has focus; the Leave handlers clear it.
        StaBar.Panels(1).Text = "<F4> para obtener ayuda"
    End Sub
    '---------- txtSlaveName --------------------
    Private Sub txtSlaveName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSlaveName.TextChanged

    End Sub
    Private Sub txtSlaveName_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSlaveName.GotFocus
        StaBar.Panels(1).Text = "<F4> para obtener ayuda"
    End Sub
    Private Sub txtSlaveName_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSlaveName.Leave
        StaBar.Panels(1).Text = ""
    End Sub
    '----------------------------------------
    Private Sub txtMasterName_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMasterName.Leave
        StaBar.Panels(1).Text = ""

    End Sub
    ''' <summary>
    ''' Shows the book picker prefilled with the typed name. When a book is chosen, bookName is
    ''' updated ByRef to its description and the book key is returned; when nothing is chosen or an
    ''' error occurs, an empty string is returned.
    ''' </summary>
    Private Function bookHelp(ByRef bookName As String) As String
        Dim clave As String = ""
        Dim dtResults As New DataTable
        Dim drSeleccionado As DataRow

        Try
            dtResults = CLS_BLOQUE.GetAllDescBloques
            drSeleccionado = ayudaF4x_(dtResults, bookName, "Ayuda de Books", "des_bloq", "Descripcion", "cve_bloq", "Clave", "", "", "", "")
            If Not drSeleccionado Is Nothing Then
                bookName = drSeleccionado("DES_BLOQ").ToString.Trim
                clave = drSeleccionado("CVE_BLOQ").ToString.Trim
            End If
            Return clave
        Catch ex As Exception
            Return ""
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    '----------
    Private Sub txtMasterName_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
        txtMasterName.KeyDown, txtSlaveName.KeyDown
        ' Both book boxes share this handler, and double-click opens the same help.
        If e.KeyCode = Keys.F4 Then
            getHelp(sender)
        End If
    End Sub
    Private Sub getHelp(ByVal sender As System.Object)
        Dim clave As String
        ' sender is late-bound, so Text and Tag are read and written on whichever text box raised
        ' the event.
        Dim book As String = CStr(sender.text)
        clave = bookHelp(book)
        ' Text and Tag change only when a book was picked, so cancelling keeps the earlier choice.
        If clave.Length > 0 Then
            sender.text = book
            sender.tag = clave
        End If
    End Sub
    Private Sub txtMasterName_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        txtMasterName.DoubleClick, txtSlaveName.DoubleClick
        getHelp(sender)
    End Sub

    Private Sub frmConsolidation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A value that is not numeric, or is numeric but not convertible to Integer (for example
        ' one too large), leaves the id at 0.
        If IsNumeric(sMasterBook) Then
            Try
                MasterBookIdReq = CInt(sMasterBook)
            Catch ex As Exception

                MasterBookIdReq = 0
            End Try
        Else
            MasterBookIdReq = 0
        End If

        If IsNumeric(sNewBook) Then
            Try
                NewBookIdReq = CInt(sNewBook)
            Catch ex As Exception

                NewBookIdReq = 0
            End Try
        Else
            NewBookIdReq = 0
        End If
        Dim objBookMaster As New BusinessLayer.CLS_Book
        Dim masterObjBook As EntityObjects.CLS_BookInfo
        Dim newObjBook As EntityObjects.CLS_BookInfo

        ' A book is preloaded only if GetBook returns one with a non-empty name; otherwise the box
        ' keeps its current contents.
        If MasterBookIdReq > 0 Then
            masterObjBook = objBookMaster.GetBook(MasterBookIdReq)
            If masterObjBook.Name.Length > 0 Then
                txtMasterName.Text = masterObjBook.Name
                txtMasterName.Tag = MasterBookIdReq
            End If
        End If


        If NewBookIdReq > 0 Then
            newObjBook = objBookMaster.GetBook(NewBookIdReq)
            If newObjBook.Name.Length > 0 Then
                txtSlaveName.Text = newObjBook.Name
                txtSlaveName.Tag = NewBookIdReq
            End If
        End If


        ' And evaluates both sides, and a Tag that was never set does not pass the > 0 test, so
        ' the automatic run needs both books preloaded.
        If txtSlaveName.Tag > 0 And txtMasterName.Tag > 0 Then
            nonInteractiveMode = True

            ' Runs without informational messages; the result code is ignored and the form is
            ' disposed whatever the outcome.
            startProcess()


            Me.Dispose()
        End If

    End Sub

End Class
