Public Class Properties

    Public Event PropsChanged(ByVal Props As Object)

    Public Property PropObject() As Object
        Get
            Return PropGrid.SelectedObject
        End Get
        Set(ByVal value As Object)
            PropGrid.SelectedObject = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Fires on every grid edit and passes the whole selected object, not just the changed
    ''' property.
    ''' </summary>
    Public Sub PropGridPropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs)
        RaiseEvent PropsChanged(PropGrid.SelectedObject)
    End Sub

End Class
