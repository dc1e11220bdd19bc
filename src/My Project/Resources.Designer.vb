Namespace My.Resources

    'The program's own resources: the images of My Project\Resources.resx.
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("OBMERIX.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property BrateVik_smal() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BrateVik_smal"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cube2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cube2"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
