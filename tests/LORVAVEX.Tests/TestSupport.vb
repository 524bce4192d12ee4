Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The database of the tests: the SQL Server stand-in that the README's test command starts, reached through
''' the settings file as the programs reach it.
''' </summary>
Public Module TestDb

    ''' <summary>Reads the settings and signs in the system user, as the programs' starts do.</summary>
    Public Sub Init()
        Dim config As New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99("Lorvavex")
        config.Read()
        LORVAVEX.PROCNASA.GLOBAL.CONFIG = config
        LORVAVEX.PROCNASA.GLOBAL.gUsuario = LORVAVEX.PROCNASA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("LORVAVEX")
        LORVAVEX.MINETRA.CoreFoundation.eBook.CONFIGURACION.gUSUARIO = LORVAVEX.PROCNASA.GLOBAL.gUsuario
    End Sub

    ''' <summary>Runs a batch; the arguments are bound as @p0, @p1, ... (through the framework's own commands).</summary>
    Public Function Exec(ByVal sql As String, ByVal ParamArray args() As Object) As Integer
        Return LORVAVEX.PROCNASA.DataAccess.Db.Execute(sql, args)
    End Function

    Public Function Query(ByVal sql As String, ByVal ParamArray args() As Object) As DataTable
        Return LORVAVEX.PROCNASA.DataAccess.Db.Query(sql, args)
    End Function

    Public Function Scalar(ByVal sql As String, ByVal ParamArray args() As Object) As Object
        Return LORVAVEX.PROCNASA.DataAccess.Db.Scalar(sql, args)
    End Function

    ''' <summary>A name no earlier test used, for books and templates.</summary>
    Public Function Unique(ByVal prefix As String) As String
        Return prefix & " " & Guid.NewGuid.ToString("N").Substring(0, 8)
    End Function

End Module

''' <summary>
''' Acting on the screens as a user does: finding controls by name, pressing keys, clicking.
''' </summary>
Public Module UI

    Public Function Find(Of T As Control)(ByVal root As Control, ByVal name As String) As T
        Return DirectCast(root.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Raises KeyDown (and KeyUp) on the control, as pressing the key does.</summary>
    Public Sub Key(ByVal ctrl As Control, ByVal keyData As Keys)
        Dim args As New KeyEventArgs(keyData)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctrl, {args})
        GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctrl, {args})
    End Sub

    ''' <summary>Raises DoubleClick on the control.</summary>
    Public Sub DoubleClick(ByVal ctrl As Control)
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctrl, {EventArgs.Empty})
    End Sub

    Public Sub Pump()
        For i As Integer = 1 To 5
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>The text of the log that a host program's stand-in writes, once it is written (up to 10 s).</summary>
    Public Function LogOf(ByVal host As String, ByVal log As String) As String
        For i As Integer = 1 To 100
            If File.Exists(log) AndAlso New FileInfo(log).Length > 0 Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.True(File.Exists(log), "the " & host & " stand-in did not record anything")
        Return File.ReadAllText(log)
    End Function

End Module

''' <summary>
''' Answers the modal windows that the code under test opens, from a WinForms timer that runs inside their
''' modal loop: a message box is recorded (its text in Messages) and answered with its first button; a form
''' with a registered handler (by Name or Text) is handed to it once.
''' </summary>
Public NotInheritable Class Dialogs
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly handlers As New List(Of KeyValuePair(Of String, Action(Of Form)))
    Private ReadOnly handled As New HashSet(Of Form)
    Private WithEvents timer As New Timer With {.Interval = 100}

    Public Sub New()
        timer.Start()
    End Sub

    ''' <summary>The next window named or titled key is handed to action.</summary>
    Public Sub OnForm(ByVal key As String, ByVal action As Action(Of Form))
        handlers.Add(New KeyValuePair(Of String, Action(Of Form))(key, action))
    End Sub

    Private Sub timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            If handled.Contains(f) OrElse Not f.Visible Then Continue For
            If f.GetType.Name = "MessageBoxForm" Then
                handled.Add(f)
                Messages.Add(CStr(f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.Controls.OfType(Of Button).OrderBy(Function(b) b.Left).First.PerformClick()
                Continue For
            End If
            Dim i As Integer = handlers.FindIndex(Function(h) h.Key = f.Name OrElse h.Key = f.Text)
            If i >= 0 Then
                Dim action As Action(Of Form) = handlers(i).Value
                handlers.RemoveAt(i)
                handled.Add(f)
                action(f)
            End If
        Next
    End Sub

    ''' <summary>Picks, in the F4 help, the first row that contains text, as typing it in the search box and pressing Aceptar.</summary>
    Public Sub PickInHelp(ByVal text As String)
        OnForm("FRM_AYUDA_F4", Sub(f)
                                    UI.Find(Of TextBox)(f, "txtBuscar").Text = text
                                    UI.Find(Of Button)(f, "btnAceptar").PerformClick()
                                End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Stop()
        timer.Dispose()
    End Sub

End Class
