Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("BSPTool.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property AboutText() As String
            Get
                Return ResourceManager.GetString("AboutText")
            End Get
        End Property

        Friend ReadOnly Property HelpText() As String
            Get
                Return ResourceManager.GetString("HelpText")
            End Get
        End Property
    End Module
End Namespace
