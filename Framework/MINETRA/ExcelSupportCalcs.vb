Namespace MINETRA.CoreFoundation.eBook

    ''' <summary>
    ''' The calculations of the Excel import screen: the letters of numeric fields and the column definitions of a sheet.
    ''' </summary>
    Partial Public Class CLS_EXCEL_SUPPORT

        ''' <summary>The letter after the given one, as Excel names columns: "" gives A, A gives B, Z gives AA.</summary>
        Public Shared Function getNextLetter(ByVal letter As String) As String
            Dim n As Integer = 0
            For Each c As Char In letter.Trim.ToUpper
                n = n * 26 + AscW(c) - AscW("A"c) + 1
            Next
            Return getExcelColumnName(n + 1)
        End Function

        ''' <summary>
        ''' Fills definitionGrid with one row per column of the table shown in dataGrid: Columna and Nombre Campo
        ''' the column's name, Incluir "Incluir", Tipo "Numero" when every non-empty value is a number, "Fecha" when
        ''' every one is a date, else "Texto". The definitions are shown through a DataView
        ''' (as the screens read them) that takes no new rows and deletes none.
        ''' </summary>
        Public Shared Sub performCalcs(ByVal dataGrid As DataGrid, ByVal definitionGrid As DataGrid)
            Dim data As DataTable = TryCast(dataGrid.DataSource, DataTable)
            Dim defs As New DataTable("ColType")
            For Each name As String In {"Columna", "Incluir", "Nombre Campo", "Tipo"}
                defs.Columns.Add(name, GetType(String))
            Next
            defs.Columns("Columna").ReadOnly = True
            If data IsNot Nothing Then
                For Each col As DataColumn In data.Columns
                    Dim values = data.Rows.Cast(Of DataRow).Select(Function(r) r(col).ToString.Trim).Where(Function(v) v <> "").ToList
                    Dim d As Double, t As DateTime
                    Dim tipo As String = "Texto"
                    If values.Count > 0 AndAlso values.All(Function(v) Double.TryParse(v, Globalization.NumberStyles.Any, Nothing, d)) Then
                        tipo = "Numero"
                    ElseIf values.Count > 0 AndAlso values.All(Function(v) DateTime.TryParse(v, t)) Then
                        tipo = "Fecha"
                    End If
                    defs.Rows.Add(col.ColumnName.Trim, "Incluir", col.ColumnName.Trim, tipo)
                Next
            End If
            defs.DefaultView.AllowNew = False
            defs.DefaultView.AllowDelete = False
            definitionGrid.DataSource = defs.DefaultView
        End Sub

    End Class

End Namespace
