' Merges a calibration held in another FlashConfig (compCfg) into this one, pairing inputs,
' options, tables, maps and CAN or logger entries by name wherever names exist. Items without
' names are paired by position. UpdateFromCfg first asks the user to confirm a product or
' code-level mismatch, then goes through each section in turn. Stored addresses are translated by
' finding the name at that address in compCfg, then the address of the same name here. Items that
' cannot be placed go into two shared fields, a message list and an orphan collection, which
' GetLostList and GetUnMatchedCollection hand out and which the next UpdateFromCfg call clears.
Imports System.Windows.Forms
Imports ZalviRio
Partial Public Class FlashConfig



    ''' <summary>
    ''' Every path returns False, both when the user declines a prompt and after a completed merge,
    ''' so callers learn what happened from GetLostList and GetUnMatchedCollection. RefreshCal only
    ''' controls whether UpdateConfig(False) runs at the end.
    ''' </summary>
    Public Function UpdateFromCfg(ByVal compCfg As FlashConfig, ByVal RefreshCal As Boolean) As Boolean
        Dim GotMatch As Boolean = False
        ' Both result holders are emptied before any prompt, so a cancelled call also leaves them
        ' empty, and entries from an earlier merge never survive.
        m_OrphanMatchesCol.Clear()
        m_LostChanges.Clear()

        ' A different product name needs confirmation first, and a different code level then needs
        ' its own confirmation in either branch. Answering No at any prompt returns before
        ' anything in this configuration is changed.
        If ProductName <> compCfg.ProductName Then
            If IxbedorMessageFrm.Show(Application.OpenForms("ConfigReader"), "Confirm upload", "You are trying to load a " & compCfg.ProductName & " calibration into a " & ProductName & ". Are you sure you want to continue?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0) = DialogResult.No Then
                Return False
            End If

            If CodeLevelByte <> compCfg.CodeLevelByte Then
                If IxbedorMessageFrm.Show(Application.OpenForms("ConfigReader"), "Confirm upload", "The Calibration you are trying to load has a Version number of " & compCfg.CodeLevel & ". The current device has " & CodeLevel & ". Some calibration items may not be updated or missing. Do you want to contine?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = DialogResult.No Then
                    Return False
                End If
            End If
        Else

            If CodeLevelByte <> compCfg.CodeLevelByte Then
                If IxbedorMessageFrm.Show(Application.OpenForms("ConfigReader"), "Confirm upload", "The Calibration you are trying to load has a Version number of " & compCfg.CodeLevel & ". The current device has " & CodeLevel & ". Some calibration items may not be updated or missing. Do you want to contine?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = DialogResult.No Then
                    Return False
                End If
            End If
        End If

        ' From here on the merge is committed. The name is always taken, but the notes are taken
        ' only when the incoming ones are non-empty, so a blank note never wipes existing notes.
        ConfigName = compCfg.ConfigName
        If compCfg.CalibrationNotes.CalNotes <> "" Then CalibrationNotes.CalNotes = compCfg.CalibrationNotes.CalNotes
        ' CAN input definitions are copied by position, and only when this device has at least as
        ' many slots. The loop also stops at the count in compCfg's header: with 8 slots here and
        ' a header count of 4, only indices 0 to 3 are copied.
        If Me.m_CANInputs.Count >= compCfg.m_CANInputs.Count Then
            For i As Integer = 0 To Me.m_CANInputs.Count - 1
                If i > compCfg.m_Hdr.CANInputNum - 1 Then Exit For

                Me.m_CANInputs(i).IsBigEndian = compCfg.m_CANInputs(i).IsBigEndian
                Me.m_CANInputs(i).IsExtendedID = compCfg.m_CANInputs(i).IsExtendedID
                Me.m_CANInputs(i).IsSigned = compCfg.m_CANInputs(i).IsSigned
                Me.m_CANInputs(i).MessageID = compCfg.m_CANInputs(i).MessageID
                Me.m_CANInputs(i).Length = compCfg.m_CANInputs(i).Length
                Me.m_CANInputs(i).StartBit = compCfg.m_CANInputs(i).StartBit
                Me.m_CANInputs(i).Port = compCfg.m_CANInputs(i).Port
                Me.m_CANInputs(i).Name = compCfg.m_CANInputs(i).Name
            Next
        End If

        'Match up all Input variables
        For Each Inp As Input In compCfg.m_Inputs
            GotMatch = False
            For Each TempInp As Input In Me.m_Inputs
                ' Inputs pair by exact name. The first local input with that name takes the
                ' settings, and GoTo NextInput below ends the search.
                If TempInp.Name = Inp.Name Then
                    TempInp.Name = Inp.Name
                    TempInp.ErrorMin = Inp.ErrorMin
                    TempInp.ErrorMax = Inp.ErrorMax
                    TempInp.Divider = Inp.Divider
                    ' Cleared here and set again only if the source resolves to a CAN input below,
                    ' so an input that no longer reads from CAN loses its timeout bit.
                    TempInp.CANTimeoutPos = 0

                    ' When the master gains differ, the side with the equal or newer code level
                    ' keeps its gain. The divider is then taken from the input that gain points
                    ' to, as a 1-based index. For example, MasterGain 3 reads the divider of the
                    ' third input, index 2. A kept gain of 0 (no master) keeps the copied divider.
                    If TempInp.MasterGain <> Inp.MasterGain Then
                        If Me.CodeLevelByte >= compCfg.CodeLevelByte Then
                            Inp.m_Input.MasterGain = TempInp.MasterGain
                            If TempInp.MasterGain <> 0 Then TempInp.Divider = Me.m_Inputs(TempInp.MasterGain - 1).Divider
                        Else
                            TempInp.m_Input.MasterGain = Inp.MasterGain
                            If Inp.MasterGain <> 0 Then TempInp.Divider = compCfg.m_Inputs(Inp.MasterGain - 1).Divider
                        End If
                    End If

                    ' The source is stored as an address, which can differ between configurations.
                    ' It is translated by finding the compCfg source at that address, then the
                    ' local source with the same name, and taking that source's address.
                    For Each TempSrc As Source In Me.m_Sources
                        For Each Src As Source In compCfg.m_Sources
                            If Src.VarAddr = Inp.Source Then
                                For Each TempTempSrc As Source In m_Sources
                                    If TempTempSrc.Name = Src.Name Then
                                        TempInp.Source = TempTempSrc.VarAddr
                                        GoTo FoundMatch
                                    End If
                                Next
                            End If
                        Next

                        ' If the address belongs to a compCfg CAN input instead, the local CAN
                        ' input with the same name supplies the address. Its index becomes a
                        ' single bit in CANTimeoutPos: local index 3 gives 1 << 3 = 8.
                        For Each Can_Input As CANInput In compCfg.m_CANInputs
                            If Can_Input.m_CANInput.DataAddr = Inp.Source Then
                                For i As Integer = 0 To m_CANInputs.Count - 1
                                    If m_CANInputs(i).Name = Can_Input.Name Then
                                        TempInp.Source = m_CANInputs(i).m_CANInput.DataAddr
                                        TempInp.CANTimeoutPos = 1 << i
                                        GoTo FoundMatch
                                    End If
                                Next
                            End If
                        Next
                    Next

                    'No Source was found. Set to none
                    m_LostChanges.Add("Input Source " & Inp.Name & " could not be matched")
                    ' Reached only when neither lookup succeeded. The input falls back to the
                    ' first local source whose lowercased name contains "none". If there is no
                    ' such source, the input keeps its previous source.
                    For Each Src As Source In Me.m_Sources
                        If Src.Name.ToLower.Contains("none") Then
                            TempInp.Source = Src.VarAddr
                            GoTo FoundMatch
                        End If
                    Next
FoundMatch:
                    'Now match Link gains
                    CheckInputLinkGains(TempInp)

                    TempInp.Filter = Inp.Filter
                    TempInp.ErrorType = Inp.ErrorType
                    TempInp.UseError = Inp.UseError
                    TempInp.Units = Inp.Units
                    ' Alias names are taken only when both configurations share the same header
                    ' version and that version is above 5.
                    If compCfg.HeaderVersion > 5 And compCfg.HeaderVersion = HeaderVersion Then TempInp.AliasName = Inp.AliasName
                    GotMatch = True
                    GoTo NextInput
                End If
            Next
NextInput:
        Next

        'Now match all other variables 

        For Each Inp As Input In compCfg.m_Inputs
            GotMatch = False
            For Each TempInp As Input In m_Inputs
                If TempInp.Name = Inp.Name Then
                    'same name. Match up defaults and tables can be used for other units
                    TempInp.Table = Inp.Table
                    TempInp.DefaultValue = Inp.DefaultValue
                    If compCfg.HeaderVersion > 5 And compCfg.HeaderVersion = HeaderVersion Then
                        TempInp.AlarmMin = Inp.AlarmMin
                        TempInp.AlarmMax = Inp.AlarmMax
                    End If

                    ' Each local input sharing this input's non-zero master gain, including the
                    ' input itself, takes its units, so a gain group shows one unit. Inputs with
                    ' master gain 0 are left alone.
                    For Each TempInp2 As Input In m_Inputs
                        If TempInp2.MasterGain = TempInp.MasterGain Then
                            If TempInp.MasterGain <> 0 Then
                                TempInp2.Units = TempInp.Units
                            End If
                        End If
                    Next
                End If
            Next
        Next

        'Match up all 8 bit options
        For Each Opt As Configureable8Bit In compCfg.m_Confs8bit
            GotMatch = False
            For Each TempOpt As Configureable8Bit In Me.m_Confs8bit
                If TempOpt.Name = Opt.Name Then
                    ' When bit 0 of the local option's Flags is set, a changed value is shown
                    ' formatted and needs a Yes. Any other answer keeps the local value and marks
                    ' the option matched, so it is not reported as lost.
                    If (TempOpt.Flags And 1) Then
                        If TempOpt.m_Configurable.Value <> Opt.m_Configurable.Value Then
                            Dim DispStr As String = DisplayHelper.GetDisplayString(Opt.m_Configurable.Value, Opt.m_Configurable.ConfigurableInfo.Type, 1)
                            If IxbedorMessageFrm.Show(Me.Parent, "Confirm change", "The setting " & TempOpt.Name & " has a new value of " & DispStr & " do you wish to apply this change?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) <> DialogResult.Yes Then
                                GotMatch = True
                                Continue For
                            End If
                        End If
                    End If

                    'Copy Value
                    If TempOpt.m_Configurable.Value <> Opt.m_Configurable.Value Then
                        TempOpt.m_Configurable.Value = Opt.m_Configurable.Value
                    End If
                    GotMatch = True
                    GoTo NextOpt
                End If
            Next
NextOpt:
            ' An unmatched option is reported and kept as an orphan only when its first tab group
            ' is non-zero. Other unmatched options are dropped without notice.
            If Not GotMatch And Opt.TabGroups(0) <> 0 Then
                m_LostChanges.Add("Option " & Opt.Name & " could not be matched")
                m_OrphanMatchesCol.Add(Opt)
            End If
        Next

        'Match up all 16 bit options
        For Each Opt As Configureable16Bit In compCfg.m_Confs16bit
            GotMatch = False
            For Each TempOpt As Configureable16Bit In Me.m_Confs16bit
                If TempOpt.Name = Opt.Name Then
                    If (TempOpt.Flags And 1) Then
                        If TempOpt.m_Configurable.Value <> Opt.m_Configurable.Value Then
                            Dim DispStr As String = DisplayHelper.GetDisplayString(Opt.m_Configurable.Value, Opt.m_Configurable.ConfigurableInfo.Type, 1)
                            If IxbedorMessageFrm.Show(Me.Parent, "Confirm change", "The setting " & TempOpt.Name & " has a new value of " & DispStr & " do you wish to apply this change?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) <> DialogResult.Yes Then
                                GotMatch = True
                                Continue For
                            End If
                        End If
                    End If
                    ' Output-typed options are range checked against this device. With MaxOutputs
                    ' 16, an incoming 20 is logged and replaced by 0 instead of being copied.
                    If TempOpt.Type = CONFIGURABLE_TYPE.VMM_TYPEOUTPUT Then
                        If Opt.m_Configurable.Value > MaxOutputs Then
                            m_LostChanges.Add("Option " & Opt.Name & " was set to an output that isn't available in this device")
                            TempOpt.m_Configurable.Value = 0
                            Continue For
                        End If
                    End If
                    'Copy Value
                    If (TempOpt.m_Configurable.Value <> Opt.m_Configurable.Value OrElse TempOpt.MagicGain <> Opt.MagicGain) Then
                        If TempOpt.m_Configurable.ConfigurableInfo.InputLink Then
                            TempOpt.LinkedUnits = m_Inputs(TempOpt.m_Configurable.ConfigurableInfo.InputLink - 1).Units
                            TempOpt.MagicGain = m_Inputs(TempOpt.m_Configurable.ConfigurableInfo.InputLink - 1).Divider
                        End If

                        TempOpt.m_Configurable.Value = Opt.m_Configurable.Value
                    End If
                    GotMatch = True
                    GoTo NextOpt16
                End If
            Next
NextOpt16:
            If Not GotMatch And Opt.TabGroups(0) <> 0 Then
                m_LostChanges.Add("Option " & Opt.Name & " could not be matched")
                m_OrphanMatchesCol.Add(Opt)
            End If
        Next


        'Match up all 32 bit options
        For Each Opt As Configureable32Bit In compCfg.m_Confs32bit
            GotMatch = False
            For Each TempOpt As Configureable32Bit In Me.m_Confs32bit
                If TempOpt.Name = Opt.Name Then
                    If (TempOpt.Flags And 1) Then
                        If TempOpt.m_Configurable.Value <> Opt.m_Configurable.Value Then
                            Dim DispStr As String = DisplayHelper.GetDisplayString(Opt.m_Configurable.Value, Opt.m_Configurable.ConfigurableInfo.Type, 1)
                            If IxbedorMessageFrm.Show(Me.Parent, "Confirm change", "The setting " & TempOpt.Name & " has a new value of " & DispStr & " do you wish to apply this change?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) <> DialogResult.Yes Then
                                GotMatch = True
                                Continue For
                            End If
                        End If
                    End If
                    'Copy Value
                    If TempOpt.m_Configurable.Value <> Opt.m_Configurable.Value Then
                        TempOpt.m_Configurable.Value = Opt.m_Configurable.Value
                    End If
                    GotMatch = True
                    GoTo NextOpt32
                End If
            Next
NextOpt32:
            If Not GotMatch And Opt.TabGroups(0) <> 0 Then
                m_LostChanges.Add("Option " & Opt.Name & " could not be matched")
                m_OrphanMatchesCol.Add(Opt)
            End If
        Next


        'Match up interpolation tables
        For Each Tbl As InterpolationTable In compCfg.m_InterpTables
            GotMatch = False
            For t As Integer = 0 To m_InterpTables.Count - 1
                If m_InterpTables(t).Name = Tbl.Name Then
                    ' TableLen is saved before TableDims is overwritten and written back
                    ' afterwards, so this device keeps its own table length while taking the
                    ' incoming dimensions and X range.
                    Dim dims As UShort = m_InterpTables(t).TableLen
                    ' Axis dividers are copied only for axes this device links to an input.
                    If m_InterpTables(t).m_InterpTable.InputLinkX <> 0 Then m_InterpTables(t).DividerX = Tbl.DividerX
                    If m_InterpTables(t).m_InterpTable.InputLinkY <> 0 Then m_InterpTables(t).DividerY = Tbl.DividerY
                    m_InterpTables(t).m_InterpTable.MinX = Tbl.m_InterpTable.MinX
                    m_InterpTables(t).m_InterpTable.MaxX = Tbl.m_InterpTable.MaxX
                    m_InterpTables(t).m_InterpTable.TableDims = Tbl.m_InterpTable.TableDims
                    m_InterpTables(t).TableLen = dims

                    GotMatch = True
                    Exit For
                End If
            Next
            If Not GotMatch And Tbl.TabGroups(0) <> 0 Then
                m_LostChanges.Add("Interpolation table " & Tbl.Name & " could not be matched")
                m_OrphanMatchesCol.Add(Tbl)
            End If

        Next

        'Now match Gear tables
        For Each Tbl As GearTable In compCfg.m_GearTables
            GotMatch = False
            For Each g As GearTable In m_GearTables
                If g.Name = Tbl.Name Then
                    ' A non-zero InputLink is a 1-based input index. The gain and unit come from
                    ' this device's input, and the table values come from compCfg.
                    If g.InputLink Then
                        g.LinkedGain = m_Inputs(g.InputLink - 1).Divider
                        g.LinkedUnit = m_Inputs(g.InputLink - 1).Units
                    End If
                    g.Table = Tbl.Table
                    GotMatch = True
                    GoTo NextGearTable
                End If
            Next
NextGearTable:
            If Not GotMatch And Tbl.TabGroups(0) <> 0 Then
                m_LostChanges.Add("Gear table " & Tbl.Name & " could not be matched")
                m_OrphanMatchesCol.Add(Tbl)
            End If

        Next

        'Can Outputs
        If m_CANOutputs.Count = compCfg.m_CANOutputs.Count Then
            For i As Integer = 0 To m_CANOutputs.Count - 1
                GotMatch = False
                m_CANOutputs(i).MessageExtended = compCfg.m_CANOutputs(i).MessageExtended
                m_CANOutputs(i).MessageID = compCfg.m_CANOutputs(i).MessageID
                m_CANOutputs(i).MessageName = compCfg.m_CANOutputs(i).MessageName
                m_CANOutputs(i).MessageRate = compCfg.m_CANOutputs(i).MessageRate
                ' For compCfg header version 12 or below, the DLC is forced to 8 instead of being
                ' read from compCfg.
                If compCfg.HeaderVersion <= 12 Then
                    m_CANOutputs(i).DLC = 8
                Else
                    m_CANOutputs(i).DLC = compCfg.m_CANOutputs(i).DLC
                End If
                ' Each output message has ten signal slots, 0 to 9, and each slot is resolved
                ' separately.
                For j As Integer = 0 To 9
                    GotMatch = False
                    Dim SourceName As String = "No Name"
                    ' The slot's source address is translated by name through compCfg.m_Vars and
                    ' then this device's m_Vars. SourceName stays No Name unless the compCfg
                    ' address was found, and it is used only in the lost message.
                    For Each var As Variable In compCfg.m_Vars
                        If var.VarAddr = compCfg.m_CANOutputs(i).MessageSource(j) Then
                            SourceName = var.Name
                            For Each TempVar As Variable In m_Vars
                                If var.Name = TempVar.Name Then
                                    m_CANOutputs(i).MessageSource(j) = TempVar.VarAddr
                                    GotMatch = True
                                    GoTo NextCANMessageSource
                                End If
                            Next
                        End If
                    Next
NextCANMessageSource:
                    If GotMatch Then
                        ' A matched slot whose length in compCfg is zero is treated as unused and
                        ' reset to the empty slot: source 0, size 1, big endian, length 0, mask
                        ' FFFF hex, start bit 0.
                        If compCfg.m_CANOutputs(i).MessageLengthBits(j) <> 0 Then
                            m_CANOutputs(i).MessageSourceSize(j) = compCfg.m_CANOutputs(i).MessageSourceSize(j)
                            m_CANOutputs(i).MessageIsBigEndian(j) = compCfg.m_CANOutputs(i).MessageIsBigEndian(j)
                            m_CANOutputs(i).MessageLengthBits(j) = compCfg.m_CANOutputs(i).MessageLengthBits(j)
                            m_CANOutputs(i).MessageMask(j) = compCfg.m_CANOutputs(i).MessageMask(j)
                            m_CANOutputs(i).MessageStartBit(j) = compCfg.m_CANOutputs(i).MessageStartBit(j)
                        Else
                            m_CANOutputs(i).MessageSource(j) = 0
                            m_CANOutputs(i).MessageSourceSize(j) = 1
                            m_CANOutputs(i).MessageIsBigEndian(j) = True
                            m_CANOutputs(i).MessageLengthBits(j) = 0
                            m_CANOutputs(i).MessageMask(j) = &HFFFF
                            m_CANOutputs(i).MessageStartBit(j) = 0
                        End If
                    Else
                        ' An unmatched slot is logged only if its compCfg source was non-zero. It
                        ' is then cleared like an empty slot, except that mask and start bit still
                        ' come from compCfg.
                        If compCfg.m_CANOutputs(i).MessageSource(j) <> 0 Then m_LostChanges.Add("CAN Tx Source " & SourceName & " could not be matched")

                        m_CANOutputs(i).MessageSource(j) = 0
                        m_CANOutputs(i).MessageSourceSize(j) = 1
                        m_CANOutputs(i).MessageIsBigEndian(j) = True
                        m_CANOutputs(i).MessageLengthBits(j) = 0
                        m_CANOutputs(i).MessageMask(j) = compCfg.m_CANOutputs(i).MessageMask(j)
                        m_CANOutputs(i).MessageStartBit(j) = compCfg.m_CANOutputs(i).MessageStartBit(j)

                    End If
                Next
            Next

        End If

        'String Tables
        If m_StrTables.Count = compCfg.m_StrTables.Count Then
            For i As Integer = 0 To m_StrTables.Count - 1
                m_StrTables(i).Name = compCfg.m_StrTables(i).Name
                m_StrTables(i).StringText = compCfg.m_StrTables(i).StringText

            Next
        End If

        'Now match Gear Maps
        For Each Tbl As GearMap In compCfg.m_GearMaps
            GotMatch = False

            For Each g As GearMap In m_GearMaps
                If g.Name = Tbl.Name Then
                    ' Linked gains for y and z are copied only when the incoming map links that
                    ' axis. The table and the Y unit always come over.
                    If Tbl.yInputLink <> 0 Then
                        g.yLinkedGain = Tbl.yLinkedGain
                    End If

                    If Tbl.zInputLink <> 0 Then
                        g.zLinkedGain = Tbl.zLinkedGain
                    End If

                    g.Table = Tbl.Table
                    g.m_GearMap.UnitY = Tbl.m_GearMap.UnitY

                    GotMatch = True
                    GoTo NextGearMap
                End If
            Next
NextGearMap:
            ' Gear maps, like 3D maps below, test a single TabGroup value rather than the first
            ' entry of TabGroups before being reported.
            If Not GotMatch And Tbl.TabGroup <> 0 Then
                m_LostChanges.Add("Gear Map " & Tbl.Name & " could not be matched")
                m_OrphanMatchesCol.Add(Tbl)
            End If

        Next

        'Logger Channels
        If m_LoggerChans.Count = compCfg.m_LoggerChans.Count Then
            ' Logger channels pair by position when the counts match. Only channels named on both
            ' sides are touched, and an unnamed channel on either side is skipped.
            For i As Integer = 0 To m_LoggerChans.Count - 1
                If compCfg.m_LoggerChans(i).Name <> "" AndAlso m_LoggerChans(i).Name <> "" Then
                    m_LoggerChans(i).Name = compCfg.m_LoggerChans(i).Name
                    ' The source is translated by variable name, as for CAN outputs. On success
                    ' the variable type also comes from this device, and control jumps to
                    ' NextLogger.
                    For Each var As Variable In compCfg.m_Vars
                        If var.VarAddr = compCfg.m_LoggerChans(i).Source Then
                            For Each TempVar As Variable In m_Vars
                                If TempVar.Name = var.Name Then
                                    m_LoggerChans(i).Source = TempVar.VarAddr
                                    m_LoggerChans(i).SourceType = TempVar.Type
                                    GoTo NextLogger
                                End If
                            Next
                        End If
                    Next
                    ' Reached when no local variable matched. The channel is logged if its source
                    ' was non-zero, then cleared, and Continue For skips the trigger copy below.
                    If compCfg.m_LoggerChans(i).Source <> 0 Then m_LostChanges.Add("Logger source " & compCfg.m_LoggerChans(i).Name & " could not be matched")

                    m_LoggerChans(i).Source = 0
                    m_LoggerChans(i).Trigger = False
                    m_LoggerChans(i).Burst = False
                    m_LoggerChans(i).SourceType = 0
                    Continue For
NextLogger:
                    ' Burst and trigger are kept exclusive: a burst channel takes burst with
                    ' trigger off, and any other channel takes the trigger flag with burst off.
                    ' Trigger limits are copied either way.
                    If compCfg.m_LoggerChans(i).Burst = True Then
                        m_LoggerChans(i).Burst = compCfg.m_LoggerChans(i).Burst
                        m_LoggerChans(i).Trigger = False
                    Else
                        m_LoggerChans(i).Trigger = compCfg.m_LoggerChans(i).Trigger
                        m_LoggerChans(i).Burst = False
                    End If
                    m_LoggerChans(i).TriggerMin = compCfg.m_LoggerChans(i).TriggerMin
                    m_LoggerChans(i).TriggerMax = compCfg.m_LoggerChans(i).TriggerMax
                End If
            Next
        End If

        'Now match 3D maps
        For Each Tbl As _3DMap In compCfg.m_3DMaps
            GotMatch = False
            For Each m3 As _3DMap In m_3DMaps
                If m3.Name = Tbl.Name Then
                    ' A linked gain is copied only when the axis links the same input in both
                    ' maps. Otherwise it comes from the input this device's map links (1-based,
                    ' 0 for none, which keeps its gain).
                    If m3.m_3DMap.xInputLink = Tbl.m_3DMap.xInputLink Then
                        m3.xLinkedGain = Tbl.xLinkedGain
                    ElseIf m3.xInputLink <> 0 Then

                        m3.xLinkedGain = m_Inputs(m3.xInputLink - 1).Divider
                    End If
                    If m3.m_3DMap.yInputLink = Tbl.m_3DMap.yInputLink Then
                        m3.yLinkedGain = Tbl.yLinkedGain
                    ElseIf m3.yInputLink <> 0 Then
                        m3.yLinkedGain = m_Inputs(m3.yInputLink - 1).Divider
                    End If
                    If m3.m_3DMap.zInputLink = Tbl.m_3DMap.zInputLink Then
                        m3.zLinkedGain = Tbl.zLinkedGain
                    ElseIf m3.zInputLink <> 0 Then
                        m3.zLinkedGain = m_Inputs(m3.zInputLink - 1).Divider
                    End If

                    ' Once the names match, the map table and the x and y ranges are always taken
                    ' from compCfg. No z range is copied.
                    m3.m_3DMap.MapTable = Tbl.m_3DMap.MapTable
                    m3.m_3DMap.xMin = Tbl.m_3DMap.xMin
                    m3.m_3DMap.xMax = Tbl.m_3DMap.xMax
                    m3.m_3DMap.yMin = Tbl.m_3DMap.yMin
                    m3.m_3DMap.yMax = Tbl.m_3DMap.yMax
                    GotMatch = True
                    GoTo Next3DMap
                End If
            Next
Next3DMap:
            If Not GotMatch And Tbl.TabGroup <> 0 Then
                m_LostChanges.Add("3D Map " & Tbl.Name & " could not be matched")
                m_OrphanMatchesCol.Add(Tbl)
            End If

        Next
        ' UpdateConfig(False) runs only when RefreshCal is False, after every section has been
        ' merged.
        If RefreshCal = False Then UpdateConfig(False)
        Return False
    End Function


    ''' <summary>
    ''' When the orphan collection has items, it returns True and hands back the collection object
    ''' itself, which the next UpdateFromCfg clears. Otherwise UnMatchedCol is left unchanged and
    ''' False is returned.
    ''' </summary>
    Public Function GetUnMatchedCollection(ByRef UnMatchedCol As Collection) As Boolean
        If m_OrphanMatchesCol.Count Then
            UnMatchedCol = m_OrphanMatchesCol
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same pattern for the lost-change messages: the caller gets the shared list, which the next
    ''' UpdateFromCfg clears, or gets False with LostList untouched when the list is empty.
    ''' </summary>
    Public Function GetLostList(ByRef LostList As List(Of String)) As Boolean
        If m_LostChanges.Count Then
            LostList = m_LostChanges
            Return True
        End If
        Return False
    End Function

End Class
