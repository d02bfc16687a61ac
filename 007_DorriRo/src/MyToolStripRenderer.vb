''' <summary>
''' Draws tool strips in the professional style, taking its colors from a MyNamespace.ToolRenderer
''' color table.
''' </summary>
Class MyToolStripRenderer
    Inherits System.Windows.Forms.ToolStripProfessionalRenderer
    Public Sub New()
        MyBase.New(New MyNamespace.ToolRenderer())
    End Sub
End Class
