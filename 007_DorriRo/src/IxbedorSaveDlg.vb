''' <summary>
''' Extends a file dialog control base with a panel that shows calibration notes, software build and
''' version, product name and a logo. Before the system dialog appears, OnPrepareMSDialog sets the
''' starting folder to My Pictures and turns off the file-exists check. Clicking the notes box opens
''' a borderless, topmost popup form over it with a multiline editor. When that popup loses focus,
''' its text is copied back to the notes box and the popup is closed. The two popup fields are
''' shared by the mouse-down and deactivate handlers.
''' </summary>
Public Class IxbedorSaveDlg
    Inherits FileDialogExtenders.FileDialogControlBase

#Region " Save Properties and methods "

    ''' <summary>
    ''' Gets/sets the Calibration notes which will show up in the SaveFileDialog
    ''' </summary>
    Public Property CalNotes() As String
        Get
            Return CalNotesTxt.Text
        End Get
        Set(ByVal value As String)
            CalNotesTxt.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets SW Build, which shows up in the Save dialog.
    ''' </summary>
    Public Property SWBuild() As String
        Get
            ' The getter returns an empty string, not the label text; the setter only adds a
            ' prefix, so "12" shows as "SW Build 12".
            Return ""
        End Get
        Set(ByVal value As String)
            SWBuildLbl.Text = "SW Build " + value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets SW Version, which shows up in the Save dialog.
    ''' </summary>
    Public Property SWVer() As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)
            SWVerLbl.Text = "SW Version " + value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the unit information, which will show up in the dialog
    ''' </summary>
    Public Property UnitInfo() As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)
            ' The value is prefixed before display, so reading UnitInfo back does not give this
            ' text.
            ProdNameLbl.Text = "Product Name " + value
        End Set
    End Property

#End Region

#Region "Object"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        LogoBox.Image = My.Resources.IxbedorLogo

    End Sub

#End Region

#Region "Overrided methods"
    Protected Overrides Sub OnPrepareMSDialog()
        ' The starting folder is assigned before the base preparation runs.
        MyBase.FileDlgInitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
        ' A major version below 6 means an older Windows, and the places bar is only customised
        ' there.
        If Environment.OSVersion.Version.Major < 6 Then
            FileDialogExtenders.FileDialogPlaces.SetPlaces(MyBase.MSDialog, "c:\", 17, 6, 4, 20)
        End If
        MyBase.OnPrepareMSDialog()
        ' Set after the base preparation so the user can type the name of a file that does not
        ' exist yet.
        Me.MSDialog.CheckFileExists = False
    End Sub
#End Region

#Region "Place holder for calibration notes"

    Private oCalNotesForm As System.Windows.Forms.Form
    Private oCalNotesTextBox As System.Windows.Forms.TextBox


    Private Sub CalNotesTxt_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CalNotesTxt.MouseDown

        ' Any popup that is still open is closed first, so only one exists at a time.
        If Not oCalNotesForm Is Nothing Then
            oCalNotesForm.Close()
            oCalNotesForm = Nothing
        End If

        oCalNotesForm = New System.Windows.Forms.Form
        oCalNotesForm.FormBorderStyle = Windows.Forms.FormBorderStyle.None

        ' PointToScreen(Point.Empty) gives this control's screen origin, and adding the notes box
        ' offset covers that box exactly. For example, origin (300,200) plus (10,40) gives
        ' (310,240).
        Dim iCalNoteLeft As Integer = PointToScreen(Point.Empty).X + CalNotesTxt.Location.X
        Dim iCalNoteTop As Integer = PointToScreen(Point.Empty).Y + CalNotesTxt.Location.Y
        Dim iCalNoteWidth As Integer = CalNotesTxt.Size.Width
        Dim iCalNoteHeigth As Integer = CalNotesTxt.Size.Height
        Dim iBorder As Integer = 1

        oCalNotesForm.StartPosition = FormStartPosition.Manual
        oCalNotesForm.Location = New Point(iCalNoteLeft, iCalNoteTop)
        oCalNotesForm.Size = New Size(iCalNoteWidth, iCalNoteHeigth)
        ' The form colour shows as a frame because the inner box is inset by iBorder on each side,
        ' so a width of 200 gives a 198-pixel box.
        oCalNotesForm.BackColor = SystemColors.MenuHighlight
        oCalNotesTextBox = New System.Windows.Forms.TextBox
        oCalNotesTextBox.Name = "oCalNotesTextBox"
        oCalNotesTextBox.Multiline = True
        oCalNotesTextBox.Location = New System.Drawing.Point(iBorder, iBorder)
        oCalNotesTextBox.Size = New System.Drawing.Size(iCalNoteWidth - iBorder * 2, iCalNoteHeigth - iBorder * 2)
        oCalNotesTextBox.Text = CalNotesTxt.Text
        ' Puts the caret after the existing text.
        oCalNotesTextBox.SelectionStart = CalNotesTxt.Text.Length
        oCalNotesTextBox.SelectionLength = 0
        oCalNotesForm.Controls.Add(oCalNotesTextBox)
        AddHandler oCalNotesForm.Deactivate, AddressOf oCalNotesForm_Deactivate
        oCalNotesForm.Show()
        ' Set after Show so the popup stays above the dialog.
        oCalNotesForm.TopMost = True
    End Sub


    ''' <summary>
    ''' Clicking anywhere outside the popup commits the edit and discards the popup.
    ''' </summary>
    Private Sub oCalNotesForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not oCalNotesTextBox Is Nothing Then
            CalNotesTxt.Text = oCalNotesTextBox.Text
        End If
        ' Detached so the handler does not stay attached to the discarded form.
        RemoveHandler oCalNotesForm.Deactivate, AddressOf oCalNotesForm_Deactivate
        oCalNotesTextBox = Nothing
        oCalNotesForm.Close()
        oCalNotesForm = Nothing
    End Sub

#End Region

End Class
