Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.eBook

    ''' <summary>
    ''' The column configuration of a virtual book made from a file (dbCONF_FILEVIRTUAL and one
    ''' dbCONF_FILEVIRTUAL_COL row per column of the sheet). The arrays hold one entry per column, except
    ''' ColumnCode, which holds the positions (0-based) of the included columns in table order.
    ''' </summary>
    Public Class CLS_FILE_VIRTUAL_CNF
        Public WorkSheetName As String = ""
        Public IncludeColumn() As String = {}
        Public ColumnName() As String = {}
        Public ColumnType() As String = {}
        Public KeyColumn() As String = {}
        Public OriginalName() As String = {}
        Public ColumnCode() As Integer = {}
        Public BookName As String = ""
        Public bookCode As Integer
        Public templateCode As Integer
        Public lastFileImported As String = ""
        Public lastImportDate As Date

        ''' <summary>
        ''' Stores the configuration of bookCode. COLUMN_CODE is the column's 1-based place among the
        ''' book's columns, NULL for a column left out.
        ''' </summary>
        Public Sub saveConf()
            Db.Execute("insert into dbCONF_FILEVIRTUAL (CVE_BLOQ, ID_DOC, BOOK_NAME, WORK_SHEET, LAST_FILE, LAST_DATE) " &
                "values (@p0, @p1, @p2, @p3, @p4, @p5)", bookCode, templateCode, BookName, WorkSheetName, lastFileImported, lastImportDate)
            For i As Integer = 0 To ColumnName.Length - 1
                Dim place As Integer = Array.IndexOf(If(ColumnCode, {}), i)
                Db.Execute("insert into dbCONF_FILEVIRTUAL_COL (CVE_BLOQ, COL_NUM, ORIGINAL_NAME, COLUMN_NAME, COLUMN_TYPE, INCLUDE_COL, " &
                    "KEY_COL, COLUMN_CODE) values (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)", bookCode, i + 1, OriginalName(i),
                    ColumnName(i), ColumnType(i), IncludeColumn(i), KeyColumn(i), If(place >= 0, CObj(place + 1), Nothing))
            Next
        End Sub
    End Class

End Namespace
