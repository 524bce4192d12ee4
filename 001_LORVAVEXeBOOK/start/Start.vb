Imports System.Globalization
Imports System.Threading
Imports LORVAVEX.PROCNASA

''' <summary>
''' The start of the eBook screens: eBook.exe &lt;screen&gt; [arguments]. It reads the settings and signs in
''' the system user as EjecutaReportes does when no credentials are given, then opens the screen.
''' </summary>
Public Module Start

    Public Sub Main(ByVal args() As String)
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Dim config As New BusinessLayer.CLS_Config99("Lorvavex")
        config.Read()
        [GLOBAL].CONFIG = config
        [GLOBAL].gUsuario = Classes.CLS_USUARIO.GetUsuaurioByLogin_("LORVAVEX")
        MINETRA.CoreFoundation.eBook.CONFIGURACION.gUSUARIO = [GLOBAL].gUsuario

        Dim screen As Form = NewScreen(args)
        If screen Is Nothing Then
            MessageBox.Show("Uso: eBook frmConsolidation [maestro nuevo [catEmpresa cveEmpresa]] | frmFileVirtualBook | " &
                            "frmExcelImportCommon | frmUpdateBookFromBook", "eBook")
            Return
        End If
        Try
            screen.ShowDialog()
        Catch ex As ObjectDisposedException
            ' The screen closed itself while loading (frmConsolidation's unattended run).
        End Try
    End Sub

    ''' <summary>The screen named by the first argument; frmConsolidation takes its books from the others.</summary>
    Public Function NewScreen(ByVal args() As String) As Form
        Select Case If(args.Length > 0, args(0), "")
            Case "frmConsolidation"
                Dim f As New frmConsolidation
                If args.Length > 1 Then f.sMasterBook = args(1)
                If args.Length > 2 Then f.sNewBook = args(2)
                If args.Length > 3 Then f.catEmpresa = args(3)
                If args.Length > 4 Then f.cveEmpresa = args(4)
                Return f
            Case "frmUpdateBookFromBook" : Return New frmUpdateBookFromBook
            Case "frmExcelImportCommon" : Return New frmExcelImportCommon
            Case "frmFileVirtualBook" : Return New frmFileVirtualBook
        End Select
        Return Nothing
    End Function

End Module
