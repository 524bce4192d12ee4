Namespace Global.LORVAVEX.MINETRA.WinForms.eBook

    ''' <summary>
    ''' Runs a report of dbREPORTES: its QUERY gets the filters as @FILTRO1..@FILTRO10 and Main's document number
    ''' as @NUM_DOC (Nothing or 0 -> NULL); RP100010 counts the records while they are read, then the rows are shown
    ''' in a window titled with the report's NOMBRE.
    ''' </summary>
    Public Class CLS_Report

        Public Sub PerformReport(ByVal reportId As Integer, ByVal filters As ArrayList, ByVal sessionId As Integer)
            Dim cs As String = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            Dim def As New DataTable
            Using da As New SqlDataAdapter("select NOMBRE, QUERY from dbREPORTES where REPORT_ID = @id", cs)
                da.SelectCommand.Parameters.AddWithValue("@id", reportId)
                da.Fill(def)
            End Using
            ' An unknown report id stops here with a warning, before any progress window is
            ' created.
            If def.Rows.Count = 0 Then
                MessageBox.Show("No existe el reporte " & reportId, "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            Dim rows As New DataTable
            Using progress As New EjecutaReportes.RP100010
                progress.Show()
                Application.DoEvents()
                ' RowChanged fires as Fill adds each row, so the label follows the count while the
                ' query is read; after the third row it reads "Registros: 3".
                AddHandler rows.RowChanged, Sub(s, e) progress.lblRegistros.Text = "Registros: " & rows.Rows.Count
                Try
                    Using da As New SqlDataAdapter(CStr(def.Rows(0)("QUERY")), cs)
                        For i As Integer = 1 To 10
                            ' Entry i-1 feeds @FILTRO<i>, so filters(0) goes to @FILTRO1. A
                            ' Nothing entry is sent as DBNull, and the query sees NULL for that
                            ' filter.
                            da.SelectCommand.Parameters.AddWithValue("@FILTRO" & i, If(filters(i - 1), DBNull.Value))
                        Next
                        ' A document number above zero is passed as it is. Zero or less is sent as
                        ' NULL.
                        da.SelectCommand.Parameters.AddWithValue("@NUM_DOC", If(EjecutaReportes.Main._Num_Doc > 0, EjecutaReportes.Main._Num_Doc, DBNull.Value))
                        da.Fill(rows)
                    End Using
                Catch ex As SqlException
                    ' Only SqlException is handled. The progress window is hidden before the
                    ' message, and the Using still disposes it when Exit Sub leaves.
                    progress.Hide()
                    MessageBox.Show("Error al ejecutar el reporte: " & ex.Errors(0).Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End Try
                ' The count is written once more after Fill. A query that returns no rows raises
                ' no RowChanged, and this line still shows "Registros: 0".
                progress.lblRegistros.Text = "Registros: " & rows.Rows.Count
                progress.Hide()

                ' The grid binds straight to rows and adds no new-row line. The Using disposes the
                ' window once the user closes it.
                Using result As New Form With {.Text = CStr(def.Rows(0)("NOMBRE")), .Size = New Size(800, 500), .StartPosition = FormStartPosition.CenterScreen}
                    result.Controls.Add(New DataGridView With {.Name = "grdReporte", .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells, .DataSource = rows})
                    result.ShowDialog()
                End Using
            End Using
        End Sub

    End Class

End Namespace
