' Shows the calibration history kept in an XML file as a virtual list with the newest entry first,
' and lets the user save one entry to a calibration file, compare two entries, roll back to one
' entry (online only) or import a history file. LoadCalibrationHistory reads the list of keys,
' sorts them in descending order and fills an ordered dictionary. The list view then asks for each
' row by position in that dictionary. Each row's Tag holds its key, and the toolbar and menu
' handlers use that key to find the entry again. A rollback checks the entry against the current
' configuration's bytes, writes a new history entry and raises RollBackCal.
Imports ZalviRio
Imports ZenroZa
Imports System.ComponentModel
Imports ExListBox

Public Class CalibrationHistory

    ''' <summary>
    ''' Raised only after a rollback is confirmed with OK in the compare dialog, and after the new
    ''' history entry has been written; the dialog itself is passed so handlers can read its result.
    ''' </summary>
    Public Event RollBackCal(sender As Object, oCalCompareWin As CalCompare)

    Private m_oXMLAccess As XMLAccess
    ''' <summary>
    ''' Filled in descending key order by LoadCalibrationHistory, so list row n is the dictionary's
    ''' nth enumerated entry; replaced with a new instance on every load.
    ''' </summary>
    Private m_colHistory As Dictionary(Of String, FlashConfig.SaveConfigHistoryEntry)
    ''' <summary>
    ''' The configuration currently in use: the baseline that rollback compares against, and the
    ''' object that reads, writes and imports history entries.
    ''' </summary>
    Private m_oFlashConfig As FlashConfig

    ''' <summary>
    ''' Reopened on every load, including the reload after an import.
    ''' </summary>
    Private m_sSaveHistoryFilePath As String

    ''' <summary>
    ''' bOnline decides whether rollback can be reached at all; the columns are built before the
    ''' first load so rows have somewhere to go.
    ''' </summary>
    Public Sub New(sSaveHistoryFilePath As String, oFlashConfig As FlashConfig, bOnline As Boolean)
        InitializeComponent()

        'turn on VirtualMode, also need a backstore.
        exlvCalibrationHistory.VirtualMode = True
        ' Starts at zero so no rows are requested before the dictionary exists;
        ' LoadCalibrationHistory sets the real count.
        exlvCalibrationHistory.VirtualListSize = 0
        exlvCalibrationHistory.MultiSelect = True

        'set listview to double buffer (this reduces flicker)
        Dim propertyInfo As Reflection.PropertyInfo = exlvCalibrationHistory.[GetType]().GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        ' DoubleBuffered is a protected Control property, so it can only be set from outside
        ' through reflection with the NonPublic flag.
        propertyInfo.SetValue(exlvCalibrationHistory, True, Nothing)

        m_oFlashConfig = oFlashConfig
        m_sSaveHistoryFilePath = sSaveHistoryFilePath

        'disable the rollback as this is a massive can of worms
        tsbRollBack.Visible = bOnline
        ' The double-click handler checks tsbRollBack.Available, so hiding the button also turns
        ' off rollback by double-click.
        RollBackToolStripMenuItem.Visible = bOnline

        exlvCalibrationHistory.Columns.Add(New EXControls.EXColumnHeader("Date", 60))
        exlvCalibrationHistory.Columns.Add(New EXControls.EXColumnHeader("Time", 60))
        exlvCalibrationHistory.Columns.Add(New EXControls.EXColumnHeader("Description", 300))
        exlvCalibrationHistory.Columns.Add(New EXControls.EXColumnHeader("User", 120))
        exlvCalibrationHistory.Columns.Add(New EXControls.EXColumnHeader("Machine Name", 120))

        Dim il_small As New ImageList
        il_small.ImageSize = New Size(20, 20)
        exlvCalibrationHistory.SmallImageList = il_small

        LoadCalibrationHistory()
    End Sub

    ''' <summary>
    ''' Creates a new XMLAccess and dictionary each time it is called, so a reload drops all old
    ''' rows. If access is refused, the error is shown and the list ends up with zero rows.
    ''' </summary>
    Private Sub LoadCalibrationHistory()
        m_oXMLAccess = New XMLAccess("Ixbedor_iFace_Calibration_History")
        m_colHistory = New Dictionary(Of String, FlashConfig.SaveConfigHistoryEntry)

        'Attempt to lock access for exclusive use
        Dim eResult As XMLAccess.enumXMLAccessResult
        If m_oXMLAccess.CheckXMLAccess(m_sSaveHistoryFilePath, eResult) Then

            'All is OK so proceed
            Dim oXMLDoc As xml.XmlDocument = m_oXMLAccess.OpenXMLDocument(m_sSaveHistoryFilePath)

            ' Nothing here means the file has no key list, and the list is left empty.
            Dim sHistoryFiles() As String = m_oXMLAccess.ReadArray_1D(oXMLDoc, "HistoryList")
            If sHistoryFiles IsNot Nothing Then
                Dim lstFiles As List(Of String) = sHistoryFiles.ToList
                ' Sort followed by Reverse gives descending order; for example, keys "K1", "K3",
                ' "K2" are added as "K3", "K2", "K1".
                lstFiles.Sort()
                lstFiles.Reverse()
                For Each sKey As String In lstFiles
                    Dim oData As FlashConfig.SaveConfigHistoryEntry = m_oFlashConfig.ReadCalibrationHistory(oXMLDoc, sKey)
                    ' An entry that ReadCalibrationHistory cannot read is skipped, so the row
                    ' count can be smaller than the number of keys. A key that appears twice in
                    ' the list would make Add throw.
                    If oData IsNot Nothing Then
                        m_colHistory.Add(sKey, oData)
                    End If
                Next
            End If

            m_oXMLAccess.CloseXMLDocument(m_sSaveHistoryFilePath)
        Else
            IxbedorMessageFrm.Show(Me, "Calibration History", "Could not access history data", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR)
        End If

        ' Runs on both the success and failure paths, so the list always matches the dictionary's
        ' current count.
        exlvCalibrationHistory.VirtualListSize = m_colHistory.Count
        exlvCalibrationHistory.Refresh()
    End Sub

    ''' <summary>
    ''' Called by the list view for each row it needs to draw. ElementAt walks the dictionary from
    ''' the start on each call, so each request costs time in proportion to the row index.
    ''' </summary>
    Private Sub exlvCalibrationHistory_RetrieveVirtualItem(sender As Object, e As RetrieveVirtualItemEventArgs) Handles exlvCalibrationHistory.RetrieveVirtualItem
        Dim index As Integer = e.ItemIndex
        Dim oData As FlashConfig.SaveConfigHistoryEntry = m_colHistory.ElementAt(index).Value
        Dim sKey As String = m_colHistory.ElementAt(index).Key

        'set the values in the listview depending on the index(row)
        Dim lvItem As New EXControls.EXListViewItem(oData.DateTimeOffset.ToString("dd/MM/yy"))
        lvItem.SubItems.Add(oData.DateTimeOffset.ToString("HH:mm:ss"))
        lvItem.SubItems.Add(oData.Description)
        lvItem.SubItems.Add(oData.UserName)
        lvItem.SubItems.Add(oData.MachineName)
        ' The handlers read the key back from Tag instead of trusting that the row index still
        ' matches the dictionary.
        lvItem.Tag = sKey

        e.Item = lvItem
    End Sub

    ''' <summary>
    ''' Needs exactly one selected row. It builds a FlashConfig from the entry's stored bytes, so
    ''' the saved file holds that historic calibration rather than the current one.
    ''' </summary>
    Private Sub tsbSaveCalibrationToFile_Click(sender As Object, e As EventArgs) Handles tsbSaveCalibrationToFile.Click
        Try
            Dim oIndexes As ListView.SelectedIndexCollection = exlvCalibrationHistory.SelectedIndices
            Select Case oIndexes.Count
                Case 1
                    Dim iRow As Integer = oIndexes(0)
                    Dim oItem As EXControls.EXListViewItem = DirectCast(exlvCalibrationHistory.Items(iRow), EXControls.EXListViewItem)
                    Dim sKey As String = Convert.ToString(oItem.Tag)
                    Dim oData As FlashConfig.SaveConfigHistoryEntry = m_colHistory(sKey)
                    Dim bOk As Boolean
                    Dim oCompCfg As New FlashConfig(oData.CalibrationData, bOk, Me)

                    'Open a save dialog to save the configuration for this entry to a file
                    Dim oSaveDlg As New IxbedorSaveDlg
                    oSaveDlg.FileDlgFilter = "Ixbedor iFace Calibration File (*.sic)|*.sic"
                    ' The last folder used is kept in the user's settings under the CalDir key,
                    ' with C:\ as the default, and is updated only when the dialog returns OK.
                    oSaveDlg.FileDlgInitialDirectory = GetSetting("ZalvaTia", "Directories", "CalDir", "C:\")
                    ' The date text "dd/MM/yy" becomes "dd_MM_yy" because a slash cannot appear in
                    ' a file name.
                    oSaveDlg.FileDlgFileName = String.Format("{0} - {1}", oCompCfg.ConfigName, oItem.Text.Replace("/", "_"))
                    oSaveDlg.FileDlgCheckFileExists = False
                    oSaveDlg.SWBuild = oCompCfg.BuildDate & " " & oCompCfg.BuildTime
                    oSaveDlg.SWVer = oCompCfg.CodeLevel
                    oSaveDlg.UnitInfo = oCompCfg.ProductName
                    oSaveDlg.CalNotes = oCompCfg.CalibrationNotes.CalNotes

                    If oSaveDlg.ShowDialog() = DialogResult.OK Then
                        SaveSetting("ZalvaTia", "Directories", "CalDir", IO.Path.GetDirectoryName(oSaveDlg.FileDlgFileName))

                        'Check if calibration notes have changed if so update the flash settings
                        If oSaveDlg.CalNotes <> oCompCfg.CalibrationNotes.CalNotes Then
                            oCompCfg.CalibrationNotes.CalNotes = oSaveDlg.CalNotes
                        End If
                        oCompCfg.SaveConfig(oSaveDlg.FileDlgFileName)
                    End If

                Case Is < 1
                    IxbedorMessageFrm.Show(Me, "Save Calibration", "Select an entry to save", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE)
                Case Is > 1
                    IxbedorMessageFrm.Show(Me, "Save Calibration", "Only one entry must be selected for saving", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE)
            End Select
        Catch ex As Exception
            ' Any failure while saving is only logged; the user sees no message.
            DebugLog.Instance.LogException([Reflection].Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Needs exactly two selected rows. The first selected index becomes the first config passed to
    ''' CalCompare.
    ''' </summary>
    Private Sub tsbCompare_Click(sender As Object, e As EventArgs) Handles tsbCompare.Click
        Dim oIndexes As ListView.SelectedIndexCollection = exlvCalibrationHistory.SelectedIndices
        Select Case oIndexes.Count
            Case 2
                Dim iRow As Integer = oIndexes(0)
                Dim iRow1 As Integer = oIndexes(1)
                Dim oItem As EXControls.EXListViewItem = DirectCast(exlvCalibrationHistory.Items(iRow), EXControls.EXListViewItem)
                Dim oItem1 As EXControls.EXListViewItem = DirectCast(exlvCalibrationHistory.Items(iRow1), EXControls.EXListViewItem)
                Dim sKey As String = Convert.ToString(oItem.Tag)
                Dim sKey1 As String = Convert.ToString(oItem1.Tag)

                Dim oData1 As FlashConfig.SaveConfigHistoryEntry = m_colHistory(sKey)
                Dim oData2 As FlashConfig.SaveConfigHistoryEntry = m_colHistory(sKey1)

                'Create config classes
                Dim bOk1 As Boolean
                Dim oCfg As New FlashConfig(oData1.CalibrationData, bOk1, Me)
                Dim oCfg1 As New FlashConfig(oData2.CalibrationData, bOk1, Me)

                Dim bCompareRequired As Boolean = False
                ' A quick byte check stops the compare window from opening for identical
                ' calibrations. Different lengths count as different without checking any bytes.
                If oCfg.FlashCfgBytes.Length = oCfg1.FlashCfgBytes.Length Then
                    For i As Integer = 0 To oCfg.FlashCfgBytes.Length - 1
                        If oCfg.FlashCfgBytes(i) <> oCfg1.FlashCfgBytes(i) Then
                            bCompareRequired = True
                            Exit For
                        End If
                    Next
                Else
                    bCompareRequired = True
                End If

                If bCompareRequired Then
                    ' The third argument is False here and True in rollback, and only rollback
                    ' acts on the dialog's result.
                    Dim oCalCompareDlg As New CalCompare(oCfg, oCfg1, False)
                    oCalCompareDlg.ShowDialog(Me)
                Else
                    IxbedorMessageFrm.Show(Me, "Compare History", "Calibrations are identical", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE)
                End If

            Case Is < 2
                IxbedorMessageFrm.Show(Me, "Compare History", "Two entries need selecting for comparison (Using the Ctrl key)", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE)
            Case Is > 2
                IxbedorMessageFrm.Show(Me, "Compare History", "Only two entries must be selected for comparison", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE)
        End Select
    End Sub

    Private Sub exlvCalibrationHistory_DoubleClick(sender As Object, e As EventArgs) Handles exlvCalibrationHistory.DoubleClick
        ' Available is False while the button is hidden, so an offline form ignores double-clicks.
        If tsbRollBack.Available Then tsbRollBack_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Rolls back to the single selected entry. The entry is first compared byte by byte with the
    ''' current m_oFlashConfig, and a calibration identical to the current one is refused.
    ''' </summary>
    Private Sub tsbRollBack_Click(sender As Object, e As EventArgs) Handles tsbRollBack.Click
        Dim oIndexes As ListView.SelectedIndexCollection = exlvCalibrationHistory.SelectedIndices
        Select Case oIndexes.Count
            Case 1
                Dim iRow As Integer = oIndexes(0)
                Dim oItem As EXControls.EXListViewItem = DirectCast(exlvCalibrationHistory.Items(iRow), EXControls.EXListViewItem)
                Dim sKey As String = Convert.ToString(oItem.Tag)
                Dim oData As FlashConfig.SaveConfigHistoryEntry = m_colHistory(sKey)

                'Create rollback config class
                Dim bOk As Boolean
                Dim oCfg As New FlashConfig(oData.CalibrationData, bOk, Me)

                'Check it's different to the current
                Dim bCompareRequired As Boolean = False
                If m_oFlashConfig.FlashCfgBytes.Length = oCfg.FlashCfgBytes.Length Then
                    For i As Integer = 0 To m_oFlashConfig.FlashCfgBytes.Length - 1
                        If m_oFlashConfig.FlashCfgBytes(i) <> oCfg.FlashCfgBytes(i) Then
                            bCompareRequired = True
                            Exit For
                        End If
                    Next
                Else
                    bCompareRequired = True
                End If

                If bCompareRequired Then
                    'Create the save calibration compare window
                    Dim oCalCompareDlg As New CalCompare(m_oFlashConfig, oCfg, True)
                    ' Nothing is recorded unless the user accepts with OK.
                    If oCalCompareDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        'Calibration has been rolled back, so update flash cal history
                        Dim oHistoryData As New FlashConfig.SaveConfigHistoryEntry
                        oHistoryData.DateTimeOffset = Now
                        ' The description records the timestamp of the entry rolled back to,
                        ' written with a four-digit year, while the new entry itself takes the
                        ' current time.
                        oHistoryData.Description = String.Format("Calibration Rolled Back From {0}", oData.DateTimeOffset.ToString("dd/MM/yyyy HH:mm:ss"))
                        oHistoryData.UserName = Environment.UserName
                        oHistoryData.MachineName = Net.Dns.GetHostName
                        oHistoryData.CalibrationData = oCfg.FlashCfgBytes
                        ' The new entry goes to the history file, but this form's dictionary is
                        ' not reloaded, so the new row does not appear until the next load.
                        m_oFlashConfig.SaveConfigChangeToHistoryFile(oHistoryData)
                        RaiseEvent RollBackCal(Me, oCalCompareDlg)
                    End If
                Else
                    'Calibrations are identical, no point in saving again
                    IxbedorMessageFrm.Show(Me, "Rollback History", "Calibrations are identical", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE)
                End If

            Case Is < 1
                IxbedorMessageFrm.Show(Me, "Rollback History", "Select an entry to rollback", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE)
            Case Is > 1
                IxbedorMessageFrm.Show(Me, "Rollback History", "Only one entry must be selected for rollback", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE)
        End Select
    End Sub

    ''' <summary>
    ''' Runs LoadCalibrationHistory even when the dialog is cancelled, so the list is always re-read
    ''' from the file.
    ''' </summary>
    Private Sub tsbImportHistory_Click(sender As Object, e As EventArgs) Handles tsbImportHistory.Click
        Dim dlg As New OpenFileDialog()
        dlg.Filter = "Ixbedor Calibration History File (*.sch)|*.sch|All Files (*.*)|*.*"
        dlg.InitialDirectory = GetSetting("ZalvaTia", "Directories", "CalHistDir", "C:\")
        If dlg.ShowDialog() = DialogResult.OK Then
            ' The import folder is remembered under its own CalHistDir key, separate from the
            ' CalDir key used for saving.
            SaveSetting("ZalvaTia", "Directories", "CalHistDir", IO.Path.GetDirectoryName(dlg.FileName))

            m_oFlashConfig.ImportCalibrationHistory(dlg.FileName)
        End If

        LoadCalibrationHistory()
    End Sub

    ''' <summary>
    ''' Each menu item calls the matching toolbar handler and passes itself as sender, so the menu
    ''' and the toolbar share one code path.
    ''' </summary>
    Private Sub SaveCalibrationToFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveCalibrationToFileToolStripMenuItem.Click
        tsbSaveCalibrationToFile_Click(SaveCalibrationToFileToolStripMenuItem, Nothing)
    End Sub

    Private Sub CompareHistoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CompareHistoryToolStripMenuItem.Click
        tsbCompare_Click(CompareHistoryToolStripMenuItem, Nothing)
    End Sub

    Private Sub RollBackToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RollBackToolStripMenuItem.Click
        tsbRollBack_Click(RollBackToolStripMenuItem, Nothing)
    End Sub

    Private Sub ImportHistoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportHistoryToolStripMenuItem.Click
        tsbImportHistory_Click(ImportHistoryToolStripMenuItem, Nothing)
    End Sub

    Private Sub oCheckBox_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub CalibrationHistory_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' The field is set to Nothing at the end, so this guard makes a second Closing event do
        ' nothing.
        If exlvCalibrationHistory IsNot Nothing Then
            ' Setting the row count to zero first means the list no longer asks for rows from the
            ' dictionary while it leaves virtual mode and is cleared.
            exlvCalibrationHistory.VirtualListSize = 0
            exlvCalibrationHistory.VirtualMode = False ' Mono refuses Clear on a list in virtual mode
            exlvCalibrationHistory.Clear()
            exlvCalibrationHistory = Nothing
        End If
    End Sub
End Class
