Namespace My.Resources

    ''' <summary>
    ''' The resources of My Project\Resources.resx, read in the manner of a generated resource
    ''' module. The .resx holds the images as bytes, which the SDK build embeds as they are.
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ZenroZa.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property HelpNone() As Byte()
            Get
                Return CType(ResourceManager.GetObject("HelpNone"), Byte())
            End Get
        End Property

        Friend ReadOnly Property IxbedorMessage() As Global.System.Drawing.Bitmap
            Get
                Return New Global.System.Drawing.Bitmap(New Global.System.IO.MemoryStream(CType(ResourceManager.GetObject("IxbedorMessage"), Byte())))
            End Get
        End Property

        Friend ReadOnly Property IxbedorMessageRed() As Global.System.Drawing.Bitmap
            Get
                Return New Global.System.Drawing.Bitmap(New Global.System.IO.MemoryStream(CType(ResourceManager.GetObject("IxbedorMessageRed"), Byte())))
            End Get
        End Property
    End Module
End Namespace
