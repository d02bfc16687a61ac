''' <summary>
''' The images of Resource.resx, read in the manner of a generated resource class. The .resx
''' holds them as bytes, which the SDK build embeds without any extra package.
''' </summary>
Friend Class Resource

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If resourceMan Is Nothing Then
                resourceMan = New Global.System.Resources.ResourceManager("SimpleTextControl.Resource", GetType(Resource).Assembly)
            End If
            Return resourceMan
        End Get
    End Property

    Private Shared Function GetBitmap(ByVal Name As String) As System.Drawing.Bitmap
        Return New System.Drawing.Bitmap(New System.IO.MemoryStream(CType(ResourceManager.GetObject(Name), Byte())))
    End Function

    Friend Shared ReadOnly Property Size() As System.Drawing.Bitmap
        Get
            Return GetBitmap("Size")
        End Get
    End Property

    Friend Shared ReadOnly Property Edit() As System.Drawing.Bitmap
        Get
            Return GetBitmap("Edit")
        End Get
    End Property

    Friend Shared ReadOnly Property Close() As System.Drawing.Bitmap
        Get
            Return GetBitmap("Close")
        End Get
    End Property

    Friend Shared ReadOnly Property BarGauge() As System.Drawing.Bitmap
        Get
            Return GetBitmap("BarGauge")
        End Get
    End Property

    Friend Shared ReadOnly Property NumGauge() As System.Drawing.Bitmap
        Get
            Return GetBitmap("NumGauge")
        End Get
    End Property

    Friend Shared ReadOnly Property DialGauge() As System.Drawing.Bitmap
        Get
            Return GetBitmap("DialGauge")
        End Get
    End Property
End Class
