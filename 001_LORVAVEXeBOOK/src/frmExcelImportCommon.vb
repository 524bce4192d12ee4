' Imports a spreadsheet (Excel 97-2003 or DBF) into a book, either a new one built from a common
' template or an existing one. btnImport_Click drives the import. loadSheet and getRawDataTable
' read the first sheet into rawDataTable and DataGrid1. CLS_EXCEL_SUPPORT.performCalcs fills
' DataGrid2 with one definition row per column, holding the source column, action, name and type.
' validateBookName then checks the input. For a new book, CreateBookStructure inserts the book,
' its controls and its dbENC/dbDET tables; for an existing book, fields are matched by name.
' storeRows writes the rows in one transaction. Selected ids travel in the Tag of txtBook,
' txtTemplate and txtField1-5, and the TextChanged handlers clear a Tag whenever its text changes.
' ConfBook must be set in Load, and TemplatePrefix in TemplateHelp, before book names can be
' built.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Runtime.InteropServices
Imports LORVAVEX.Interop
Imports SpreadsheetGear
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.IncludeClases
Imports LORVAVEX.PROCNASA.DataAccess


Partial Public Class frmExcelImportCommon
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Current sheet as a table of formatted text cells. loadSheet resets it to Nothing first, so
    ''' after a failed read it is Nothing rather than a previous file's sheet.
    ''' </summary>
    Dim rawDataTable As DataTable

    ''' <summary>
    ''' Trimmed name parts copied from the book chosen in BookHelp.
    ''' </summary>
    Private partialName1 As String
    Private partialName2 As String
    Private partialName3 As String
    Private partialName4 As String
    Private partialName5 As String

    ''' <summary>
    ''' Book id read from the import configuration in Load; a value of zero or less closes the form.
    ''' </summary>
    Private ConfBook As Integer
    ''' <summary>
    ''' Prefix of the chosen common template, set by TemplateHelp; every generated book name starts
    ''' with it.
    ''' </summary>
    Private TemplatePrefix As String

    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
    Friend WithEvents DataGrid2 As System.Windows.Forms.DataGrid
    Friend WithEvents txtBookName As System.Windows.Forms.TextBox
    Friend WithEvents lblNotice4 As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents lblNotice1 As System.Windows.Forms.Label
    Friend WithEvents txtField5 As System.Windows.Forms.TextBox
    Friend WithEvents txtField4 As System.Windows.Forms.TextBox
    Friend WithEvents txtField3 As System.Windows.Forms.TextBox
    Friend WithEvents txtField2 As System.Windows.Forms.TextBox
    Friend WithEvents txtField1 As System.Windows.Forms.TextBox
    Friend WithEvents lblField5 As System.Windows.Forms.Label
    Friend WithEvents lblField4 As System.Windows.Forms.Label
    Friend WithEvents lblField3 As System.Windows.Forms.Label
    Friend WithEvents lblField2 As System.Windows.Forms.Label
    Friend WithEvents lblField1 As System.Windows.Forms.Label
    Friend WithEvents grpAdditionalInfo As System.Windows.Forms.GroupBox
    Friend WithEvents grpAction As System.Windows.Forms.GroupBox
    Friend WithEvents rdoNewBook As System.Windows.Forms.RadioButton
    Friend WithEvents chkApplyZap As System.Windows.Forms.CheckBox
    Friend WithEvents txtBook As System.Windows.Forms.TextBox
    Friend WithEvents lblBook As System.Windows.Forms.Label
    Friend WithEvents txtTemplate As System.Windows.Forms.TextBox
    Friend WithEvents lblTemplate As System.Windows.Forms.Label
    Friend WithEvents btnViewFile As System.Windows.Forms.Button

    ''' <summary>
    ''' The cursor is restored in Finally. On an error, such as an unreadable file or an index past
    ''' the last sheet, a message is shown and rawDataTable keeps its previous value.
    ''' </summary>
    Private Sub getRawDataTable(ByVal fileName As String, ByVal selectedIndex As Integer)

        Dim myWorkBook As SpreadsheetGear.IWorkbook
        Try
            Me.Cursor = Cursors.WaitCursor
            myWorkBook = SpreadsheetGear.Factory.GetWorkbook(fileName)

            Dim theDataSet As System.Data.DataSet

            ' FormattedText gives each cell as it is displayed, so cellValue has to parse numbers
            ' and dates later. AllowDuplicateColumnNames lets sheets with repeated headers load.
            theDataSet = myWorkBook.GetDataSet(SpreadsheetGear.Data.GetDataFlags.AllowDuplicateColumnNames Or SpreadsheetGear.Data.GetDataFlags.FormattedText)
            ' selectedIndex picks a sheet by position; loadSheet passes 0, the first sheet.
            rawDataTable = theDataSet.Tables(selectedIndex)

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            MessageBox.Show("Error en funcion getRawDataTable: " & ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try


    End Sub

    Private Sub txtFieldX_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The book name is TemplatePrefix plus each prompt cut or padded to four characters. With
        ' prefix "P", fields "North" and "X" and three empty ones, the result is "P" & "Nort" & "X
        ' " followed by twelve spaces.
        txtBookName.Text = Me.TemplatePrefix & getNormalizedString(Me.txtField1.Text.Trim) & getNormalizedString(Me.txtField2.Text.Trim) & getNormalizedString(Me.txtField3.Text.Trim) & getNormalizedString(Me.txtField4.Text.Trim) & getNormalizedString(Me.txtField5.Text.Trim)
    End Sub
    ''' <summary>
    ''' Returns the new book id from book.insert, a value of zero or less when the insert fails, or
    ''' -1 on an exception. Through ByRef it also returns: the DataGrid2 row indices of included
    ''' columns, in grid order; their types; the count of included columns; the total definition
    ''' rows; and insertFields, a list of names each preceded by a comma.
    ''' </summary>
    Private Function CreateBookStructure( _
                                         ByRef book As MINETRA.CoreFoundation.eBook.CLS_BLOQUE, _
                                         ByVal templateCode As Integer, _
                                         ByRef totalIncludedColumns As Integer, _
                                         ByRef totalColumns As Integer, _
                                         ByRef includedColumns() As Integer, _
                                         ByRef insertFields As String, _
                                         ByRef includedTypes() As String _
                                         ) As Integer
        Dim cant As Integer
        Dim sqlstring As String
        Dim res As Integer

        ' Control layout: the first control is placed at (5,5). Each next one goes 20 lower
        ' (xStep), and after every ten (nCtrlsPerColumn) layout moves 240 to the right (yStep) and
        ' back to y=5.
        Dim xCtrl As Integer = 5, yCtrl As Integer = 5
        Dim i As Integer, j As Integer, k As Integer

        Dim xStep As Integer = 20, yStep As Integer = 240
        Dim iT As Integer = 0, iTotal As Integer = 0, nCtrlsPerColumn As Integer = 10
        Dim iterator As Integer = 0
        Dim Letra As String = "", iCalc As Integer = 0, CtrlWidth As Integer = 112
        Dim sN As String, sT As String
        Dim sTipoDato As String = ""
        Try
            'Creamos el book
            book.CVE_DOC = templateCode
            book.DES_BLOQ = Me.txtBookName.Text.Trim
            book.EXCEL = True
            book.partialName1 = getNormalizedString(Me.txtField1.Text.Trim)
            book.partialName2 = getNormalizedString(Me.txtField2.Text.Trim)
            book.partialName3 = getNormalizedString(Me.txtField3.Text.Trim)
            book.partialName4 = getNormalizedString(Me.txtField4.Text.Trim)
            book.partialName5 = getNormalizedString(Me.txtField5.Text.Trim)
            ' The returned id also names the tables created below, for example 42 gives dbENC42
            ' and dbDET42.
            res = book.insert
            If res <= 0 Then
                MessageBox.Show("Ocurrio un error al tratar de importar el archivo (Insercion de Book)", "Aviso")
                Return res
            End If

            ' PASO 2'. LEER CONFIGURACION DE IMPORTACION PARA CREAR CONTROLES!!
            i = xCtrl : j = yCtrl

            ' Only rows whose action is "Incluir" become controls; column 2 holds the name and
            ' column 3 the type.
            For iT = 1 To Me.DataGrid2.DataSource.count '(1 en adelante para omitir leyenda)
                'check action
                If Me.DataGrid2.Item(iT - 1, 1).ToString.Trim = "Incluir" Then
                    iTotal = iTotal + 1
                    sN = Me.DataGrid2.Item(iT - 1, 2).ToString.Trim
                    sT = Me.DataGrid2.Item(iT - 1, 3).ToString.Trim

                    Dim ctrl As New CLS_ControlBase
                    With ctrl
                        .TipoCampo = sT.Trim.ToUpper
                        .ID_Plantilla = templateCode
                        .Descripcion = sN.Trim.ToLower
                        .Location = New Point(i, j)
                        .TabIndex = iterator
                        .Width = CtrlWidth
                        .Nombre = sN
                        ' TipoCampo was upper-cased above, so "Numero" matches. Numeric controls
                        ' get successive letters from getNextLetter, starting from an empty
                        ' string, and calculation order 0, 1, 2 and so on.
                        If .TipoCampo.Trim = "NUMERO" Then
                            Letra = CLS_EXCEL_SUPPORT.getNextLetter(Letra)
                            .Letra = Letra
                            .OrdenCalculo = iCalc
                            iCalc = iCalc + 1
                        End If
                        .Insert()
                    End With

                    ' Tab indexes step by four: 0, 4, 8.
                    iterator = iterator + 4

                    'Acomodo de controles
                    If iTotal Mod nCtrlsPerColumn = 0 Then
                        j = yCtrl
                        i = i + yStep
                    Else
                        j = j + xStep
                    End If

                    ctrl = Nothing
                End If
            Next

            ' PASO 3. Crear tablas (Desde Excel)

            sqlstring = "CREATE TABLE dbENC" & res & " (" & book.sqlCamposENC

            ' Second pass over the same included rows, in the same order, so includedColumns and
            ' includedTypes line up with the controls created above.
            For iT = 1 To Me.DataGrid2.DataSource.count '(1 en adelante para omitir leyenda)
                'check action
                If Me.DataGrid2.Item(iT - 1, 1).ToString.Trim = "Incluir" Then

                    ' The arrays grow one slot per included column; cant is both the next index
                    ' and the final count.
                    ReDim Preserve includedColumns(cant)
                    ReDim Preserve includedTypes(cant)

                    includedColumns(cant) = iT - 1

                    sN = Me.DataGrid2.Item(iT - 1, 2).ToString.Trim
                    sT = Me.DataGrid2.Item(iT - 1, 3).ToString.Trim

                    includedTypes(cant) = sT

                    ' Type names match exactly and are case-sensitive here, unlike the upper-cased
                    ' test above.
                    If sT = "Clave" Then sTipoDato = "char(50)"
                    If sT = "Texto" Then sTipoDato = "varchar(1000)"
                    If sT = "Fecha" Then sTipoDato = "datetime"
                    If sT = "Numero" Then sTipoDato = "float"

                    ' Each name is bracketed with any ] doubled, so "a]b" becomes [a]]b], and
                    ' every column allows nulls.
                    sqlstring = sqlstring & ",[" & sN.Replace("]", "]]") & "] " & sTipoDato & " null"

                    insertFields = insertFields & "," & sN

                    cant = cant + 1
                End If
            Next

            sqlstring = sqlstring & ");"
            totalIncludedColumns = cant
            totalColumns = Me.DataGrid2.DataSource.count


            'CREACION DE TABLA DETALLE
            sqlstring &= "CREATE TABLE dbDET" & res & " (" & book.sqlCamposDET & ");"

            k = DataAccess.SqlHelper.ExecuteNonQuery(sqlstring, [GLOBAL].CONFIG.SystemConnectionString)

            Return res

        Catch ex As Exception
            MessageBox.Show("Error en CreateBookStructure: " & ex.Message)
            Return -1
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Refreshes which of the template and book inputs are enabled, then moves focus to the book
    ''' box.
    ''' </summary>
    Private Sub rdoUpdateBook_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        setInputFields()
        Me.txtBook.Focus()
    End Sub

    Private Sub rdoUpdateBookX_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        setInputFields()
    End Sub

    ''' <summary>
    ''' Zap, which empties the table before import, applies only to an existing book. A new book
    ''' takes a template and an existing one takes a book, so exactly one of the two inputs is
    ''' enabled.
    ''' </summary>
    Private Sub setInputFields()
        If rdoNewBook.Checked Then
            Me.chkApplyZap.Enabled = False
        Else
            Me.chkApplyZap.Enabled = True
        End If
        Me.grpAction.Enabled = True
        lblTemplate.Text = "Plantilla Comun a Utilizar:"

        If rdoNewBook.Checked Then
            lblTemplate.Enabled = True
            txtTemplate.Enabled = True
            lblBook.Enabled = False
            txtBook.Enabled = False
        Else
            lblTemplate.Enabled = False
            txtTemplate.Enabled = False
            lblBook.Enabled = True
            txtBook.Enabled = True
        End If
    End Sub

    Private Sub txtTemplate_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        lblNotice1.Text = "Presione F4 para ayuda en seleccion de Plantillas Comunes"
    End Sub

    Private Sub txtTemplate_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        lblNotice1.Text = ""
    End Sub

    Private Sub txtBook_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        lblNotice1.Text = "Presione F4 para ayuda en seleccion de books"
    End Sub

    Private Sub txtBook_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        lblNotice1.Text = ""
    End Sub

    ''' <summary>
    ''' Clears the stored book id whenever the text changes, so an id is kept only for text set by
    ''' BookHelp.
    ''' </summary>
    Private Sub txtBook_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        sender.tag = ""
    End Sub

    Private Sub txtBook_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.F4 Then BookHelp()
    End Sub

    ''' <summary>
    ''' The F4 help lists every book. The selected row sets the text first and the Tag after,
    ''' because setting the text clears the Tag through txtBook_TextChanged. The template id comes
    ''' from the same row.
    ''' </summary>
    Private Sub BookHelp()
        Dim dt As New DataTable
        ' Any error here is shown, and the cursor is still restored.
        Try
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            dt = CLS_EXCEL_IMPORT_LIST.getAllBookList
            Dim dr As DataRow = Funciones.ayudaF4x_(dt, Me.txtBook.Text, "Ayuda de Books", "des_bloq", "Descripcion", "", "", "", "", "", "")
            If dr Is Nothing = False Then
                txtBook.Text = dr("DES_BLOQ").ToString.Trim
                txtBook.Tag = dr("CVE_BLOQ").ToString.Trim
                txtTemplate.Tag = dr("ID_DOC").ToString.Trim

                Dim book As New CLS_BLOQUE(txtBook.Tag)
                partialName1 = book.partialName1.Trim
                partialName2 = book.partialName2.Trim
                partialName3 = book.partialName3.Trim
                partialName4 = book.partialName4.Trim
                partialName5 = book.partialName5.Trim
            End If
        Catch ex As Exception
            MessageBox.Show("Error en funcion BookHelp: " & ex.Message, "Error")
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Lists the common templates. As in BookHelp, Text is assigned before Tag. PREFIJO becomes the
    ''' prefix of new book names, and the template's prompts are loaded.
    ''' </summary>
    Private Sub TemplateHelp()
        Dim dt As New DataTable
        Try
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            dt = CLS_EXCEL_IMPORT_LIST.getAllCommonTemplatesList
            Dim dr As DataRow = Funciones.ayudaF4x_(dt, Me.txtTemplate.Text, "Ayuda de Plantillas", "desc_doc", "Descripcion", "", "", "", "", "", "")
            If dr Is Nothing = False Then
                txtTemplate.Text = dr("DESC_DOC").ToString.Trim
                txtTemplate.Tag = dr("ID_DOC").ToString.Trim
                TemplatePrefix = dr("PREFIJO").ToString.Trim

                ' Tag holds the id as a string and is converted to Integer here. A non-numeric
                ' value, or a failure to load the prompts, raises an exception that the Catch below shows.
                setConfFields(Me.ConfBook, Me.txtTemplate.Tag)
            End If
        Catch ex As Exception
            MessageBox.Show("Error en funcion TemplateHelp: " & ex.Message, "Error")
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Private Sub txtTemplate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.F4 Then TemplateHelp()

    End Sub

    Private Sub txtBook_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        BookHelp()
    End Sub

    Private Sub txtTemplate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        TemplateHelp()
    End Sub

    ''' <summary>
    ''' Clears all five prompts, then fills them from the template's configuration rows by ListOrder
    ''' 1 to 5. Rows with any other ListOrder are ignored, and when two rows share an order the
    ''' later one wins. The ConfBook parameter shadows the field of the same name.
    ''' </summary>
    Private Sub setConfFields(ByVal ConfBook As Integer, ByVal TemplateId As Integer)

        Dim book As New CLS_BLOQUE(ConfBook)
        Dim dt As New DataTable


        Me.lblField1.Text = ""
        Me.txtField1.Tag = ""
        Me.txtField1.Text = ""

        Me.lblField2.Text = ""
        Me.txtField2.Tag = ""
        Me.txtField2.Text = ""

        Me.lblField3.Text = ""
        Me.txtField3.Tag = ""
        Me.txtField3.Text = ""

        Me.lblField4.Text = ""
        Me.txtField4.Tag = ""
        Me.txtField4.Text = ""

        Me.lblField5.Text = ""
        Me.txtField5.Tag = ""
        Me.txtField5.Text = ""

        If book Is Nothing Then Exit Sub
        dt = CLS_CONFIGIMPORTEXCEL.getConfigTable2(TemplateId)

        Try
            Me.Cursor = Cursors.WaitCursor
            Dim i As Integer
            For i = 1 To dt.Rows.Count
                ' Prompt becomes the label text and HelpId is stored in the box's Tag, for
                ' DespliegaAyudaF4 and validateBookName to use.
                If dt.Rows.Item(i - 1)("ListOrder") = 1 Then
                    lblField1.Text = dt.Rows.Item(i - 1)("Prompt")
                    txtField1.Tag = dt.Rows.Item(i - 1)("HelpId")
                End If
                If dt.Rows.Item(i - 1)("ListOrder") = 2 Then
                    lblField2.Text = dt.Rows.Item(i - 1)("Prompt")
                    txtField2.Tag = dt.Rows.Item(i - 1)("HelpId")
                End If
                If dt.Rows.Item(i - 1)("ListOrder") = 3 Then
                    lblField3.Text = dt.Rows.Item(i - 1)("Prompt")
                    txtField3.Tag = dt.Rows.Item(i - 1)("HelpId")
                End If
                If dt.Rows.Item(i - 1)("ListOrder") = 4 Then
                    lblField4.Text = dt.Rows.Item(i - 1)("Prompt")
                    txtField4.Tag = dt.Rows.Item(i - 1)("HelpId")
                End If
                If dt.Rows.Item(i - 1)("ListOrder") = 5 Then
                    lblField5.Text = dt.Rows.Item(i - 1)("Prompt")
                    txtField5.Tag = dt.Rows.Item(i - 1)("HelpId")
                End If

            Next

            ' A box whose prompt stays empty is hidden, and validateBookName skips hidden boxes; the
            ' others are shown again after a template with fewer prompts.
            Me.txtField1.Visible = lblField1.Text.Length > 0
            Me.txtField2.Visible = lblField2.Text.Length > 0
            Me.txtField3.Visible = lblField3.Text.Length > 0
            Me.txtField4.Visible = lblField4.Text.Length > 0
            Me.txtField5.Visible = lblField5.Text.Length > 0

            ' The group is hidden only when all five prompts are empty.
            grpAdditionalInfo.Visible = Not (lblField1.Text.Length = 0 And lblField2.Text.Length = 0 And lblField3.Text.Length = 0 And lblField4.Text.Length = 0 And lblField5.Text.Length = 0)

        Catch ex As Exception
            MessageBox.Show("Error en funcion setConfFields: " & ex.Message, "Error")
            Exit Sub
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Ctrl.tag holds the HelpId set by setConfFields; CLS_TAB_EST built from it shows a help list.
    ''' CAMPO1 names the column of the chosen row that is copied into the box. String and date
    ''' values are trimmed, and any other type is assigned as it is.
    ''' </summary>
    Private Sub DespliegaAyudaF4(ByVal Ctrl As Object, ByVal EsF4 As Boolean)
        Dim tabEstAyuda As String = ""
        Dim drAyuda As DataRow, CveAyuda As String, NumDocAyuda As String
        Try
            Dim tabEst As New CLS_TAB_EST(Ctrl.tag)
            drAyuda = tabEst.showSimpleHelp()
            If drAyuda Is Nothing = False Then
                tabEstAyuda = tabEst.CAMPO1
                Select Case drAyuda(tabEstAyuda).GetType
                    Case System.Type.GetType("System.String"), System.Type.GetType("System.DateTime")
                        Ctrl.text = Trim(drAyuda(tabEstAyuda))
                        CveAyuda = drAyuda("NUM_DOC")
                        NumDocAyuda = Ctrl.tag
                    Case Else
                        Ctrl.Text = drAyuda(tabEstAyuda)
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show("Error en la función DespliegaAyudaF4(): " & ex.Message & " : " & vbCrLf & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Looks up, in sysobjects and sysusers, the owner of the object named tabEst. It returns
    ''' "owner.name", for example dbo.dbENC42, or an empty string when nothing matches. If several
    ''' rows match, the last one read wins. Quotes in the name are doubled before it is put into the
    ''' query.
    ''' </summary>
    Private Function EncOwnerDatos_(ByVal tabEst As String) As String
        ' FUNCION QUE REGRESA EL OWNER MAS EL NOMBRE DE LA TABLA EN ESTRUCTURA
        Dim strsql As String
        Dim odata As New CLS_DATA([GLOBAL].CONFIG.SystemConnectionString)
        Dim ds As New DataSet("DSOwner")
        Dim oRow As DataRow
        Dim encOwner As String = ""
        strsql = "SELECT U.NAME FROM SYSUSERS U, SYSOBJECTS O WHERE O.NAME='" & Replace(tabEst, "'", "''") & "'" & ""
        strsql = strsql & " AND U.UID=O.UID"
        odata.SetDataAdapter_(strsql)
        odata.DataAdapter.Fill(ds, "Owner")
        For Each oRow In ds.Tables("Owner").Rows
            encOwner = oRow(0) & "." & tabEst
        Next
        Return encOwner
    End Function

    ''' <summary>
    ''' F4 and double-click on a prompt box open its configured help.
    ''' </summary>
    Private Sub txtField1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.F4 Then DespliegaAyudaF4(sender, True)
    End Sub

    Private Sub txtField1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        DespliegaAyudaF4(sender, True)
    End Sub

    Private Sub txtField1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        lblNotice4.Text = "Presione F4 para ayuda acerca de este campo"

    End Sub

    Private Sub txtField1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        lblNotice4.Text = ""

    End Sub

    ''' <summary>
    ''' Blocks typing and Backspace, so the template text normally changes only through
    ''' TemplateHelp; other control characters still pass.
    ''' </summary>
    Private Sub txtTemplate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        Else
            If e.KeyChar = vbBack Then
                e.Handled = True
            Else
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns False after a message and focus at the first failing check. Each visible, enabled
    ''' prompt must be non-empty and found by getRecordByKey with its HelpId. Then the book name
    ''' must be non-blank. For a new book, the name must also not already exist: a GetId above zero
    ''' means a book with that name exists.
    ''' </summary>
    Private Function validateBookName() As Boolean
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim dt As DataTable

            If Me.txtField1.Visible = True And Me.txtField1.Enabled Then
                If Me.txtField1.Text.Trim.Length = 0 Then
                    MessageBox.Show("Favor de especificar valor de '" & Me.lblField1.Text & "'", "Aviso")
                    txtField1.Focus()
                    Return False
                End If

                dt = CLS_CONFIGIMPORTEXCEL.getRecordByKey(Me.txtField1.Tag, Me.txtField1.Text.Trim)

                If dt Is Nothing = True Or dt.Rows.Count = 0 Then
                    MessageBox.Show("El valor de '" & Me.lblField1.Text & "' es invalido. Favor de revisar", "Aviso")
                    txtField1.Focus()
                    Return False
                End If
            End If

            If Me.txtField2.Visible = True And Me.txtField2.Enabled Then
                If Me.txtField2.Text.Trim.Length = 0 Then
                    MessageBox.Show("Favor de especificar valor de '" & Me.lblField2.Text & "'", "Aviso")
                    txtField2.Focus()
                    Return False
                End If

                dt = CLS_CONFIGIMPORTEXCEL.getRecordByKey(Me.txtField2.Tag, Me.txtField2.Text.Trim)

                If dt Is Nothing = True Or dt.Rows.Count = 0 Then
                    MessageBox.Show("El valor de '" & Me.lblField2.Text & "' es invalido. Favor de revisar", "Aviso")
                    txtField2.Focus()
                    Return False
                End If
            End If

            If Me.txtField3.Visible = True And Me.txtField3.Enabled Then
                If Me.txtField3.Text.Trim.Length = 0 Then
                    MessageBox.Show("Favor de especificar valor de '" & Me.lblField3.Text & "'", "Aviso")
                    txtField3.Focus()
                    Return False
                End If

                dt = CLS_CONFIGIMPORTEXCEL.getRecordByKey(Me.txtField3.Tag, Me.txtField3.Text.Trim)

                If dt Is Nothing = True Or dt.Rows.Count = 0 Then
                    MessageBox.Show("El valor de '" & Me.lblField3.Text & "' es invalido. Favor de revisar", "Aviso")
                    txtField3.Focus()
                    Return False
                End If
            End If

            If Me.txtField4.Visible = True And Me.txtField4.Enabled Then
                If Me.txtField4.Text.Trim.Length = 0 Then
                    MessageBox.Show("Favor de especificar valor de '" & Me.lblField4.Text & "'", "Aviso")
                    txtField4.Focus()
                    Return False
                End If

                dt = CLS_CONFIGIMPORTEXCEL.getRecordByKey(Me.txtField4.Tag, Me.txtField4.Text.Trim)

                If dt Is Nothing = True Or dt.Rows.Count = 0 Then
                    MessageBox.Show("El valor de '" & Me.lblField4.Text & "' es invalido. Favor de revisar", "Aviso")
                    txtField4.Focus()
                    Return False
                End If
            End If

            If Me.txtField5.Visible = True And Me.txtField5.Enabled Then
                If Me.txtField5.Text.Trim.Length = 0 Then
                    MessageBox.Show("Favor de especificar valor de '" & Me.lblField5.Text & "'", "Aviso")
                    txtField5.Focus()
                    Return False
                End If

                dt = CLS_CONFIGIMPORTEXCEL.getRecordByKey(Me.txtField5.Tag, Me.txtField5.Text.Trim)

                If dt Is Nothing = True Or dt.Rows.Count = 0 Then
                    MessageBox.Show("El valor de '" & Me.lblField5.Text & "' es invalido. Favor de revisar", "Aviso")
                    txtField5.Focus()
                    Return False
                End If
            End If

            ' For an existing book, btnImport_Click copies txtBook into txtBookName first, so this
            ' check also covers having chosen a book.
            If Me.txtBookName.Text.Trim.Length = 0 Then
                MessageBox.Show("Favor de especificar el nombre del book", "Aviso")
                Return False
            End If

            If Me.rdoNewBook.Checked Then
                Dim b As New CLS_Book
                Dim i As Integer

                i = b.GetId(txtBookName.Text.Trim)
                If i > 0 Then
                    MessageBox.Show("Ya existe un book con ese mismo nombre. Favor de revisar", "Aviso")
                    Return False
                End If
            End If

            Return True

        Catch ex As Exception
            MessageBox.Show("Error en funcion validateBookName: " & ex.Message)
            Return False
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Function

    Private Sub txtTemplate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        sender.tag = ""
    End Sub

    ''' <summary>
    ''' Same key filter as txtTemplate_KeyPress, so the book text comes from BookHelp.
    ''' </summary>
    Private Sub txtBook_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        Else
            If e.KeyChar = vbBack Then
                e.Handled = True
            Else
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fixes each name part at four characters: "ABCDEF" becomes "ABCD", "AB" becomes "AB  ", and
    ''' an empty string becomes four spaces.
    ''' </summary>
    Private Function getNormalizedString(ByVal s As String) As String
        Dim totalCaracteres As Integer
        totalCaracteres = 4

        If s.Length > totalCaracteres Then
            Return s.Substring(0, totalCaracteres)
        ElseIf s.Length < totalCaracteres Then
            Return s.PadRight(totalCaracteres)
        Else
            Return s
        End If

    End Function
    ''' <summary>
    ''' After the checks, opens the file in an external program so it can be edited. It is read
    ''' again only when Continuar is pressed.
    ''' </summary>
    Private Sub btnViewFile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not fileChecked() Then Exit Sub
        MessageBox.Show("A continuacion se abrira el archivo de Excel o DBF." & vbCrLf & "Si requiere hacer modificaciones no olvide salvarlas y cerrar Excel o el programa que este usando." & vbCrLf & "Al terminar presione el boton 'Continuar'", "Aviso")
        CLS_EXCEL_SUPPORT.showExcelFile(Me.txtFileName.Text.Trim)
    End Sub

    Private Function fileChecked() As Boolean
        Dim c As Long
        If txtFileName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor especifique el nombre del archivo Excel o DBF a visualizar")
            Me.txtFileName.Focus()
            Return False
        End If

        ' The checks run in order: name given, file exists, then Excel 97-2003 or DBF format. Only
        ' then is the file opened or read.
        If CLS_EXCEL_SUPPORT.ValidaArchivoExista(txtFileName, c) = False Then Return False

        If CLS_EXCEL_SUPPORT.isValidExcelOrDbfFile(txtFileName.Text.Trim) = False Then
            Windows.Forms.MessageBox.Show("El archivo especificado no tiene un formato valido. Debe ser Excel 97-2003 o DBF")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The view button is enabled only while a non-blank file name is typed.
    ''' </summary>
    Private Sub txtFileName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If txtFileName.Text.Trim.Length = 0 Then
            Me.btnViewFile.Enabled = False
        Else
            Me.btnViewFile.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the column definitions in DataGrid2 from the sheet in DataGrid1, replacing any
    ''' edits made to them.
    ''' </summary>
    Private Sub btnCalcs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.Cursor = Cursors.WaitCursor
        CLS_EXCEL_SUPPORT.performCalcs(Me.DataGrid1, Me.DataGrid2)
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Opens the documentation page in Internet Explorer, passing the assembly name and this form's
    ''' Name as query values.
    ''' </summary>
    Private Sub DocumentationButton_Click(sender As Object, e As EventArgs)
        Dim docUrl As String = String.Format("http://www.docs-portal.example/Extranet/FindDocumentation.aspx?MN={0}&FN={1}", My.Resources.AssemblyName, Name)
        Process.Start("IExplore.exe", docUrl)
    End Sub

    ''' <summary>
    ''' The screen works only when the book of the import configuration is set (ConfBook); otherwise it closes.
    ''' </summary>
    Private Sub frmExcelImportCommon_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ConfBook = CLS_CONFIGIMPORTEXCEL.getBookId
        If ConfBook <= 0 Then
            MessageBox.Show("El sistema no esta configurado para usar esta opcion", "Aviso")
            ' Return skips setInputFields once the form is closing.
            Me.Close()
            Return
        End If
        setInputFields()
    End Sub

    ''' <summary>
    ''' The prompts name a new book only: for an existing book they are disabled, so validateBookName skips them.
    ''' </summary>
    Private Sub rdoNewBook_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        grpAdditionalInfo.Enabled = rdoNewBook.Checked
    End Sub

    ''' <summary>
    ''' Reads the first sheet of the file into DataGrid1 after the checks of btnViewFile (fileChecked). False, after the
    ''' message, when the file cannot be read; DataGrid1 is then empty.
    ''' </summary>
    Private Function loadSheet() As Boolean
        ' Resetting first means a failed check or read leaves both the grid and the result empty.
        rawDataTable = Nothing
        If fileChecked() Then getRawDataTable(txtFileName.Text.Trim, 0)
        DataGrid1.DataSource = rawDataTable
        Return rawDataTable IsNot Nothing
    End Function

    ''' <summary>
    ''' Continuar: reads the file, calculates the column definitions unless DataGrid2 holds this sheet's, checks the
    ''' book name and stores the sheet's rows in the header table of a new book made with the chosen template
    ''' (CreateBookStructure) or of the chosen existing book, whose fields are found by the names in DataGrid2.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not loadSheet() Then Return
        ' The definitions are kept, with any edits to action, name or type, only when they match
        ' the current sheet: same column count and every named column present. For example, a
        ' sheet with columns A,B,C keeps definitions for A,B,C, but a new file with a column D
        ' triggers recalculation.
        Dim defs As DataView = TryCast(DataGrid2.DataSource, DataView)
        If defs Is Nothing OrElse defs.Count <> rawDataTable.Columns.Count OrElse
           defs.Cast(Of DataRowView).Any(Function(r) Not rawDataTable.Columns.Contains(r("Columna").ToString)) Then
            CLS_EXCEL_SUPPORT.performCalcs(DataGrid1, DataGrid2)
        End If
        If rdoNewBook.Checked AndAlso txtTemplate.Text.Trim.Length = 0 Then
            MessageBox.Show("Favor de especificar la plantilla comun. Presione F4 para ayuda", "Aviso")
            Return
        End If
        ' For an existing book, the name is copied from the chosen book so that validateBookName
        ' checks the box is filled. Its prompt boxes are disabled, so those checks are skipped.
        If rdoUpdateBook.Checked Then txtBookName.Text = txtBook.Text.Trim
        If Not validateBookName() Then Return

        Dim book As New CLS_BLOQUE
        Dim cols As New List(Of DataColumn), names As New List(Of String), types As New List(Of String)
        If rdoNewBook.Checked Then
            Dim included() As Integer = {}, includedTypes() As String = {}, fields As String = ""
            Dim nIncluded As Integer, nColumns As Integer
            ' On failure CreateBookStructure has already shown a message. On success, each
            ' included row index leads to the sheet column named in DataGrid2 column 0, with the
            ' chosen name and type.
            If CreateBookStructure(book, CInt(txtTemplate.Tag), nIncluded, nColumns, included, fields, includedTypes) <= 0 Then Return
            For k As Integer = 0 To nIncluded - 1
                cols.Add(rawDataTable.Columns(DataGrid2.Item(included(k), 0).ToString))
                names.Add(DataGrid2.Item(included(k), 2).ToString.Trim)
                types.Add(includedTypes(k))
            Next
        Else
            ' The book id is taken from the Tag that BookHelp set.
            book = New CLS_BLOQUE(CInt(txtBook.Tag))
            Dim fields As DataTable = book.GetAllTemplateFields
            For i As Integer = 0 To DataGrid2.DataSource.Count - 1
                If DataGrid2.Item(i, 1).ToString.Trim <> "Incluir" Then Continue For
                Dim name As String = DataGrid2.Item(i, 2).ToString.Trim
                ' Each included name must match a book field. Matching ignores case and
                ' surrounding spaces, and the first matching field is used. The field's own
                ' spelling and tipocampo replace the grid's.
                Dim field As DataRow = fields.Rows.Cast(Of DataRow).FirstOrDefault(
                    Function(f) String.Equals(f("columna").ToString.Trim, name, StringComparison.OrdinalIgnoreCase))
                If field Is Nothing Then
                    MessageBox.Show("El book no tiene el campo '" & name & "'. Favor de revisar", "Aviso")
                    Return
                End If
                cols.Add(rawDataTable.Columns(DataGrid2.Item(i, 0).ToString))
                names.Add(field("columna").ToString.Trim)
                types.Add(field("tipocampo").ToString)
            Next
        End If

        Try
            Me.Cursor = Cursors.WaitCursor
            ' Zap applies only to an existing book. The message reports the number of sheet rows,
            ' because storeRows inserts every row.
            storeRows(book, rdoUpdateBook.Checked AndAlso chkApplyZap.Checked, cols, names, types)
            Me.Cursor = Cursors.Default
            MessageBox.Show("Se importaron " & rawDataTable.Rows.Count & " registros al book '" & book.DES_BLOQ & "'", "Aviso")
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show("Error al importar los registros: " & ex.Message, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' In one transaction: empties the book's header table when zap is set, inserts every row of the sheet (the
    ''' cells of cols into the columns names, converted by the field types), numbers the new rows (num_doc) and
    ''' advances the book's FOL_ACT.
    ''' </summary>
    Private Sub storeRows(ByVal book As CLS_BLOQUE, ByVal zap As Boolean, ByVal cols As List(Of DataColumn), ByVal names As List(Of String), ByVal types As List(Of String))
        ' Brackets the header table name with any ] doubled, as in CreateBookStructure.
        Dim table As String = "[" & book.TAB_ENC.Replace("]", "]]") & "]"
        ' Fixed audit columns come first, then one bracketed column and one parameter per name.
        ' For names monto and fecha, this adds ", [monto], [fecha]" and ", @v0, @v1".
        Dim sql As String = "insert into " & table & " (cve_bloq, fha_alta, usuario, actualizado, numdocpadre, blqpadre, cont_enc" &
            String.Concat(names.Select(Function(n) ", [" & n.Replace("]", "]]") & "]")) & ") values (@bloq, GETDATE(), @usuario, 0, 0, 0, 1" &
            String.Concat(names.Select(Function(n, k) ", @v" & k)) & ")"
        Using cn As New SqlClient.SqlConnection([GLOBAL].CONFIG.SystemConnectionString)
            cn.Open()
            Using tr As SqlClient.SqlTransaction = cn.BeginTransaction
                ' The delete runs inside the transaction, so it is undone if any later insert
                ' fails, because the transaction is disposed without Commit.
                If zap Then Call New SqlClient.SqlCommand("delete from " & table, cn, tr).ExecuteNonQuery()
                For Each row As DataRow In rawDataTable.Rows
                    ' One command per row, with parameters matched by position, so cols, names and
                    ' types must be the same length and in the same order.
                    Dim cmd As New SqlClient.SqlCommand(sql, cn, tr)
                    cmd.Parameters.AddWithValue("@bloq", book.CVE_BLOQ)
                    cmd.Parameters.AddWithValue("@usuario", CONFIGURACION.gUSUARIO.Iniciales)
                    For k As Integer = 0 To cols.Count - 1
                        cmd.Parameters.AddWithValue("@v" & k, cellValue(row(cols(k)).ToString.Trim, types(k)))
                    Next
                    cmd.ExecuteNonQuery()
                Next
                ' The inserts leave num_doc unset, so the new rows get num_doc equal to cve_enc.
                ' FOL_ACT then grows by the row count; for example, 150 rows add 150.
                Dim upd As New SqlClient.SqlCommand("update " & table & " set num_doc = cve_enc where num_doc is null; " &
                    "update dbCONF_BLOQ set FOL_ACT = FOL_ACT + @n where CVE_BLOQ = @bloq", cn, tr)
                upd.Parameters.AddWithValue("@n", rawDataTable.Rows.Count)
                upd.Parameters.AddWithValue("@bloq", book.CVE_BLOQ)
                upd.ExecuteNonQuery()
                ' Commit is reached only after every insert and the update succeed; an exception
                ' before it discards the whole import.
                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>The cell's text as the field's type (Numero, Fecha, else text); empty or unreadable gives NULL.</summary>
    Private Function cellValue(ByVal text As String, ByVal tipo As String) As Object
        Dim d As Double, t As DateTime
        If text = "" Then Return DBNull.Value
        Select Case tipo.Trim.ToUpper
            Case "NUMERO" : If Double.TryParse(text, Globalization.NumberStyles.Any, Nothing, d) Then Return d Else Return DBNull.Value
            Case "FECHA" : If DateTime.TryParse(text, t) Then Return t Else Return DBNull.Value
        End Select
        Return text
    End Function
End Class
