Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.eBook

    ''' <summary>
    ''' The signed-in user of the eBook screens, set by the program's start.
    ''' </summary>
    Public Module CONFIGURACION
        Public gUSUARIO As New PROCNASA.Classes.CLS_USUARIO
    End Module

    ''' <summary>
    ''' A book (dbCONF_BLOQ) with its template (CVE_DOC) and its header table (dbMAESTRA.TAB_ENC).
    ''' </summary>
    Public Class CLS_BLOQUE
        Public CVE_BLOQ As Integer
        Public DES_BLOQ As String = ""
        Public CVE_DOC As Integer
        Public EXCEL As Boolean
        Public BOOKVIRTUAL As Integer
        Public partialName1 As String = ""
        Public partialName2 As String = ""
        Public partialName3 As String = ""
        Public partialName4 As String = ""
        Public partialName5 As String = ""
        Public TAB_ENC As String = ""

        ''' <summary>The base columns of every book header table; the screens append the book's own columns.</summary>
        Public ReadOnly sqlCamposENC As String = "cve_enc int identity(1,1) primary key, cve_bloq int null, num_doc int null, " &
            "fha_alta datetime null, usuario varchar(10) null, actualizado int null, numdocpadre int null, blqpadre int null, cont_enc int null"
        ''' <summary>The base columns of every book detail table.</summary>
        Public ReadOnly sqlCamposDET As String = "cve_det int identity(1,1) primary key, cve_enc int null, cve_bloq int null, " &
            "num_doc int null, fha_alta datetime null, usuario varchar(10) null"

        Public Sub New()
        End Sub

        Public Sub New(ByVal id As Integer)
            Dim dt As DataTable = Db.Query("select B.CVE_BLOQ, B.DES_BLOQ, B.CVE_DOC, B.EXCEL, B.BOOKVIRTUAL, B.PARTIALNAME1, B.PARTIALNAME2, " &
                "B.PARTIALNAME3, B.PARTIALNAME4, B.PARTIALNAME5, M.TAB_ENC from dbCONF_BLOQ B left join dbMAESTRA M on M.CVE_BLOQ = B.CVE_BLOQ " &
                "where B.CVE_BLOQ = @p0", id)
            If dt.Rows.Count = 0 Then Return
            Dim r As DataRow = dt.Rows(0)
            CVE_BLOQ = r("CVE_BLOQ")
            DES_BLOQ = r("DES_BLOQ").ToString.Trim
            CVE_DOC = r("CVE_DOC")
            EXCEL = CInt(r("EXCEL")) <> 0
            BOOKVIRTUAL = r("BOOKVIRTUAL")
            partialName1 = r("PARTIALNAME1").ToString
            partialName2 = r("PARTIALNAME2").ToString
            partialName3 = r("PARTIALNAME3").ToString
            partialName4 = r("PARTIALNAME4").ToString
            partialName5 = r("PARTIALNAME5").ToString
            TAB_ENC = r("TAB_ENC").ToString.Trim
        End Sub

        ''' <summary>
        ''' Inserts the book and returns its new key. A book that is not virtual keeps its rows in dbENC&lt;key&gt;
        ''' and dbDET&lt;key&gt;, registered here in dbMAESTRA; a virtual book registers its own tables.
        ''' </summary>
        Public Function insert() As Integer
            CVE_BLOQ = Db.Scalar("insert into dbCONF_BLOQ (DES_BLOQ, CVE_DOC, FOL_ACT, EXCEL, BOOKVIRTUAL, PARTIALNAME1, PARTIALNAME2, " &
                "PARTIALNAME3, PARTIALNAME4, PARTIALNAME5, FHA_ALTA) values (@p0, @p1, 0, @p2, @p3, @p4, @p5, @p6, @p7, @p8, GETDATE()); " &
                "select CAST(SCOPE_IDENTITY() AS int)", DES_BLOQ, CVE_DOC, If(EXCEL, 1, 0), BOOKVIRTUAL,
                partialName1, partialName2, partialName3, partialName4, partialName5)
            If BOOKVIRTUAL = 0 Then
                TAB_ENC = "dbENC" & CVE_BLOQ
                Db.Execute("insert into dbMAESTRA (CVE_BLOQ, ID_DOC, TAB_ENC, TAB_DET) values (@p0, @p1, @p2, @p3)", CVE_BLOQ, CVE_DOC, TAB_ENC, "dbDET" & CVE_BLOQ)
            End If
            Return CVE_BLOQ
        End Function

        ''' <summary>Every book: DES_BLOQ, CVE_BLOQ.</summary>
        Public Shared Function GetAllDescBloques() As DataTable
            Return Db.Query("select DES_BLOQ, CVE_BLOQ from dbCONF_BLOQ order by DES_BLOQ")
        End Function

        ''' <summary>The fields of the book's template: columna (the column in TAB_ENC), nombre, tipocampo, tiposec.</summary>
        Public Function GetAllTemplateFields() As DataTable
            Return Db.Query("select COLUMNA as columna, NOMBRE as nombre, TIPOCAMPO as tipocampo, TIPOSEC as tiposec " &
                "from dbCONF_CAMPOS where ID_DOC = @p0 order by TAB_INDEX, ID_CAMPO", CVE_DOC)
        End Function

        ''' <summary>The fields of the book's template that hold values, as GetAllTemplateFields lists them.</summary>
        Public Function GetCamposPlantilla() As DataTable
            Return GetAllTemplateFields()
        End Function

        ''' <summary>The id of the template with that name, or 0.</summary>
        Public Function GetPlantillabyNombre(ByVal name As String) As Integer
            Dim id As Object = Db.Scalar("select ID_DOC from dbCONF_DOC where DESC_DOC = @p0", name)
            Return If(id Is Nothing OrElse IsDBNull(id), 0, CInt(id))
        End Function
    End Class

    ''' <summary>
    ''' A template (dbCONF_DOC).
    ''' </summary>
    Public Class CLS_PLANTILLA
        Public DESC_DOC As String = ""
        Public CommonTemplate As Integer

        ''' <summary>Inserts the template and returns its new id.</summary>
        Public Function insert() As Integer
            Return Db.Scalar("insert into dbCONF_DOC (DESC_DOC, COMMON_TEMPLATE) values (@p0, @p1); select CAST(SCOPE_IDENTITY() AS int)",
                DESC_DOC, CommonTemplate)
        End Function
    End Class

    ''' <summary>
    ''' A field of a template (dbCONF_CAMPOS), placed on the template's form. Its column is named as the field.
    ''' </summary>
    Public Class CLS_ControlBase
        Public TipoCampo As String = ""
        Public ID_Plantilla As Integer
        Public Descripcion As String = ""
        Public Location As Point
        Public TabIndex As Integer
        Public Width As Integer
        Public Nombre As String = ""
        Public Letra As String
        Public OrdenCalculo As Integer

        Public Sub Insert()
            Db.Execute("insert into dbCONF_CAMPOS (ID_DOC, NOMBRE, DESCRIPCION, COLUMNA, TIPOCAMPO, TIPOSEC, LETRA, ORDEN_CALCULO, POS_X, POS_Y, TAB_INDEX, ANCHO) " &
                "values (@p0, @p1, @p2, @p1, @p3, 'E', @p4, @p5, @p6, @p7, @p8, @p9)",
                ID_Plantilla, Nombre, Descripcion, TipoCampo, Letra, OrdenCalculo, Location.X, Location.Y, TabIndex, Width)
        End Sub
    End Class

    ''' <summary>
    ''' The lists of the Excel import screens.
    ''' </summary>
    Public Class CLS_EXCEL_IMPORT_LIST
        ''' <summary>The books made from Excel files: DES_BLOQ, CVE_BLOQ, ID_DOC.</summary>
        Public Shared Function getAllBookList() As DataTable
            Return Db.Query("select DES_BLOQ, CVE_BLOQ, CVE_DOC as ID_DOC from dbCONF_BLOQ where EXCEL = 1 order by DES_BLOQ")
        End Function

        ''' <summary>The common templates: DESC_DOC, ID_DOC, PREFIJO.</summary>
        Public Shared Function getAllCommonTemplatesList() As DataTable
            Return Db.Query("select DESC_DOC, ID_DOC, PREFIJO from dbCONF_DOC where COMMON_TEMPLATE = 1 order by DESC_DOC")
        End Function
    End Class

    ''' <summary>
    ''' The configuration of the Excel import screens.
    ''' </summary>
    Public Class CLS_CONFIGIMPORTEXCEL
        ''' <summary>The book that holds the import configuration (setting IMPORTEXCEL_BOOK), or 0 when not configured.</summary>
        Public Shared Function getBookId() As Integer
            Dim value As Object = Db.Scalar("select VALOR from dbCONF_SISTEMA where CLAVE = @p0", "IMPORTEXCEL_BOOK")
            Dim id As Integer
            If value IsNot Nothing AndAlso Not IsDBNull(value) Then Integer.TryParse(value.ToString, id)
            Return id
        End Function

        ''' <summary>The prompts of a template: ListOrder, Prompt, HelpId.</summary>
        Public Shared Function getConfigTable2(ByVal templateId As Integer) As DataTable
            Return Db.Query("select LISTORDER as ListOrder, PROMPT as Prompt, HELPID as HelpId from dbCONF_IMPORTEXCEL " &
                "where ID_DOC = @p0 order by LISTORDER", templateId)
        End Function

        ''' <summary>The rows of a help's table whose shown column holds the value.</summary>
        Public Shared Function getRecordByKey(ByVal helpId As Integer, ByVal value As String) As DataTable
            Dim help As New CLS_TAB_EST(helpId)
            Return Db.Query("select * from " & help.QuotedTable & " where [" & help.CAMPO1.Replace("]", "]]") & "] = @p0", value)
        End Function
    End Class

    ''' <summary>
    ''' A help definition (dbTAB_EST): the table to list, which has NUM_DOC, and the column to show (CAMPO1).
    ''' </summary>
    Public Class CLS_TAB_EST
        Public CAMPO1 As String = ""
        Private DESCRIPCION As String = ""
        Private TABLA As String = ""

        Public Sub New(ByVal helpId As Integer)
            Dim dt As DataTable = Db.Query("select DESCRIPCION, TABLA, CAMPO1 from dbTAB_EST where ID_AYUDA = @p0", helpId)
            If dt.Rows.Count = 0 Then Return
            DESCRIPCION = dt.Rows(0)("DESCRIPCION").ToString.Trim
            TABLA = dt.Rows(0)("TABLA").ToString.Trim
            CAMPO1 = dt.Rows(0)("CAMPO1").ToString.Trim
        End Sub

        Friend ReadOnly Property QuotedTable As String
            Get
                Return "[" & TABLA.Replace("]", "]]") & "]"
            End Get
        End Property

        ''' <summary>The F4 help over the table; the chosen row (with NUM_DOC and CAMPO1) or Nothing.</summary>
        Public Function showSimpleHelp() As DataRow
            Dim dt As DataTable = Db.Query("select * from " & QuotedTable)
            Return PROCNASA.Funciones.ayudaF4x_(dt, "", DESCRIPCION, CAMPO1, DESCRIPCION)
        End Function
    End Class

End Namespace

Namespace MINETRA.CoreFoundation.eBook.EntityObjects

    Public Class CLS_BookInfo
        Public Name As String = ""
        Public HeaderTableName As String = ""
    End Class

End Namespace

Namespace MINETRA.CoreFoundation.eBook.BusinessLayer

    ''' <summary>
    ''' Looks books up by key or by name.
    ''' </summary>
    Public Class CLS_Book
        ''' <summary>The book's name and header table; both empty when there is no such book.</summary>
        Public Function GetBook(ByVal id As Integer) As EntityObjects.CLS_BookInfo
            Dim info As New EntityObjects.CLS_BookInfo
            Dim book As New CLS_BLOQUE(id)
            info.Name = book.DES_BLOQ
            info.HeaderTableName = book.TAB_ENC
            Return info
        End Function

        ''' <summary>The key of the book with that name, or 0.</summary>
        Public Function GetId(ByVal name As String) As Integer
            Dim id As Object = Db.Scalar("select CVE_BLOQ from dbCONF_BLOQ where DES_BLOQ = @p0", name)
            Return If(id Is Nothing OrElse IsDBNull(id), 0, CInt(id))
        End Function

        Public Function ChkifBookExists(ByVal name As String) As Boolean
            Return GetId(name) > 0
        End Function
    End Class

End Namespace
