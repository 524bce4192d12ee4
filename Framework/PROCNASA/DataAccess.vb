Namespace PROCNASA.DataAccess

    ''' <summary>
    ''' Runs the callers' SQL on SQL Server. ExecuteNonQuery returns 0 when the batch ran; SQL errors are
    ''' raised as SqlException for the callers to catch.
    ''' </summary>
    Public Class SqlHelper

        Public Shared Function ExecuteDatatable(ByVal sql As String, ByVal connectionString As String) As DataTable
            Dim dt As New DataTable
            Using da As New SqlDataAdapter(sql, connectionString)
                da.Fill(dt)
            End Using
            Return dt
        End Function

        Public Shared Function ExecuteNonQuery(ByVal sql As String, ByVal connectionString As String) As Integer
            Using cn As New SqlConnection(connectionString), cmd As New SqlCommand(sql, cn)
                cn.Open()
                cmd.ExecuteNonQuery()
            End Using
            Return 0
        End Function

    End Class

    ''' <summary>
    ''' A data adapter over one connection string, for callers that fill their own tables.
    ''' </summary>
    Public Class CLS_DATA
        Private ReadOnly connectionString As String
        Public DataAdapter As SqlDataAdapter

        Public Sub New(ByVal connectionString As String)
            Me.connectionString = connectionString
        End Sub

        Public Sub SetDataAdapter_(ByVal sql As String)
            DataAdapter = New SqlDataAdapter(sql, connectionString)
        End Sub
    End Class

    ''' <summary>
    ''' The variables stored for a session (dbSESS_VARS). A session exists while it has variables.
    ''' </summary>
    Public Class CLS_SESS_VARS
        Private ReadOnly sessionId As Integer

        Public Sub New(ByVal sessionId As String)
            Integer.TryParse(sessionId, Me.sessionId)
        End Sub

        ''' <summary>The session's id, or 0 when there is no such session.</summary>
        Public Function getSessionId() As Integer
            If sessionId > 0 AndAlso CInt(Db.Scalar("select count(*) from dbSESS_VARS where SESSION_ID = @p0", sessionId)) > 0 Then
                Return sessionId
            End If
            Return 0
        End Function

        ''' <summary>The variable's value, or "" when it is not stored; hasError tells a failed read.</summary>
        Public Function getVar(ByVal name As String, ByRef hasError As Boolean) As String
            Try
                hasError = False
                Dim value As Object = Db.Scalar("select VAR_VALUE from dbSESS_VARS where SESSION_ID = @p0 and VAR_NAME = @p1", sessionId, name)
                If value Is Nothing OrElse IsDBNull(value) Then Return ""
                Return CStr(value)
            Catch ex As Exception
                hasError = True
                Return ""
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Parameterized commands of the framework's own SQL, on the system connection: the arguments are
    ''' bound in order as @p0, @p1, ... (Nothing is sent as NULL).
    ''' </summary>
    Friend Module Db

        Private Function NewCommand(ByVal cn As SqlConnection, ByVal sql As String, ByVal args() As Object) As SqlCommand
            Dim cmd As New SqlCommand(sql, cn)
            For i As Integer = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(args(i), DBNull.Value))
            Next
            Return cmd
        End Function

        Public Function Query(ByVal sql As String, ByVal ParamArray args() As Object) As DataTable
            Dim dt As New DataTable
            Using cn As New SqlConnection([GLOBAL].CONFIG.SystemConnectionString), da As New SqlDataAdapter(NewCommand(cn, sql, args))
                da.Fill(dt)
            End Using
            Return dt
        End Function

        Public Function Scalar(ByVal sql As String, ByVal ParamArray args() As Object) As Object
            Using cn As New SqlConnection([GLOBAL].CONFIG.SystemConnectionString), cmd As SqlCommand = NewCommand(cn, sql, args)
                cn.Open()
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Public Function Execute(ByVal sql As String, ByVal ParamArray args() As Object) As Integer
            Using cn As New SqlConnection([GLOBAL].CONFIG.SystemConnectionString), cmd As SqlCommand = NewCommand(cn, sql, args)
                cn.Open()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

    End Module

End Namespace

Namespace PROCNASA.Classes

    ''' <summary>
    ''' A user of the system (dbUSUARIOS).
    ''' </summary>
    Public Class CLS_USUARIO
        Public Iniciales As String = ""

        Public Shared Function ExistUsuario_(ByVal login As String, ByVal password As String) As Boolean
            Return CInt(DataAccess.Db.Scalar("select count(*) from dbUSUARIOS where LOGIN = @p0 and PASSWORD = @p1", login, password)) > 0
        End Function

        ''' <summary>The user with that login; a user with no initials when there is none.</summary>
        Public Shared Function GetUsuaurioByLogin_(ByVal login As String) As CLS_USUARIO
            Dim user As New CLS_USUARIO
            Dim dt As DataTable = DataAccess.Db.Query("select INICIALES from dbUSUARIOS where LOGIN = @p0", login)
            If dt.Rows.Count > 0 Then user.Iniciales = dt.Rows(0)("INICIALES").ToString.Trim
            Return user
        End Function
    End Class

End Namespace
