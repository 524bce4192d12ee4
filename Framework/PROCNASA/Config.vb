Namespace PROCNASA.BusinessLayer

    ''' <summary>
    ''' The settings of an application, read from the plain file &lt;appName&gt;.ini that ships in the
    ''' program's folder: one Key=Value a line, lines starting with ; are comments.
    ''' </summary>
    Public Class CLS_Config99
        Private ReadOnly appName As String

        Public SystemConnectionString As String = ""
        Public PassConnectionString As String = ""
        Public EstuderConnectionString As String = ""

        Public CONN_STRING_BOOK As String = ""
        Public CONN_STRING_PASS As String = ""
        Public CONN_STRING_SIST As String = ""
        Public CLAVE_SISTEMA As String = ""

        Public Sub New(ByVal appName As String)
            Me.appName = appName
        End Sub

        Public Sub Read()
            For Each line As String In IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, appName & ".ini"))
                Dim pos As Integer = line.IndexOf("="c)
                If line.TrimStart.StartsWith(";") OrElse pos < 1 Then Continue For
                Dim value As String = line.Substring(pos + 1).Trim
                Select Case line.Substring(0, pos).Trim.ToUpper
                    Case "SYSTEMCONNECTIONSTRING" : SystemConnectionString = value
                    Case "PASSCONNECTIONSTRING" : PassConnectionString = value
                    Case "ESTUDERCONNECTIONSTRING" : EstuderConnectionString = value
                End Select
            Next
        End Sub
    End Class

End Namespace

Namespace PROCNASA

    ''' <summary>
    ''' The settings and the signed-in user of the running program, set by its start.
    ''' </summary>
    Public Module [GLOBAL]
        Public CONFIG As BusinessLayer.CLS_Config99
        Public gUsuario As Classes.CLS_USUARIO
    End Module

End Namespace
