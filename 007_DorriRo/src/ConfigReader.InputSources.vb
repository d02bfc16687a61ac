' Builds and maintains the input-source grid of the ConfigReader dock window and the column layout
' of the CAN output grid, mirroring the Input objects held in FlashCfg.m_Inputs.
' LoadInputSrcColumns and LoadInputSrcRows must add columns and sub-items in the same order.
' InputSrcItemUpdated and InputSrcUpdateLive read cells back by fixed index, and every index after
' Default shifts by two when the product name contains "ddu". Edits flow from the grid into the
' Input objects and then refresh the dependent lists, while InputSrcUpdateLive pushes live
' readings the other way. The Calibration link opens a modal table editor, and
' FindAndCloseModalForms can cancel such dialogs from outside.
Imports ExListBox
Imports ZenroZa
Imports ZalviRio
Imports System.Reflection
Imports WeifenLuo.WinFormsUI.Docking

Partial Public Class ConfigReader
    Inherits DockContent

    ''' <summary>
    ''' Status icons for the grid's Status column: index 0 is shown by default, 1 when an input's
    ''' error mask hits m_InputsFailVal, and 2 when it hits m_InputsWarnVal.
    ''' </summary>
    Private StatusImg As ImageList
    ''' <summary>
    ''' Error-action icons, where indexes 0, 1 and 2 pair with the None, Warn and Halt entries and
    ''' with the numeric Input.ErrorType values of the same number.
    ''' </summary>
    Private ErrTypeImgLst As ImageList
    Private Const MAX_CAL_READ_TRIES As Integer = 10

    ''' <summary>
    ''' load the input source columns into the listview
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadInputSrcColumns()
        ' A new combo is built on each call, and its item order defines the stored value, because
        ' InputSrcItemUpdated copies SelectedIndex straight into ErrorType (None=0, Warn=1,
        ' Halt=2).
        Dim ErrTypecmb As New EXControls.EXComboBox
        ErrTypecmb.Items.Add(New EXControls.EXComboBox.EXImageItem(ErrTypeImgLst.Images(0), "None"))
        ErrTypecmb.Items.Add(New EXControls.EXComboBox.EXImageItem(ErrTypeImgLst.Images(1), "Warn"))
        ErrTypecmb.Items.Add(New EXControls.EXComboBox.EXImageItem(ErrTypeImgLst.Images(2), "Halt"))
        ErrTypecmb.ItemHeight = 20
        ErrTypecmb.DropDownStyle = ComboBoxStyle.DropDownList
        ' InputSrcItemUpdated recognises edits from this column by checking for this exact Name.
        ErrTypecmb.Name = "ErrType"

        With InputSrcExlV
            .Columns.Add(New EXControls.EXColumnHeader("Name", 100))
            ' The Source editor shares m_InputSrcCmb, which LoadInputSrcCmb fills with source
            ' names; an edited name is turned back into an address by GetSourceAddressFromName.
            .Columns.Add(New EXControls.EXEditableColumnHeader("Source", m_InputSrcCmb, 100))
            .Columns.Add(New EXControls.EXEditableColumnHeader("Alias", 80))
            .Columns.Add(New EXControls.EXColumnHeader("Status", 60))
            .Columns.Add(New EXControls.EXEditableColumnHeader("Fail Min", 60))
            .Columns.Add(New EXControls.EXEditableColumnHeader("Fail Max", 60))
            .Columns.Add(New EXControls.EXEditableColumnHeader("Error Action", ErrTypecmb, 80))
            .Columns.Add(New EXControls.EXEditableColumnHeader("Default", 60))
            ' The case-insensitive "ddu" test inserts two alarm columns before Units, so without
            ' DDU Units is column 8 and Filter 9, and with DDU they become 10 and 11; every fixed
            ' sub-item index in this class follows that split.
            If FlashCfg.ProductName.ToLower.Contains("ddu") Then
                .Columns.Add(New EXControls.EXEditableColumnHeader("Alarm Min", 60))
                .Columns.Add(New EXControls.EXEditableColumnHeader("Alarm Max", 70))
            End If
            .Columns.Add(New EXControls.EXEditableColumnHeader("Units", 50))
            .Columns.Add(New EXControls.EXEditableColumnHeader("Filter", 60))
            .Columns.Add(New EXControls.EXEditableColumnHeader("Calibration", 70))
            .Columns.Add(New EXControls.EXColumnHeader("Raw", 60))
            .Columns.Add(New EXControls.EXColumnHeader("Unfiltered", 60))
            .Columns.Add(New EXControls.EXColumnHeader("Final", 60))
        End With
    End Sub
    Private Sub LoadInputSrcRows()
        ' The gain bands choose the number of decimals later used to scale the Raw column in
        ' InputSrcUpdateLive. For example, 0.5 gives F0, 0.1 gives F1, 0.01 gives F2 and 0.001
        ' gives F3. A gain above 1.0 fails the first test and lands in F1.
        For Each item As Input In FlashCfg.m_Inputs
            Dim gain As Single = FlashCfg.GetSourceGain(FlashCfg.GetSourceNameFromAddress(item.Source), False)

            If gain <= 1.0 AndAlso gain >= 0.2 Then
                item.XType = "F0"
            ElseIf gain >= 0.099 Then
                item.XType = "F1"
            ElseIf gain >= 0.0099 Then
                item.XType = "F2"
            Else
                item.XType = "F3"
            End If

            Dim CANInputItem As New EXControls.EXListViewItem(item.Name)
            CANInputItem.SubItems.Add(FlashCfg.GetSourceNameFromAddress(item.Source))
            CANInputItem.SubItems.Add(item.AliasName)
            ' Each row starts with status icon 0, and InputSrcUpdateLive replaces the image list
            ' as error masks change.
            CANInputItem.SubItems.Add(New EXControls.EXMultipleImagesListViewSubItem(New ArrayList(New Object() {StatusImg.Images(0)})))
            ' Fail Min/Max are shown with the source's unit appended after a space, and
            ' InputSrcItemUpdated strips that unit again before Integer.Parse.
            CANInputItem.SubItems.Add(item.ErrorMin.ToString & " " & FlashCfg.GetSourceUnit(FlashCfg.GetSourceNameFromAddress(item.Source), False))
            CANInputItem.SubItems.Add(item.ErrorMax.ToString & " " & FlashCfg.GetSourceUnit(FlashCfg.GetSourceNameFromAddress(item.Source), False))
            Select Case item.ErrorType
                Case 0
                    CANInputItem.SubItems.Add(New EXControls.EXImageListViewSubItem(ErrTypeImgLst.Images(0)))
                Case 1
                    CANInputItem.SubItems.Add(New EXControls.EXImageListViewSubItem(ErrTypeImgLst.Images(1)))
                Case 2
                    CANInputItem.SubItems.Add(New EXControls.EXImageListViewSubItem(ErrTypeImgLst.Images(2)))
                ' An ErrorType outside 0 to 2 is displayed with the None icon.
                Case Else
                    CANInputItem.SubItems.Add(New EXControls.EXImageListViewSubItem(ErrTypeImgLst.Images(0)))
            End Select
            CANInputItem.SubItems.Add(item.DefaultValue & " " & item.Units)
            If FlashCfg.ProductName.ToLower.Contains("ddu") Then
                CANInputItem.SubItems.Add((item.AlarmMin & " " & item.Units))
                CANInputItem.SubItems.Add((item.AlarmMax & " " & item.Units))
            End If
            CANInputItem.SubItems.Add(item.Units)
            ' Filter is held scaled by 128, so a stored 64 is displayed as 0.50.
            CANInputItem.SubItems.Add((item.Filter / 128).ToString("F2"))

            ' The Calibration cell hosts a LinkLabel whose Tag is the row itself, which lets
            ' ShowInputSrcCalTable find the Input by matching the row text against Input.Name. The
            ' back colour is copied so the label blends with the row.
            Dim column As New EXControls.EXControlListViewSubItem
            Dim lbl As New LinkLabel
            lbl.Text = "Table"
            lbl.BackColor = CANInputItem.BackColor
            lbl.Tag = CANInputItem
            AddHandler lbl.LinkClicked, AddressOf ShowInputSrcCalTable
            CANInputItem.SubItems.Add(column)
            InputSrcExlV.AddControlToSubItem(lbl, column)

            ' The Raw, Unfiltered and Final cells hold plain ToString values at first, and
            ' InputSrcUpdateLive formats them on later refreshes.
            CANInputItem.SubItems.Add(item.RawData.ToString)
            CANInputItem.SubItems.Add(item.InterData.ToString)
            CANInputItem.SubItems.Add(item.FinalData.ToString)
            InputSrcExlV.Items.Add(CANInputItem)
        Next
    End Sub
    Private Sub ReSizeInputSrcLst(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputSrcExlV.Resize

    End Sub
    ''' <summary>
    ''' Fills the shared Source editor combo from FlashCfg.GetSourcesCollection, sorted, with "None"
    ''' forced to the top.
    ''' </summary>
    Private Sub LoadInputSrcCmb()
        m_InputSrcCmb.Items.Clear()

        For Each item As Object In FlashCfg.GetSourcesCollection
            m_InputSrcCmb.Items.Add(New EXControls.EXComboBox.EXItem(item.ToString))
        Next

        ' Setting Sorted to True sorts the items once, and clearing it again keeps that order
        ' while stopping later inserts from being re-sorted. Without the reset, the "None"
        ' inserted at index 0 below would be moved back to its alphabetical place.
        m_InputSrcCmb.Sorted = True
        m_InputSrcCmb.Sorted = False
        m_InputSrcCmb.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        m_InputSrcCmb.AutoCompleteSource = AutoCompleteSource.ListItems

        ' The first "None" found among the sources is removed and then re-inserted at index 0, so
        ' it shows first rather than inside the sorted run.
        For index As Integer = 0 To (m_InputSrcCmb.Items.Count - 1)
            If m_InputSrcCmb.Items.Item(index).ToString = "None" Then
                m_InputSrcCmb.Items.RemoveAt(index)
                Exit For
            End If
        Next
        m_InputSrcCmb.Items.Insert(0, New EXControls.EXComboBox.EXItem("None"))

    End Sub
    ''' <summary>
    ''' Opens the calibration table for the row whose link was clicked. It copies the axis labels,
    ''' formats and values of the matching Input into a modal CalibrationTable, then refreshes the
    ''' lists afterwards.
    ''' </summary>
    Private Sub ShowInputSrcCalTable(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CalTable As New CalibrationTable
        Dim DataGain As Single
        Dim oldDiv As Integer
        Dim inp As Input = Nothing
        Dim lvItem As EXControls.EXListViewItem


        lvItem = CType(CType(sender, LinkLabel).Tag, EXControls.EXListViewItem)
        Try
            For Each item As Input In FlashCfg.m_Inputs
                inp = item
                If inp.Name = lvItem.Text Then
                    CalTable.CalTable.CtlName = lvItem.Text
                    CalTable.CalTable.XLabel = FlashCfg.GetSourceUnit(FlashCfg.GetSourceNameFromAddress(inp.Source), False)
                    CalTable.CalTable.YLabel = inp.Units

                    CalTable.CalTable.xDimension = 11
                    CalTable.CalTable.yDimension = 2

                    DataGain = FlashCfg.GetSourceGain(FlashCfg.GetSourceNameFromAddress(inp.Source), False)
                    ' These are the same gain bands as in LoadInputSrcRows, applied to both the
                    ' table's x format and the Input's XType, so the Raw column and the table
                    ' agree.
                    If DataGain <= 1.0 AndAlso DataGain >= 0.2 Then
                        CalTable.CalTable.xFormat = "F0"
                        inp.XType = "F0"
                    ElseIf DataGain >= 0.099 Then
                        CalTable.CalTable.xFormat = "F1"
                        inp.XType = "F1"
                    ElseIf DataGain >= 0.0099 Then
                        CalTable.CalTable.xFormat = "F2"
                        inp.XType = "F2"
                    Else
                        CalTable.CalTable.xFormat = "F3"
                        inp.XType = "F3"
                    End If
                    ' oldDiv keeps the divider from before the dialog so that a change made during
                    ' ShowDialog can be detected afterwards.
                    oldDiv = inp.Divider
                    ' The divider picks the y decimals: 1 or less gives F0, 2 to 99 gives F1, 100
                    ' to 999 gives F2 and 1000 to 9999 gives F3. A larger divider leaves yFormat
                    ' unset.
                    If inp.Divider <= 1 Then
                        CalTable.CalTable.yFormat = "F0"
                    ElseIf inp.Divider <= 99 Then
                        CalTable.CalTable.yFormat = "F1"
                    ElseIf inp.Divider <= 999 Then
                        CalTable.CalTable.yFormat = "F2"
                    ElseIf inp.Divider <= 9999 Then
                        CalTable.CalTable.yFormat = "F3"
                    End If

                    CalTable.CalTable.Values = inp.Values
                    Exit For
                End If
            Next

            CalTable.Owner = Me
            CalTable.ShowDialog()
            LoadInputSrcsLst()
            ' Each variable whose InputLink equals this input's 1-based position has its first
            ' logger channel with a matching Source rescaled by new divider over old divider. The
            ' / operator divides as floating point, so a divider changed from 10 to 100 turns a
            ' trigger of 5 into 50.
            If oldDiv <> inp.Divider Then
                'To solve the scaling issues with trigger threshold we need to loop through all the outputs and for each output which plots this input we will
                'adjust the scaling accordingly
                'Get the input index 
                For index As Integer = 0 To FlashCfg.m_Inputs.Count - 1
                    If FlashCfg.m_Inputs(index).Name = inp.Name Then
                        For Each item In FlashCfg.GetVariables
                            If item.m_Variable.VaribleInfo.InputLink = index + 1 Then
                                'We have a match
                                For Each LogChan As LoggerChannels In FlashCfg.m_LoggerChans
                                    If LogChan.Source = item.VarAddr Then
                                        LogChan.TriggerMin *= CSng(inp.Divider / oldDiv)
                                        LogChan.TriggerMax *= CSng(inp.Divider / oldDiv)
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If

            ' The logger list refresh comes only after any trigger rescale is done.
            LoadLoggerSrcsLst()
            ForceUpdate()
            CalTable.Dispose()
        Catch ex As Exception
            DebugLog.Instance.LogException(Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Cancels open modal dialogs of the listed kinds, plus message forms whose title contains
    ''' "save" or "edit" whether modal or not. Setting DialogResult on a form shown with ShowDialog
    ''' ends that call, so the code that opened the dialog carries on as if Cancel had been pressed.
    ''' </summary>
    Private Sub FindAndCloseModalForms()
        ' The loop runs from the last index down, so if hiding a form shrinks
        ' Application.OpenForms, the lower indexes still to be visited stay valid.
        For index As Integer = Application.OpenForms.Count - 1 To 0 Step -1

            If TypeOf (Application.OpenForms(index)) Is CalibrationTable Then
                If Application.OpenForms(index).Modal Then
                    Application.OpenForms(index).Hide()
                    Application.OpenForms(index).DialogResult = Windows.Forms.DialogResult.Cancel
                End If
            ElseIf TypeOf (Application.OpenForms(index)) Is CalCompare Then
                If Application.OpenForms(index).Modal Then
                    Application.OpenForms(index).Hide()
                    Application.OpenForms(index).DialogResult = Windows.Forms.DialogResult.Cancel
                End If
            ElseIf TypeOf (Application.OpenForms(index)) Is CANBootLoader Then
                If Application.OpenForms(index).Modal Then
                    ' Before a modal boot-loader dialog is cancelled, m_HasFWUpdated is cleared
                    ' when BootLoaderHelper.BootloaderLive is False.
                    If Not CalnoLin.BootLoaderHelper.BootloaderLive Then
                        m_HasFWUpdated = False
                    End If
                    Application.OpenForms(index).Hide()
                    Application.OpenForms(index).DialogResult = Windows.Forms.DialogResult.Cancel
                End If
            ElseIf TypeOf (Application.OpenForms(index)) Is CalibrationHistory Then
                If Application.OpenForms(index).Modal Then
                    Application.OpenForms(index).Hide()
                    Application.OpenForms(index).DialogResult = Windows.Forms.DialogResult.Cancel
                End If
            ElseIf TypeOf (Application.OpenForms(index)) Is CalibrationHistoryList Then
                If Application.OpenForms(index).Modal Then
                    Application.OpenForms(index).Hide()
                    Application.OpenForms(index).DialogResult = Windows.Forms.DialogResult.Cancel
                End If
            ElseIf TypeOf (Application.OpenForms(index)) Is IxbedorMessageFrm Then
                Dim f As IxbedorMessageFrm
                f = Application.OpenForms(index)

                Dim title As String = f.Text
                If title.ToLower.Contains("save") OrElse title.ToLower.Contains("edit") Then
                    Application.OpenForms(index).Hide()
                    Application.OpenForms(index).DialogResult = Windows.Forms.DialogResult.Cancel
                End If
            End If
        Next
        ' DoEvents lets the pending window messages run so the cancelled dialogs can return from
        ' ShowDialog before this method's caller continues.
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Handles two senders: an edited grid row, which rewrites the Input with the same name from
    ''' the cell texts, and the ErrType combo, which sets ErrorType on every selected row. Any parse
    ''' or lookup exception is logged and InputSrcExlV.Undo is called.
    ''' </summary>
    Private Sub InputSrcItemUpdated(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lvItem As EXControls.EXListViewItem
        Dim OptComboBox As EXControls.EXComboBox
        Dim HasChangedFilter As Boolean = False
        Try
            For Each inp As Input In FlashCfg.m_Inputs
                If TypeOf (sender) Is EXControls.EXListViewItem Then
                    lvItem = sender

                    If inp.Name <> lvItem.Text Then
                        Continue For 'Try and find the correct input
                    End If
                    ' The unit is read before inp.Source is reassigned, so the old source's unit
                    ' suffix is what gets stripped from the Fail Min/Max text. An empty unit
                    ' becomes " " because String.Replace throws on an empty search string; the
                    ' space also removes the separator.
                    Dim unit As String = FlashCfg.GetSourceUnit(FlashCfg.GetSourceNameFromAddress(inp.Source), False)
                    If unit.Length = 0 Then
                        unit = " "
                    End If

                    inp.Source = FlashCfg.GetSourceAddressFromName(lvItem.SubItems(1).Text)
                    inp.SourceName = FlashCfg.GetSourceNameFromAddress(inp.Source)

                    inp.AliasName = lvItem.SubItems(2).Text

                    ' CANTimeoutPos becomes a one-bit mask for the first CAN input whose DataAddr
                    ' matches the new source, so a match at position 2 gives 4; with no match it
                    ' stays 0.
                    inp.CANTimeoutPos = 0
                    For pos As Integer = 0 To FlashCfg.m_CANInputs.Count - 1
                        If FlashCfg.m_CANInputs(pos).m_CANInput.DataAddr = inp.Source Then
                            inp.CANTimeoutPos = 1 << pos
                            Exit For
                        End If
                    Next

                    Dim oldunit As String
                    ' The old unit is kept because the Default and Alarm cells still carry the
                    ' suffix from before this edit. It is captured before inp.Units is
                    ' overwritten.
                    oldunit = IIf(Not inp.Units Is Nothing, inp.Units, "").ToString

                    If FlashCfg.ProductName.ToLower.Contains("ddu") Then
                        inp.Units = lvItem.SubItems(10).Text
                    Else
                        inp.Units = lvItem.SubItems(8).Text
                        ' When MasterGain is non-zero, the loop also visits the edited input
                        ' itself, so HasChangedFilter always becomes True and the input list is
                        ' reloaded at the end.
                        If CULng(inp.MasterGain) <> 0 Then
                            'Update all the other MasterGain Outputs
                            For Each item In FlashCfg.m_Inputs
                                If item.MasterGain = inp.MasterGain Then
                                    item.Units = inp.Units
                                    HasChangedFilter = True
                                End If
                            Next
                        End If
                    End If

                    If oldunit.Length = 0 Then
                        oldunit = " "
                    End If

                    If FlashCfg.ProductName.ToLower.Contains("ddu") Then
                        inp.AlarmMin = lvItem.SubItems(8).Text.Replace(oldunit, "")
                        inp.AlarmMax = lvItem.SubItems(9).Text.Replace(oldunit, "")
                        inp.DefaultValue = lvItem.SubItems(7).Text.Replace(oldunit, "")
                    Else
                        inp.DefaultValue = lvItem.SubItems(7).Text.Replace(oldunit, "")
                    End If
                    ' With unit "mV", a cell of "150 mV" becomes "150 ", and Integer.Parse accepts
                    ' the trailing space and gives 150. A non-numeric value throws and goes to the
                    ' Catch.
                    inp.ErrorMin = Integer.Parse(lvItem.SubItems(4).Text.Replace(unit, ""))
                    inp.ErrorMax = Integer.Parse(lvItem.SubItems(5).Text.Replace(unit, ""))
                    Dim testval As Double
                    If FlashCfg.ProductName.ToLower.Contains("ddu") Then
                        testval = Double.Parse(lvItem.SubItems(11).Text)
                    Else
                        testval = Double.Parse(lvItem.SubItems(9).Text)
                    End If
                    ' The filter is clamped to 0.01 to 1.0 before scaling by 128, so 2 is stored
                    ' as 128 and 0.5 as 64. The cell is then rewritten from inp.Filter so it shows
                    ' the value actually kept.
                    If testval > 1.0 Then testval = 1.0
                    If testval <= 0.01 Then testval = 0.01
                    inp.Filter = testval * 128

                    If FlashCfg.ProductName.ToLower.Contains("ddu") Then
                        lvItem.SubItems(11).Text = (inp.Filter / 128).ToString("F2")
                    Else
                        lvItem.SubItems(9).Text = (inp.Filter / 128).ToString("F2")
                    End If


                    ' Cells are rewritten with the new source's unit and the new inp.Units, so the
                    ' next edit's strip step finds the suffix it expects.
                    lvItem.SubItems(4).Text = inp.ErrorMin.ToString & " " & FlashCfg.GetSourceUnit(FlashCfg.GetSourceNameFromAddress(inp.Source), False)
                    lvItem.SubItems(5).Text = inp.ErrorMax.ToString & " " & FlashCfg.GetSourceUnit(FlashCfg.GetSourceNameFromAddress(inp.Source), False)
                    If FlashCfg.ProductName.ToLower.Contains("ddu") Then
                        lvItem.SubItems(8).Text = (inp.AlarmMin & " " & inp.Units)
                        lvItem.SubItems(9).Text = (inp.AlarmMax & " " & inp.Units)
                        lvItem.SubItems(7).Text = inp.DefaultValue & " " & inp.Units
                    Else
                        lvItem.SubItems(7).Text = inp.DefaultValue & " " & inp.Units
                    End If

                    ' Only one row is edited, so the loop stops at the first Input whose name
                    ' matches.
                    Exit For
                End If

                ' For a combo sender, the outer loop runs over every Input, and the inner Exit For
                ' only leaves the scan of selected rows, so each selected row whose name matches
                ' an Input gets the new index.
                If TypeOf (sender) Is EXControls.EXComboBox Then
                    OptComboBox = sender
                    If OptComboBox.Name = "ErrType" Then
                        For Each selItem As ListViewItem In InputSrcExlV.SelectedItems
                            If selItem.Text = inp.Name Then
                                inp.ErrorType = OptComboBox.SelectedIndex
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next

            ForceUpdate()
            LoadLoggerSrcsLst()
            If HasChangedFilter Then
                LoadInputSrcsLst()
            End If

            ' CANOutputSelectedIndexChanged is called with placeholder arguments, which refreshes
            ' the CAN output side without a real selection event.
            CANOutputSelectedIndexChanged(New Object, New EventArgs)
            LoadCANTxOptVariableCmb()
        Catch ex As Exception
            DebugLog.Instance.LogException(Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            InputSrcExlV.Undo()
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Pushes live readings and status icons from FlashCfg.m_Inputs into the matching rows, which
    ''' are paired by name, inside BeginUpdate/EndUpdate so the grid repaints once.
    ''' </summary>
    Private Sub InputSrcUpdateLive()

        InputSrcExlV.BeginUpdate()
        For Each lvItem As ListViewItem In InputSrcExlV.Items
            For Each inp As Input In FlashCfg.m_Inputs
                If lvItem.Text = inp.Name Then

                    If FlashCfg.ProductName.ToLower.Contains("ddu") Then
                        lvItem.SubItems(13).Text = inp.RawData.ToString
                        lvItem.SubItems(14).Text = inp.InterData & " " & inp.Units
                        lvItem.SubItems(15).Text = inp.FinalData & " " & inp.Units
                        Exit For
                    Else
                        ' Outside DDU, the raw count is divided according to XType, so a raw 1234
                        ' with F2 shows 12.34. An XType other than F0 to F3 leaves the Raw cell
                        ' unchanged.
                        Select Case inp.XType
                            Case "F0"
                                lvItem.SubItems(11).Text = CDbl(inp.RawData).ToString("F0")
                            Case "F1"
                                lvItem.SubItems(11).Text = (inp.RawData / 10).ToString("F1")
                            Case "F2"
                                lvItem.SubItems(11).Text = (inp.RawData / 100).ToString("F2")
                            Case "F3"
                                lvItem.SubItems(11).Text = (inp.RawData / 1000).ToString("F3")
                        End Select
                        lvItem.SubItems(12).Text = inp.InterData & " " & inp.Units
                        lvItem.SubItems(13).Text = inp.FinalData & " " & inp.Units
                    End If

                    ' The fail mask is tested before the warn mask, so an input that hits both
                    ' shows icon 1.
                    If (inp.m_Input.ErrorMask And m_InputsFailVal) <> 0 Then
                        CType(lvItem.SubItems(3), EXControls.EXMultipleImagesListViewSubItem).MyImages = New ArrayList(New Object() {StatusImg.Images(1)})
                    ElseIf (inp.m_Input.ErrorMask And m_InputsWarnVal) <> 0 Then
                        CType(lvItem.SubItems(3), EXControls.EXMultipleImagesListViewSubItem).MyImages = New ArrayList(New Object() {StatusImg.Images(2)})
                    Else
                        CType(lvItem.SubItems(3), EXControls.EXMultipleImagesListViewSubItem).MyImages = New ArrayList(New Object() {StatusImg.Images(0)})
                    End If
                    Exit For
                End If
            Next

        Next
        InputSrcExlV.EndUpdate()
    End Sub
    ''' <summary>
    ''' Rebuilds the CAN output grid from scratch. ItemUpdated is detached during the rebuild so
    ''' that populating rows does not run CANOutputItemUpdated, and it is attached again only once
    ''' the grid and its combos are loaded. Removing a handler that is not attached has no effect in
    ''' VB.
    ''' </summary>
    Public Sub LoadCANOutputLst()
        CANOutputExlv.Columns.Clear()
        CANOutputExlv.Items.Clear()
        RemoveHandler CANOutputExlv.ItemUpdated, AddressOf CANOutputItemUpdated
        LoadCANOutputColumns()
        LoadCANOutputRows()
        LoadInputSrcCmb()
        LoadCANTxOptVariableCmb()
        LoadCANTxOptColumns()
        AddHandler CANOutputExlv.ItemUpdated, AddressOf CANOutputItemUpdated
    End Sub
    ''' <summary>
    ''' Seven columns are added. Extended ID is an editable yes/no column with OK/Cancel icons, and
    ''' Transmitting is a read-only yes/no column with Go/noGo icons.
    ''' </summary>
    Private Sub LoadCANOutputColumns()
        CANOutputExlv.Columns.Add(New EXControls.EXColumnHeader("Name", 80))
        CANOutputExlv.Columns.Add(New EXControls.EXEditableColumnHeader("Description", 100))
        CANOutputExlv.Columns.Add(New EXControls.EXEditableColumnHeader("Message ID", 80))
        CANOutputExlv.Columns.Add(New EXControls.EXEditableColumnHeader("Rate", 60))
        Dim boolCol As New EXControls.EXBoolColumnHeader("Extended ID", My.Resources.OK16, My.Resources.Cancel16, 80)
        boolCol.Editable = True
        CANOutputExlv.Columns.Add(boolCol)
        CANOutputExlv.Columns.Add(New EXControls.EXEditableColumnHeader("DLC", 60))
        boolCol = New EXControls.EXBoolColumnHeader("Transmitting", My.Resources.Go, My.Resources.noGo, 80)
        boolCol.Editable = False
        CANOutputExlv.Columns.Add(boolCol)
    End Sub
End Class
