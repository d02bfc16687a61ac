Imports CalnoLin
Imports ZalviRio

Public Class CANTransmit

    ''' <summary>
    ''' These numbers (Once = 0, Repeat = 1) are what GetPersistString saves, so reordering the
    ''' members changes how saved layouts load.
    ''' </summary>
    Public Enum enumSendType
        Once
        Repeat
    End Enum

    ''' <summary>
    ''' This enum is also saved by number (DecByte = 0 through Dec64Bit = 3), so keep the order
    ''' stable.
    ''' </summary>
    Public Enum enumDecimalDisplayType
        DecByte
        Dec16Bit
        Dec32Bit
        Dec64Bit
    End Enum

    Public Class TransmitMessage
        Public Name As String
        Public Description As String
        Public MessageID As Integer
        Public ExtendedID As Boolean
        Public DLC As Integer
        Public Data As Byte()
        Public SendType As enumSendType
        Public Rate As Integer
        Public Enabled As Boolean
        Public DecimalDisplayType As enumDecimalDisplayType
        Public DecimalSignedValue As Boolean

        Public Sub New()
            ' Eight bytes, indices 0 to 7, the most a classic CAN frame carries.
            ReDim Data(7)
        End Sub
    End Class

    Private WithEvents m_oCANTransmit_Edit As CANTransmit_Edit
    Private m_lstTransmitMessages As List(Of TransmitMessage)
    Private WithEvents m_oResetEnableTimer As Timer
    Private WithEvents m_oConnectionCheckTimer As System.Timers.Timer
    Private m_bCANTransmitScreenSupported As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        SetupForm(Nothing)

    End Sub

    Public Sub New(ByVal PersistentString As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        SetupForm(PersistentString)

    End Sub

    ''' <summary>
    ''' Subscribes to the CANWrapper singleton, and CANTransmit_Closing removes these handlers
    ''' again. sPersistentString is Nothing for a new window, and in VB Nothing compares equal to
    ''' "", so no records load.
    ''' </summary>
    Private Sub SetupForm(ByVal sPersistentString As String)
        AddHandler CANWrapper.Instance().CANConnected, AddressOf m_CANProc_CANConnected
        AddHandler CANWrapper.Instance().CANDisconnected, AddressOf m_CANProc_CANDisconnected

        'Set up CAN Transmit Grid
        CANTransmitExlv.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("Name", 100))
        CANTransmitExlv.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("Description", 100))
        CANTransmitExlv.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("Message ID", 80))
        Dim EXExtendedIDBoolColumnHeader As New ExListBox.EXControls.EXBoolColumnHeader("Extended ID", My.Resources.OK16, My.Resources.Cancel16, 80)
        EXExtendedIDBoolColumnHeader.Editable = True
        CANTransmitExlv.Columns.Add(EXExtendedIDBoolColumnHeader)
        CANTransmitExlv.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("DLC", 60))
        CANTransmitExlv.Columns.Add(New ExListBox.EXControls.EXColumnHeader("Data", 230))
        Dim oSendTypeCombo As New ExListBox.EXControls.EXComboBox
        oSendTypeCombo.Items.Add(New ExListBox.EXControls.EXComboBox.EXItem("Once"))
        oSendTypeCombo.Items.Add(New ExListBox.EXControls.EXComboBox.EXItem("Repeat"))
        oSendTypeCombo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        oSendTypeCombo.AutoCompleteSource = AutoCompleteSource.ListItems
        CANTransmitExlv.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("Send Type", oSendTypeCombo, 80))

        CANTransmitExlv.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("Rate", 60))
        Dim EXEnableBoolColumnHeader As New ExListBox.EXControls.EXBoolColumnHeader("Enable", My.Resources.Go, My.Resources.noGo, 80)
        EXEnableBoolColumnHeader.Editable = True
        CANTransmitExlv.Columns.Add(EXEnableBoolColumnHeader)

        'Create the empty image list
        Dim oImageList As New ImageList
        ' With no images added, this list only sets the row height, which becomes 20 pixels.
        oImageList.ImageSize = New Size(20, 20)
        'Set the small image list for the listview
        CANTransmitExlv.SmallImageList = oImageList

        m_lstTransmitMessages = New List(Of TransmitMessage)

        AddHandler CANTransmitExlv.ItemUpdated, AddressOf ListView_ItemUpdated

        'Loads the Transmit List based on the arguments list
        If sPersistentString <> "" Then
            Dim arrCommands As String()
            ' Records are split on ',' and fields on ':'; a Name or Description holds them as
            ' %2C and %3A (and '%' as %25), which are decoded here. A record with fewer than
            ' eleven fields throws out of the constructor. An empty list is saved as just
            ' "cantransmit", which splits to one element and loads no records.
            arrCommands = sPersistentString.Split(",")
            ' Element 0 is the "cantransmit" prefix written by GetPersistString.
            For ix As Integer = 1 To arrCommands.GetUpperBound(0)
                Dim oTemp As New TransmitMessage
                Dim sTransmitMessage As String()
                sTransmitMessage = arrCommands(ix).Split(":")
                oTemp.Name = Uri.UnescapeDataString(sTransmitMessage(0))
                oTemp.Description = Uri.UnescapeDataString(sTransmitMessage(1))
                oTemp.MessageID = CInt(sTransmitMessage(2))
                oTemp.ExtendedID = (sTransmitMessage(3) = "1")
                oTemp.DLC = CInt(sTransmitMessage(4))
                Dim arrData As String()
                arrData = sTransmitMessage(5).Split("|")
                ' Data takes as many bytes as were saved, whatever the DLC says.
                ReDim oTemp.Data(arrData.GetUpperBound(0))
                For iData As Integer = 0 To arrData.GetUpperBound(0)
                    oTemp.Data(iData) = CByte(arrData(iData))
                Next iData
                oTemp.SendType = CInt(sTransmitMessage(6))
                oTemp.Rate = CInt(sTransmitMessage(7))
                oTemp.Enabled = (sTransmitMessage(8) = "1")
                oTemp.DecimalDisplayType = CInt(sTransmitMessage(9))
                oTemp.DecimalSignedValue = (sTransmitMessage(10) = "1")

                m_lstTransmitMessages.Add(oTemp)
            Next ix

            'For each Transmit Message disable it - this will ensure that no repeat rate items continue to cycle after a restart
            For Each oTransmitMessage As TransmitMessage In m_lstTransmitMessages
                oTransmitMessage.Enabled = False
            Next oTransmitMessage
        End If

        m_oResetEnableTimer = New Timer
        ' A Once message stays shown as enabled for this 1000 ms after a click.
        m_oResetEnableTimer.Interval = 1000
        m_oResetEnableTimer.Enabled = False

        m_oConnectionCheckTimer = New System.Timers.Timer
        m_oConnectionCheckTimer.Interval = 2500.0
        m_oConnectionCheckTimer.Enabled = False

        'Check if Screen Is Supported
        m_bCANTransmitScreenSupported = CheckScreenSupported()

        ' Runs after the support check, because LoadListViewData fills rows only when the hardware
        ' is supported.
        LoadListViewData(True)
    End Sub

    ''' <summary>
    ''' Saved with the dock layout. Enabled is written as it stands but is cleared again on load.
    ''' </summary>
    Protected Overrides Function GetPersistString() As String
        Dim CANTransmitSettings As String = ""

        'Concatenate each Transmit Message in the list
        For Each oTransmitMessage As TransmitMessage In m_lstTransmitMessages
            Dim CANTransmitMessageSettings As String = ""
            CANTransmitMessageSettings &= oTransmitMessage.Name.Replace("%", "%25").Replace(",", "%2C").Replace(":", "%3A")
            CANTransmitMessageSettings &= ":" & oTransmitMessage.Description.Replace("%", "%25").Replace(",", "%2C").Replace(":", "%3A")
            CANTransmitMessageSettings &= ":" & CStr(oTransmitMessage.MessageID)
            CANTransmitMessageSettings &= ":" & IIf(oTransmitMessage.ExtendedID, "1", "0").ToString()
            CANTransmitMessageSettings &= ":" & oTransmitMessage.DLC.ToString()
            CANTransmitMessageSettings &= ":" & String.Join("|", oTransmitMessage.Data)
            CANTransmitMessageSettings &= ":" & CStr(oTransmitMessage.SendType)
            CANTransmitMessageSettings &= ":" & oTransmitMessage.Rate.ToString()
            CANTransmitMessageSettings &= ":" & IIf(oTransmitMessage.Enabled, "1", "0").ToString()
            CANTransmitMessageSettings &= ":" & CStr(oTransmitMessage.DecimalDisplayType)
            CANTransmitMessageSettings &= ":" & IIf(oTransmitMessage.DecimalSignedValue, "1", "0").ToString()
            CANTransmitSettings = CANTransmitSettings & "," & CANTransmitMessageSettings
        Next oTransmitMessage

        ' The saved string is "cantransmit" followed by ",record" for each message, so the loader
        ' skips element 0. Each record holds eleven ':'-separated fields in this order: Name,
        ' Description (both with '%', ',' and ':' written as %25, %2C and %3A), decimal
        ' MessageID, ExtendedID 1/0, DLC, data bytes in decimal joined by '|', SendType number,
        ' Rate, Enabled 1/0, DecimalDisplayType number, DecimalSignedValue 1/0. Example:
        ' "cantransmit,Msg:Desc:291:0:2:1|255:1:100:1:0:0".
        Return "cantransmit" & CANTransmitSettings
    End Function

    Public Function CheckScreenSupported() As Boolean
        Dim fFirmware As Single
        ' Only an analyser device whose firmware string parses as a number of at least 1.8 is
        ' supported. "1.8" and "2.0" pass, while "1.7" and non-numeric text do not.
        If CANWrapper.Instance.AnalyserAlive AndAlso _
        CANWrapper.Instance.DeviceType = enumDeviceType.IXBEDOR_ANALYSER AndAlso _
            Single.TryParse(CANWrapper.Instance().Firmware, fFirmware) AndAlso _
            fFirmware >= 1.8F Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub LoadListViewData(ByVal bReload As Boolean)

        If m_bCANTransmitScreenSupported Then

            'Set As Dockfill
            CANTransmitExlv.Dock = DockStyle.Fill
            CANTransmitExlv.Scrollable = True

            If bReload Then
                CANTransmitExlv.Items.Clear()
                'Load each Transmit message into the listview
                For Each oTransmitMessage As TransmitMessage In m_lstTransmitMessages
                    ' Sub-items must be added in the column order built in SetupForm: 0 Name, 1
                    ' Description, 2 Message ID, 3 Extended ID, 4 DLC, 5 Data control, 6 Send
                    ' Type, 7 Rate, 8 Enable. ListView_ItemUpdated and the update branch below
                    ' read them by these indices.
                    Dim oListViewItem As New ExListBox.EXControls.EXListViewItem(oTransmitMessage.Name)
                    oListViewItem.SubItems.Add(oTransmitMessage.Description)
                    ' "X3" pads to at least three hex digits: ID 5 shows as "0x005" and 0x18FF as
                    ' "0x18FF".
                    oListViewItem.SubItems.Add("0x" & oTransmitMessage.MessageID.ToString("X3"))
                    oListViewItem.SubItems.Add(New ExListBox.EXControls.EXBoolListViewSubItem(oTransmitMessage.ExtendedID))
                    oListViewItem.SubItems.Add(oTransmitMessage.DLC.ToString())
                    Dim oSubItem As New ExListBox.EXControls.EXControlListViewSubItem
                    Dim oDataControl As New ByteDataTextControl.UserControl
                    oDataControl.Data = oTransmitMessage.Data
                    oDataControl.BackColor = oListViewItem.BackColor
                    oDataControl.BorderStyle = BorderStyle.None
                    ' The Tag carries the TransmitMessage itself, so the data handlers find their
                    ' message without looking up a row index.
                    oDataControl.Tag = oTransmitMessage
                    AddHandler oDataControl.DataChanged, AddressOf oDataControl_DataChanged
                    AddHandler oDataControl.LinkClicked, AddressOf oDataControl_LinkClicked
                    oListViewItem.SubItems.Add(oSubItem)
                    CANTransmitExlv.AddControlToSubItem(oDataControl, oSubItem)
                    oListViewItem.SubItems.Add(oTransmitMessage.SendType.ToString())
                    If oTransmitMessage.Rate <> 0 Then
                        oListViewItem.SubItems.Add(CStr(oTransmitMessage.Rate) & " mS")
                    Else
                        oListViewItem.SubItems.Add("-")
                    End If
                    oListViewItem.SubItems.Add(New ExListBox.EXControls.EXBoolListViewSubItem(oTransmitMessage.Enabled))
                    CANTransmitExlv.Items.Add(oListViewItem)
                Next oTransmitMessage
            Else
                'Update Commands in Listview
                Dim iIndex As Integer = 0
                For Each oTransmitMessage As TransmitMessage In m_lstTransmitMessages
                    ' Row iIndex is paired with list entry iIndex, so the list view and
                    ' m_lstTransmitMessages must hold the same messages in the same order. If
                    ' there are fewer rows than list entries, this line throws.
                    Dim oListViewItem As ExListBox.EXControls.EXListViewItem = DirectCast(CANTransmitExlv.Items(iIndex), ExListBox.EXControls.EXListViewItem)
                    oListViewItem.SubItems(0).Text = oTransmitMessage.Name
                    oListViewItem.SubItems(1).Text = oTransmitMessage.Description
                    oListViewItem.SubItems(2).Text = "0x" & oTransmitMessage.MessageID.ToString("X3")
                    DirectCast(oListViewItem.SubItems(3), ExListBox.EXControls.EXBoolListViewSubItem).BoolValue = oTransmitMessage.ExtendedID
                    oListViewItem.SubItems(4).Text = oTransmitMessage.DLC.ToString()
                    DirectCast(DirectCast(oListViewItem.SubItems(5), ExListBox.EXControls.EXControlListViewSubItem).MyControl, ByteDataTextControl.UserControl).Data = oTransmitMessage.Data
                    oListViewItem.SubItems(6).Text = oTransmitMessage.SendType.ToString()
                    If oTransmitMessage.Rate <> 0 Then
                        oListViewItem.SubItems(7).Text = CStr(oTransmitMessage.Rate) & " mS"
                    Else
                        oListViewItem.SubItems(7).Text = "-"
                    End If
                    DirectCast(oListViewItem.SubItems(8), ExListBox.EXControls.EXBoolListViewSubItem).BoolValue = oTransmitMessage.Enabled
                    iIndex = iIndex + 1
                Next oTransmitMessage
            End If
        Else
            ' On unsupported hardware the list shrinks to a 25-pixel header strip at the top,
            ' leaving the area below for the message drawn in OnPaint.
            CANTransmitExlv.Items.Clear()
            CANTransmitExlv.Dock = DockStyle.Top
            CANTransmitExlv.Height = 25
            CANTransmitExlv.Scrollable = False
        End If
    End Sub

    Private Sub ListView_ItemUpdated(ByVal sender As Object, ByVal e As EventArgs)
        ' The list also raises ItemUpdated with a combo box editor as sender
        ' (ConfigReader.InputSources.vb reads that), which matches no row here; the row's own
        ' ItemUpdated follows it.
        Dim oUpdatedListViewItem As ExListBox.EXControls.EXListViewItem = TryCast(sender, ExListBox.EXControls.EXListViewItem)
        Try
            For ix As Integer = 0 To CANTransmitExlv.Items.Count - 1
                ' The row index also serves as the index into m_lstTransmitMessages.
                If DirectCast(CANTransmitExlv.Items(ix), ExListBox.EXControls.EXListViewItem) Is oUpdatedListViewItem Then
                    'Found highlighted listview item in array list

                    'Shortcut variable to current item
                    Dim oTransmitMessage As TransmitMessage = m_lstTransmitMessages(ix)
                    Dim bRateMessageChangeFlag As Boolean = False       'Flag for Rate change of message
                    Dim bTypeMessageChangeFlag As Boolean = False       'Flag for Type change of message
                    Dim bEnableMessageChangeFlag As Boolean = False     'Flag for Enable change of message

                    'Check For Invalid Data
                    If oUpdatedListViewItem.SubItems(0).Text <> "" Then     'Check Message Name is not empty
                        oTransmitMessage.Name = oUpdatedListViewItem.SubItems(0).Text
                    Else
                        'Display Gui Message
                        IxbedorMessageFrm.Show(Me, "Edit Transmit Message", "Enter a Valid Message Name", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
                        CANTransmitExlv.Undo()
                    End If

                    oTransmitMessage.Description = oUpdatedListViewItem.SubItems(1).Text    'Get the Message Description

                    'Get any changes to the Message ID and Extended ID Properties
                    Dim sMessageID As String = oUpdatedListViewItem.SubItems(2).Text
                    Dim bExtendedID As Boolean = DirectCast(oUpdatedListViewItem.SubItems(3), ExListBox.EXControls.EXBoolListViewSubItem).BoolValue

                    If sMessageID <> "" Then     'Check if Check Message ID can be parsed to and Unsigned Integer Values
                        Dim unMessageID As UInt32
                        ' The text is lower-cased before "0x" is removed, so both "0x1A0" and
                        ' "0X1A0" parse as hex to 416. AllowHexSpecifier on its own rejects the
                        ' prefix.
                        If UInt32.TryParse(sMessageID.ToLower.Replace("0x", ""), System.Globalization.NumberStyles.AllowHexSpecifier, System.Globalization.CultureInfo.CurrentCulture, unMessageID) Then
                            If oTransmitMessage.MessageID <> unMessageID OrElse oTransmitMessage.ExtendedID <> bExtendedID Then   'Check that Message ID has been changed
                                'Check if the Message ID is equal to existing Message ID
                                'No Parsing of MUXes - Assume that ID and MUXes are unique.
                                Dim bIDInUse As Boolean = False
                                ' ID 0 skips the duplicate search, so any number of messages may
                                ' share ID 0, which new messages are created with.
                                If unMessageID <> 0 Then
                                    For Each tmpMessages As TransmitMessage In m_lstTransmitMessages
                                        ' bIDInUse becomes True when any message already uses the
                                        ' same ID and Extended ID pair. The same number as a
                                        ' standard ID and as an extended ID counts as two
                                        ' different messages.
                                        If tmpMessages.MessageID = unMessageID AndAlso tmpMessages.ExtendedID = bExtendedID Then bIDInUse = True
                                    Next
                                End If

                                If bIDInUse = False Then                                                       'Message ID does Not exist in Commands
                                    'Stop the Repeating Message
                                    If oTransmitMessage.Enabled AndAlso oTransmitMessage.SendType = enumSendType.Repeat Then
                                        ' The repeating transmission under the old ID is stopped
                                        ' before the ID changes, because later sends go out under
                                        ' the new ID.
                                        CANWrapper.Instance.SendCANMsg(oTransmitMessage.MessageID, oTransmitMessage.Data, oTransmitMessage.DLC, oTransmitMessage.Rate, oTransmitMessage.ExtendedID, True)
                                    End If

                                    'Update property with new Message ID setting
                                    oUpdatedListViewItem.SubItems(2).Text = "0x" & unMessageID.ToString("X3")    'Update the listview item with new setting
                                    ' An ID above 0x7FFFFFFF parses as UInt32 but overflows when
                                    ' stored in the Integer field. The Catch at the end then logs
                                    ' it and undoes the edit.
                                    oTransmitMessage.MessageID = unMessageID
                                    oTransmitMessage.ExtendedID = bExtendedID
                                Else    'Message ID exists - error
                                    'Display Gui Message
                                    IxbedorMessageFrm.Show(Me, "Edit Transmit Message", "Message ID Already Exists", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
                                    CANTransmitExlv.Undo()
                                End If
                            Else
                                'Set the ListView ID to the numeric representation - ensure that users visibly see the update
                                oUpdatedListViewItem.SubItems(2).Text = "0x" & unMessageID.ToString("X3")    'Update the listview item with new setting
                            End If
                        Else
                            CANTransmitExlv.Undo()
                        End If
                    Else
                        CANTransmitExlv.Undo()
                    End If

                    'Get the DLC Value
                    Dim unDLCValue As UInt32
                    If UInt32.TryParse(oUpdatedListViewItem.SubItems(4).Text, unDLCValue) Then      'Check that DLC Value Can be parsed to Integer
                        ' DLC is capped at 8, so an entry of "12" becomes 8. Negative or
                        ' non-numeric text fails to parse and is undone.
                        If unDLCValue > 8 Then unDLCValue = 8
                        oUpdatedListViewItem.SubItems(4).Text = unDLCValue.ToString                 'Update the listview item with new setting
                        oTransmitMessage.DLC = unDLCValue                                           'Update the Dlc Value
                    Else
                        CANTransmitExlv.Undo()
                    End If

                    'Get the SendType 
                    Select Case oUpdatedListViewItem.SubItems(6).Text
                        Case enumSendType.Once.ToString
                            'Do Nothing
                        Case enumSendType.Repeat.ToString
                            'Do Nothing
                        Case Else
                            'Update property with new sendType setting
                            oUpdatedListViewItem.SubItems(6).Text = enumSendType.Once.ToString          'Update the listview item with new setting
                            oTransmitMessage.SendType = enumSendType.Once
                    End Select
                    ' This comparison runs before the Select below assigns the new SendType, so
                    ' the flag sees the change. Moved after the Select, it would always leave the
                    ' flag False.
                    If oTransmitMessage.SendType.ToString <> oUpdatedListViewItem.SubItems(6).Text Then
                        'Set flag if has been changed
                        bTypeMessageChangeFlag = True
                    End If
                    Select Case oUpdatedListViewItem.SubItems(6).Text
                        Case enumSendType.Once.ToString
                            oTransmitMessage.SendType = enumSendType.Once
                        Case enumSendType.Repeat.ToString
                            oTransmitMessage.SendType = enumSendType.Repeat
                    End Select

                    'Get the Rate
                    If oUpdatedListViewItem.SubItems(7).Text <> "-" Then        'Ensure that the Rate Value can be parsed to an unsigned integer
                        Dim unRateValue As UInt32
                        If UInt32.TryParse(oUpdatedListViewItem.SubItems(7).Text.Replace(" mS", ""), unRateValue) Then
                            ' Rate is capped at 100000 ms, so "250000 mS" becomes "100000 mS".
                            ' Text of "-" means a rate of 0, and a rate of 0 always shows as "-".
                            If unRateValue > 100000 Then unRateValue = 100000                   'Ensure that Rate Is Not More than 100000
                            oUpdatedListViewItem.SubItems(7).Text = CStr((unRateValue)) & " mS"    'Update the listview item with new setting
                            If oTransmitMessage.Rate <> unRateValue Then
                                bRateMessageChangeFlag = True
                            End If
                            oTransmitMessage.Rate = unRateValue
                        Else
                            CANTransmitExlv.Undo()
                        End If
                    Else
                        oTransmitMessage.Rate = 0
                    End If
                    If oTransmitMessage.Rate = 0 Then
                        oUpdatedListViewItem.SubItems(7).Text = "-"
                    End If

                    'Get the Enable Value
                    If oTransmitMessage.Enabled <> DirectCast(oUpdatedListViewItem.SubItems(8), ExListBox.EXControls.EXBoolListViewSubItem).BoolValue Then
                        'Set flag if has been changed
                        bEnableMessageChangeFlag = True
                    End If
                    ' As with the type flag, the enable flag is taken before Enabled is
                    ' overwritten.
                    oTransmitMessage.Enabled = DirectCast(oUpdatedListViewItem.SubItems(8), ExListBox.EXControls.EXBoolListViewSubItem).BoolValue

                    'This section processes the Send Message Command.
                    'A Send Message Command occurs when the following conditions are met:
                    ' - The Enable Flag Status has been changed and either the Send Type is Once or the Rate is non-zero
                    ' - The Enable Flag is Set, the Send Type is Repeat and the Rate is non-zero
                    ' - The Enable Flag is Set and the Send Type has been changed to Once
                    ' - The Enable Flag is Set and the Rate has been changed to zero
                    '
                    '   - The Message Id cannot be zero if the Enable Flag is Set
                    Dim bSendMessage As Boolean = False
                    ' bSendMessage is settled here, before the checks below may clear Enabled. The
                    ' send at the end passes Not Enabled as its last argument. For a message
                    ' cleared by those checks that is True, the same value the stop calls
                    ' elsewhere pass.
                    If bEnableMessageChangeFlag Then
                        If oTransmitMessage.SendType = enumSendType.Once OrElse _
                                oTransmitMessage.Rate <> 0 Then
                            bSendMessage = True
                        End If
                    End If
                    If oTransmitMessage.Enabled Then
                        If oTransmitMessage.SendType = enumSendType.Repeat AndAlso _
                                oTransmitMessage.Rate <> 0 Then
                            bSendMessage = True
                        ElseIf bTypeMessageChangeFlag AndAlso oTransmitMessage.SendType = enumSendType.Once Then
                            bSendMessage = True
                        ElseIf bRateMessageChangeFlag AndAlso oTransmitMessage.Rate = 0 Then
                            bSendMessage = True
                        End If
                    End If

                    'Invalid Message ID Check
                    If oTransmitMessage.Enabled AndAlso oTransmitMessage.MessageID = 0 Then
                        oTransmitMessage.Enabled = False
                        DirectCast(oUpdatedListViewItem.SubItems(8), ExListBox.EXControls.EXBoolListViewSubItem).BoolValue = False
                        IxbedorMessageFrm.Show(Me, "Edit Transmit Message", "Invalid Message ID", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
                    End If

                    'Change of Type to Once disables the message
                    If bTypeMessageChangeFlag AndAlso oTransmitMessage.SendType = enumSendType.Once _
                            AndAlso oTransmitMessage.Enabled Then
                        oTransmitMessage.Enabled = False
                        DirectCast(oUpdatedListViewItem.SubItems(8), ExListBox.EXControls.EXBoolListViewSubItem).BoolValue = False
                    End If

                    'Repeat Mode Cannot have a Zero Rate
                    If oTransmitMessage.Enabled AndAlso oTransmitMessage.SendType = enumSendType.Repeat _
                            AndAlso oTransmitMessage.Rate = 0 Then
                        oTransmitMessage.Enabled = False
                        DirectCast(oUpdatedListViewItem.SubItems(8), ExListBox.EXControls.EXBoolListViewSubItem).BoolValue = False
                        ' The popup is suppressed only during EnableDisableAll, so Enable All does
                        ' not raise it once per row. The Invalid Message ID popup above is never
                        ' suppressed.
                        If m_bInhibitTransmitErrorMessage = False Then
                            'Display Gui Message
                            IxbedorMessageFrm.Show(Me, "Edit Transmit Message", "Transmit Rate Cannot Be Zero When Repeat Mode Set", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
                        End If
                    End If

                    'No Repeat Mode Check
                    If oTransmitMessage.SendType = enumSendType.Once Then
                        'In No Repeat Mode
                        If bEnableMessageChangeFlag AndAlso oTransmitMessage.MessageID <> 0 Then
                            'Retrigger Enable Status
                            oTransmitMessage.Enabled = True
                            ' The box now shows ticked whichever way the user clicked, so every
                            ' click on the Enable box of a Once message with an ID triggers a
                            ' send. The tick clears when m_oResetEnableTimer fires.
                            DirectCast(oUpdatedListViewItem.SubItems(8), ExListBox.EXControls.EXBoolListViewSubItem).BoolValue = True
                            'Start an Disable Timer
                            m_oResetEnableTimer.Enabled = False
                            ' Disabling the timer first restarts its 1000 ms interval, so the tick
                            ' stays visible for a full second after the latest click.
                            m_oResetEnableTimer.Enabled = True
                        End If
                    End If

                    'Send CAN Message
                    If bSendMessage Then
                        CANWrapper.Instance.SendCANMsg(oTransmitMessage.MessageID, oTransmitMessage.Data, oTransmitMessage.DLC, oTransmitMessage.Rate, oTransmitMessage.ExtendedID, Not oTransmitMessage.Enabled)
                    End If

                End If
            Next ix
        Catch ex As Exception
            ' Any failure while applying the edit is logged and the row edit undone. Model fields
            ' assigned before the failure keep their new values.
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            CANTransmitExlv.Undo()
        End Try
    End Sub

    Private Sub oDataControl_DataChanged(ByVal sender As Object, ByVal Data As Byte())
        Dim oTransmitMessage As TransmitMessage = DirectCast(DirectCast(sender, ByteDataTextControl.UserControl).Tag, TransmitMessage)
        oTransmitMessage.Data = Data

        'If Message is Enabled and SendType is Repeat then immediately send the Updated Message
        If oTransmitMessage.Enabled AndAlso oTransmitMessage.SendType = enumSendType.Repeat Then
            ' A repeating message is resent at once so the transmission picks up the new bytes.
            ' The last argument is False here because Enabled is True.
            CANWrapper.Instance.SendCANMsg(oTransmitMessage.MessageID, oTransmitMessage.Data, oTransmitMessage.DLC, oTransmitMessage.Rate, oTransmitMessage.ExtendedID, Not oTransmitMessage.Enabled)
        End If
    End Sub

    Private Sub oDataControl_LinkClicked(ByVal sender As Object)
        Dim oTransmitMessage As TransmitMessage = DirectCast(DirectCast(sender, ByteDataTextControl.UserControl).Tag, TransmitMessage)
        ' The dialog is given the list's own TransmitMessage, and its TransmitMessage_Updated
        ' event then refreshes every row from the list.
        m_oCANTransmit_Edit = New CANTransmit_Edit(oTransmitMessage)
        m_oCANTransmit_Edit.ShowDialog()
    End Sub

    Private Sub tsbAddMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbAddMessage.Click
        'Find Next Name available
        Dim sNewName As String = ""
        ' The search starts at the row count + 1 and steps past names already taken. With three
        ' rows and "New Message 4" in use, the new row becomes "New Message 5".
        Dim iCount As Integer = CANTransmitExlv.Items.Count + 1
        Dim bFound As Boolean = False
        Do Until bFound = True
            sNewName = "New Message " & iCount.ToString
            Dim bNewNameExists As Boolean = False
            For Each oListItem As ListViewItem In CANTransmitExlv.Items
                'Check Name
                If oListItem.SubItems(0).Text = sNewName Then
                    bNewNameExists = True
                End If
            Next
            If bNewNameExists = False Then
                bFound = True
            Else
                iCount += 1
            End If
        Loop

        'Add Command to Transmit List
        Dim oTransmitMessage As New TransmitMessage
        oTransmitMessage.Name = sNewName
        oTransmitMessage.Description = ""
        ' A message with ID 0 cannot stay enabled, so a new message must be given an ID before it
        ' sends.
        oTransmitMessage.MessageID = 0
        oTransmitMessage.ExtendedID = False
        oTransmitMessage.DLC = 8
        ReDim oTransmitMessage.Data(7)
        oTransmitMessage.SendType = enumSendType.Once
        oTransmitMessage.Rate = 0
        oTransmitMessage.Enabled = False
        oTransmitMessage.DecimalDisplayType = enumDecimalDisplayType.DecByte
        oTransmitMessage.DecimalSignedValue = False

        'Add the Command to Listview
        Dim oListViewItem As New ExListBox.EXControls.EXListViewItem(oTransmitMessage.Name)
        oListViewItem.SubItems.Add(oTransmitMessage.Description)
        oListViewItem.SubItems.Add("0x" & oTransmitMessage.MessageID.ToString("X3"))
        oListViewItem.SubItems.Add(New ExListBox.EXControls.EXBoolListViewSubItem(oTransmitMessage.ExtendedID))
        oListViewItem.SubItems.Add(oTransmitMessage.DLC.ToString())
        Dim sData As String = ""
        For ix As Integer = 0 To oTransmitMessage.Data.GetUpperBound(0)
            sData = sData & oTransmitMessage.Data(ix).ToString("X2") & " "
        Next ix
        Dim oSubItem As New ExListBox.EXControls.EXControlListViewSubItem
        Dim oDataControl As New ByteDataTextControl.UserControl
        oDataControl.Text = sData
        oDataControl.BackColor = oListViewItem.BackColor
        oDataControl.BorderStyle = BorderStyle.None
        oDataControl.Tag = oTransmitMessage 'Ensure that the object that relates to the listview item is included in the tag
        'Add the command event handler
        AddHandler oDataControl.DataChanged, AddressOf oDataControl_DataChanged
        AddHandler oDataControl.LinkClicked, AddressOf oDataControl_LinkClicked
        oListViewItem.SubItems.Add(oSubItem)
        CANTransmitExlv.AddControlToSubItem(oDataControl, oSubItem)
        oListViewItem.SubItems.Add(oTransmitMessage.SendType.ToString())
        oListViewItem.SubItems.Add("-")
        oListViewItem.SubItems.Add(New ExListBox.EXControls.EXBoolListViewSubItem(oTransmitMessage.Enabled))
        CANTransmitExlv.Items.Add(oListViewItem)
        ' The message is appended to both the list view and the list so that row and list indices
        ' stay aligned.
        m_lstTransmitMessages.Add(oTransmitMessage)
        'Select last item on the form
        CANTransmitExlv.SelectedItems.Clear()
        oListViewItem.Selected = True
    End Sub

    Private Sub tsbDeleteMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDeleteMessage.Click
        If CANTransmitExlv.Items.Count > 0 Then
            If CANTransmitExlv.SelectedItems.Count > 0 Then
                Dim iTransmitIndex As Integer = CANTransmitExlv.SelectedItems(0).Index
                If IxbedorMessageFrm.Show(Me, "Delete Message", String.Format("Are you sure you want to delete {0}?", CANTransmitExlv.SelectedItems(0).SubItems(0).Text), IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE, 0) = Windows.Forms.DialogResult.Yes Then
                    Dim oTransmitMessage As TransmitMessage = m_lstTransmitMessages(iTransmitIndex)
                    If oTransmitMessage.Enabled AndAlso oTransmitMessage.SendType = enumSendType.Repeat Then
                        ' A repeating message is stopped before removal, because afterwards no
                        ' entry is left to stop it from.
                        CANWrapper.Instance.SendCANMsg(oTransmitMessage.MessageID, oTransmitMessage.Data, oTransmitMessage.DLC, oTransmitMessage.Rate, oTransmitMessage.ExtendedID, True)
                    End If
                    ' The same index, read before the confirmation, removes the message from the
                    ' list, and the selected row is removed from the list view.
                    m_lstTransmitMessages.RemoveAt(iTransmitIndex)
                    CANTransmitExlv.Items.Remove(CANTransmitExlv.SelectedItems(0))
                End If
            Else
                'Display Gui Message
                IxbedorMessageFrm.Show(Me, "Delete Transmit Message", "Select a row to delete", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE, 0)
            End If
        Else
            'Display Gui Message
            IxbedorMessageFrm.Show(Me, "Delete Transmit Message", "There are no messages to delete", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE, 0)
        End If
    End Sub

    Private Sub tsbEditMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbEditMessage.Click
        If CANTransmitExlv.Items.Count > 0 Then
            If CANTransmitExlv.SelectedItems.Count > 0 Then
                Dim iTransmitIndex As Integer = CANTransmitExlv.SelectedItems(0).Index
                m_oCANTransmit_Edit = New CANTransmit_Edit(m_lstTransmitMessages(iTransmitIndex))
                m_oCANTransmit_Edit.ShowDialog()
            Else
                'Display Gui Message
                IxbedorMessageFrm.Show(Me, "Edit Transmit Message", "Select a row to edit", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE, 0)
            End If
        Else
            'Display Gui Message
            IxbedorMessageFrm.Show(Me, "Edit Transmit Message", "There are no messages to edit", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE, 0)
        End If
    End Sub

    Private Sub m_oCANTransmit_Edit_TransmitMessage_Updated(ByVal oTransmitMessage As CANTransmit.TransmitMessage) Handles m_oCANTransmit_Edit.TransmitMessage_Updated
        LoadListViewData(False)
        'Send the Updated Transmit Message
        If oTransmitMessage.Enabled AndAlso oTransmitMessage.SendType = enumSendType.Repeat Then
            CANWrapper.Instance.SendCANMsg(oTransmitMessage.MessageID, oTransmitMessage.Data, oTransmitMessage.DLC, oTransmitMessage.Rate, oTransmitMessage.ExtendedID, Not oTransmitMessage.Enabled)
        End If
        ' Only a dialog whose window still exists is closed and released here.
        If Not m_oCANTransmit_Edit Is Nothing AndAlso m_oCANTransmit_Edit.IsHandleCreated Then
            m_oCANTransmit_Edit.Close()
            m_oCANTransmit_Edit = Nothing
        End If
    End Sub

    Private Sub tsbEnableAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbEnableAll.Click
        EnableDisableAll(True)
    End Sub

    Private Sub tsbDisableAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDisableAll.Click
        EnableDisableAll(False)
    End Sub

    Private Sub EnableDisableAll(ByVal bEnable As Boolean)
        ' The flag is set before the loop and cleared after the Try. The Try catches every
        ' exception, so the flag is always reset.
        m_bInhibitTransmitErrorMessage = True
        Try
            'Go through each Message Enabling it
            For iIndex As Integer = 0 To CANTransmitExlv.Items.Count - 1
                Dim oListViewItem As ExListBox.EXControls.EXListViewItem = DirectCast(CANTransmitExlv.Items.Item(iIndex), ExListBox.EXControls.EXListViewItem)
                Dim oTransmitMessage As TransmitMessage = m_lstTransmitMessages(iIndex)
                DirectCast(oListViewItem.SubItems(8), ExListBox.EXControls.EXBoolListViewSubItem).BoolValue = bEnable
                'Everytime you update, you need to trigger the ItemUpdated Event
                ListView_ItemUpdated(oListViewItem, Nothing)
            Next
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
        m_bInhibitTransmitErrorMessage = False
    End Sub

    Private Sub m_oResetEnableTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oResetEnableTimer.Tick
        m_oResetEnableTimer.Enabled = False
        'Turn off any enabled commands
        For Each oTransmitMessage As TransmitMessage In m_lstTransmitMessages
            ' Only Once messages are cleared. Repeating messages stay enabled and keep sending.
            If oTransmitMessage.SendType = enumSendType.Once AndAlso oTransmitMessage.Enabled Then
                oTransmitMessage.Enabled = False
            End If
        Next oTransmitMessage
        'Reload the listview
        LoadListViewData(False)
    End Sub

    Protected Overrides Sub OnPaint(ByVal args As System.Windows.Forms.PaintEventArgs)
        args.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        'Add additional code to Draw no device screen if required
        If m_bCANTransmitScreenSupported = False Then  'Analyser screen is not supported

            'Code For Draw No Device Message
            Dim iMessageWidth As Integer = 450
            Dim iMessageHeight As Integer = 25
            ' The side rectangles are Height - 2 × corner size tall, so with a corner size of 10
            ' the box height of 25 must stay at least 20.
            Dim iRoundedCornerSize As Integer = 10
            Dim iMarginTop As Integer = CANTransmitExlv.Location.Y + CANTransmitExlv.Height
            ' VB '/' gives a Double, which rounds to even when converted to Integer. With Width
            ' 679, X = (679 - 450) / 2 = 114.5, which becomes 114. The box is centred in the area
            ' below the list strip.
            Dim Rect1 As Rectangle = New Rectangle((Me.Width - iMessageWidth) / 2, iMarginTop + ((Me.Height - iMessageHeight - iMarginTop) / 2), iMessageWidth, iMessageHeight)
            Dim Origin As Point = New Point(Rect1.X + (Rect1.Width / 2), Rect1.Y + (Rect1.Height / 2))
            Dim FillColor As SolidBrush = New SolidBrush(Color.White)

            'Fill Spaces
            args.Graphics.FillRectangle(FillColor, New Rectangle(Rect1.X + (iRoundedCornerSize), Rect1.Y, Rect1.Width - (iRoundedCornerSize * 2), Rect1.Height))
            args.Graphics.FillRectangle(FillColor, New Rectangle(Rect1.X, Rect1.Y + (iRoundedCornerSize), iRoundedCornerSize, Rect1.Height - (iRoundedCornerSize * 2)))
            args.Graphics.FillRectangle(FillColor, New Rectangle(Rect1.X + Rect1.Width - (iRoundedCornerSize), Rect1.Y + (iRoundedCornerSize), iRoundedCornerSize, Rect1.Height - (iRoundedCornerSize * 2)))

            'Fill In Curve Corners
            args.Graphics.FillPie(FillColor, New Rectangle(Rect1.X, Rect1.Y, iRoundedCornerSize * 2, iRoundedCornerSize * 2), 180, 90)    'Left Top Corner
            args.Graphics.FillPie(FillColor, New Rectangle(Rect1.X + Rect1.Width - (iRoundedCornerSize * 2), Rect1.Y, iRoundedCornerSize * 2, iRoundedCornerSize * 2), 270, 90)    'Right Top Corner
            args.Graphics.FillPie(FillColor, New Rectangle(Rect1.X + Rect1.Width - (iRoundedCornerSize * 2), Rect1.Y + Rect1.Height - (iRoundedCornerSize * 2), iRoundedCornerSize * 2, iRoundedCornerSize * 2), 0, 90)    'Right Bottom Corner
            args.Graphics.FillPie(FillColor, New Rectangle(Rect1.X, Rect1.Y + Rect1.Height - (iRoundedCornerSize * 2), iRoundedCornerSize * 2, iRoundedCornerSize * 2), 90, 90)    'Left Bottom Corner

            Dim myPen As Pen = New Pen(Color.Black, 2)
            'Draw Curve Sides
            args.Graphics.DrawArc(myPen, New Rectangle(Rect1.X, Rect1.Y, iRoundedCornerSize * 2, iRoundedCornerSize * 2), 180, 90)     'Left Top Corner
            args.Graphics.DrawLine(myPen, Rect1.X + (iRoundedCornerSize), Rect1.Y, (Rect1.X + Rect1.Width) - (iRoundedCornerSize), Rect1.Y)   'Top
            args.Graphics.DrawArc(myPen, New Rectangle(Rect1.X + Rect1.Width - (iRoundedCornerSize * 2), Rect1.Y, iRoundedCornerSize * 2, iRoundedCornerSize * 2), 270, 90)     'Right Top Corner
            args.Graphics.DrawLine(myPen, Rect1.X + Rect1.Width, Rect1.Y + iRoundedCornerSize, Rect1.X + Rect1.Width, Rect1.Y + Rect1.Height - iRoundedCornerSize)
            args.Graphics.DrawArc(myPen, New Rectangle(Rect1.X + Rect1.Width - (iRoundedCornerSize * 2), Rect1.Y + Rect1.Height - (iRoundedCornerSize * 2), iRoundedCornerSize * 2, iRoundedCornerSize * 2), 0, 90)     'Right Bottom Corner
            args.Graphics.DrawLine(myPen, Rect1.X + Rect1.Width - iRoundedCornerSize, Rect1.Y + Rect1.Height, Rect1.X + iRoundedCornerSize, Rect1.Y + Rect1.Height)
            args.Graphics.DrawArc(myPen, New Rectangle(Rect1.X, Rect1.Y + Rect1.Height - (iRoundedCornerSize * 2), iRoundedCornerSize * 2, iRoundedCornerSize * 2), 90, 90)     'Left Bottom Corner
            args.Graphics.DrawLine(myPen, Rect1.X, Rect1.Y + Rect1.Height - iRoundedCornerSize, Rect1.X, Rect1.Y + iRoundedCornerSize)

            'Draw Text Message in Centre of Message Box
            Dim MsgFontBrush As SolidBrush = New SolidBrush(Color.Black)
            Dim sf As StringFormat = New StringFormat()
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            ' The version shown here must match the 1.8F threshold in CheckScreenSupported.
            args.Graphics.DrawString(String.Format("This Screen Is Only Supported By CAN Analysers With Firmware {0} Upwards", 1.8F.ToString("0.0")), _
                                    New Font("Century Gothic", 9), MsgFontBrush, Origin, sf)
        End If
    End Sub

    Private Sub m_CANProc_CANConnected()
        ' Connect and disconnect both only start the 2500 ms timer. Support is rechecked when the
        ' timer elapses, not here.
        m_oConnectionCheckTimer.Enabled = True
    End Sub

    Private Sub m_CANProc_CANDisconnected()
        m_oConnectionCheckTimer.Enabled = True
    End Sub

    Dim m_bInhibitTransmitErrorMessage As Boolean = False

    Private Sub m_oConnectionCheckTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_oConnectionCheckTimer.Elapsed
        'Check If the Transmit Message is Supported (in Invoke in case this is running in a thread)
        m_oConnectionCheckTimer.Enabled = False
        m_bCANTransmitScreenSupported = CheckScreenSupported()
        ' Every connection change clears Enabled on all messages. No stop is sent, so this resets
        ' only the model and the list view.
        For Each oTransmitMessage As TransmitMessage In m_lstTransmitMessages
            oTransmitMessage.Enabled = False
        Next oTransmitMessage

        'Reloads the Listview (rows again, as the unsupported branch cleared them)
        If Me.InvokeRequired = True Then
            Me.Invoke(Sub()
                          LoadListViewData(True)
                      End Sub)
        Else
            LoadListViewData(True)
        End If
    End Sub

    Private Sub CANTransmit_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The no-device box is positioned from the form size, so it must be redrawn on every
        ' resize.
        Me.Invalidate()
    End Sub

    Private Sub CANTransmit_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' CANWrapper is a singleton that outlives this window. Without removing the handlers, its
        ' events would keep calling into a closed form.
        RemoveHandler CANWrapper.Instance.CANConnected, AddressOf m_CANProc_CANConnected
        RemoveHandler CANWrapper.Instance.CANDisconnected, AddressOf m_CANProc_CANDisconnected

        'Stop any repeating messages
        For Each oTransmitMessage As TransmitMessage In m_lstTransmitMessages
            If oTransmitMessage.Enabled AndAlso oTransmitMessage.SendType = enumSendType.Repeat Then
                CANWrapper.Instance.SendCANMsg(oTransmitMessage.MessageID, oTransmitMessage.Data, oTransmitMessage.DLC, oTransmitMessage.Rate, oTransmitMessage.ExtendedID, True)
            End If
        Next oTransmitMessage

    End Sub
End Class
