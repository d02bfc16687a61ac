''' <summary>
''' Help > About: the program's name and version, the version taken from the assembly as the main
''' window's title and the splash screen take it.
''' </summary>
Public Class About

    Public Sub New()
        InitializeComponent()

        Dim Ver As Version = Me.GetType.Assembly.GetName.Version
        VersionLbl.Text = String.Format("Version {0}.{1}.{2} (build {3})", Ver.Major, Ver.Minor, Ver.Build, Ver.Revision)
    End Sub
End Class
