' Copies the values of one header field from one book's table into another book's table, matching
' rows on a key field, through a two-panel wizard. In step one the user picks the source book, its
' key field and its value field with F4 or double-click lookups. Each book pick shows up to ten
' sample rows in a grid, and each field pick stores the column name in the textbox Tag and the
' field type in a form field. Continuing requires all selections, a non-empty sample and unique
' source keys, and then enables step two, which runs the same checks for the target plus type
' agreement before a single joined UPDATE. The source table name in headerTableName is set only
' when the source book is picked, so that pick must come before the uniqueness check and the
' update.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.ProcLorvavex.GLOBAL
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraEditors

''' <summary>
''' The textboxes show display names in Text, while their Tag holds the book key or the column name
''' that the SQL actually uses.
''' </summary>
Public Class frmUpdateBookFromBook
    Inherits System.Windows.Forms.Form

    Dim HitInfo As DataGrid.HitTestInfo
    ''' <summary>
    ''' Header table of the source book, set in BookNameHelp from GetBook. verifyUniqueness and
    ''' performUpdate use it as the source table, and it stays empty until a source book is picked.
    ''' </summary>
    Dim headerTableName As String = ""

    Dim ds As DataSet
    Dim selectable() As Integer
    Dim TextboxColumn As DataGridTextBoxColumn()
    Dim inicio As Boolean = True

    Dim useConfObject As Boolean = True

    Private filesArray() As String
    ''' <summary>
    ''' Field types are recorded at lookup time from tipocampo, and validateTargetBookField compares
    ''' the source and target pairs as plain strings.
    ''' </summary>
    Private SourceKeyType As String
    Private SourceFieldType As String
    Private TargetKeyType As String
    Private TargetFieldType As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Starts on step one with the source panel enabled and on top and the target panel disabled;
    ''' the Continuar and Regresar handlers swap these same settings.
    ''' </summary>
    Private Sub frmUpdateBookFromBook_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        pnlAreaTrabajo1.Enabled = True
        pnlAreaTrabajo1.BringToFront()
        pnlAreaTrabajo2.Enabled = False
    End Sub

    Private Sub btnContinuar1_Click(sender As Object, e As EventArgs) Handles btnContinuar1.Click
        validateSourceBook()
    End Sub

    ''' <summary>
    ''' Emptying the book name clears and disables both field boxes, so no field can be chosen
    ''' without a book. The error path in BookNameHelp triggers this by blanking the text.
    ''' </summary>
    Private Sub txtBookName_TextChanged(sender As Object, e As EventArgs) Handles txtBookName.TextChanged
        If txtBookName.Text.Trim.Length = 0 Then
            txtFieldName.Text = ""
            txtFieldName.Enabled = False
            txtKeyFieldName.Text = ""
            txtKeyFieldName.Enabled = False
        Else
            txtFieldName.Enabled = True
            txtKeyFieldName.Enabled = True
        End If
    End Sub

    Private Sub txtBookName_KeyDown(sender As Object, e As KeyEventArgs) Handles txtBookName.KeyDown
        If e.KeyCode = Keys.F4 Then
            BookNameHelp()
        End If
    End Sub

    ''' <summary>
    ''' Looks up the source book from the list of all books. On a pick it stores the description as
    ''' Text and the key as Tag, loads the header table name, fills DataGrid3 with a sample and
    ''' resets both field choices, whose columns belonged to the previously chosen book.
    ''' </summary>
    Private Sub BookNameHelp()
        Dim tabla_ As New DataTable
        Try
            tabla_ = CLS_BLOQUE.GetAllDescBloques
            Dim myDatarow = Funciones.ayudaF4x_(tabla_, txtBookName.Text, "Ayuda de Books", "des_bloq", "Descripcion", "cve_bloq", "Clave")
            If myDatarow IsNot Nothing Then
                Me.Cursor = Cursors.WaitCursor
                txtBookName.Text = myDatarow("DES_BLOQ").ToString.Trim
                txtBookName.Tag = myDatarow("CVE_BLOQ").ToString.Trim

                'Se modifico para obterner el TAB_ENC directamente del metodo GetBook
                Dim bookModel As EntityObjects.CLS_BookInfo = New BusinessLayer.CLS_Book().GetBook(CInt(txtBookName.Tag))
                ' Stored for verifyUniqueness and performUpdate, which build their SQL against
                ' this table name.
                headerTableName = bookModel.HeaderTableName
                showBookSample(txtBookName.Tag, DataGrid3)
                'limpiar el campo llave  y tabla si ha sido seleccionado con anterioridad
                txtKeyFieldName.Text = ""
                txtKeyFieldName.Tag = ""

                txtFieldName.Text = ""
                txtFieldName.Tag = ""

                txtKeyFieldName.Focus()
            End If
        Catch ex As Exception
            txtBookName.Text = ""
            MessageBox.Show("Error al obtener informacion de Book: " & ex.Message, "Error")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Builds a SELECT of at most ten rows over the book's header table, aliasing each header
    ''' column to its field name, and binds the result to the given grid. Both book lookups use it,
    ''' each with its own grid.
    ''' </summary>
    Private Sub showBookSample(ByVal bookId As String, ByVal grid As DataGrid)
        Dim tabla_ As New DataTable
        Dim dtm_ds_select As New DataTable

        Dim TEMPLATE As New CLS_BLOQUE(bookId)
        Dim tabla As String = TEMPLATE.TAB_ENC
        tabla_ = TEMPLATE.GetAllTemplateFields()
        ' Only the header section's fields ('E') are columns of TAB_ENC.
        tabla_.DefaultView.RowFilter = "tiposec = 'E'"
        tabla_ = tabla_.DefaultView.ToTable()

        Dim sSelect As String = "select top 10 "

        ' Example: header fields (C1, Fecha) and (C2, Monto) in table T give "select top 10 C1 as
        ' [Fecha],C2 as [Monto] from T;". The comma is skipped after the last item.
        For i As Integer = 1 To tabla_.Rows.Count
            sSelect &= tabla_.Rows(i - 1).Item("columna") & " as [" & tabla_.Rows(i - 1).Item("nombre") & "]"
            If i <> tabla_.Rows.Count Then
                sSelect &= ","
            End If
        Next i

        sSelect &= " from " & tabla & ";"
        Dim myDATA As New CLS_DATA(CONFIG.SystemConnectionString)
        myDATA.SetDataAdapter_(sSelect)
        dtm_ds_select = New DataTable("DataSource")
        Try
            Me.Cursor = Cursors.WaitCursor
            ' If Fill fails, the message is shown and the grid is bound to the empty table.
            myDATA.DataAdapter.Fill(dtm_ds_select)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("Error al obtener informacion actual de Book: " & ex.Message, "Error")
            grid.DataSource = dtm_ds_select
            Exit Sub
        Finally
            Me.Cursor = Cursors.Default
        End Try
        ' The grid is bound to this table, or to the empty one when Fill fails, so the row-count
        ' checks in both steps read the chosen book.
        grid.DataSource = dtm_ds_select
        ' Processes pending window messages so the newly bound grid repaints before the caller
        ' continues.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Clears inicio on the first activation; later activations do nothing.
    ''' </summary>
    Private Sub frmUpdateBookFromBook_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If inicio Then
            inicio = False
        End If
    End Sub

    Private Sub txtKeyFieldName_KeyDown(sender As Object, e As KeyEventArgs) Handles txtKeyFieldName.KeyDown
        If e.KeyCode = Keys.F4 Then
            keyFieldNameHelp()
        End If
    End Sub

    ''' <summary>
    ''' Lists every template field of the source book but accepts only header ('E') fields, because
    ''' the key becomes a column in the header-table queries. The column name goes to Tag and the
    ''' type to SourceKeyType.
    ''' </summary>
    Private Sub keyFieldNameHelp()
        Dim tabla_ As New DataTable
        Dim myDatarow As DataRow
        Dim TEMPLATE As New CLS_BLOQUE(txtBookName.Tag)

        tabla_ = TEMPLATE.GetAllTemplateFields
        myDatarow = Funciones.ayudaF4x_(tabla_, txtKeyFieldName.Text, "Ayuda de Campos", "nombre", "Descripcion", "tipocampo", "Tipo", "tiposec", "Seccion", "", "")


        If myDatarow IsNot Nothing Then
            ' A rejected pick leaves the previous key selection untouched.
            If myDatarow("tiposec") <> "E" Then
                MessageBox.Show("Debe seleccionar un campo de la seccion 'Encabezado'", "Aviso")
                Exit Sub
            End If
            txtKeyFieldName.Text = CStr(myDatarow("nombre"))
            txtKeyFieldName.Tag = myDatarow("columna")
            SourceKeyType = CStr(myDatarow("tipocampo"))
            txtFieldName.Focus()
        End If
    End Sub

    Private Sub txtFieldName_TextChanged(sender As Object, e As EventArgs) Handles txtFieldName.TextChanged

    End Sub

    Private Sub txtFieldName_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFieldName.KeyDown
        If e.KeyCode = Keys.F4 Then
            FieldNameHelp()
        End If
    End Sub

    ''' <summary>
    ''' Applies the same header-only rule as keyFieldNameHelp but lists fields from
    ''' GetCamposPlantilla. The chosen column is the value copied to the target, and its type feeds
    ''' SourceFieldType.
    ''' </summary>
    Private Sub FieldNameHelp()
        Dim tabla_ As New DataTable
        Dim myDatarow As DataRow
        Dim TEMPLATE As New CLS_BLOQUE(txtBookName.Tag)
        tabla_ = TEMPLATE.GetCamposPlantilla
        myDatarow = Funciones.ayudaF4x_(tabla_, txtFieldName.Text, "Ayuda de Campos", "nombre", "Descripcion", "tipocampo", "Tipo", "tiposec", "Seccion", "", "")
        If myDatarow IsNot Nothing Then
            If myDatarow("tiposec") <> "E" Then
                MessageBox.Show("Debe seleccionar un campo de la seccion 'Encabezado'", "Aviso")
                Exit Sub
            End If
            txtFieldName.Text = CStr(myDatarow("nombre"))
            txtFieldName.Tag = myDatarow("columna")
            SourceFieldType = CStr(myDatarow("tipocampo"))
        End If
    End Sub

    ''' <summary>
    ''' Gate from step one to step two: the target panel comes forward and the source panel is
    ''' locked only when every source check passes.
    ''' </summary>
    Private Sub validateSourceBook()
        If validateBookField() = False Then
            Exit Sub
        End If

        pnlAreaTrabajo2.Enabled = True
        pnlAreaTrabajo2.BringToFront()
        txtTargetBookName.Focus()
        pnlAreaTrabajo1.Enabled = False
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure, moving focus to the missing box. The
    ''' database uniqueness query runs only after the UI checks pass.
    ''' </summary>
    Private Function validateBookField() As Boolean
        'validar que se haya seleccionado un book
        If txtBookName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor seleccione el Book Origen", "Aviso")
            txtBookName.Focus()
            Return False
        End If

        If txtKeyFieldName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor seleccione el Campo 'Llave'", "Aviso")
            txtKeyFieldName.Focus()
            Return False
        End If

        'validar que se haya seleccionado campo Fuente
        If txtFieldName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor seleccione el Campo 'Fuente'", "Aviso")
            txtFieldName.Focus()
            Return False
        End If

        'validar que el book tenga registros
        If DataGrid3.DataSource.rows.count = 0 Then
            MessageBox.Show("El Book Origen no tiene registros. Favor de revisar", "Aviso")
            Return False
        End If

        'verificar que los valores del campo llave sean unicos en el book origen 
        Return verifyUniqueness()

    End Function

    ''' <summary>
    ''' Does for the target boxes what txtBookName_TextChanged does for the source boxes.
    ''' </summary>
    Private Sub txtTargetBookName_TextChanged(sender As Object, e As EventArgs) Handles txtTargetBookName.TextChanged
        If txtTargetBookName.Text.Trim.Length = 0 Then
            txtTargetFieldName.Text = ""
            txtTargetFieldName.Enabled = False
            txtTargetKeyFieldName.Text = ""
            txtTargetKeyFieldName.Enabled = False
        Else
            txtTargetFieldName.Enabled = True
            txtTargetKeyFieldName.Enabled = True
        End If
    End Sub

    Private Sub txtTargetBookName_KeyDown(sender As Object, e As KeyEventArgs) Handles txtTargetBookName.KeyDown
        If e.KeyCode = Keys.F4 Then
            TargetBookNameHelp()
        End If
    End Sub

    ''' <summary>
    ''' Runs the same lookup as BookNameHelp for the target book and samples it into DataGrid4. It
    ''' does not set headerTableName; performUpdate reads the target table from the book itself.
    ''' </summary>
    Private Sub TargetBookNameHelp()
        Dim tabla_ As New DataTable
        Try
            tabla_ = CLS_BLOQUE.GetAllDescBloques
            Dim myDatarow = Funciones.ayudaF4x_(tabla_, txtTargetBookName.Text, "Ayuda de Books", "des_bloq", "Descripcion", "cve_bloq", "Clave", "", "", "", "")
            If myDatarow IsNot Nothing Then
                Me.Cursor = Cursors.WaitCursor
                txtTargetBookName.Text = myDatarow("DES_BLOQ").ToString.Trim
                txtTargetBookName.Tag = myDatarow("CVE_BLOQ").ToString.Trim
                showBookSample(txtTargetBookName.Tag, DataGrid4)
                'limpiar el campo llave y el campo destino si han sido seleccionados con anterioridad
                txtTargetKeyFieldName.Text = ""
                txtTargetKeyFieldName.Tag = ""

                txtTargetFieldName.Text = ""
                txtTargetFieldName.Tag = ""

                txtTargetKeyFieldName.Focus()
            End If
        Catch ex As Exception
            txtTargetBookName.Text = ""
            MessageBox.Show("Error al obtener informacion de Book: " & ex.Message, "Error")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Compares the row count of the source header table with the count of distinct key values.
    ''' Equal counts mean each key appears once, so each target row joins to at most one source row
    ''' in performUpdate. Example: 10 rows with 9 distinct keys fails. COUNT(DISTINCT) skips NULLs,
    ''' so 10 rows with one NULL key and 9 other distinct keys also fails.
    ''' </summary>
    Private Function verifyUniqueness() As Boolean
        Dim query_1 As String = "select count(*) as total1 from " & headerTableName & ";"
        Dim query_2 As String = "select count(distinct " & txtKeyFieldName.Tag & ") as total2 from " & headerTableName & ";"
        ' Both commands share one connection, which is opened once and closed in Finally on
        ' success, mismatch or error.
        Dim connSQL_ As New SqlConnection(CONFIG.SystemConnectionString)
        Dim cmdsql1_ As New SqlCommand(query_1, connSQL_)
        Dim cmdsql2_ As New SqlCommand(query_2, connSQL_)
        Try
            Me.Cursor = Cursors.WaitCursor
            connSQL_.Open()
            ' DirectCast needs the scalar to be a boxed Integer, which COUNT returns. Any failure
            ' here falls into Catch and returns False.
            Dim count1_ As Integer = DirectCast(cmdsql1_.ExecuteScalar(), Integer)
            Dim count2_ As Integer = DirectCast(cmdsql2_.ExecuteScalar(), Integer)
            If count1_ <> count2_ Then
                MessageBox.Show("Los valores del campo 'Llave' en el book Origen no son unicos. Favor de revisar", "Aviso")
                Return False
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show("Error en funcion verifyUniqueness: " & ex.Message, "Aviso")
            Return False
        Finally
            connSQL_.Close()
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Returns to step one keeping every selection, so continuing again re-runs all source checks,
    ''' including the uniqueness query.
    ''' </summary>
    Private Sub btnRegresar2_Click(sender As Object, e As EventArgs) Handles btnRegresar2.Click
        pnlAreaTrabajo1.Enabled = True
        pnlAreaTrabajo1.BringToFront()
        txtBookName.Focus()
        pnlAreaTrabajo2.Enabled = False
    End Sub

    Private Sub txtTargetKeyFieldName_TextChanged(sender As Object, e As EventArgs) Handles txtTargetKeyFieldName.TextChanged

    End Sub

    Private Sub txtTargetKeyFieldName_KeyDown(sender As Object, e As KeyEventArgs) Handles txtTargetKeyFieldName.KeyDown
        If e.KeyCode = Keys.F4 Then
            targetKeyFieldNameHelp()
        End If
    End Sub

    ''' <summary>
    ''' Target-side counterpart of keyFieldNameHelp: header fields only, column name into Tag, type
    ''' into TargetKeyType, then focus moves to the field to update.
    ''' </summary>
    Private Sub targetKeyFieldNameHelp()
        Dim tabla_ As New DataTable
        Dim myDatarow As DataRow
        Dim TEMPLATE As New CLS_BLOQUE(txtTargetBookName.Tag)

        tabla_ = TEMPLATE.GetAllTemplateFields
        myDatarow = Funciones.ayudaF4x_(tabla_, txtTargetKeyFieldName.Text, "Ayuda de Campos", "nombre", "Descripcion", "tipocampo", "Tipo", "tiposec", "Seccion", "", "")


        If myDatarow IsNot Nothing Then
            If myDatarow("tiposec") <> "E" Then
                MessageBox.Show("Debe seleccionar un campo de la seccion 'Encabezado'", "Aviso")
                Exit Sub
            End If
            txtTargetKeyFieldName.Text = CStr(myDatarow("nombre"))
            txtTargetKeyFieldName.Tag = myDatarow("columna")
            TargetKeyType = CStr(myDatarow("tipocampo"))
            txtTargetFieldName.Focus()
        End If
    End Sub

    Private Sub txtTargetFieldName_KeyDown(sender As Object, e As KeyEventArgs) Handles txtTargetFieldName.KeyDown
        If e.KeyCode = Keys.F4 Then
            targetFieldNameHelp()
        End If
    End Sub


    ''' <summary>
    ''' Target-side counterpart of FieldNameHelp. The chosen column is the one performUpdate
    ''' overwrites, and its type goes to TargetFieldType.
    ''' </summary>
    Private Sub targetFieldNameHelp()
        Dim tabla_ As New DataTable
        Dim myDatarow As DataRow
        Dim TEMPLATE As New CLS_BLOQUE(txtTargetBookName.Tag)
        tabla_ = TEMPLATE.GetCamposPlantilla
        myDatarow = Funciones.ayudaF4x_(tabla_, txtTargetFieldName.Text, "Ayuda de Campos", "nombre", "Descripcion", "tipocampo", "Tipo", "tiposec", "Seccion", "", "")
        If myDatarow IsNot Nothing Then
            If myDatarow("tiposec") <> "E" Then
                MessageBox.Show("Debe seleccionar un campo de la seccion 'Encabezado'", "Aviso")
                Exit Sub
            End If
            txtTargetFieldName.Text = CStr(myDatarow("nombre"))
            txtTargetFieldName.Tag = myDatarow("columna")
            TargetFieldType = CStr(myDatarow("tipocampo"))
        End If
    End Sub

    Private Sub btnContinuar2_Click(sender As Object, e As EventArgs) Handles btnContinuar2.Click
        validateTargetBook()
    End Sub

    ''' <summary>
    ''' Runs the final checks and then the update. Only on success does it confirm and dispose the
    ''' form; otherwise the form stays open with its selections.
    ''' </summary>
    Private Sub validateTargetBook()
        If validateTargetBookField() = False Then
            Exit Sub
        End If

        If performUpdate() = True Then
            MessageBox.Show("Proceso terminado correctamente", "Aviso")
            Me.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Applies the step-one presence and non-empty-sample checks to the target, then checks type
    ''' agreement, then guards against an identical configuration. Like step one, it stops at the
    ''' first failure.
    ''' </summary>
    Private Function validateTargetBookField() As Boolean
        'validar que se haya seleccionado un book
        If txtTargetBookName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor seleccione el Book Destino", "Aviso")
            txtTargetBookName.Focus()
            Return False
        End If
        'validar que se haya seleccionado campo llave
        If txtTargetKeyFieldName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor seleccione el Campo 'Llave'", "Aviso")
            txtTargetKeyFieldName.Focus()
            Return False
        End If
        'validar que se haya seleccionado campo a actualizar
        If txtTargetFieldName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor seleccione el Campo a actualizar", "Aviso")
            txtTargetFieldName.Focus()
            Return False
        End If
        'validar que el book tenga registros
        If DataGrid4.DataSource.rows.count = 0 Then
            MessageBox.Show("El Book Destino no tiene registros. Favor de revisar", "Aviso")
            Return False
        End If

        'validar que los tipos de datos del campo llave sean los mismos en el book fuente y destino
        If SourceKeyType <> TargetKeyType Then
            MessageBox.Show("Los tipos de datos del campo Llave no coinciden. Favor de revisar", "Aviso")
            Return False
        End If

        If SourceFieldType <> TargetFieldType Then
            MessageBox.Show("Los tipos de datos del campo a actualizar no coinciden. Favor de revisar", "Aviso")
            Return False
        End If

        'validar que las direcciones del book fuente y destino no sean las mismas las tres 
        If txtBookName.Text.Trim = txtTargetBookName.Text.Trim And txtKeyFieldName.Text.Trim = txtTargetKeyFieldName.Text.Trim And txtFieldName.Text.Trim = txtTargetFieldName.Text.Trim Then
            MessageBox.Show("La configuracion seleccionada es invalida" & vbNewLine & "El campo Llave y el campo a actualizar no pueden ser iguales en el mismo book", "Aviso")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Overwrites the target field with the source field for every target row whose key equals a
    ''' source key, using an inner join of the target header table (a) and the source header table
    ''' (b). Target rows without a matching key are left unchanged. The identifiers come from the
    ''' textbox Tags and the table names, and the statement runs inside an explicit transaction.
    ''' </summary>
    Private Function performUpdate() As Boolean
        Dim query As String
        Dim ElBloque As New CLS_BLOQUE(txtTargetBookName.Tag)
        Try
            Me.Cursor = Cursors.WaitCursor

            Dim tabla_target As String = ElBloque.TAB_ENC

            query = "begin tran; update a set a." & txtTargetFieldName.Tag & "=b." & txtFieldName.Tag & " from " _
               & tabla_target & " a JOIN " & headerTableName & " b ON " & "(a." & txtTargetKeyFieldName.Tag & "=b." & txtKeyFieldName.Tag & "); commit tran;"

            ' Success is reported only when SqlHelper.ExecuteNonQuery returns 0; any other value
            ' makes the caller keep the form open without a message.
            Dim ret As Integer = SqlHelper.ExecuteNonQuery(query, CONFIG.SystemConnectionString)
            If ret <> 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show("Error en funcion PerformUpdate: " & ex.Message, "Aviso")
            Return False
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Escape closes the form by disposing it, with no confirmation.
    ''' </summary>
    Private Sub frmUpdateBookFromBook_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Each of the six lookup boxes opens on double-click the same lookup that F4 opens.
    ''' </summary>
    Private Sub txtTargetBookName_DoubleClick(sender As Object, e As EventArgs) Handles txtTargetBookName.DoubleClick
        TargetBookNameHelp()
    End Sub

    Private Sub txtTargetKeyFieldName_DoubleClick(sender As Object, e As EventArgs) Handles txtTargetKeyFieldName.DoubleClick
        targetKeyFieldNameHelp()
    End Sub

    Private Sub txtTargetFieldName_DoubleClick(sender As Object, e As EventArgs) Handles txtTargetFieldName.DoubleClick
        targetFieldNameHelp()
    End Sub

    Private Sub txtBookName_DoubleClick(sender As Object, e As EventArgs) Handles txtBookName.DoubleClick
        BookNameHelp()
    End Sub

    Private Sub txtKeyFieldName_DoubleClick(sender As Object, e As EventArgs) Handles txtKeyFieldName.DoubleClick
        keyFieldNameHelp()
    End Sub

    Private Sub txtFieldName_DoubleClick(sender As Object, e As EventArgs) Handles txtFieldName.DoubleClick
        FieldNameHelp()
    End Sub

    Private Sub txtBookName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtBookName.KeyPress

    End Sub

    ''' <summary>
    ''' Opens Internet Explorer on a documentation page whose query string carries the assembly name
    ''' and this form's Name.
    ''' </summary>
    Private Sub DocumentationButton_Click(sender As Object, e As EventArgs) Handles DocumentationButton.Click
        Dim url As String = String.Format("http://docs.example/Extranet/FindDocumentation.aspx?MN={0}&FN={1}", My.Resources.AssemblyName, Me.Name)
        System.Diagnostics.Process.Start("IExplore.exe", url)
    End Sub
End Class
