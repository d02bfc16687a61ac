' Lets the user view and edit the CAN transmit messages held in FlashCfg and the data sources
' packed into each one, and sets up the columns of the CAN input list. Selecting a row in the CAN
' output list rebuilds the source list from that message's ten slots and stores the selected row
' in CANTxOptExlv.Tag. Source edits, Add and Remove then find the matching m_CANOutputs entry by
' comparing that row's text with "CAN Tx n", so row text and list order must stay in step with
' m_CANOutputs. Each edit writes the slot back, rewrites the cells from the stored values and
' calls FlashCfg.UpdateConfig(True). ItemUpdated handlers are detached while a list is rebuilt.
Option Strict On

Imports System.Windows.Forms
Imports System.Drawing

Imports ZalviRio

Imports ZenroZa
Imports ExListBox
Imports ExListBox.EXControls

Partial Public Class ConfigReader
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    ''' <summary>
    ''' Shows which CAN output the source list belongs to, as "CAN Tx n" plus the message name in
    ''' brackets when it has one.
    ''' </summary>
    Private CANTxEditLbl As Label
    ''' <summary>
    ''' Source list for the selected CAN output, one row per used or empty slot; its Tag holds the
    ''' selected CANOutputExlv row and stays Nothing until a row is selected.
    ''' </summary>
    Private CANTxOptExlv As EXListView
    ''' <summary>
    ''' CAN input list, rebuilt by LoadCANInputLst.
    ''' </summary>
    Private CANInputExlv As EXListView

#Region "CAN Output"
    

    ''' <summary>
    ''' Fills the combo used as the Source column editor with "None" plus every named variable. A
    ''' variable gets " (alias)" appended when its InputLink, a 1-based index into m_Inputs where 0
    ''' means unlinked, points to an input with a nonempty alias.
    ''' </summary>
    Private Sub LoadCANTxOptVariableCmb()
        m_VariableCmb.Items.Clear()
        m_VariableCmb.Items.Add(New EXComboBox.EXItem("None"))
        Dim bFound As Boolean
        For Each var As Variable In FlashCfg.GetVariables()
            If var.Name <> "" Then
                bFound = False

                'Find the input that it is connected to via its InputLink parameter. 
                Dim inputLink As Integer = var.m_Variable.VaribleInfo.InputLink
                If inputLink <> 0 Then
                    'Only do simple... this is a can output
                    Dim inputalias As String = FlashCfg.m_Inputs(inputLink - 1).AliasName
                    If inputalias <> "" Then
                        m_VariableCmb.Items.Add(New EXComboBox.EXItem(var.Name & " (" & inputalias & ")"))
                        bFound = True
                    End If
                End If
                If bFound = False Then
                    m_VariableCmb.Items.Add(New EXComboBox.EXItem(var.Name))
                End If
            End If
        Next
        ' Turning Sorted on sorts the current items once, and turning it off again keeps that
        ' order while letting the Insert below put "None" at index 0.
        m_VariableCmb.Sorted = True
        m_VariableCmb.Sorted = False
        m_VariableCmb.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        m_VariableCmb.AutoCompleteSource = AutoCompleteSource.ListItems

        ' "None" lands wherever sorting put it, so its first occurrence is removed and reinserted
        ' at the top, e.g. None, Boost, Amps sorts to Amps, Boost, None and ends as None, Amps,
        ' Boost.
        For index = 0 To m_VariableCmb.Items.Count - 1 Step 1
            If m_VariableCmb.Items.Item(index).ToString() = "None" Then
                m_VariableCmb.Items.RemoveAt(index)
                Exit For
            End If
        Next
        m_VariableCmb.Items.Insert(0, New EXComboBox.EXItem("None"))
    End Sub
    ''' <summary>
    ''' The handler is detached while rows and columns are cleared so the rebuild cannot reach
    ''' CANTxOptItemUpdated, and it is attached exactly once afterwards so repeated calls do not
    ''' stack handlers. Add order fixes the sub-item indices used elsewhere: 0 Source, 1 Start Bit,
    ''' 2 Length, 3 Big Endian, 4 Scaler, 5 Status.
    ''' </summary>
    Private Sub LoadCANTxOptColumns()
        RemoveHandler CANTxOptExlv.ItemUpdated, AddressOf CANTxOptItemUpdated
        CANTxOptExlv.Items.Clear()
        CANTxOptExlv.Columns.Clear()

        CANTxOptExlv.Columns.Add(New EXEditableColumnHeader("Source", m_VariableCmb, 150))
        CANTxOptExlv.Columns.Add(New EXEditableColumnHeader("Start Bit", 80))
        CANTxOptExlv.Columns.Add(New EXEditableColumnHeader("Length", 80))
        Dim b As EXBoolColumnHeader = New EXControls.EXBoolColumnHeader("Big Endian", Resources.OK16, Resources.Cancel16, 80)
        b.Editable = True
        CANTxOptExlv.Columns.Add(b)

        ' Scaler is a plain header and is only filled from the source gain.
        CANTxOptExlv.Columns.Add(New EXColumnHeader("Scaler", 80))

        ' Status is not made editable; CANTxChkStartbits sets it.
        b = New EXControls.EXBoolColumnHeader("Status", Resources.OK16, Resources.Warning, 80) 'Will tell the user if startbits clash
        CANTxOptExlv.Columns.Add(b)
        AddHandler CANTxOptExlv.ItemUpdated, AddressOf CANTxOptItemUpdated
    End Sub

    ''' <summary>
    ''' Adds one row per m_CANOutputs entry with text "CAN Tx n", n being the 1-based list index.
    ''' That text is the key the other handlers use to find the entry, so rows must be added in list
    ''' order. Sub-items are 1 name, 2 ID, 3 rate, 4 extended, 5 DLC, 6 enabled.
    ''' </summary>
    Private Sub LoadCANOutputRows()

        Dim can As CANOutput
        For index = 0 To FlashCfg.m_CANOutputs.Count - 1 Step 1
            can = FlashCfg.m_CANOutputs(index)
            Dim newitem As New EXControls.EXListViewItem("CAN Tx " & (index + 1).ToString())
            'NOTE: This is the track view of the CAN messages that will be sent. It allows you 
            'to ADD sources to each output

            newitem.SubItems.Add(can.MessageName)
            newitem.SubItems.Add(can.MessageID)
            newitem.SubItems.Add(can.MessageRate.ToString() & " mS")
            newitem.SubItems.Add(New EXControls.EXBoolListViewSubItem(can.MessageExtended))
            ' Configs with header version 12 or lower store no DLC, so a fixed 8 is shown.
            If FlashCfg.HeaderVersion > 12 Then
                newitem.SubItems.Add(can.DLC.ToString())
            Else
                newitem.SubItems.Add("8")

            End If

            ' The enabled column is derived from the rate, not stored: a rate of 0 shows as not
            ' enabled.
            If can.MessageRate <> 0 Then
                newitem.SubItems.Add(New EXControls.EXBoolListViewSubItem(True))
            Else
                newitem.SubItems.Add(New EXControls.EXBoolListViewSubItem(False))
            End If

            CANOutputExlv.Items.Add(newitem)

        Next

    End Sub

    ''' <summary>
    ''' Writes an edited CAN output row back to m_CANOutputs; the row's position in CANOutputExlv,
    ''' found by reference, is taken as the list index. Any conversion that throws is logged and the
    ''' list edit is undone through Undo.
    ''' </summary>
    Private Sub CANOutputItemUpdated(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim item As EXControls.EXListViewItem = DirectCast(sender, EXControls.EXListViewItem)
        Try

            For index = 0 To CANOutputExlv.Items.Count - 1 Step 1
                If DirectCast(CANOutputExlv.Items.Item(index), EXControls.EXListViewItem) Is item Then

                    FlashCfg.m_CANOutputs.Item(index).MessageName = item.SubItems(1).Text
                    FlashCfg.m_CANOutputs.Item(index).MessageID = item.SubItems(2).Text
                    ' The display suffix is stripped first, so "100 mS" becomes "100 " before
                    ' conversion; text that is not a number in UShort range throws into the Catch.
                    FlashCfg.m_CANOutputs.Item(index).MessageRate = CUShort(item.SubItems(3).Text.Replace("mS", ""))
                    FlashCfg.m_CANOutputs.Item(index).MessageExtended = DirectCast(item.SubItems(4), EXControls.EXBoolListViewSubItem).BoolValue
                    If FlashCfg.HeaderVersion > 12 Then
                        FlashCfg.m_CANOutputs.Item(index).DLC = CUShort(item.SubItems(5).Text)

                    End If

                    ' Cells are rewritten from the stored values so the list shows what was
                    ' accepted, e.g. the rate gets its " mS" suffix back.
                    item.SubItems(1).Text = FlashCfg.m_CANOutputs.Item(index).MessageName
                    item.SubItems(2).Text = FlashCfg.m_CANOutputs.Item(index).MessageID
                    item.SubItems(3).Text = FlashCfg.m_CANOutputs.Item(index).MessageRate.ToString() & " mS"

                    DirectCast(item.SubItems(4), EXControls.EXBoolListViewSubItem).BoolValue = FlashCfg.m_CANOutputs.Item(index).MessageExtended
                    If FlashCfg.HeaderVersion > 12 Then
                        item.SubItems(5).Text = FlashCfg.m_CANOutputs.Item(index).DLC.ToString()
                    Else
                        item.SubItems(5).Text = "8"
                    End If

                    ' The enabled flag follows the stored rate, so setting the rate to 0 clears
                    ' it.
                    If FlashCfg.m_CANOutputs.Item(index).MessageRate <> 0 Then
                        DirectCast(item.SubItems(6), EXControls.EXBoolListViewSubItem).BoolValue = True
                    Else
                        DirectCast(item.SubItems(6), EXControls.EXBoolListViewSubItem).BoolValue = False
                    End If

                    Exit For
                End If
            Next
            ' The config is saved even when no row matched the sender.
            FlashCfg.UpdateConfig(True)


        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            CANOutputExlv.Undo()
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the source list for the selected CAN output; LoadCANTxOptColumns also clears old
    ''' rows. When several outputs are selected, each appends its rows and the last one decides the
    ''' Tag and the label.
    ''' </summary>
    Public Sub CANOutputSelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CANOutputExlv.SelectedIndexChanged

        LoadCANTxOptColumns()
        CANTxEditLbl.Text = ""

        For Each item In CANOutputExlv.SelectedItems

            Dim def As CANOutput
            Dim it As EXControls.EXListViewItem = DirectCast(item, EXControls.EXListViewItem)

            ' Later source edits, Add and Remove read this row's text to locate the m_CANOutputs
            ' entry.
            CANTxOptExlv.Tag = it

            CANTxEditLbl.Text = it.Text & CStr(IIf(it.SubItems(1).Text <> "", " (" & it.SubItems(1).Text & ")", ""))
            For index = 0 To FlashCfg.m_CANOutputs.Count - 1 Step 1
                def = FlashCfg.m_CANOutputs.Item(index)
                If it.Text = "CAN Tx " & (index + 1).ToString() Then     'Look for the related CAN output obj.
                    'find sources
                    For s = 0 To 9 Step 1
                        ' Empty slots still get a "None" row with the stored start bit, length and
                        ' endian flag so a source can be chosen for them.
                        If def.MessageSource(s) = 0 Then 'There is no source assigned to this data.

                            Dim newItem = New EXControls.EXListViewItem("None")

                            'Add info to subitems that can be edited.
                            newItem.SubItems.Add(def.MessageStartBit(s).ToString())
                            newItem.SubItems.Add(def.MessageLengthBits(s).ToString()) 'ow many bits?
                            newItem.SubItems.Add(New EXControls.EXBoolListViewSubItem(def.MessageIsBigEndian(s)))
                            newItem.SubItems.Add("None")
                            newItem.SubItems.Add(New EXControls.EXBoolListViewSubItem(True)) 'Make it pass
                            newItem.Tag = s 'Holds the index into m_CANOutput.MessageSource(s)
                            CANTxOptExlv.Items.Add(newItem)

                        Else
                            'Find the variable name
                            For Each var As Variable In FlashCfg.GetVariables()
                                ' The slot address is matched against variable addresses; when no
                                ' variable matches, that slot gets no row.
                                If var.VarAddr = def.MessageSource(s) Then   'found it.


                                    Dim newItem As New EXControls.EXListViewItem(var.Name)

                                    'Find the input that it is connected to via its InputLink parameter. 
                                    Dim inputLink As Integer = var.m_Variable.VaribleInfo.InputLink
                                    If inputLink <> 0 Then
                                        'Only do simple... this is a can output
                                        Dim inputalias As String = FlashCfg.m_Inputs(inputLink - 1).AliasName
                                        If inputalias <> "" Then
                                            newItem.Text &= String.Format(" ({0})", inputalias)
                                        End If
                                    End If

                                    'Add info to subitems that can be edited.
                                    newItem.SubItems.Add(def.MessageStartBit(s).ToString())
                                    newItem.SubItems.Add(def.MessageLengthBits(s).ToString()) 'ow many bits?
                                    newItem.SubItems.Add(New EXControls.EXBoolListViewSubItem(def.MessageIsBigEndian(s)))
                                    ' The scaler is the reciprocal of the source gain, e.g. a gain
                                    ' of 0.1 shows as 10.
                                    newItem.SubItems.Add((1 / FlashCfg.GetSourceGain(var.Name, True)).ToString())   'A scaler 'You see, what you see, is what you get
                                    newItem.SubItems.Add(New EXControls.EXBoolListViewSubItem(True)) 'Make it pass
                                    newItem.Tag = s

                                    CANTxOptExlv.Items.Add(newItem)

                                    Exit For

                                End If
                            Next
                        End If

                    Next

                End If
            Next

        Next

        ' Clashes are flagged once all rows exist.
        CANTxChkStartbits()
    End Sub

    ''' <summary>
    ''' Sets every Status cell to pass, then compares each pair of non-"None" rows by their
    ''' start-bit text and fails both rows when the strings are equal. Only equal start bits are
    ''' compared, e.g. start bits 0, 8 and 0 fail the first and third rows and leave the second
    ''' passing.
    ''' </summary>
    Private Sub CANTxChkStartbits()
        Try
            For Each msg As EXListViewItem In CANTxOptExlv.Items
                ' The reset is needed because a clash flagged earlier may no longer exist.
                DirectCast(msg.SubItems(5), EXControls.EXBoolListViewSubItem).BoolValue = True
            Next

            For Each msg As EXListViewItem In CANTxOptExlv.Items
                'If the source = none then stop verifiying
                If msg.SubItems(0).Text <> "None" Then
                    For Each m As EXListViewItem In CANTxOptExlv.Items
                        If m.SubItems(0).Text <> "None" Then
                            ' A row is not compared with itself; each clashing pair is met twice,
                            ' which only sets False again.
                            If msg IsNot m Then

                                'If they are the same then we found it.
                                If msg.SubItems(1).Text = m.SubItems(1).Text Then
                                    DirectCast(msg.SubItems(5), EXControls.EXBoolListViewSubItem).BoolValue = False
                                    DirectCast(m.SubItems(5), EXControls.EXBoolListViewSubItem).BoolValue = False
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            ' Redraws the list so the changed Status icons show.
            CANTxOptExlv.Refresh()
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            ' After logging, the exception is passed on to the caller.
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Applies an edited source row to its slot: the output is found through the text of
    ''' CANTxOptExlv.Tag and the slot through the row's Tag. A named source gets its start bit and
    ''' width normalised, its address, size, endian flag and mask stored, and its cells rewritten
    ''' before saving and rechecking clashes. A "None" source clears the slot instead.
    ''' </summary>
    Private Sub CANTxOptItemUpdated(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim item As EXControls.EXListViewItem = DirectCast(sender, EXControls.EXListViewItem)
        Dim nBits As Integer
        Dim nStartBit As Integer

        For index = 0 To FlashCfg.m_CANOutputs.Count - 1 Step 1
            If DirectCast(CANTxOptExlv.Tag, EXControls.EXListViewItem).Text = "CAN Tx " & (index + 1).ToString() Then     'Look for the related CAN output obj.
                'find sources
                For s = 0 To 9 Step 1
                    ' Rows are matched by the slot index held in each row's Tag.
                    If CInt(item.Tag) = s Then 'found it

                        ' Basic mode rounds the start bit down to a byte boundary, e.g. 13 becomes
                        ' 8 * (13 \ 8) = 8.
                        If m_CANOutputBasicMode = True Then
                            nStartBit = CInt(item.SubItems(1).Text)
                            nStartBit = 8 * (nStartBit \ 8)
                        Else
                            nStartBit = CInt(item.SubItems(1).Text)
                        End If

                        ' Start bits are capped at 63, the last bit of an 8-byte payload.
                        If nStartBit > 63 Then nStartBit = 63

                        For Each var As Variable In FlashCfg.GetVariables()   'Must fins the variabel to store the address in.
                            Dim sName As String
                            ' Cell text may carry the " (alias)" suffix, so it is cut at the first
                            ' "(" and trimmed, e.g. "Speed (Wheel)" becomes "Speed".
                            If item.SubItems(0).Text.Contains("(") Then
                                sName = item.SubItems(0).Text.Substring(0, item.SubItems(0).Text.IndexOf("(")).Trim
                            Else
                                sName = item.SubItems(0).Text
                            End If

                            If var.Name = sName Then
                                ' Basic mode takes the width from the variable size, 8 for a byte
                                ' and 16 for a word, and other sizes leave nBits as it was (0 at
                                ' first). Advanced mode uses the typed length capped at 16.
                                If m_CANOutputBasicMode = True Then
                                    Select Case var.Type
                                        Case Variable.SizeType.SIZE_BYTE : nBits = 8
                                        Case Variable.SizeType.SIZE_WORD : nBits = 16
                                    End Select
                                Else
                                    nBits = CInt(item.SubItems(2).Text)
                                    If nBits > 16 Then nBits = 16
                                End If
                                'Dev NOTE: they say that ídth is only 8 or 16 for basic mode
                                'for advanced, it can be any length form 1-16.
                                'since Start bit can be odd, nbits can also be odd.
                                'For basic, they start at 0 on 8 bit boundaries (0,8,16,24,32....)
                                'and are always at the lengtyh of 8 or 16.
                                'lets make it vertually the same.
                                'odd start bits are out so you must divide by 8 and round down
                                'and then multiply by 8 to get the correct start bit.

                                FlashCfg.m_CANOutputs(index).MessageSource(s) = var.VarAddr
                                FlashCfg.m_CANOutputs(index).SourceNames(s) = FlashCfg.GetSourceNameFromAddress(var.VarAddr)
                                FlashCfg.m_CANOutputs(index).MessageSourceSize(s) = CUShort(var.Type)
                                FlashCfg.m_CANOutputs(index).MessageIsBigEndian(s) = DirectCast(item.SubItems(3), EXControls.EXBoolListViewSubItem).BoolValue
                                ' The mask has the low nBits bits set, e.g. 12 bits give (1 << 12)
                                ' - 1 = 4095, 8 bits give 255 and 0 bits give 0.
                                FlashCfg.m_CANOutputs(index).MessageMask(s) = (1UI << nBits) - 1UI
                                FlashCfg.m_CANOutputs(index).MessageStartBit(s) = CUShort(nStartBit)
                                'add length and start bits.
                                FlashCfg.m_CANOutputs(index).MessageLengthBits(s) = CUShort(nBits)

                                'Item.SubItems(0).Text text does not change.  It cannot
                                'when two bytes are used it selects 2 bytes
                                item.SubItems(1).Text = FlashCfg.m_CANOutputs(index).MessageStartBit(s).ToString()
                                ' Rewriting the cells shows the user the rounded start bit, the
                                ' capped length and the scaler of the new source.
                                item.SubItems(2).Text = FlashCfg.m_CANOutputs(index).MessageLengthBits(s).ToString()
                                item.SubItems(4).Text = (1 / FlashCfg.GetSourceGain(var.Name, True)).ToString()

                                FlashCfg.UpdateConfig(True)
                                CANTxChkStartbits()
                                Exit Sub
                            End If
                        Next
                        ' Reached only when no variable name matched. "None" in any letter case
                        ' empties the slot by zeroing its address, size, mask, start bit and
                        ' length, while the endian flag keeps the cell's value.
                        If item.SubItems(0).Text.ToLower() = "none" Then
                            FlashCfg.m_CANOutputs(index).MessageSource(s) = 0UI 'default
                            FlashCfg.m_CANOutputs(index).MessageSourceSize(s) = 0
                            FlashCfg.m_CANOutputs(index).MessageIsBigEndian(s) = DirectCast(item.SubItems(3), EXControls.EXBoolListViewSubItem).BoolValue
                            FlashCfg.m_CANOutputs(index).MessageMask(s) = 0 'NOTE: This needs to be here
                            FlashCfg.m_CANOutputs(index).MessageStartBit(s) = 0
                            FlashCfg.m_CANOutputs(index).MessageLengthBits(s) = 0
                            item.SubItems(1).Text = FlashCfg.m_CANOutputs(index).MessageStartBit(s).ToString()
                            item.SubItems(2).Text = FlashCfg.m_CANOutputs(index).MessageLengthBits(s).ToString()
                            item.SubItems(4).Text = "None"
                            DirectCast(item.SubItems(5), EXControls.EXBoolListViewSubItem).BoolValue = True 'Make it pass
                            FlashCfg.UpdateConfig(True)
                        End If
                    End If
                Next

            End If
        Next
        ' Rechecks clashes after a slot is cleared or when nothing matched.
        CANTxChkStartbits()
    End Sub

    ''' <summary>
    ''' Fills the first empty slot of the selected output with the first variable from GetVariables,
    ''' sets the width to 8 for a byte or 16 for a word, and derives the mask, e.g. a word gives 16
    ''' bits and mask 65535. The start bit keeps whatever the slot already stores. When all ten
    ''' slots are used, nothing happens. The new row starts as passing and clashes are not rechecked
    ''' here.
    ''' </summary>
    Private Sub AddCANTxOptClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddCANTxOpt.Click
        For index = 0 To FlashCfg.m_CANOutputs.Count - 1 Step 1
            ' The check is inside the loop, so an empty m_CANOutputs list ends the method without
            ' it.
            If CANTxOptExlv.Tag Is Nothing Then
                Exit Sub 'Do nothing
            End If

            If DirectCast(CANTxOptExlv.Tag, EXControls.EXListViewItem).Text = "CAN Tx " & (index + 1).ToString() Then     'Look for the related CAN output obj.

                For s = 0 To 9 Step 1
                    If FlashCfg.m_CANOutputs(index).MessageSource(s) = 0UI Then
                        'A new line to be added..... start with none
                        FlashCfg.m_CANOutputs(index).MessageSource(s) = FlashCfg.GetVariables()(0).VarAddr
                        Select Case FlashCfg.GetVariables()(0).Type
                            Case Variable.SizeType.SIZE_BYTE
                                FlashCfg.m_CANOutputs(index).MessageLengthBits(s) = 8US

                            Case Variable.SizeType.SIZE_WORD
                                FlashCfg.m_CANOutputs(index).MessageLengthBits(s) = 16US
                        End Select
                        FlashCfg.m_CANOutputs(index).SourceNames(s) = FlashCfg.GetSourceNameFromAddress(FlashCfg.GetVariables()(0).VarAddr)
                        FlashCfg.m_CANOutputs(index).MessageSourceSize(s) = CUShort(FlashCfg.GetVariables()(0).Type)
                        FlashCfg.m_CANOutputs(index).MessageMask(s) = (1UI << CInt(FlashCfg.m_CANOutputs(index).MessageLengthBits(s))) - 1UI
                        Dim item = New EXControls.EXListViewItem(FlashCfg.GetVariables()(0).Name)

                        'Add info to subitems that can be edited.
                        item.SubItems.Add(FlashCfg.m_CANOutputs(index).MessageStartBit(s).ToString())
                        item.SubItems.Add(FlashCfg.m_CANOutputs(index).MessageLengthBits(s).ToString()) 'ow many bits?
                        item.SubItems.Add(New EXControls.EXBoolListViewSubItem(FlashCfg.m_CANOutputs(index).MessageIsBigEndian(s)))
                        item.SubItems.Add((1 / FlashCfg.GetSourceGain(FlashCfg.GetVariables()(0).Name, True)).ToString())
                        item.SubItems.Add(New EXControls.EXBoolListViewSubItem(True)) 'Make it pass
                        item.Tag = s

                        CANTxOptExlv.Items.Add(item)
                        FlashCfg.UpdateConfig(True)
                        Exit Sub
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes the selected source row and sets its slot address to 0, which marks the slot empty;
    ''' the slot's other fields are left, and the slot shows again as a "None" row when the output
    ''' is reselected.
    ''' </summary>
    Private Sub RemCANTxOptClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CANTxRemOpt.Click
        For index = 0 To FlashCfg.m_CANOutputs.Count - 1 Step 1

            If CANTxOptExlv.Tag Is Nothing Then
                Exit Sub 'Do nothing
            End If

            If DirectCast(CANTxOptExlv.Tag, EXControls.EXListViewItem).Text = "CAN Tx " & (index + 1).ToString() Then     'Look for the related CAN output obj.
                For Each i In CANTxOptExlv.SelectedIndices
                    Dim nIndex As Integer = CInt(i)
                    FlashCfg.m_CANOutputs(index).MessageSource(CInt(CANTxOptExlv.Items(nIndex).Tag)) = 0UI
                    CANTxOptExlv.Items.RemoveAt(nIndex)
                    FlashCfg.UpdateConfig(True)
                    ' Only the first selected row is handled, since RemoveAt shifts the remaining
                    ' indices.
                    Exit Sub
                Next
            End If
        Next
    End Sub
#End Region

#Region "CANInput ExListview"
    ''' <summary>
    ''' Rebuilds the CAN input list with its handler detached, so loading columns and rows does not
    ''' reach CANInputItemUpdated, then attaches the handler once.
    ''' </summary>
    Public Sub LoadCANInputLst()
        CANInputExlv.Columns.Clear()
        CANInputExlv.Items.Clear()

        RemoveHandler CANInputExlv.ItemUpdated, AddressOf CANInputItemUpdated
        LoadCANInputColumns()
        LoadCANInputRows()
        AddHandler CANInputExlv.ItemUpdated, AddressOf CANInputItemUpdated
    End Sub

    ''' <summary>
    ''' Add order fixes the sub-item layout: four editable text columns (name, message ID, start
    ''' bit, length), three editable yes/no columns (extended ID, signed, big endian), and two
    ''' display-only data columns in decimal and hex.
    ''' </summary>
    Private Sub LoadCANInputColumns()

        CANInputExlv.Columns.Add(New EXControls.EXEditableColumnHeader("Name", 100))
        CANInputExlv.Columns.Add(New EXControls.EXEditableColumnHeader("Message ID", 80))
        CANInputExlv.Columns.Add(New EXControls.EXEditableColumnHeader("Start Bit", 60))
        CANInputExlv.Columns.Add(New EXControls.EXEditableColumnHeader("Length", 60))
        Dim b As EXBoolColumnHeader = New EXControls.EXBoolColumnHeader("Extended ID", Resources.OK16, Resources.Cancel16, 80)
        b.Editable = True
        CANInputExlv.Columns.Add(b)
        b = New EXControls.EXBoolColumnHeader("Signed", Resources.OK16, Resources.Cancel16, 60)
        b.Editable = True
        CANInputExlv.Columns.Add(b)
        b = New EXControls.EXBoolColumnHeader("Big endian", Resources.OK16, Resources.Cancel16, 80)
        b.Editable = True
        CANInputExlv.Columns.Add(b)

        CANInputExlv.Columns.Add(New EXControls.EXColumnHeader("Data Decimal", 100))
        CANInputExlv.Columns.Add(New EXControls.EXColumnHeader("Data Hex", 100))

    End Sub

#End Region

End Class
