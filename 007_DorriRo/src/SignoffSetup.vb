''' <summary>
''' Edits a list of signal definitions in an editable list view and loads and saves them as files
''' through SignOffHelper. On loading, a file is deserialised into an ArrayList of SignOffData, and
''' LoadRowsFromList turns each entry into a row. On saving, FillListFromRows reads the rows back
''' into a new ArrayList, which is then serialised. Cell edits pass through SetupExList_ItemUpdated,
''' which repairs bad text before it can reach a save. The constructor must run LoadColumns before
''' any rows are built, because that is where ExCmb is filled, and rows index it by LoggerStyle. The
''' last saved or opened path is kept in the stored user settings and reloaded when the form is
''' shown.
''' </summary>
Public Class SignoffSetup

    ''' <summary>
    ''' Set by adding, removing or editing rows, and cleared only by a save that completes;
    ''' OKCmd_Click reads it to decide whether to offer a save.
    ''' </summary>
    Private m_IsDirty As Boolean = False

    ''' <summary>
    ''' ExCmb is the drop-down editor for the Style column. The position of each item is the
    ''' LoggerStyle number, so "Demand" is 0 and "Logged" is 6.
    ''' </summary>
    Private ExCmb As New ExListBox.EXControls.EXComboBox
    Private ExDispCmb As New ExListBox.EXControls.EXComboBox

    Private mDataTypesAL As ArrayList
    ''' <summary>
    ''' Path of the file last opened or saved in this session; it stays empty until one of those
    ''' succeeds.
    ''' </summary>
    Private mOpenFileName As String = ""

    ''' <summary>
    ''' Exposes the list last loaded or saved. Shown, DoSaveWork and OpenSetupCmd_Click replace it,
    ''' and NewSetupCmd_Click empties the same instance in place.
    ''' </summary>
    Public Property DataArray() As ArrayList
        Get
            Return mDataTypesAL
        End Get
        Set(ByVal value As ArrayList)
            mDataTypesAL = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        LoadColumns()
    End Sub

    ''' <summary>
    ''' Reopens the last used file when the form appears. If deserialising or building the rows
    ''' throws, the error is logged and the form stays open with whatever rows were built.
    ''' </summary>
    Private Sub SignoffSetup_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            Dim fileName As String = GetSetting("ZalvaTia", "Directories", "Signoff", "")
            If fileName <> ("") Then
                Dim newAL As New ArrayList
                Call SignOffHelper.DeSerialise(newAL, fileName)
                LoadRowsFromList(newAL)
                mDataTypesAL = newAL
            End If
        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        End Try
    End Sub
    Private Sub LoadColumns()
        Try
            ExCmb.Items.Clear()
            ExCmb.Items.Add(New ExListBox.EXControls.EXComboBox.EXItem("Demand"))
            ExCmb.Items.Add(New ExListBox.EXControls.EXComboBox.EXItem("Feedback"))
            ExCmb.Items.Add(New ExListBox.EXControls.EXComboBox.EXItem("Voltage"))
            ExCmb.Items.Add(New ExListBox.EXControls.EXComboBox.EXItem("Pressure"))
            ExCmb.Items.Add(New ExListBox.EXControls.EXComboBox.EXItem("Temperature"))
            ExCmb.Items.Add(New ExListBox.EXControls.EXComboBox.EXItem("Current"))
            ExCmb.Items.Add(New ExListBox.EXControls.EXComboBox.EXItem("Logged")) ' things that are present in original data but are just logged.
            ' DropDownList stops free typing, so a Style cell can only hold ExCmb item text, which
            ' FillListFromRows can match back to an index.
            ExCmb.DropDownStyle = ComboBoxStyle.DropDownList
            ExCmb.Name = "DataType"

            ExDispCmb.Items.Clear()
            ExDispCmb.Items.Add(New ExListBox.EXControls.EXComboBox.EXItem("F0"))
            ExDispCmb.Items.Add(New ExListBox.EXControls.EXComboBox.EXItem("F1"))
            ExDispCmb.Items.Add(New ExListBox.EXControls.EXComboBox.EXItem("F2"))
            ExDispCmb.Items.Add(New ExListBox.EXControls.EXComboBox.EXItem("F3"))
            ExDispCmb.DropDownStyle = ComboBoxStyle.DropDownList
            ExDispCmb.Name = "DisplayType"

            ' Column order fixes the SubItems indices used in LoadRowsFromList, AddRowCmd_Click,
            ' SetupExList_ItemUpdated and FillListFromRows; all of them must change together.
            SetupExList.Columns.Clear()
            ' Setup the coloumns of the IxbedorListView that will display the various items.
            SetupExList.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("Name", 150))
            SetupExList.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("ID", 50))
            SetupExList.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("Start bit", 80))
            SetupExList.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("Length", 50))
            SetupExList.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("Gain", 50))
            Dim idx As Integer = 0
            ' Columns.Add returns the new column's index, which is used to reach the header and
            ' make the Big Endian and Signed cells toggleable.
            idx = SetupExList.Columns.Add(New ExListBox.EXControls.EXBoolColumnHeader("Big Endian", My.Resources.OK16, My.Resources.Cancel16, 80))
            DirectCast(SetupExList.Columns(idx), ExListBox.EXControls.EXBoolColumnHeader).Editable = True
            idx = SetupExList.Columns.Add(New ExListBox.EXControls.EXBoolColumnHeader("Signed", My.Resources.OK16, My.Resources.Cancel16, 80))
            DirectCast(SetupExList.Columns(idx), ExListBox.EXControls.EXBoolColumnHeader).Editable = True
            SetupExList.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("Unit", 50))
            ' These two columns edit through the combo boxes built above instead of a text box.
            SetupExList.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("Display", ExDispCmb, 50))
            SetupExList.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("Style", ExCmb, 100))
        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Me.Close()
        End Try
    End Sub

    Private Sub LoadRowsFromList(ByVal AL As ArrayList)
        Try
            Me.SetupExList.Items.Clear()
            Dim q As SignOffData
            ' Each element is treated as SignOffData; an element of any other type makes the loop
            ' throw, and the catch keeps the rows added before it.
            For Each q In AL

                Dim datarow As New ExListBox.EXControls.EXListViewItem(q.Name)
                ' The ID is shown as hex, padded to at least 3 digits, so 256 becomes "0x100";
                ' FillListFromRows strips "0x" and parses it back as hex.
                datarow.SubItems.Add("0x" & q.ID.ToString("X3"))
                ' Start bit, length and gain are written as plain decimal text, which
                ' FillListFromRows reads back with CInt and CDbl.
                datarow.SubItems.Add(q.Startbit.ToString())
                datarow.SubItems.Add(q.Length.ToString())
                datarow.SubItems.Add(q.Gain.ToString())
                datarow.SubItems.Add(New ExListBox.EXControls.EXBoolListViewSubItem(q.BigEndian))
                datarow.SubItems.Add(New ExListBox.EXControls.EXBoolListViewSubItem(q.Signed))
                datarow.SubItems.Add(q.Unit)
                datarow.SubItems.Add(q.Format)
                ' This stores the correct enum from the q object as an integer indexed from the ExCmb combo box
                datarow.SubItems.Add(ExCmb.Items(q.LoggerStyle).ToString)
                SetupExList.Items.Add(datarow)
            Next
        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        End Try
    End Sub

    Private Sub AddRowCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddRowCmd.Click
        Try
            ' The defaults below already pass SetupExList_ItemUpdated's checks, so a new row can
            ' be saved without edits.
            Dim row As New ExListBox.EXControls.EXListViewItem("Logger Item")

            row.SubItems.Add("0x100")
            row.SubItems.Add("0")
            row.SubItems.Add("16")
            row.SubItems.Add("1.0")
            row.SubItems.Add(New ExListBox.EXControls.EXBoolListViewSubItem(True))
            row.SubItems.Add(New ExListBox.EXControls.EXBoolListViewSubItem(False))
            row.SubItems.Add("")
            row.SubItems.Add("F0")
            ' This text must match an ExCmb item so FillListFromRows can resolve it to an index, here 6.
            row.SubItems.Add("Logged")    ' set default option to be logged.
            SetupExList.Items.Add(row)
            m_IsDirty = True
        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)

        End Try
    End Sub

    Private Sub RemRowCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemRowCmd.Click
        Try
            If SetupExList.SelectedItems.Count <> 0 Then
                If IxbedorMessageFrm.Show(Me, "Confirm delete", "Are you sure you want to delete the items", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = Windows.Forms.DialogResult.Yes Then
                    ' The loop runs backwards because each Remove shrinks SelectedItems; counting
                    ' upwards would skip items or run past the end.
                    For i As Integer = SetupExList.SelectedItems.Count - 1 To 0 Step -1

                        SetupExList.SelectedItems(i).Remove()
                    Next
                End If
            End If
            m_IsDirty = True

        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)

        End Try
    End Sub

    Private Sub SetupExList_ItemUpdated(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetupExList.ItemUpdated
        Try
            ' Edits made through the combo box editors end here, so they run no checks and do not
            ' set the dirty flag.
            If TypeOf sender Is ExListBox.EXControls.EXComboBox Then
                Exit Sub
            End If

            ' Do some checks to see that all values entered into the items are  oK.
            Dim itm As ExListBox.EXControls.EXListViewItem = DirectCast(sender, ExListBox.EXControls.EXListViewItem)

            ' Check that the name is filled out
            If itm.SubItems.Item(0).Text = "" Then
                itm.SubItems.Item(0).Text = "Logger Item"
            End If

            ' This keeps the "0x" prefix that FillListFromRows strips before hex parsing, so "1A"
            ' becomes "0x1A".
            If itm.SubItems.Item(1).Text.Contains("0x") = False Then
                itm.SubItems.Item(1).Text = "0x" & itm.SubItems.Item(1).Text
            End If

            Dim result As Integer
            ' Start bit is capped at 63 and length at 16, and text that does not parse becomes
            ' "0". For example, "70" becomes "63", "20" becomes "16" and "abc" becomes "0". Only
            ' the upper bound is applied, so a negative number that parses is left as it is.
            If Integer.TryParse(itm.SubItems.Item(2).Text, result) = True Then
                If result > 63 Then itm.SubItems.Item(2).Text = "63"
            Else
                itm.SubItems.Item(2).Text = "0"
            End If

            If Integer.TryParse(itm.SubItems.Item(3).Text, result) = True Then
                If result > 16 Then itm.SubItems.Item(3).Text = "16"
            Else
                itm.SubItems.Item(3).Text = "0"
            End If

            Dim resultd As Double
            ' Any gain text that Double.TryParse rejects is reset to "1.0", which matches the
            ' value a new row starts with.
            If Double.TryParse(itm.SubItems.Item(4).Text, resultd) = False Then
                itm.SubItems.Item(4).Text = "1.0"
            End If

            m_IsDirty = True

        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)

        End Try
    End Sub

    Private Sub OKCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKCmd.Click
        ' The form closes in every path. If the user declines the save or cancels the dialog, the
        ' edits are discarded.
        If m_IsDirty Then
            ' Show save request on the Collection being dirty.
            If IxbedorMessageFrm.Show(Me, "Save Changes", "Do you wish to save the changes to the setup?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = Windows.Forms.DialogResult.Yes Then

                DoSaveWork()
            End If
        Else
            ' dont save if no changes have occured.
            If mOpenFileName <> ("") Then
                ' With nothing to save, the opened file is recorded again so that the next Shown
                ' reloads it.
                Call SaveSetting("ZalvaTia", "Directories", "Signoff", mOpenFileName)
            End If
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Appends one SignOffData to Al for each row, in display order. It reads cells by the column
    ''' positions set in LoadColumns.
    ''' </summary>
    Private Sub FillListFromRows(ByVal Al As ArrayList)
        Try
            Dim q As New SignOffData
            Dim itm As ExListBox.EXControls.EXListViewItem
            For Each itm In SetupExList.Items
                ' copy the list data into the q object
                q.Name = itm.Text
                ' Bad hex or number text throws here; the catch logs it and passes it on, so
                ' DoSaveWork writes no file.
                q.ID = Integer.Parse(itm.SubItems.Item(1).Text.Replace("0x", ""), Globalization.NumberStyles.HexNumber)
                q.Startbit = CInt(itm.SubItems.Item(2).Text)
                q.Length = CInt(itm.SubItems.Item(3).Text)
                q.Gain = CDbl(itm.SubItems.Item(4).Text)
                ' DirectCast requires cells 5 and 6 to be EXBoolListViewSubItem. Both
                ' LoadRowsFromList and AddRowCmd_Click create them that way.
                q.BigEndian = DirectCast(itm.SubItems(5), ExListBox.EXControls.EXBoolListViewSubItem).MyValue
                q.Signed = DirectCast(itm.SubItems(6), ExListBox.EXControls.EXBoolListViewSubItem).MyValue
                q.Unit = itm.SubItems.Item(7).Text
                q.Format = itm.SubItems.Item(8).Text

                ' Maps the Style text back to its ExCmb position; for example, "Voltage" matches
                ' at l = 2. If no item matches, LoggerStyle keeps the value a new SignOffData
                ' starts with.
                For l As Integer = 0 To ExCmb.Items.Count - 1
                    If ExCmb.Items(l).ToString() = itm.SubItems.Item(9).Text Then
                        q.LoggerStyle = l
                        Exit For
                    End If
                Next

                Al.Add(q)
                ' A new object is created after each Add, so the next row is not written into an
                ' entry already in the list.
                q = New SignOffData
            Next
        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Throw
        End Try
    End Sub


    Private Sub OpenFromFile()
    End Sub

    Private Sub TsSaveCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TsSaveCmd.Click
        DoSaveWork()
    End Sub

    ''' <summary>
    ''' Called both by the toolbar save and by OKCmd_Click. A failure in FillListFromRows or
    ''' Serialise is logged here, and the list, settings and dirty flag are left as they were.
    ''' </summary>
    Private Sub DoSaveWork()
        Try
            ' An empty grid shows no dialog and leaves the dirty flag as it is.
            If SetupExList.Items.Count <> 0 Then
                ' Save the current file...
                Dim dlg As New SaveFileDialog
                ' Starts the dialog in the folder of the path last stored in the settings, or from
                ' "C:\" if none has been stored.
                dlg.InitialDirectory = System.IO.Path.GetDirectoryName(GetSetting("ZalvaTia", "Directories", "Signoff", "C:\"))
                dlg.Filter = "Signoff Setup Files (*.sof)|*.sof|All files (*.*)|*.*"
                If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    If dlg.FileName <> "" Then
                        ' fill out the new signoff list.
                        Dim newAl As New ArrayList
                        ' This will fill the Newal arraylist with the current setup
                        FillListFromRows(newAl)
                        ' Serialize it.
                        SignOffHelper.Serialise(newAl, dlg.FileName)
                        ' The stored list and the settings are updated only after Serialise
                        ' returns, so a failed write leaves them unchanged.
                        mDataTypesAL = newAl
                        SaveSetting("ZalvaTia", "Directories", "Signoff", dlg.FileName)
                        mOpenFileName = dlg.FileName
                        ' This is cleared only once a file has been written.
                        m_IsDirty = False
                    End If
                End If
            End If

        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)

        End Try
    End Sub

    Private Sub OpenSetupCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenSetupCmd.Click
        Try
            Dim dlg As New OpenFileDialog
            dlg.Filter = "Signoff Setup Files (*.sof)|*.sof|All files (*.*)|*.*"
            ' Unlike DoSaveWork, this uses a lowercase "c:\" default. Both read the same stored
            ' setting.
            dlg.InitialDirectory = System.IO.Path.GetDirectoryName(GetSetting("ZalvaTia", "Directories", "Signoff", "c:\"))
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If dlg.FileName <> "" Then
                    Dim newAl As New ArrayList
                    Call SignOffHelper.DeSerialise(newAl, dlg.FileName)
                    ' The file name is recorded before the rows are built. LoadRowsFromList
                    ' catches its own errors, so a bad entry still leaves this file marked as
                    ' open.
                    mOpenFileName = dlg.FileName
                    LoadRowsFromList(newAl)
                    mDataTypesAL = newAl
                End If
            End If
        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the grid and empties the shared list in place, so anything holding the DataArray
    ''' reference sees it empty as well.
    ''' </summary>
    Private Sub NewSetupCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewSetupCmd.Click
        SetupExList.Items.Clear()
        If mDataTypesAL IsNot Nothing Then
            mDataTypesAL.Clear()
        End If
    End Sub
End Class
