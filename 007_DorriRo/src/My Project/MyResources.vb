Namespace My

    ' My.Resources.X and My.Resources.Resources.X reach the one set of resources that the root
    ' class Resources (Resources.Designer.vb) declares.
    Friend Class Resources
        Inherits Global.DorriRo.Resources

        Friend Class Resources
            Inherits Global.DorriRo.Resources
        End Class
    End Class
End Namespace
