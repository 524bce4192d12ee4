Imports System.Reflection

''' <summary>
''' DialogRunner &lt;args&gt;: calls EjecutaReportes' Sub Main with the arguments and answers what it opens: each
''' message box is printed ("MSG text") and answered with its first button, each other window is printed
''' ("FORM title") and closed.
''' </summary>
Module Runner

    Private WithEvents timer As New Timer With {.Interval = 100}

    Sub Main(ByVal args() As String)
        timer.Start()
        Assembly.Load("EjecutaReportes").EntryPoint.Invoke(Nothing, New Object() {args})
    End Sub

    Private Sub timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            If Not f.Visible OrElse Not f.Modal Then Continue For
            If f.GetType.Name = "MessageBoxForm" Then
                Console.WriteLine("MSG " & CStr(f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.Controls.OfType(Of Button).OrderBy(Function(b) b.Left).First.PerformClick()
            Else
                Console.WriteLine("FORM " & f.Text)
                f.Close()
            End If
        Next
    End Sub

End Module
