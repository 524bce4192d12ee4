' A three-step wizard that turns an Excel 97-2003 (.XLS) or DBF file into a virtual book stored in
' SQL Server. Step 1 validates the book name and the file, then performWorkSheets fills lstSheet
' and the shared DataSet ds. Step 2 shows the chosen sheet in DataGrid1 and builds DataGrid2,
' which has one editable row per source column for include, field name, type and key. Step 3
' checks DataGrid2, inserts the template and block records, creates the header and detail tables,
' and saves the column configuration and transfer rows. validateGrid must run before
' generateVirtualBook because it fills keyColNames.
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.CONFIGURACION
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports SpreadsheetGear
Imports DevExpress.XtraWizard
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.CONFIG
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_EXCEL_SUPPORT
Imports LORVAVEX.PROCNASA.DataAccess

Public Class frmFileVirtualBook
    Inherits MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Filled by loadWorkSheets through its ByRef parameter. readWorkSheet then reads one table
    ''' from it, using the selected lstSheet index as the table index.
    ''' </summary>
    Dim ds As DataSet
    Dim selectable() As Integer
    ''' <summary>
    ''' Style columns for DataGrid2, rebuilt on each readWorkSheet call. The context-menu handlers
    ''' index this array with the grid's current column number to update the visible editing
    ''' TextBox.
    ''' </summary>
    Dim TextboxColumn() As DataGridTextBoxColumn
    ''' <summary>
    ''' True until the first Activated event, so the check that the spreadsheet library is present
    ''' runs only once per form instance.
    ''' </summary>
    Dim inicio As Boolean = True
    ''' <summary>
    ''' Saved per-book settings. loadWorkSheets and readWorkSheet read it only while useConfObject
    ''' is True. saveConfObject overwrites it and persists it once the book is created.
    ''' </summary>
    Dim ConfObject As New CLS_FILE_VIRTUAL_CNF
    ''' <summary>
    ''' While True, the saved sheet is preselected and the saved column settings overlay the
    ''' defaults. performStep1 sets it to False before it loads the sheets.
    ''' </summary>
    Dim useConfObject As Boolean = True
    Dim filesArray() As String
    Dim rawDataTable As DataTable = New DataTable
    ''' <summary>
    ''' Set by validateGrid from a comma-terminated list, so the last element is always empty.
    ''' generateVirtualBook skips blank entries when it writes one transfer-config row per key
    ''' column.
    ''' </summary>
    Dim keyColNames() As String
    ''' <summary>
    ''' 0 makes validateGrid select every preview row. Only at 1 does DataGrid1 show the hint about
    ''' limiting the row range.
    ''' </summary>
    Dim allowRowSelection As Integer = 0

    ''' <summary>
    ''' Name of the single pseudo-sheet listed for a DBF file. It is also compared with the saved
    ''' WorkSheetName so a DBF book can preselect it.
    ''' </summary>
    Private Const DbfSheetName As String = "Default"

    ''' <summary>
    ''' Cycles the Tipo value for the space bar: Texto→Clave→Fecha→Numero→Texto. It reads the
    ''' committed DataGrid2 current cell, not the argument. Any other text gives "???", which
    ''' typeColumn_Keydown then writes into the cell.
    ''' </summary>
    Private Function getNextTypeValue(ByVal cell As DataGridCell) As String
        Dim s As String
        s = DataGrid2.Item(DataGrid2.CurrentRowIndex, DataGrid2.CurrentCell.ColumnNumber).ToString()

        If s = "Texto" Then
            Return "Clave"
        End If

        If s = "Clave" Then
            Return "Fecha"
        End If

        If s = "Numero" Then
            Return "Texto"
        End If

        If s = "Fecha" Then
            Return "Numero"
        End If

        Return "???"
    End Function

    ''' <summary>
    ''' Toggles between Incluir and No Incluir for the space bar, reading the committed current
    ''' cell. Any other value returns an empty string, which IncColumn_Keydown writes back.
    ''' </summary>
    Private Function getNextIncValue(ByVal cell As DataGridCell) As String
        Dim s As String
        s = DataGrid2.Item(DataGrid2.CurrentRowIndex, DataGrid2.CurrentCell.ColumnNumber).ToString()

        If s = "Incluir" Then
            Return "No Incluir"
        End If

        If s = "No Incluir" Then
            Return "Incluir"
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Toggles SI/NO for the Es Llave column. An unrecognised value yields an empty string, which
    ''' validateGrid does not count as a key.
    ''' </summary>
    Private Function getNextKeyValue(ByVal cell As DataGridCell) As String
        Dim s As String
        s = DataGrid2.Item(DataGrid2.CurrentRowIndex, DataGrid2.CurrentCell.ColumnNumber).ToString()

        If s = "SI" Then
            Return "NO"
        End If

        If s = "NO" Then
            Return "SI"
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Fills lstSheet and replaces dataSet. Only the .XLS extension, in any case, takes the
    ''' workbook path. Any other extension, .XLSX included, is read as a DBF: one table queried by
    ''' file name without extension from the file's directory. Errors are thrown to performStep1, so
    ''' step 1 does not validate.
    ''' </summary>
    Private Sub loadWorkSheets(ByRef dataSet As DataSet, ByVal fileName As String)

        Dim book As IWorkbook
        Dim noSheets As Integer
        Dim index As Integer
        Dim sShe As ISheets
        Dim ii As Integer
        Dim matchFound As Boolean = False


        lstSheet.Items.Clear()
        Try
            Cursor = Cursors.WaitCursor
            ' The extension is uppercased, so ".xls" and ".Xls" both take the workbook branch.
            Dim ext As String = UCase(IO.Path.GetExtension(fileName))

            If ext = ".XLS" Then
                book = SpreadsheetGear.Factory.GetWorkbook(fileName)
                sShe = book.Sheets
                dataSet = book.GetDataSet(CType(7, SpreadsheetGear.Data.GetDataFlags))
                noSheets = sShe.Count()
                ReDim selectable(noSheets)
                For index = 1 To noSheets
                    Dim nombre As String
                    ' Sheet names are trimmed before they are listed and compared with the saved
                    ' name, so trailing spaces in a sheet name cannot block the match.
                    nombre = sShe.Item(index - 1).Name.Trim
                    ' The list position must follow the table order in dataSet, because
                    ' readWorkSheet uses SelectedIndex directly as the table index.
                    ii = lstSheet.Items.Add(nombre)

                    If useConfObject Then
                        If nombre = ConfObject.WorkSheetName Then
                            lstSheet.SelectedIndex = ii
                            matchFound = True
                        End If
                    End If

                Next index
            Else
                Dim dt As DataTable
                Dim fName As String
                Dim dir As String
                noSheets = 1

                ' A DBF always gets exactly one list entry, which pairs with the single table
                ' added below, so index 0 maps to it.
                ii = lstSheet.Items.Add(DbfSheetName)
                If useConfObject Then
                    If DbfSheetName = ConfObject.WorkSheetName Then
                        lstSheet.SelectedIndex = ii
                        matchFound = True
                    End If
                End If

                ' A new DataSet replaces any previous one, so tables from an earlier file never
                ' remain behind the new list.
                dataSet = New DataSet

                fName = IO.Path.GetFileNameWithoutExtension(fileName)
                dir = IO.Path.GetDirectoryName(fileName)
                dt = CLS_EXCEL_SUPPORT.QueryDBF(fName, dir)
                dataSet.Tables.Add(dt)
            End If

            ' Falls back to the first entry when saved settings are off or no saved sheet name
            ' matched. With zero sheets nothing is selected, SelectedIndex stays -1, and
            ' readWorkSheet's table lookup fails with its own message.
            If noSheets > 0 Then
                If Not useConfObject Then
                    lstSheet.SelectedIndex = 0
                Else
                    If (Not matchFound) Then
                        lstSheet.SelectedIndex = 0
                    End If
                End If
            End If

            Cursor = Cursors.Default
        Catch ex As Exception
            ' The inner message is kept in the new exception. performStep1 rethrows it and the
            ' step-1 page handler shows it while refusing to advance.
            Throw New Exception("No es posible obtener la lista de Hojas de Trabajo. Error: " + ex.Message)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Loads the selected sheet into DataGrid1 and builds the ColType table behind DataGrid2. Every
    ''' source column starts as Incluir, Texto and NO, and saved settings are then overlaid when
    ''' enabled. It returns True or throws; it never returns False. Both lstSheet double-click and
    ''' step-2 validation call it, so each call rebuilds the grid, styles and handlers from scratch.
    ''' </summary>
    Private Function readWorkSheet(ByRef ds As DataSet) As Boolean
        Dim dt As New DataTable
        Dim dtColType As New DataTable
        Dim dcol As DataColumn
        Dim dr As DataRow

        Dim newStyle As DataGridTableStyle

        Dim selectedSheet As Integer
        Dim Index As Integer

        Try
            selectedSheet = lstSheet.SelectedIndex()
            Cursor = Cursors.WaitCursor
            ' SelectedIndex doubles as the table index into ds. A list with no selection (-1)
            ' throws here and surfaces as the "No es posible leer" message.
            dt = ds.Tables(selectedSheet)
            Dim fName As String = txtFileName.Text.Trim
            Dim ext As String = UCase(IO.Path.GetExtension(fName))
            Dim i As Integer
            Dim totalColumns As Integer
            ' Only workbook columns are renamed, to spreadsheet column names from
            ' getExcelColumnName, with i counted from 1. The rename changes the table inside ds
            ' itself. DBF columns keep their field names.
            If ext = ".XLS" Then
                totalColumns = dt.Columns.Count
                For i = 1 To totalColumns
                    Dim tableColName As String
                    tableColName = CLS_EXCEL_SUPPORT.getExcelColumnName(i)
                    dt.Columns(i - 1).ColumnName = tableColName
                Next
            End If

            ' The preview is bound to the DefaultView. validateGrid later counts and selects its
            ' rows.
            DataGrid1.DataSource = dt.DefaultView

            ' The five columns are created in a fixed order. Elsewhere they are read only by
            ' position: 0 original name, 1 Incluir, 2 Nombre Campo, 3 Tipo, 4 Es Llave. Inserting
            ' or reordering a column here breaks validateGrid, saveConfObject and
            ' CreateBookStructure.
            dcol = New DataColumn("Columna") : dcol.DataType = System.Type.GetType("System.String") : dcol.ReadOnly = True : dtColType.Columns.Add(dcol)
            dcol = New DataColumn("Incluir") : dcol.DataType = System.Type.GetType("System.String") : dcol.ReadOnly = False : dtColType.Columns.Add(dcol)
            dcol = New DataColumn("Nombre Campo") : dcol.DataType = System.Type.GetType("System.String") : dcol.ReadOnly = False : dtColType.Columns.Add(dcol)
            dcol = New DataColumn("Tipo") : dcol.DataType = System.Type.GetType("System.String") : dcol.ReadOnly = False : dtColType.Columns.Add(dcol)
            dcol = New DataColumn("Es Llave") : dcol.DataType = System.Type.GetType("System.String") : dcol.ReadOnly = False : dtColType.Columns.Add(dcol)
            dtColType.TableName = "ColType"

            ' Rows are added in source-column order, so a DataGrid2 row index equals the source
            ' column index. CreateBookStructure records these indices in includedColumns.
            For Index = 1 To dt.Columns.Count
                dr = dtColType.NewRow()
                dr.Item("Columna") = dt.Columns(Index - 1).ColumnName.Trim
                dr.Item("Nombre Campo") = dt.Columns(Index - 1).ColumnName.Trim
                dr.Item("Tipo") = "Texto"
                dr.Item("Incluir") = "Incluir"
                dr.Item("Es Llave") = "NO"
                dtColType.Rows.Add(dr)
            Next

            ' Saved arrays are applied by position. Entries past the current column count are
            ' skipped, so a saved file with more columns than this sheet does not fail on the
            ' extra ones.
            If useConfObject Then
                Dim cNum As Integer
                cNum = ConfObject.IncludeColumn.Length()
                For Index = 1 To cNum
                    If Index <= dt.Columns.Count Then

                        dr = dtColType.Rows(Index - 1)
                        If ConfObject.IncludeColumn(Index - 1) = "I" Then
                            dr.Item("Incluir") = "Incluir"
                        Else
                            dr.Item("Incluir") = "No Incluir"
                        End If

                        dr.Item("Nombre Campo") = ConfObject.ColumnName(Index - 1)

                        Dim tt As String

                        tt = ConfObject.ColumnType(Index - 1)

                        ' Maps the stored one-letter codes back to display text, mirroring
                        ' saveConfObject. An unknown code leaves the default Texto.
                        Select Case tt
                            Case "N" : dr.Item("Tipo") = "Numero"
                            Case "T" : dr.Item("Tipo") = "Texto"
                            Case "C" : dr.Item("Tipo") = "Clave"
                            Case "F" : dr.Item("Tipo") = "Fecha"
                            Case Else
                        End Select

                    End If
                Next

            End If

            ' Blocking add and delete keeps the row count equal to the source column count, which
            ' the index mapping above depends on.
            dtColType.DefaultView.AllowNew = False
            dtColType.DefaultView.AllowDelete = False
            DataGrid2.AllowSorting = False

            newStyle = New DataGridTableStyle()
            newStyle.GridColumnStyles.Clear()
            ' The style applies only when MappingName equals the bound table's name, "ColType".
            newStyle.MappingName = dtColType.TableName.Trim
            newStyle.AllowSorting = False
            DataGrid2.TableStyles.Clear()
            DataGrid2.TableStyles.Add(newStyle)

            ' GroupBox8 is disabled while saved settings drive the grid and enabled when the
            ' defaults are used.
            If useConfObject Then
                GroupBox8.Enabled = False
            Else
                GroupBox8.Enabled = True
            End If

            newStyle.GridColumnStyles.Clear()

            ' Style columns are added in the same order as the table columns, so a style column's
            ' index matches its grid column number. The menu handlers depend on this when they
            ' index TextboxColumn with CurrentCell.ColumnNumber.
            ReDim TextboxColumn(dtColType.Columns.Count)
            For Index = 0 To dtColType.Columns.Count - 1

                ' Crear 'Columna' 
                If Index = 0 Then
                    TextboxColumn(Index) = New DataGridTextBoxColumn()
                    TextboxColumn(Index).HeaderText = dtColType.Columns(Index).ColumnName
                    TextboxColumn(Index).MappingName = dtColType.Columns(Index).ColumnName
                    TextboxColumn(Index).NullText = ""
                    TextboxColumn(Index).ReadOnly = True
                    TextboxColumn(Index).Width = 70
                    TextboxColumn(Index).TextBox.MaxLength = 4
                    newStyle.GridColumnStyles.Add(TextboxColumn(Index))
                End If

                ' Crear 'Incluir'
                If Index = 1 Then
                    TextboxColumn(Index) = New DataGridTextBoxColumn()
                    TextboxColumn(Index).HeaderText = dtColType.Columns(Index).ColumnName
                    TextboxColumn(Index).MappingName = dtColType.Columns(Index).ColumnName
                    TextboxColumn(Index).NullText = ""
                    TextboxColumn(Index).ReadOnly = True
                    TextboxColumn(Index).Width = 100
                    TextboxColumn(Index).TextBox.MaxLength = 20
                    TextboxColumn(Index).TextBox.ContextMenu = Me.ContextMenu2
                    newStyle.GridColumnStyles.Add(TextboxColumn(Index))
                    AddHandler TextboxColumn(Index).TextBox.KeyDown, _
                    New System.Windows.Forms.KeyEventHandler(AddressOf Me.IncColumn_Keydown)
                    AddHandler TextboxColumn(Index).TextBox.Leave, _
                    New System.EventHandler(AddressOf Me.IncColumn_LEAVE)
                End If

                ' Crear 'Nombre Campo'
                If Index = 2 Then
                    TextboxColumn(Index) = New DataGridTextBoxColumn()
                    TextboxColumn(Index).HeaderText = dtColType.Columns(Index).ColumnName
                    TextboxColumn(Index).MappingName = dtColType.Columns(Index).ColumnName
                    TextboxColumn(Index).NullText = ""
                    TextboxColumn(Index).Width = 200
                    TextboxColumn(Index).TextBox.MaxLength = 50
                    newStyle.GridColumnStyles.Add(TextboxColumn(Index))
                End If

                ' Crear 'Tipo'
                If Index = 3 Then
                    TextboxColumn(Index) = New DataGridTextBoxColumn()
                    TextboxColumn(Index).HeaderText = dtColType.Columns(Index).ColumnName
                    TextboxColumn(Index).MappingName = dtColType.Columns(Index).ColumnName
                    TextboxColumn(Index).NullText = ""
                    TextboxColumn(Index).ReadOnly = True
                    TextboxColumn(Index).Width = 100
                    TextboxColumn(Index).TextBox.MaxLength = 20
                    TextboxColumn(Index).TextBox.ContextMenu = Me.ContextMenu1
                    newStyle.GridColumnStyles.Add(TextboxColumn(Index))
                    AddHandler TextboxColumn(Index).TextBox.KeyDown, _
                        New System.Windows.Forms.KeyEventHandler(AddressOf Me.typeColumn_Keydown)
                    AddHandler TextboxColumn(Index).TextBox.Leave, _
                        New System.EventHandler(AddressOf Me.IncColumn_LEAVE)
                End If

                ' Crear 'Es Llave'
                If Index = 4 Then
                    TextboxColumn(Index) = New DataGridTextBoxColumn()
                    TextboxColumn(Index).HeaderText = dtColType.Columns(Index).ColumnName
                    TextboxColumn(Index).MappingName = dtColType.Columns(Index).ColumnName
                    TextboxColumn(Index).NullText = ""
                    TextboxColumn(Index).ReadOnly = True
                    TextboxColumn(Index).Width = 80
                    TextboxColumn(Index).TextBox.MaxLength = 5
                    TextboxColumn(Index).TextBox.ContextMenu = Nothing
                    newStyle.GridColumnStyles.Add(TextboxColumn(Index))
                    AddHandler TextboxColumn(Index).TextBox.KeyDown, _
                        New System.Windows.Forms.KeyEventHandler(AddressOf Me.keyColumn_Keydown)
                    AddHandler TextboxColumn(Index).TextBox.Leave, _
                        New System.EventHandler(AddressOf Me.IncColumn_LEAVE)
                End If

            Next

            ' Binding comes after the style is registered, so the grid picks up these column
            ' styles when it first displays ColType.
            DataGrid2.DataSource = dtColType.DefaultView

            Cursor = Cursors.Default

            Return True

        Catch ex As Exception
            Throw New Exception("No es posible leer la Hoja de Trabajo:" + ex.Message)
        Finally
            Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Inserts a common template, then a block pointing to it, then builds the tables, saves the
    ''' configuration and writes transfer rows. It returns 0 on success and -1 on any failure.
    ''' templateIdX is the ByRef output for the template id; it is reset to 0 first so early
    ''' failures report 0.
    ''' </summary>
    Private Function generateVirtualBook(ByRef templateIdX As Integer) As Integer

        Dim retVal As Integer
        Dim plantilla As New CLS_PLANTILLA
        Dim bloque As New CLS_BLOQUE

        Dim sqlConfTransf As String = ""
        Dim encabezadoFields As String = ""

        Dim temp As Integer
        Dim nRows As Integer
        Dim includedColumns() As Integer = Nothing
        Dim totalIncludedColumns As Integer = 0
        Dim totalColumns As Integer
        Dim includedTypes() As String = Nothing

        Try
            Cursor = Cursors.WaitCursor
            templateIdX = 0

            plantilla.DESC_DOC = txtTemplate.Text.Trim
            plantilla.CommonTemplate = 1    ' Es PLantilla Comun
            ' A result of zero or less from the template insert counts as failure; the same rule
            ' applies to the block insert below.
            temp = plantilla.insert()
            If temp <= 0 Then
                MessageBox.Show("Ocurrio un error al tratar de crear el Book Virtual (Insercion de Plantilla)", "Aviso")
                Return -1
            End If

            ' Regresa el numero de plantilla generado para el nuevo Book Virtual a crear
            templateIdX = temp
            
            ' The block is linked to the template through CVE_DOC and flagged as virtual. Its own
            ' key comes back from insert.
            With bloque
                .DES_BLOQ = txtTemplate.Text.Trim
                .CVE_DOC = temp
                .BOOKVIRTUAL = 1
                temp = .insert()
            End With

            If temp <= 0 Then
                MessageBox.Show("No fue posible crear el Book Virtual", "Información", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return -1
            End If

            ' The block key must be set before CreateBookStructure, which names dbENCV/dbDETV
            ' after it and uses it in the dbMAESTRA row.
            bloque.CVE_BLOQ = temp

            ' Only includedColumns is used after this call, passed on as ColumnCode. The other
            ' ByRef outputs are filled but not read further here.
            retVal = CreateBookStructure(bloque, templateIdX, _
                                         totalIncludedColumns, _
                                         totalColumns, includedColumns, _
                                         encabezadoFields, includedTypes)

            ' The configuration is saved only when the tables were built. saveConfObject reports
            ' its own errors and never stops this method.
            If retVal = 0 Then
                saveConfObject(bloque.CVE_BLOQ, templateIdX, includedColumns)

                ' Actualizar tabla de configuracion de transferencia
                Dim col As String
                ' Builds one batch with an INSERT per key column, doubling single quotes in every
                ' text literal. For example, keyColNames {"ID","CODE",""} gives two statements;
                ' the trailing empty entry from Split is skipped.
                For Each col In keyColNames
                    If col.Trim.Length > 0 Then
                        sqlConfTransf = sqlConfTransf & _
                            "INSERT INTO dbCONF_TRANSFVIRTUAL(UCVE_BLOQ, UKEYCOL, UUSE_FILE,UFILE_NAME,UWORK_SHEET) VALUES(" & _
                            bloque.CVE_BLOQ & ",'" & col.Replace("'", "''") & "',1,'" & txtFileName.Text.Trim.Replace("'", "''") & "','" & _
                            lstSheet.Items(lstSheet.SelectedIndex).ToString.Replace("'", "''") & "');" & vbCrLf
                    End If
                Next
                Try
                    ' The whole batch runs in one call. A negative affected-row count is treated
                    ' as failure.
                    nRows = SqlHelper.ExecuteNonQuery(sqlConfTransf, CONFIG.SystemConnectionString)

                    If nRows < 0 Then
                        MessageBox.Show("Ocurrió un error al crear la tabla de configuración de transferencia, por lo que no es posible continuar. ", _
                                     "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Cursor = Cursors.Default
                        generateVirtualBook = -1
                        Exit Function
                    End If
                Catch ex As Exception
                    ' On an exception the user chooses. No aborts with -1. Yes falls through to
                    ' the success message and returns 0, so the wizard still opens the next
                    ' dialog.
                    If MessageBox.Show("Error al trata de crear la tabla de configuración de transferencia: " + _
                                       ex.Message, "Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = _
                                       Windows.Forms.DialogResult.No Then
                        Cursor = Cursors.Default
                        Return -1
                    End If
                End Try
                MessageBox.Show("Book Virtual '" + txtTemplate.Text.Trim + "' creado correctamente." + vbCrLf + "Su clave numerica es: " + bloque.CVE_BLOQ.ToString, "Información", _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' At this point retVal is 0, or -1 from CreateBookStructure, in which case no success
            ' message was shown.
            Return retVal

        Catch ex As Exception
            MessageBox.Show("Error en generateVirtualBook: " + ex.Message)
            Return -1
        Finally
            Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Checks DataGrid2 before anything is written to the database. It normalises included field
    ''' names in place, requires at least one included column and one included key, and rejects
    ''' empty, reserved and case-insensitive duplicate names. It also fills keyColNames. Empty and
    ''' reserved names throw; a duplicate returns False after its own message; both keep the wizard
    ''' on step 3.
    ''' </summary>
    Private Function validateGrid() As Boolean
        Dim j As Integer
        Dim s As String
        Dim found As Integer = 0
        Dim nm As String
        Dim gotSelection As Boolean
        Dim listOfCols As String = ""
        Dim listOfKeyCols As String = ""
        Dim listOfColsArray() As String
        Dim includedRows As New List(Of Integer)
        Dim totalKeyCols As Integer = 0

        Try
            Cursor = Cursors.WaitCursor

            ' DataSource is the ColType DataView; its Count is reached late-bound and equals the
            ' number of source columns.
            Dim numRows As Integer = DataGrid2.DataSource.count()
            For j = 1 To numRows
                s = DataGrid2(j - 1, 1)
                If s = "Incluir" Then
                    found = found + 1

                    ' validar caracteres reservados
                    nm = DataGrid2(j - 1, 2).ToString.Trim
                    ' The name is trimmed before spaces become underscores and is written back to
                    ' the grid, so the table column uses the same form. For example, " Monto Total
                    ' " becomes "Monto_Total" and "   " becomes empty.
                    nm = nm.Replace(" ", "_")
                    DataGrid2(j - 1, 2) = nm

                    ' Moving CurrentRowIndex before throwing leaves the offending row highlighted
                    ' when the message appears.
                    If nm.Trim.Length = 0 Then
                        DataGrid2.CurrentRowIndex = j - 1
                        Throw New Exception("Los nombres de las columnas no pueden estar vacios")
                    End If

                    If ModFunciones.isReservedName(nm.Trim) Then
                        DataGrid2.CurrentRowIndex = j - 1
                        Throw New Exception("El nombre de la columna '" + nm.Trim + "' es reservado. Por favor cambielo")
                    End If

                    listOfCols = listOfCols + nm.Trim + ","
                    includedRows.Add(j - 1)

                    ' Only included rows can count as keys. A row marked SI but set to No Incluir
                    ' adds nothing to totalKeyCols.
                    Dim isKey As String = DataGrid2(j - 1, 4).ToString.Trim
                    If isKey = "SI" Then
                        totalKeyCols = totalKeyCols + 1
                        listOfKeyCols = listOfKeyCols + nm.Trim + ","
                    End If
                    
                End If
            Next

            If found < 1 Then
                Throw New Exception("Debe incluir por lo menos una columna")
            End If

            If totalKeyCols < 1 Then
                Throw New Exception("Debe incluir por lo menos una columna llave")
            End If

            ' Both lists end with a comma, so Split always leaves an empty last element. For
            ' example, "A,B,A," gives {"A","B","A",""}, length 4.
            listOfColsArray = listOfCols.Split(",")
            keyColNames = listOfKeyCols.Split(",")

            ' The loops compare positions j-1 and i-1 up to Length-2, so the trailing empty
            ' element is never compared. With {"A","B","A",""}, j=1 and i=3 compares "A" with "A",
            ' and includedRows(0) becomes the highlighted row.
            For j = 1 To listOfColsArray.Length - 1
                Dim i As Integer
                For i = j + 1 To listOfColsArray.Length - 1
                    If listOfColsArray(j - 1).ToUpper = listOfColsArray(i - 1).ToUpper Then
                        DataGrid2.CurrentRowIndex = includedRows(j - 1)
                        MessageBox.Show("El nombre de la columna '" + listOfColsArray(j - 1) + "' esta repetido. Por favor cambielo", "Aviso")
                        Return False
                    End If
                Next
            Next

            gotSelection = False

            Dim rows As Integer = DataGrid1.DataSource.count
            For j = 1 To rows
                If DataGrid1.IsSelected(j - 1) Then
                    gotSelection = True
                    Exit For
                End If
            Next

            ' When nothing is selected, or row limiting is off (allowRowSelection 0), every
            ' preview row is selected, so by default the whole sheet counts as chosen.
            If Not gotSelection Or allowRowSelection = 0 Then
                Dim rows1 As Integer = DataGrid1.DataSource.count
                For j = 1 To rows1
                    DataGrid1.Select(j - 1)
                Next
            End If

            Return True

        Catch ex As Exception
            ' Rethrown so the step-3 handler shows the message and keeps the page.
            Throw ex
        Finally
            Cursor = Cursors.Default
        End Try
    End Function

    Private Sub saveConfObject(ByVal bookCode As Integer, ByVal templateCode As Integer, ByVal includedColumns() As Integer)
        Try
            ' An upper bound of Count-1 gives exactly Count elements, one per grid row.
            Dim incCol(CInt(DataGrid2.DataSource.Count - 1)) As String
            Dim colName(CInt(DataGrid2.DataSource.Count - 1)) As String
            Dim colType(CInt(DataGrid2.DataSource.Count - 1)) As String
            Dim origName(CInt(DataGrid2.DataSource.Count - 1)) As String
            Dim iKey(CInt(DataGrid2.DataSource.Count - 1)) As String
            Dim i As Integer
            Dim t As String

            ConfObject.BookName = txtTemplate.Text.Trim
            ConfObject.bookCode = bookCode
            ConfObject.templateCode = templateCode
            ConfObject.lastFileImported = txtFileName.Text.Trim
            ConfObject.lastImportDate = Now
            ConfObject.WorkSheetName = lstSheet.Items(lstSheet.SelectedIndex).ToString()
            ' ColumnCode holds only the included row positions; for example {0,2} when the first
            ' and third columns were included.
            ConfObject.ColumnCode = includedColumns

            For i = 1 To DataGrid2.DataSource.Count
                If DataGrid2.Item(i - 1, 1).ToString() = "Incluir" Then
                    incCol(i - 1) = "I"
                Else
                    incCol(i - 1) = "N"
                End If
                colName(i - 1) = DataGrid2.Item(i - 1, 2).ToString.Trim
                t = DataGrid2.Item(i - 1, 3).ToString

                ' Any Tipo other than the three tested, including "???" from getNextTypeValue, is
                ' stored as F, the Fecha code.
                If t = "Clave" Then
                    colType(i - 1) = "C"
                ElseIf t = "Numero" Then
                    colType(i - 1) = "N"
                ElseIf t = "Texto" Then
                    colType(i - 1) = "T"
                Else
                    colType(i - 1) = "F"
                End If
                iKey(i - 1) = DataGrid2.Item(i - 1, 4).ToString()
                origName(i - 1) = DataGrid2.Item(i - 1, 0).ToString.Trim
            Next

            ConfObject.ColumnName = colName
            ConfObject.ColumnType = colType
            ConfObject.IncludeColumn = incCol
            ConfObject.KeyColumn = iKey
            ConfObject.OriginalName = origName

            ' This is called only after CreateBookStructure succeeds, so bookCode and templateCode
            ' refer to records that already exist.
            ConfObject.saveConf()

        Catch ex As Exception
            MessageBox.Show("Error en SaveConfObject: " + ex.Message + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Picks a size from the count: under 100 gives 2, 100 to 999 gives 100, and 1000 or more gives
    ''' 500. For example, 250 returns 100.
    ''' </summary>
    Private Function getBatchLength(ByVal count As Integer) As Integer
        If count < 100 Then
            Return 2
        ElseIf count < 1000 Then
            Return 100
        Else
            Return 500
        End If
    End Function


    ''' <summary>
    ''' Step-1 checks run in order: book name, name not already used, file name, file exists,
    ''' format. Then the sheets are loaded into ds. Any failure throws, and
    ''' Paso1WizardPage_PageValidating turns it into a blocked page and a message.
    ''' </summary>
    Private Sub performStep1()
        Dim searchId As Long
        Try
            If txtTemplate.Text.Trim.Length = 0 Then
                Throw New Exception("Por favor especifique el nombre del Book Virtual a crear")
            End If

            Dim bloque As New CLS_BLOQUE
            Dim mBase As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book()
            ' The name is rejected only when ChkifBookExists is true and GetPlantillabyNombre also
            ' returns a positive value.
            If mBase.ChkifBookExists(txtTemplate.Text.Trim) Then

                If bloque.GetPlantillabyNombre(txtTemplate.Text.Trim()) > 0 Then

                    Throw New Exception("El nombre del Book ya esta siendo usado, favor de elegir otro nombre.")

                End If

            End If


            If txtFileName.Text.Trim.Length = 0 Then
                Throw New Exception("Por favor especifique el nombre del archivo a utilizar")
            End If

            ' searchId is required by ValidaArchivoExista's signature; its value is not used
            ' afterwards.
            If Not ValidaArchivoExista(txtFileName, searchId) Then
                txtFileName.Focus()
                Throw New Exception("No es posible continuar sin un archivo existente")
            End If


            If Not isValidExcelOrDbfFile(txtFileName.Text.Trim) Then
                Throw New Exception("El archivo especificado no tiene un formato valido")
            End If

            ' Turning saved settings off before loading means step 2 always starts from the first
            ' sheet and default column settings.
            useConfObject = False
            loadWorkSheets(ds, txtFileName.Text.Trim)

            lstSheet.Focus()

        Catch r As Exception
            Throw r
        End Try
    End Sub
    
    ''' <summary>
    ''' Opens the help-selection dialog for one of the txtHelp boxes, reached late-bound through
    ''' sender. The box's Tag holds the help id and its Text the description. A non-numeric Tag
    ''' makes CInt throw, which ends up in the message below.
    ''' </summary>
    Private Sub configureHelp(ByVal sender As Object)
        Try
            Using dlg As New MINETRA.WinForms.eBook.Forms.xEBC140012
                With dlg
                    If sender.Tag IsNot Nothing Then
                        .CurrentHelp = CInt(sender.Tag)
                    End If

                    If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                        If .SelectedHelp IsNot Nothing Then
                            ' Tag and Text change only on OK with a selection, so cancelling
                            ' leaves the previous choice intact.
                            sender.Tag = .SelectedHelp.Id
                            sender.Text = .SelectedHelp.Description
                        End If
                    End If
                End With
            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("configureHelp: {0}", ex.Message))
        End Try
    End Sub
    
    ''' <summary>
    ''' Shows an F4 lookup over every common template and copies the chosen description and ID_DOC
    ''' into txtSourceCommon.
    ''' </summary>
    Private Sub TemplateHelp()
        Dim Datos As New DataTable
        Try
            Cursor = Cursors.WaitCursor



            Datos = MINETRA.CoreFoundation.eBook _
            .CLS_EXCEL_IMPORT_LIST.getAllCommonTemplatesList()


            Dim nfilaSelect As DataRow
            ' The current text is passed in as the starting filter; Nothing comes back when the
            ' user makes no choice.
            nfilaSelect = Funciones.ayudaF4x_(Datos, txtSourceCommon.Text, "Ayuda de Plantillas", "desc_doc", "Descripcion", "", "", "", "", "", "")

            If Not nfilaSelect Is Nothing Then

                ' Text must be set before Tag, because txtSourceCommon_TextChanged clears Tag on
                ' every text change. Reversing these two lines would always leave Tag empty.
                txtSourceCommon.Text = nfilaSelect.Item("DESC_DOC").ToString.Trim
                txtSourceCommon.Tag = nfilaSelect.Item("ID_DOC").ToString.Trim


            End If

        Catch ex As Exception
            MessageBox.Show("Error en funcion TemplateHelp: " + ex.Message, "Aviso")
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub
    
    ''' <summary>
    ''' Builds one SQL batch that creates dbENCV&lt;block&gt; from sqlCamposENC plus one nullable
    ''' column per included row, and dbDETV&lt;block&gt; from sqlCamposDET. The batch then sets
    ''' FOL_ACT to 1 and registers both tables in dbMAESTRA. Returns 0 after the batch runs, or -1
    ''' after showing any exception.
    ''' </summary>
    Private Function CreateBookStructure(ByRef book As CLS_BLOQUE, _
                                ByVal templateCode As Integer, _
                                ByRef totalIncludedColumns As Integer, _
                                ByRef totalColumns As Integer, ByRef includedColumns() As Integer, _
                                ByRef insertFields As String, ByRef includedTypes() As String) As Integer


        Dim insert As Integer = 0
        Dim includedCount As Integer = 0


        Try
            Dim sqlStr As String
            Dim bloc As Integer
            Dim i As Integer
            Dim dbfName As String
            Dim v As String

            Dim sqlType As String = ""

            bloc = book.CVE_BLOQ

            ' 1. CREAR FORMA
            sqlStr = "CREATE TABLE dbENCV" & bloc & " (" & book.sqlCamposENC

            ' Localizar selecciones del User (Columnas a incluir)
            For i = 1 To DataGrid2.DataSource.count()
                ' Walks DataGrid2 by position: column 1 decides inclusion, column 2 supplies the
                ' field name, and column 3 supplies the type.
                v = DataGrid2(i - 1, 1).ToString.Trim
                If v = "Incluir" Then
                    ' Each included row grows both arrays by one while keeping earlier entries, so
                    ' index includedCount is the slot just added.
                    ReDim Preserve includedColumns(includedCount)
                    ReDim Preserve includedTypes(includedCount)

                    includedColumns(includedCount) = i - 1
                    dbfName = DataGrid2(i - 1, 2).ToString.Trim()
                    v = DataGrid2(i - 1, 3).ToString.Trim()

                    includedTypes(includedCount) = v

                    ' Type mapping: Clave is char(50), Texto varchar(1000), Fecha datetime and
                    ' Numero float.
                    If v = "Clave" Then
                        sqlType = "char(50)"
                    End If

                    If v = "Texto" Then
                        sqlType = "varchar(1000)"
                    End If

                    If v = "Fecha" Then
                        sqlType = "datetime"
                    End If

                    If v = "Numero" Then
                        sqlType = "float"
                    End If

                    ' The name is bracketed with any "]" doubled, and every column starts with a
                    ' comma appended after sqlCamposENC. For example, with block 42, "ID" as Clave
                    ' and "MONTO" as Numero, the text added is ",[ID] char(50) null,[MONTO] float
                    ' null".
                    sqlStr = sqlStr & ",[" & dbfName.Replace("]", "]]") & "] " & sqlType & " null"
                    insertFields = insertFields + "," + dbfName
                    includedCount = includedCount + 1
                End If
            Next

            ' totalColumns counts every grid row, included or not. totalIncludedColumns counts
            ' only those added to the header table.
            sqlStr = sqlStr & ");"
            totalIncludedColumns = includedCount
            totalColumns = DataGrid2.DataSource.count()

            ' 2. CREAR DETALLE
            sqlStr = sqlStr & "CREATE TABLE dbDETV" & bloc & " (" & _
                        book.sqlCamposDET & ");"

            sqlStr = sqlStr & "UPDATE dbCONF_BLOQ set FOL_ACT=1 Where cve_bloq=" & bloc & ";"

            ' Links the block to the template id passed in and records both generated table names,
            ' for example 'dbENCV42' and 'dbDETV42'.
            sqlStr = sqlStr & "insert into dbMAESTRA (cve_bloq,id_doc,tab_enc,tab_det) values " & _
                    "(" & bloc & "," & templateCode & ",'dbENCV" & bloc & "','dbDETV" & bloc & "');"

            ' All statements run in one call. The affected-row count is kept but not checked; only
            ' an exception produces -1.
            insert = SqlHelper.ExecuteNonQuery(sqlStr, CONFIG.SystemConnectionString)
            Return 0

        Catch ex As Exception
            MessageBox.Show("Error en CreateBookStructure: " + ex.Message)
            Return -1
        End Try


    End Function

    ''' <summary>
    ''' Asks the user for a file. An empty result means the dialog was cancelled, and focus returns
    ''' to the text box.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim fileName As String
        Dim length As Integer

        fileName = CLS_EXCEL_SUPPORT.getFileNameFromUser("", "")
        length = fileName.Length
        If length = 0 Then
            txtFileName.Focus()

        Else
            txtFileName.Text = fileName
            ' Paths longer than 50 characters only get a notice. Only paths within the limit are
            ' format-checked, and an invalid one is cleared.
            txtFileName.Properties.MaxLength = 50

            'si la ruta de archivo cabe en el control...
            If (txtFileName.Properties.MaxLength >= length) Then
                If Not CLS_EXCEL_SUPPORT.isValidExcelOrDbfFile(txtFileName.Text.Trim) Then
                    txtFileName.Text = ""
                    MessageBox.Show("El archivo especificado no tiene un formato valido")
                    Exit Sub
                End If

                'Else de si la ruta de archivo cabe en el control...
            Else
                MessageBox.Show("La ruta del archivo se excedió el número máximo de caracteres perimitidos.", "Aviso", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End If

    End Sub

    ''' <summary>
    ''' The form cannot be used without a configured book id; when getBookId returns zero or less
    ''' the form is disposed right after load.
    ''' </summary>
    Private Sub frmFileVirtualBook_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FormNameBarStaticItem.Caption = Name

        txtTemplate.Tag = ""

        Dim id As Integer

        id = CLS_CONFIGIMPORTEXCEL.getBookId
        If id <= 0 Then
            MessageBox.Show("El sistema no esta configurado para usar esta opcion", "Aviso")
            Me.Dispose()
            Return
        End If


    End Sub
#Region "Menus contextuales"

    ''' <summary>
    ''' One handler serves the four type menu items. The item's caption becomes the cell value, so
    ''' captions must match the texts CreateBookStructure and saveConfObject compare against. The
    ''' editing TextBox is updated too, so the visible text matches the cell.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click, _
        MenuItem4.Click, MenuItem3.Click, MenuItem2.Click
        DataGrid2(DataGrid2.CurrentRowIndex, DataGrid2.CurrentCell.ColumnNumber) = DirectCast(sender, MenuItem).Text
        TextboxColumn(DataGrid2.CurrentCell.ColumnNumber).TextBox.Text = DirectCast(sender, MenuItem).Text
    End Sub

    ''' <summary>
    ''' Same as the handler above, for the two include/exclude items. TextboxColumn is indexed by
    ''' the current grid column, which relies on style order matching column order.
    ''' </summary>
    Private Sub MenuItem5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem5.Click, _
        MenuItem6.Click
        DataGrid2(DataGrid2.CurrentRowIndex, DataGrid2.CurrentCell.ColumnNumber) = DirectCast(sender, MenuItem).Text
        TextboxColumn(DataGrid2.CurrentCell.ColumnNumber).TextBox.Text = DirectCast(sender, MenuItem).Text
    End Sub

    ''' <summary>
    ''' Letter keys set a Tipo value directly and Space cycles it. Whatever key was pressed, the
    ''' TextBox text is then committed to the grid cell, so the cell and the editor always agree.
    ''' </summary>
    Private Sub typeColumn_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = System.Windows.Forms.Keys.C Then
            sender.text = "Clave"
        End If

        If e.KeyCode = System.Windows.Forms.Keys.F Then
            sender.text = "Fecha"
        End If

        If e.KeyCode = System.Windows.Forms.Keys.N Then
            sender.text = "Numero"
        End If

        If e.KeyCode = System.Windows.Forms.Keys.T Then
            sender.text = "Texto"
        End If

        ' Space reads the committed cell, which matches the TextBox because every key press writes
        ' the text back.
        If e.KeyCode = Keys.Space Then
            sender.text = getNextTypeValue(DataGrid2.CurrentCell)
        End If

        DataGrid2(DataGrid2.CurrentRowIndex, DataGrid2.CurrentCell.ColumnNumber) = sender.Text

    End Sub

    ''' <summary>
    ''' S and N set SI or NO, Space toggles, and every key press commits the TextBox text to the
    ''' cell.
    ''' </summary>
    Private Sub keyColumn_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = System.Windows.Forms.Keys.S Then
            sender.text = "SI"
        End If

        If e.KeyCode = System.Windows.Forms.Keys.N Then
            sender.text = "NO"
        End If

        If e.KeyCode = Keys.Space Then
            sender.text = getNextKeyValue(DataGrid2.CurrentCell)
        End If

        DataGrid2(DataGrid2.CurrentRowIndex, DataGrid2.CurrentCell.ColumnNumber) = sender.Text

    End Sub

    Private Sub IncColumn_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = System.Windows.Forms.Keys.I Then
            sender.text = "Incluir"
        End If

        If e.KeyCode = System.Windows.Forms.Keys.N Then
            sender.text = "No Incluir"
        End If

        If e.KeyCode = Keys.Space Then
            sender.text = getNextIncValue(DataGrid2.CurrentCell)
        End If

        DataGrid2(DataGrid2.CurrentRowIndex, DataGrid2.CurrentCell.ColumnNumber) = sender.Text

    End Sub

    ''' <summary>
    ''' Shared Leave handler for the three read-only editing columns; it hides the editor TextBox
    ''' once focus moves away.
    ''' </summary>
    Private Sub IncColumn_LEAVE(ByVal sender As Object, ByVal e As System.EventArgs)
        sender.hide()
    End Sub

    Private Sub DataGrid2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.GotFocus
        SetProgramMessage("Puede cambiar los valores de la columna 'Incluir' y 'Tipo' con Barra Espaciadora o Boton Derecho del Mouse")
    End Sub

#End Region

    ''' <summary>
    ''' The row-limiting hint appears only when allowRowSelection is 1; otherwise the status text is
    ''' cleared.
    ''' </summary>
    Private Sub DataGrid1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.GotFocus
        If allowRowSelection = 1 Then
            SetProgramMessage("Puede limitar el rango de renglones seleccionando solamente aquellos que desea incluir en la importacion")
        Else
            SetProgramMessage("")
        End If
    End Sub

    Private Sub DataGrid2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.LostFocus
        SetProgramMessage("")
    End Sub

    Private Sub DataGrid1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.LostFocus
        SetProgramMessage("")
    End Sub

    Private Sub txtFileName_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
            Handles txtFileName.KeyUp
        If e.KeyCode = Keys.F4 Then
            btnBrowse_Click(sender, e)
        End If
    End Sub

    Private Sub txtFileName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles txtFileName.GotFocus
        SetProgramMessage("Presione boton 'Examinar' o F4 para ayuda en seleccion de archivos")
    End Sub

    Private Sub txtFileName_lostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.LostFocus
        SetProgramMessage("")
    End Sub

    Private Sub btnBrowse_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.GotFocus
        SetProgramMessage("")
    End Sub

    Private Sub btnContinuar1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        SetProgramMessage("")
    End Sub

    ''' <summary>
    ''' On the first activation only, creating an empty workbook checks that the spreadsheet library
    ''' can load. If it cannot, the user is told to install the DLL and the form is disposed.
    ''' </summary>
    Private Sub frmFileVirtualBook_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If inicio Then
            inicio = False
            Cursor = Cursors.WaitCursor
            Try
                Dim book As IWorkbook
                book = Factory.GetWorkbook()
            Catch ex As Exception
                MessageBox.Show("Para utilizar esta opcion se requiere instalar un archivo DLL." & vbCrLf & _
                                "Por favor descarguelo de la pagina de internet de Minetra, en la seccion 'Descargas'", "Aviso")
                Me.Dispose()
            Finally
                Cursor = Cursors.Default
            End Try

            txtFileName.Text = ""
            Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Escape closes the wizard by disposing the form; nothing is saved.
    ''' </summary>
    Private Sub frmFileVirtualBook_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Dispose()
        End If
    End Sub
    Private Sub lstSheet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSheet.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Double-clicking a sheet builds the column grid directly, the same way advancing from step 2
    ''' does.
    ''' </summary>
    Private Sub lstSheet_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSheet.DoubleClick

        If readWorkSheet(ds) Then
            DataGrid2.Focus()
        End If

    End Sub

    Private Sub txtFileName_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileName.DoubleClick
        btnBrowse_Click(sender, e)
    End Sub

    Private Sub txtTemplate_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTemplate.GotFocus
        SetProgramMessage("Capture Nombre de Book Virtual a crear")
    End Sub

    Private Sub txtTemplate_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTemplate.LostFocus
        SetProgramMessage("")
    End Sub

    ''' <summary>
    ''' Runs the same file checks as step 1, then opens the file in an external program so the user
    ''' can edit it before continuing.
    ''' </summary>
    Private Sub btnViewFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnViewFile.Click
        Dim searchId As Long
        If txtFileName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor especifique el nombre del archivo Excel o DBF a visualizar")
            txtFileName.Focus()
            Exit Sub
        End If

        If Not ValidaArchivoExista(txtFileName, searchId) Then
            Exit Sub
        End If

        If Not isValidExcelOrDbfFile(txtFileName.Text.Trim) Then
            MessageBox.Show("El archivo especificado no tiene un formato valido. Debe ser Excel 97-2003 o DBF")
            Exit Sub
        End If

        MessageBox.Show("A continuacion se abrira el archivo de Excel o DBF." + vbCrLf + _
                        "Si requiere hacer modificaciones no olvide salvarlas y cerrar Excel o el programa que este usando." & vbCrLf & _
                        "Al terminar presione el boton 'Continuar'", "Aviso")
        showExcelFile(txtFileName.Text.Trim)

    End Sub

    ''' <summary>
    ''' The view button is usable only when the file name is not blank.
    ''' </summary>
    Private Sub txtFileName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        If txtFileName.Text.Trim.Length = 0 Then
            btnViewFile.Enabled = False
        Else
            btnViewFile.Enabled = True
        End If
    End Sub
    Private Sub txtHelpX_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
       Handles txtHelp1.GotFocus, txtHelp2.GotFocus, txtHelp3.GotFocus, txtHelp4.GotFocus, txtHelp5.GotFocus
        SetProgramMessage("Presione F4 para ayuda")
    End Sub

    Private Sub txtHelpX_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles txtHelp1.LostFocus, txtHelp2.LostFocus, txtHelp3.LostFocus, txtHelp4.LostFocus, txtHelp5.LostFocus
        SetProgramMessage("")
    End Sub

    Private Sub txtHelpX_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles txtHelp1.KeyDown, txtHelp2.KeyDown, txtHelp3.KeyDown, txtHelp4.KeyDown, txtHelp5.KeyDown
        If e.KeyCode = Keys.F4 Then
            configureHelp(sender)
        End If
    End Sub

    Private Sub txtHelpX_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles txtHelp1.DoubleClick, txtHelp2.DoubleClick, txtHelp3.DoubleClick, txtHelp4.DoubleClick, txtHelp5.DoubleClick
        configureHelp(sender)
    End Sub

    ''' <summary>
    ''' Control characters pass and all printable characters are swallowed, so these boxes change
    ''' only through configureHelp.
    ''' </summary>
    Private Sub txtHelpX_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles txtHelp1.KeyPress, txtHelp2.KeyPress, txtHelp3.KeyPress, txtHelp4.KeyPress, txtHelp5.KeyPress
        If Char.IsControl(e.KeyChar) Then
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Any text change clears the stored template id, so an id never stays paired with text it did
    ''' not come from.
    ''' </summary>
    Private Sub txtSourceCommon_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSourceCommon.TextChanged
        sender.tag = ""
    End Sub

    Private Sub txtSourceCommon_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSourceCommon.KeyDown
        If e.KeyCode = Keys.F4 Then
            TemplateHelp()
        End If
    End Sub

    Private Sub txtSourceCommon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSourceCommon.DoubleClick
        TemplateHelp()
    End Sub

    ''' <summary>
    ''' Printable characters and Backspace are both blocked, so the text changes only through
    ''' TemplateHelp.
    ''' </summary>
    Private Sub txtSourceCommon_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSourceCommon.KeyPress
        If Char.IsControl(e.KeyChar) Then
            If e.KeyChar = ChrW(Keys.Back) Then
                e.Handled = True
            End If
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtSourceCommon_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSourceCommon.GotFocus
        SetProgramMessage("Presione F4 para obtener ayuda")
    End Sub

    Private Sub txtSourceCommon_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSourceCommon.LostFocus
        SetProgramMessage("")
    End Sub

    ''' <summary>
    ''' Validation runs only when moving forward. Any exception from performStep1 sets Valid to
    ''' False and is shown, so the wizard stays on step 1.
    ''' </summary>
    Private Sub Paso1WizardPage_PageValidating(ByVal sender As System.Object, ByVal e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles Paso1WizardPage.PageValidating
        Try
            If e.Direction = Direction.Forward Then
                Cursor = Cursors.Default
                performStep1()
            End If
        Catch ex As Exception
            e.Valid = False
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Moving forward builds the column grid from the selected sheet; a read error keeps the wizard
    ''' on step 2.
    ''' </summary>
    Private Sub Paso2WizardPage_PageValidating(ByVal sender As System.Object, ByVal e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles Paso2WizardPage.PageValidating
        Try


            If e.Direction = Direction.Forward Then          'Ir hacia adelante en Wizard


                If readWorkSheet(ds) Then
                    DataGrid2.Focus()
                End If

            End If
        Catch ex As Exception
            e.Valid = False
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Step 3 never advances the wizard. Either validation fails and the page stays, or the book is
    ''' created, the follow-up dialog runs, and this form is disposed.
    ''' </summary>
    Private Sub Paso3WizardPage_PageValidating(ByVal sender As System.Object, ByVal e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles Paso3WizardPage.PageValidating
        
        Try
            Dim retVal As Integer
            Dim cve_bloq As Integer

            If e.Direction = Direction.Forward Then          'Ir hacia adelante en Wizard
                e.Valid = False ' leaves the page only by closing the form once the book is made

                ' validateGrid returns False for duplicate names and throws for the other
                ' problems, so generateVirtualBook runs only with a checked grid and a filled
                ' keyColNames.
                If validateGrid() Then
                    retVal = generateVirtualBook(cve_bloq)
                    ' generateVirtualBook returns only 0 or -1, so the dialog opens only on
                    ' success. cve_bloq receives the template id through the ByRef parameter, and
                    ' that value is what the dialog gets.
                    If retVal >= 0 Then
                        Dim dlg As New MINETRA.WinForms.eBook.Forms.xEBC100013(cve_bloq)
                        dlg.esVirtual = True
                        dlg.ShowDialog()
                        dlg.Dispose()
                        Me.Dispose()
                    End If
                End If
            End If
        Catch ex As Exception
            e.Valid = False
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

End Class
