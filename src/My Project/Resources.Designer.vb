Namespace My.Resources

    ''' <summary>
    ''' The project's own resources, from My Project/Resources.resx.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ECAT_2610_Configurator.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The ESI template XML (ECAT_2610.xml) that Create ESI fills with the PDOs.
        ''' </summary>
        Friend ReadOnly Property ECAT_2610() As String
            Get
                Return ResourceManager.GetString("ECAT_2610")
            End Get
        End Property
    End Module

End Namespace
