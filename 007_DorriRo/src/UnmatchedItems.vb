' Shows, read-only, the settings that did not match the current calibration, and lists lost
' changes in a separate list box. LoadOprhans rebuilds the second tab on each call: it disposes
' the old controls, lays a one-column TableLayoutPanel with a heading, then adds one disabled
' control per item. Gear and interpolation tables get an InterpTable control, and every other item
' falls through to a ConfigTxt row. Both loaders log exceptions and report success as a Boolean.
' Closing the form only hides it, so the same instance can be filled and shown again.
Imports System.Linq
Imports System.Windows.Forms
Imports ZenroZa
Imports ZalviRio
Imports System.Reflection

Public Partial Class UnmatchedItems
    Public Sub New()
        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        Me.InitializeComponent()
    End Sub

    Public Function LoadOprhans(ByVal OrphanCol As Collection) As Boolean
        Try
            ' Works on a ToList snapshot because disposing a control removes it from its parent's
            ' Controls collection, and enumerating that collection directly while it shrinks would
            ' fail.
            For Each oldCtl As Control In TabControl1.TabPages(1).Controls.Cast(Of Control)().ToList()
                oldCtl.Dispose()
            Next
            TabControl1.TabPages(1).Controls.Clear()
            Dim tableLayoutPanel As New TableLayoutPanel
            tableLayoutPanel.Dock = DockStyle.Fill
            ' The heading sits in row 1 and items start at row 2, so they fill rows 2 to Count+1.
            ' With 3 items RowCount is 4 (rows 0 to 3) and the third item lands in row 4, which
            ' the AddRows grow style has to supply. Row 0 stays empty.
            tableLayoutPanel.RowCount = OrphanCol.Count + 1
            tableLayoutPanel.ColumnCount = 1
            tableLayoutPanel.GrowStyle = TableLayoutPanelGrowStyle.AddRows
            tableLayoutPanel.AutoSizeMode = AutoSizeMode.GrowAndShrink
            ' The right padding is the width of a vertical scroll bar, so AutoScroll's bar does
            ' not cover the right edge of the rows.
            tableLayoutPanel.Padding = New Padding(Me.Padding.Left, Me.Padding.Top, SystemInformation.VerticalScrollBarWidth, tableLayoutPanel.Padding.Bottom)
            tableLayoutPanel.Visible = True
            tableLayoutPanel.AutoScroll = True

            Dim L As New Label
            L.Text = "Settings below do not" & vbCrLf & "match current calibration"
            L.Font = New Font("Century Gothic", 9.0F)
            L.TextAlign = ContentAlignment.MiddleCenter
            ' The heading takes column 0, row 1, ahead of every item row.
            tableLayoutPanel.Controls.Add(L, 0, 1)
            TabControl1.TabPages(1).Controls.Add(tableLayoutPanel)

            ' Row 1 holds the heading. Every entry is placed at RowNum and then advances it.
            Dim RowNum As Integer = 2
            ' OrphanCol is an untyped Collection, so each entry is an Object and is dispatched by
            ' its exact runtime type. A subclass of a listed type matches no Case and is shown as
            ' a ConfigTxt row with empty name, units and value.
            For Each var In OrphanCol
                Dim VarName As String = ""
                Dim VarUnits As String = ""
                Dim VarValue As String = ""
                Dim comboItems() As String = Nothing
                Dim IsCombo As Boolean = False
                Dim IsToggle As Boolean = False
                ' Starts as an empty 0-by-0 array, so table cases always replace it and other
                ' items never carry table data.
                Dim TableValues(,) As String = New String(-1, -1) {}
                Dim VarAddr As UInt32
                Select Case (var.GetType)
                    Case GetType(Variable)
                        VarName = CType(var, Variable).Name
                        VarUnits = CType(var, Variable).Units
                        VarValue = CType(var, Variable).Value
                        VarAddr = CType(var, Variable).VarAddr
                    Case GetType(Source)
                        VarName = CType(var, Source).Name
                        VarUnits = CType(var, Source).Units
                        VarValue = CType(var, Source).Value
                        VarAddr = CType(var, Source).VarAddr
                    Case GetType(Configureable16Bit)   ''Check filter options for enumerations and changeable values
                        VarName = CType(var, Configureable16Bit).Name
                        VarUnits = CType(var, Configureable16Bit).Units
                        VarValue = CType(var, Configureable16Bit).Value
                        ' Type codes 80 to 110 show as a drop-down, and 300 to 350 below show as a
                        ' toggle. The ranges do not overlap, so at most one of IsCombo and
                        ' IsToggle is set.
                        If (CType(var, Configureable16Bit).Type >= 80 AndAlso CType(var, Configureable16Bit).Type <= 110) Then
                            IsCombo = True
                            comboItems = DisplayHelper.GetComboStrings(CInt(CType(var, Configureable16Bit).Type))
                            ''Special case for these types - load the outputs name from the main collection to get full list
                            If (CType(var, Configureable16Bit).Type = CONFIGURABLE_TYPE.VMM_TYPEOUTPUT) Then
                                ' Every open ConfigReader document resizes comboItems to an upper
                                ' bound of MaxOutputs (MaxOutputs+1 entries). Existing strings are
                                ' kept and added slots are Nothing. With more than one
                                ' ConfigReader open, the last one in MainDock.Contents sets the
                                ' final size.
                                For Each tabinst As WeifenLuo.WinFormsUI.Docking.DockContent In MainForm.MainDock.Contents
                                    If (TypeOf (tabinst) Is ConfigReader) Then
                                        ReDim Preserve comboItems( _
                                                                   CType(tabinst, ConfigReader).FlashCfg.MaxOutputs)
                                    End If
                                Next
                            End If
                        End If
                        If (CType(var, Configureable16Bit).Type >= 300 AndAlso CType(var, Configureable16Bit).Type <= 350) Then
                            IsToggle = True
                            comboItems = DisplayHelper.GetComboStrings(CInt(CType(var, Configureable16Bit).Type))
                        End If
                        ' Configurable values get address 0, unlike Variable and Source, which
                        ' pass their own VarAddr.
                        VarAddr = 0
                    Case GetType(Configureable32Bit)
                        VarName = CType(var, Configureable32Bit).Name
                        VarUnits = CType(var, Configureable32Bit).Units
                        VarValue = CType(var, Configureable32Bit).Value
                        VarAddr = 0
                    ' Gear tables build their own control and end with Continue For, so no
                    ' ConfigTxt row is added for them. They still take one row, at RowNum.
                    Case GetType(GearTable)
                        VarName = CType(var, GearTable).Name
                        TableValues = CType(var, GearTable).Values
                        Dim xDim As UInt16 = CType(var, GearTable).TableLen
                        Dim InterpTableInstance As New ConfigText.InterpTable
                        InterpTableInstance.Enabled = False
                        tableLayoutPanel.Controls.Add(InterpTableInstance, 0, RowNum)
                        InterpTableInstance.Dock = DockStyle.Fill
                        InterpTableInstance.CtlName = VarName
                        InterpTableInstance.xFormat = "F0"
                        InterpTableInstance.FixedTopAxis = True
                        InterpTableInstance.yFormat = "F0"
                        InterpTableInstance.Values = TableValues
                        InterpTableInstance.xDimension = CType(xDim, Integer)
                        InterpTableInstance.XLabel = "Gear"
                        InterpTableInstance.YLabel = CType(var, GearTable).LinkedUnit
                        InterpTableInstance.yDimension = 2

                        ' Flags is tested bit by bit, and a nonzero result converts to True. For
                        ' example, Flags = 3 sets both ProtectFirst2 and ProtectTop, and Flags = 2
                        ' sets only ProtectTop.
                        If (CType(var, GearTable).Flags And 1) Then
                            InterpTableInstance.ProtectFirst2 = True
                        End If
                        If (CType(var, GearTable).Flags And 2) Then
                            InterpTableInstance.ProtectTop = True
                        End If

                        ''Increment rows for standard table
                        RowNum += 1
                        Continue For
                    Case GetType(InterpolationTable)
                        VarName = CType(var, InterpolationTable).Name
                        TableValues = CType(var, InterpolationTable).Values
                        Dim xDim As UInt16 = CType(var, InterpolationTable).TableLen
                        Dim InterpTableInstance As New ConfigText.InterpTable
                        InterpTableInstance.CtlName = VarName

                        ''Process for scaling values information retrieved from original ECU data.  This is used for
                        ''the names for the correct number of decimal places to display
                        Select Case (CType(var, InterpolationTable).GainX)
                            Case 1
                                InterpTableInstance.xFormat = "F0"
                            Case 0.1F
                                InterpTableInstance.xFormat = "F1"
                            Case 0.01F
                                InterpTableInstance.xFormat = "F2"
                            Case 0.001F
                                InterpTableInstance.xFormat = "F3"
                        End Select
                        Select Case (CType(var, InterpolationTable).GainY)
                            Case 1
                                InterpTableInstance.yFormat = "F0"
                            Case 0.1F
                                InterpTableInstance.yFormat = "F1"
                            Case 0.01F
                                InterpTableInstance.yFormat = "F2"
                            Case 0.001F
                                InterpTableInstance.yFormat = "F3"
                        End Select


                        ''Process for selection of whether menu should be active for table
                        If CType(var, InterpolationTable).AllowInterpMenu = True Then
                            InterpTableInstance.AllowMenu = True
                        End If

                        ''Pass information to control
                        InterpTableInstance.Values = TableValues
                        InterpTableInstance.xDimension = CType(xDim, Integer)
                        InterpTableInstance.yDimension = 2
                        InterpTableInstance.XLabel = CType(var, InterpolationTable).UnitX
                        InterpTableInstance.YLabel = CType(var, InterpolationTable).UnitY
                        ' Disabled like every other row, because this view only shows mismatched
                        ' values and does not edit them.
                        InterpTableInstance.Enabled = False
                        tableLayoutPanel.Controls.Add(InterpTableInstance, 0, RowNum)
                        InterpTableInstance.Dock = DockStyle.Fill

                        ''Increment rows for standard table
                        RowNum += 1
                        Continue For
                    ' A string table shows its text in the value field and has no units.
                    Case GetType(StringTable)
                        VarName = CType(var, StringTable).Name
                        VarValue = CType(var, StringTable).StringText
                        VarAddr = 0
                End Select

                ' Shared path for every item that did not Continue: Variable, Source, both
                ' configurable types, StringTable and any unmatched type.
                Dim cfgTxt As New ConfigText.ConfigTxt
                cfgTxt.Dock = DockStyle.Fill

                ' Assigned even when no list was built, so non-combo rows pass Nothing.
                cfgTxt.ParamTxtList = comboItems
                If (IsCombo = True) Then
                    cfgTxt.DisplayType = ConfigText.ConfigTxt.DisplayType_t.DisplayCmb

                End If
                If (IsToggle = True) Then
                    ' Toggle rows get the same strings as both ParamTxtList and ToggleText.
                    cfgTxt.ToggleText = comboItems
                    cfgTxt.DisplayType = ConfigText.ConfigTxt.DisplayType_t.DisplayToggle
                End If
                cfgTxt.ParamName = VarName
                cfgTxt.ParamOpt = VarUnits
                cfgTxt.ParamAddress = VarAddr
                cfgTxt.Height = 22
                cfgTxt.ParamValue = VarValue


                cfgTxt.Enabled = False
                tableLayoutPanel.Controls.Add(cfgTxt, 0, RowNum)
                ' Advances only for ConfigTxt rows here, because the table cases advance before
                ' their Continue For.
                RowNum += 1
            Next
            Return True
        Catch ex As Exception
            ' Controls added before the exception stay on the tab, so a False result can still
            ' leave a partly built list.
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Replaces LostLst's contents with the given lines in order. A Nothing list throws inside the
    ''' Try after the clear, so the box is left empty and False is returned.
    ''' </summary>
    Public Function LoadLostChanges(ByVal StringList As List(Of String)) As Boolean
        Dim Success As Boolean = False
        Try
            LostLst.Items.Clear()
            For Each ln As String In StringList
                LostLst.Items.Add(ln)
            Next
            Success = True
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
        Return Success
    End Function

    ''' <summary>
    ''' Cancels the close and hides the form instead, so the instance and its loaded controls
    ''' survive, and the loaders can refill it before it is shown again.
    ''' </summary>
    Public Sub UnmatchedItemsFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        e.Cancel = True
        Me.Hide()
    End Sub

End Class
