Namespace My.Resources

    ''' <summary>
    ''' The images of My Project/Resources.resx, read in the manner of a generated resource module.
    ''' The .resx holds them as bytes, which the SDK build embeds without any extra package.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("CalnoLin.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Private Function GetBitmap(ByVal Name As String) As System.Drawing.Bitmap
            Return New System.Drawing.Bitmap(New System.IO.MemoryStream(CType(ResourceManager.GetObject(Name), Byte())))
        End Function

        Friend ReadOnly Property OK() As System.Drawing.Bitmap
            Get
                Return GetBitmap("OK")
            End Get
        End Property

        Friend ReadOnly Property Cancel() As System.Drawing.Bitmap
            Get
                Return GetBitmap("Cancel")
            End Get
        End Property
    End Module
End Namespace
