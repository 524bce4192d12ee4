' Stand-in for SpreadsheetGear (Factory, IWorkbook, ISheets, ISheet and
' Data.GetDataFlags), written from the calls in frmFileVirtualBook and frmExcelImportCommon.
' The reading of the .xls file is handed to ExcelDataReader.
Namespace SpreadsheetGear

    Public Class Factory
        ''' <summary>An empty workbook, without sheets.</summary>
        Public Shared Function GetWorkbook() As IWorkbook
            Return New Workbook()
        End Function

        ''' <summary>Reads every sheet of the file (Excel 97-2003) at once.</summary>
        Public Shared Function GetWorkbook(fileName As String) As IWorkbook
            Return New Workbook(fileName)
        End Function
    End Class

    Public Interface IWorkbook
        ReadOnly Property Sheets As ISheets
        ''' <summary>One DataTable per sheet, in sheet order; the first row gives the column names.</summary>
        Function GetDataSet(flags As Data.GetDataFlags) As DataSet
    End Interface

    Public Interface ISheets
        ReadOnly Property Count As Integer
        ''' <summary>Zero-based.</summary>
        Default ReadOnly Property Item(index As Integer) As ISheet
    End Interface

    Public Interface ISheet
        ReadOnly Property Name As String
    End Interface

    Friend Class Workbook
        Implements IWorkbook, ISheets

        Private ReadOnly list As New List(Of Worksheet)

        Public Sub New()
        End Sub

        Public Sub New(fileName As String)
            Using stream = File.Open(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite),
                  reader = ExcelReaderFactory.CreateReader(stream)
                Do
                    Dim sheet As New Worksheet(reader.Name)
                    While reader.Read()
                        Dim row(reader.FieldCount - 1) As Object
                        For i = 0 To row.Length - 1
                            row(i) = reader.GetValue(i)
                        Next
                        sheet.Rows.Add(row)
                    End While
                    list.Add(sheet)
                Loop While reader.NextResult()
            End Using
        End Sub

        Public ReadOnly Property Sheets As ISheets Implements IWorkbook.Sheets
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Count As Integer Implements ISheets.Count
            Get
                Return list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As ISheet Implements ISheets.Item
            Get
                Return list(index)
            End Get
        End Property

        Public Function GetDataSet(flags As Data.GetDataFlags) As DataSet Implements IWorkbook.GetDataSet
            Dim ds As New DataSet
            For Each sheet In list
                ds.Tables.Add(sheet.ToTable(flags))
            Next
            Return ds
        End Function
    End Class

    Friend Class Worksheet
        Implements ISheet

        Public ReadOnly Property Name As String Implements ISheet.Name
        Public ReadOnly Rows As New List(Of Object())

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        ''' <summary>
        ''' The sheet's used cells as a table: the first row names the columns (an empty header cell
        ''' gets "Column" and its 1-based position; a repeated name, ignoring case, gets "_2", "_3"...
        ''' when the flags allow it, otherwise an error). With FormattedText every cell is the text a
        ''' user sees, otherwise its typed value. Empty cells are DBNull.
        ''' </summary>
        Friend Function ToTable(flags As Data.GetDataFlags) As DataTable
            Dim formatted = (flags And Data.GetDataFlags.FormattedText) <> 0
            Dim table As New DataTable(Name)
            Dim height = Rows.Count
            While height > 0 AndAlso Rows(height - 1).All(AddressOf IsEmpty)
                height -= 1
            End While
            Dim width = 0
            For r = 0 To height - 1
                For c = Rows(r).Length - 1 To width Step -1
                    If Not IsEmpty(Rows(r)(c)) Then width = c + 1 : Exit For
                Next
            Next
            If height = 0 Then Return table

            For c = 0 To width - 1
                Dim header = Cell(0, c)
                Dim colName = If(IsEmpty(header), "Column" & (c + 1), CellText(header))
                If table.Columns.Contains(colName) Then
                    If (flags And Data.GetDataFlags.AllowDuplicateColumnNames) = 0 Then
                        Throw New DuplicateNameException(String.Format("La columna '{0}' está repetida en la hoja '{1}'.", colName, Name))
                    End If
                    Dim n = 2
                    While table.Columns.Contains(colName & "_" & n)
                        n += 1
                    End While
                    colName = colName & "_" & n
                End If
                table.Columns.Add(colName, If(formatted, GetType(String), GetType(Object)))
            Next

            For r = 1 To height - 1
                Dim values(width - 1) As Object
                For c = 0 To width - 1
                    Dim v = Cell(r, c)
                    values(c) = If(IsEmpty(v), DBNull.Value, If(formatted, CellText(v), v))
                Next
                table.Rows.Add(values)
            Next
            Return table
        End Function

        Private Function Cell(r As Integer, c As Integer) As Object
            Return If(c < Rows(r).Length, Rows(r)(c), Nothing)
        End Function

        Private Shared Function IsEmpty(v As Object) As Boolean
            Return v Is Nothing OrElse IsDBNull(v) OrElse Trim(v.ToString()) = ""
        End Function

        ''' <summary>
        ''' The text shown for a cell: numbers to 15 significant digits without exponent, dates as
        ''' the short date (with the time when there is one), in the current culture.
        ''' </summary>
        Private Shared Function CellText(v As Object) As String
            If TypeOf v Is Double AndAlso Math.Abs(CDbl(v)) < 1.0E+28 Then Return CDec(v).ToString(CultureInfo.CurrentCulture)
            If TypeOf v Is DateTime Then
                Dim d = CDate(v)
                Return If(d.TimeOfDay = TimeSpan.Zero, d.ToShortDateString(), d.ToString(CultureInfo.CurrentCulture))
            End If
            Return Convert.ToString(v, CultureInfo.CurrentCulture)
        End Function
    End Class

End Namespace

Namespace SpreadsheetGear.Data

    ''' <summary>frmFileVirtualBook passes CType(7, GetDataFlags), which holds both named flags.</summary>
    <Flags>
    Public Enum GetDataFlags
        AllowDuplicateColumnNames = 1
        FormattedText = 2
    End Enum

End Namespace
