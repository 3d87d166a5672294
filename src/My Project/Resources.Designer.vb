Namespace My.Resources

    'The project's resources (My Project/Resources.resx), read through a ResourceManager.
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Pelmemex.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property LEDoff() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LEDoff"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LEDon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LEDon"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property pelmemex1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("pelmemex1"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
