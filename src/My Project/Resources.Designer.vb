Namespace My.Resources
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("PhotoPPK.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property btn() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btn"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property gbtn() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("gbtn"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property prog() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("prog"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property r() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("r"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property b() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("b"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
