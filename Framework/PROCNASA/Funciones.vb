Namespace PROCNASA

    Public Module Funciones

        ''' <summary>
        ''' The F4 help of every screen: a modal list of the table's rows showing the named columns under their
        ''' headers (empty names are left out), positioned on the first row whose first column starts with the
        ''' text typed so far. Typing in the search box filters the list. Enter, double-click or Aceptar return
        ''' the chosen row; Escape or Cancelar return Nothing.
        ''' </summary>
        Public Function ayudaF4x_(ByVal dt As DataTable, ByVal texto As String, ByVal titulo As String,
                                  ByVal campo1 As String, ByVal titulo1 As String,
                                  Optional ByVal campo2 As String = "", Optional ByVal titulo2 As String = "",
                                  Optional ByVal campo3 As String = "", Optional ByVal titulo3 As String = "",
                                  Optional ByVal campo4 As String = "", Optional ByVal titulo4 As String = "") As DataRow
            ' The field names and the headers go in as two parallel arrays, so campoN stays paired
            ' with tituloN by index; the Using block disposes the dialog however it was closed.
            Using dlg As New FRM_AYUDA_F4(dt, texto, titulo, {campo1, campo2, campo3, campo4}, {titulo1, titulo2, titulo3, titulo4})
                If dlg.ShowDialog() = DialogResult.OK Then Return dlg.SelectedRow
            End Using
            ' Reached on Cancelar, Escape or closing the window, because only Accept sets
            ' DialogResult.OK.
            Return Nothing
        End Function

    End Module

    ''' <summary>
    ''' The dialog behind ayudaF4x_.
    ''' </summary>
    Public Class FRM_AYUDA_F4
        Inherits Form

        ''' <summary>
        ''' The grid is bound to this view, and both the search filter and the starting position act
        ''' on it; the returned row is the view row's Row, so the caller gets a row of its own
        ''' table.
        ''' </summary>
        Private ReadOnly view As DataView
        ''' <summary>
        ''' The exact name of the first column, shared by the starting search and the typed filter.
        ''' </summary>
        Private ReadOnly searchColumn As String
        Private WithEvents txtBuscar As New TextBox With {.Name = "txtBuscar", .Dock = DockStyle.Top}
        Private WithEvents grdAyuda As New DataGridView With {.Name = "grdAyuda", .Dock = DockStyle.Fill, .ReadOnly = True,
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .MultiSelect = False, .RowHeadersVisible = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .AutoGenerateColumns = False}
        Private WithEvents btnAceptar As New Button With {.Name = "btnAceptar", .Text = "Aceptar", .Dock = DockStyle.Right}
        Private ReadOnly btnCancelar As New Button With {.Name = "btnCancelar", .Text = "Cancelar", .Dock = DockStyle.Right, .DialogResult = DialogResult.Cancel}

        Public SelectedRow As DataRow

        Public Sub New(ByVal dt As DataTable, ByVal texto As String, ByVal titulo As String, ByVal campos() As String, ByVal titulos() As String)
            Name = "FRM_AYUDA_F4"
            Text = titulo
            Size = New Size(520, 400)
            StartPosition = FormStartPosition.CenterScreen
            ' Lets the form's KeyDown see Enter and Down before the focused control does.
            KeyPreview = True
            view = New DataView(dt)
            ' If the first name is not a column of the table, the lookup gives Nothing and this
            ' line throws; the other names are checked only when they are not empty.
            searchColumn = dt.Columns(campos(0)).ColumnName
            For i As Integer = 0 To campos.Length - 1
                If campos(i) <> "" Then
                    ' Empty names are skipped but i keeps counting, so titulos(i) still matches
                    ' campos(i); for example {"CODIGO","NOMBRE","",""} gives two columns, 300 and
                    ' 100 wide.
                    grdAyuda.Columns.Add(New DataGridViewTextBoxColumn With {.HeaderText = titulos(i),
                        .DataPropertyName = dt.Columns(campos(i)).ColumnName, .Width = If(i = 0, 300, 100)})
                End If
            Next
            grdAyuda.DataSource = view
            Dim buttons As New Panel With {.Dock = DockStyle.Bottom, .Height = 30}
            buttons.Controls.AddRange({btnAceptar, btnCancelar})
            Controls.AddRange({grdAyuda, txtBuscar, buttons})
            AcceptButton = btnAceptar
            CancelButton = btnCancelar
            ' A texto of " ab" becomes "ab" and selects the first row whose trimmed first column
            ' starts with "AB" in any case; a blank texto matches nothing and leaves the first row
            ' current.
            Dim start As String = If(texto, "").Trim
            For i As Integer = 0 To view.Count - 1
                If start <> "" AndAlso view(i)(searchColumn).ToString.Trim.StartsWith(start, StringComparison.OrdinalIgnoreCase) Then
                    Position(i)
                    Exit For
                End If
            Next
        End Sub

        Private Sub FRM_AYUDA_F4_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
            txtBuscar.Focus()
        End Sub

        Private Sub Position(ByVal index As Integer)
            ' The form's BindingContext hands out the same currency manager the grid uses for this
            ' view, so setting its Position moves the grid's current row.
            BindingContext(view).Position = index
        End Sub

        Private Sub txtBuscar_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtBuscar.TextChanged
            ' Quotes are doubled for the filter literal, and [, * and % are wrapped in brackets so
            ' LIKE takes them literally: typing 50% filters on LIKE '%50[%]%'. Convert lets a
            ' numeric column be searched as text, and an empty box clears the filter.
            Dim text As String = txtBuscar.Text.Replace("'", "''").Replace("[", "[[]").Replace("*", "[*]").Replace("%", "[%]")
            view.RowFilter = If(text = "", "", "Convert([" & searchColumn & "], 'System.String') LIKE '%" & text & "%'")
        End Sub

        Private Sub Accept() Handles btnAceptar.Click, grdAyuda.DoubleClick
            ' When the filter hides every row there is nothing to return, and the dialog stays
            ' open.
            If view.Count = 0 Then Return
            ' Math.Max turns a Position of -1, reported when there is no current row, into the
            ' first row.
            SelectedRow = view(Math.Max(0, BindingContext(view).Position)).Row
            DialogResult = DialogResult.OK
        End Sub

        Private Sub FRM_AYUDA_F4_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            If e.KeyCode = Keys.Enter Then
                ' Enter accepts from any control, the search box included, and is marked handled
                ' once Accept has run.
                e.Handled = True
                Accept()
            ElseIf e.KeyCode = Keys.Down AndAlso txtBuscar.Focused Then
                ' Down moves from the search box into the grid, so the list can then be walked
                ' with the arrow keys.
                grdAyuda.Focus()
            End If
        End Sub

    End Class

End Namespace
