Imports System.ComponentModel
Imports System.IO
Imports ZalviRio
Imports ZenroZa

Public Class IxbedorOpenDlg
    Inherits FileDialogExtenders.FileDialogControlBase

    Dim m_ConnectedProd As String = ""
    Dim m_FlashCfg As FlashConfig

    Public Property ConnectedProd As String
        Get
            Return m_ConnectedProd
        End Get
        Set(value As String)
            m_ConnectedProd = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Protected Overrides Sub OnPrepareMSDialog()

        ' The dialog opens in the user's My Pictures folder.
        MyBase.FileDlgInitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)

        If Environment.OSVersion.Version.Major < 6 Then
            ' Places: C:\, My Computer, Favorites, Printers, Fonts
            FileDialogExtenders.FileDialogPlaces.SetPlaces(Me.MSDialog, _
                New Object() {"c:\", _
                    17, _
                    6, _
                    4, _
                    20})
        End If

        ' this next line of code actually calls the openfiledialog
        MyBase.OnPrepareMSDialog()

        AddHandler EventFileNameChanged, AddressOf FileSelected

        ' This adds to the designer text "Target Calibrations: ".
        If Not m_ConnectedProd = "" Then
            ConnProdNameLbl.Text &= m_ConnectedProd
        Else
            ConnProdNameLbl.Text &= "Any"
        End If
    End Sub

    Private Sub FileSelected(ByVal Sender As IWin32Window, ByVal FilePath As String)

        Try

            ' Clears the previous file's details so a failed or skipped load leaves only the
            ' prefixes.
            m_FlashCfg = Nothing

            SWVerLbl.Text = "SW Version: "
            ProdNameLbl.Text = "Product Name: "
            CalNotesTxt.Text = ""
            SWBuildLbl.Text = "SW Build: "

            If FilePath = "" Or Path.GetExtension(FilePath) = "" Then Exit Sub

            ' If this throws, the catch logs the error and disables the OK button.
            m_FlashCfg = New FlashConfig(FilePath, My.Forms.MainForm)

            If Not m_FlashCfg Is Nothing Then

                SWVerLbl.Text &= m_FlashCfg.CodeLevel
                ProdNameLbl.Text &= m_FlashCfg.ProductName
                CalNotesTxt.Text &= m_FlashCfg.CalibrationNotes.CalNotes
                SWBuildLbl.Text &= m_FlashCfg.BuildDate & " " & m_FlashCfg.BuildTime

            End If

            ' This is an exact match, so Ctrl together with Shift or Alt does not bypass the
            ' product check.
            If Control.ModifierKeys <> Keys.Control Then

                ' This compares the file's product name with the connected product as a whole
                ' string.
                If m_ConnectedProd = "" OrElse (m_FlashCfg IsNot Nothing AndAlso m_FlashCfg.ProductName = m_ConnectedProd) Then
                    MyBase.FileDlgEnableOkBtn = True
                Else
                    MyBase.FileDlgEnableOkBtn = False
                End If
            Else
                MyBase.FileDlgEnableOkBtn = True
            End If

        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            MyBase.FileDlgEnableOkBtn = False
        End Try

    End Sub

End Class
