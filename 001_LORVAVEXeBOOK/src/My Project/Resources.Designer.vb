Namespace My.Resources

    ''' <summary>
    ''' The strings of My Project/Resources.resx, read through a ResourceManager as VB's resource generator does.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("LORVAVEX.eBOOK.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>The assembly's name, as the documentation address expects it (MN).</summary>
        Friend ReadOnly Property AssemblyName() As String
            Get
                Return ResourceManager.GetString("AssemblyName")
            End Get
        End Property
    End Module

End Namespace
