Imports CalnoLin.CANProcessorMessages
Imports CalnoLin
Imports ZalviRio
Imports System.Reflection

''' <summary>
''' Edits one CANParameter. The dialog works on the copy held in m_CANParam, which callers read back
''' through CANParam after OK. OKCmdClick also rewrites the MUX links and IDs of other parameters in
''' CANProcessorMessages.Instance directly, and those changes stay even if the dialog is later
''' cancelled.
''' </summary>
Public Class CANMessageDescribe

    ''' <summary>
    ''' Height the form loses while the multiplex group is hidden. 141 = 235 - 94, the gap between
    ''' the top of gbMultiplexDetails and the bottom-anchored groups below it, so shrinking slides
    ''' those groups up into its place.
    ''' </summary>
    Private m_iMultiplexFormHeightOffset As Integer = 141
    Private m_CANParam As New CANParameter

    Public ReadOnly Property CANParam() As CANParameter
        Get
            Return m_CANParam
        End Get

    End Property

#Region "Default Constructor"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'Hide the multiplex group box
        gbMultiplexDetails.Visible = False
        ' Sent to the back as well, since the groups below slide up into the area it occupies.
        gbMultiplexDetails.SendToBack()
        Me.Size = New Size(Me.Size.Width, Me.Size.Height - m_iMultiplexFormHeightOffset)

    End Sub
#End Region

#Region "New Parameter Constructor"
    Public Sub New(ByVal CANParam As CANParameter)


        'Do all the default initialisation
        Me.New()

        Try

            'Populate the form with the stuff we have been given

            CPMsgIDCmb.Text = CANParam.MsgID.ToString("X")
            CPNameTxt.Text = CANParam.Name
            CPStartBitTxt.Text = CANParam.Position.ToString
            CPLenTxt.Text = CANParam.Len.ToString
            CPGainTxt.Text = CANParam.Gain.ToString
            CPOffsetTxt.Text = CANParam.Offset.ToString
            CPFilterTxt.Text = CANParam.Filter.ToString
            CPErrorMinTxt.Text = CANParam.Min.ToString
            CPErrorMaxTxt.Text = CANParam.Max.ToString
            CPViewableMinTxt.Text = CANParam.MinViewable.ToString
            CPViewableMaxTxt.Text = CANParam.MaxViewable.ToString
            CPUnitTxt.Text = CANParam.Unit
            CPFormatTxt.Text = CANParam.Format
            SignedChk.Checked = CANParam.Signed
            ' Setting this to True raises ExtIDChk_CheckedChanged, which rebuilds CPMUXParamCmb
            ' from the ID and name set above, so those must be assigned first.
            ExtIDChk.Checked = CANParam.ExtenedID
            BigEndianChk.Checked = (CANParam.Type = EndianType.BIG_ENDIAN)
            OffGainChk.Checked = CANParam.OffsetGain
            IncludeInCSVCreationChk.Checked = CANParam.CSVCreation_Selected
            ' Setting this to True raises MultiplexedChk_CheckedChanged, which shows the multiplex
            ' group and adds back the height removed by the default constructor.
            MultiplexedChk.Checked = CANParam.Multiplexed

            'This is so we can copy
            Dim MUXParamRef As CANParameter = Nothing

            'Add all multiplexing values and enable/disable the flag
            For i = 0 To CANProcessorMessages.Instance.m_CANParameters.Count - 1 ' add the parameters to the list if the message is the selected one
                ' Only parameters with the same message ID and ID type, other than this one, are
                ' candidates for a link.
                If CANProcessorMessages.Instance.m_CANParameters(i).Name <> CANParam.Name AndAlso CANProcessorMessages.Instance.m_CANParameters(i).MsgID = CANParam.MsgID AndAlso CANProcessorMessages.Instance.m_CANParameters(i).ExtenedID = CANParam.ExtenedID Then

                    ' Multiplexed parameters are not offered as an index, though an existing
                    ' reference to one is still found below.
                    If CANProcessorMessages.Instance.m_CANParameters(i).Multiplexed = False Then
                        CPMUXParamCmb.Items.Add(CANProcessorMessages.Instance.m_CANParameters(i).Name)
                    End If

                    'Update details
                    If CANParam.MUXParameterRef <> "" AndAlso CANProcessorMessages.Instance.m_CANParameters(i).Name = CANParam.MUXParameterRef Then
                        MUXParamRef = CANProcessorMessages.Instance.m_CANParameters(i)

                    End If

                End If
            Next

            'Add in the details
            If MUXParamRef IsNot Nothing Then

                'Check the flag
                MUXParamReferenceChk.Checked = True

                ' Start bit and length are taken from the referenced parameter, not from
                ' CANParam.MUXStartBit and MUXLength.
                CPMUXParamCmb.Text = MUXParamRef.Name
                CPMUXStartBitTxt.Text = MUXParamRef.Position.ToString
                CPMUXLengthTxt.Text = MUXParamRef.Len.ToString
            Else

                'Uncheck the flag
                MUXParamReferenceChk.Checked = False

                'Clear combo and add in details
                CPMUXParamCmb.ResetText()
                ' Filled after the box is unchecked above, whose handler enables these fields for
                ' manual entry.
                CPMUXStartBitTxt.Text = CANParam.MUXStartBit.ToString
                CPMUXLengthTxt.Text = CANParam.MUXLength.ToString

            End If
            CPMUXValueTxt.Text = CANParam.MUXIndex.ToString


            'Create a copy
            m_CANParam = CANParam.Clone

        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try

    End Sub
#End Region

#Region "OK/Cancel"
    ''' <summary>
    '''  Ok button clicked on the form.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Updated 11/03/2009
    ''' 1.1.73 :: Updated form to support Gain / Offset.  Added multiplex support.</remarks>
    Public Sub OKCmdClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKCmd.Click
        Try

            ' For the name field we must have something.
            If CPNameTxt.Text = "" Then
                MessageBox.Show("Parameter has no name, please enter a valid name", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Returning without setting DialogResult keeps the dialog open. OKCmd has no
                ' DialogResult of its own, so only the assignment at the end of this method closes
                ' it.
                Return

            ElseIf CPNameTxt.Text <> m_CANParam.Name Then

                ' Uniqueness is checked only when the name changed, so saving again under the same
                ' name passes.
                If CANProcessorMessages.Instance.GetCANParameterByName(CPNameTxt.Text) IsNot Nothing Then
                    MessageBox.Show("CAN Parameter name is already in use, please choose another", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return

                End If

            End If

            ' Every number is read once before anything is changed, so a field that is not a
            ' number changes nothing and the dialog stays open with a message.
            Try
                Convert.ToUInt32(CPMsgIDCmb.Text, 16)
                For Each Field As TextBox In {CPStartBitTxt, CPLenTxt}
                    Integer.Parse(Field.Text)
                Next
                For Each Field As TextBox In {CPGainTxt, CPOffsetTxt, CPFilterTxt, CPErrorMinTxt, CPErrorMaxTxt, CPViewableMinTxt, CPViewableMaxTxt}
                    Double.Parse(Field.Text)
                Next
                If MultiplexedChk.Checked AndAlso (MUXParamReferenceChk.Checked = False OrElse CPMUXParamCmb.Text <> "") Then
                    For Each Field As TextBox In {CPMUXStartBitTxt, CPMUXLengthTxt, CPMUXValueTxt}
                        Integer.Parse(Field.Text)
                    Next
                End If
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException OrElse TypeOf ex Is ArgumentException
                MessageBox.Show("Please enter a valid number in each field", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try

            'Check if it is used for a multiplexer value
            Dim bMultiIndex As Boolean = False
            ' A parameter with no stored name is new, so nothing can reference it yet and the link
            ' checks are skipped.
            If m_CANParam.Name IsNot Nothing AndAlso m_CANParam.Name <> "" Then

                'Check if it is used as a multiplexer
                For i As Integer = 0 To CANProcessorMessages.Instance.m_CANParameters.Count - 1

                    If CANProcessorMessages.Instance.m_CANParameters(i).Name <> m_CANParam.Name AndAlso CANProcessorMessages.Instance.m_CANParameters(i).MUXParameterRef = m_CANParam.Name Then
                        bMultiIndex = True
                        Exit For
                    End If

                Next
            End If


            'We have a name and message id so continue
            If bMultiIndex Then

                'Check we have changed things
                If m_CANParam.Name <> CPNameTxt.Text Then

                    'Check what we want to do with MU parameters
                    If IxbedorMessageFrm.Show(Me, "Multiplexed Parameter Change", "This parameter is used as a multiplexed index parameter. Do you want to update the name of the multiplexed parameters linked to this index?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = DialogResult.Yes Then

                        'We want to update the MUX links

                        'Check if it is used as a multiplexer
                        For i As Integer = 0 To CANProcessorMessages.Instance.m_CANParameters.Count - 1

                            ' Matches on the old name in m_CANParam, so this must run before
                            ' m_CANParam.Name is overwritten further down.
                            If CANProcessorMessages.Instance.m_CANParameters(i).Name <> m_CANParam.Name AndAlso CANProcessorMessages.Instance.m_CANParameters(i).MUXParameterRef = m_CANParam.Name Then
                                CANProcessorMessages.Instance.m_CANParameters(i).MUXParameterRef = CPNameTxt.Text
                            End If

                        Next

                    Else

                        'We want to update the MUX links
                        If IxbedorMessageFrm.Show(Me, "Multiplexed Parameter Change", "This will break the multiplexed link, are you sure you want to continue?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = DialogResult.Yes Then

                            'Break the link
                            For i As Integer = 0 To CANProcessorMessages.Instance.m_CANParameters.Count - 1

                                If CANProcessorMessages.Instance.m_CANParameters(i).Name <> m_CANParam.Name AndAlso CANProcessorMessages.Instance.m_CANParameters(i).MUXParameterRef = m_CANParam.Name Then
                                    ' Only the reference is cleared; those parameters stay
                                    ' multiplexed with their own MUX bit fields.
                                    CANProcessorMessages.Instance.m_CANParameters(i).MUXParameterRef = ""
                                End If

                            Next

                        Else

                            'Don't update just return back
                            CPNameTxt.Text = m_CANParam.Name

                            Return

                        End If
                    End If
                End If


                'Check we have changed things
                If m_CANParam.MsgID <> Convert.ToUInt32(CPMsgIDCmb.Text, 16) OrElse m_CANParam.ExtenedID <> ExtIDChk.Checked Then

                    'Check what we want to do with MU parameters
                    If IxbedorMessageFrm.Show(Me, "Multiplexed Parameter Change", "This parameter is used as a multiplexed index parameter. Do you want to update the ID of the multiplexed parameters linked to this index?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = DialogResult.Yes Then

                        'We want to update the MUX links

                        'Check if it is used as a multiplexer
                        For i As Integer = 0 To CANProcessorMessages.Instance.m_CANParameters.Count - 1

                            ' Matched on the new name, which a rename answered Yes above has already
                            ' given the references.
                            If CANProcessorMessages.Instance.m_CANParameters(i).Name <> m_CANParam.Name AndAlso CANProcessorMessages.Instance.m_CANParameters(i).MUXParameterRef = CPNameTxt.Text Then
                                ' Linked parameters move with their index, because a reference is
                                ' only offered within one message ID and ID type.
                                CANProcessorMessages.Instance.m_CANParameters(i).MsgID = Convert.ToUInt32(CPMsgIDCmb.Text, 16)
                                CANProcessorMessages.Instance.m_CANParameters(i).ExtenedID = ExtIDChk.Checked

                            End If

                        Next

                    Else

                        'We want to update the MUX links
                        If IxbedorMessageFrm.Show(Me, "Multiplexed Parameter Change", "This will break the multiplexed link, are you sure you want to continue?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = DialogResult.Yes Then

                            'Break the link
                            For i As Integer = 0 To CANProcessorMessages.Instance.m_CANParameters.Count - 1

                                If CANProcessorMessages.Instance.m_CANParameters(i).Name <> m_CANParam.Name AndAlso CANProcessorMessages.Instance.m_CANParameters(i).MUXParameterRef = CPNameTxt.Text Then
                                    CANProcessorMessages.Instance.m_CANParameters(i).MUXParameterRef = ""
                                End If

                            Next

                        Else

                            'Don't update just return back
                            CPMsgIDCmb.Text = CANParam.MsgID.ToString("X")
                            ExtIDChk.Checked = m_CANParam.ExtenedID

                            Return

                        End If

                    End If

                End If


            End If

            'Check if we are switching to multiplexed and referencing a parameter and warn the user this will break the link to the original
            If MultiplexedChk.Checked AndAlso CPMUXParamCmb.Text <> "" AndAlso CPMUXParamCmb.Text = m_CANParam.MUXParameterRef Then

                'Warn the user that this will activate MUX parameter protection and also drop to parameter reference
                If m_CANParam.MsgID <> Convert.ToUInt32(CPMsgIDCmb.Text, 16) OrElse m_CANParam.ExtenedID <> ExtIDChk.Checked Then

                    'Check what we want to do with MU parameters
                    If IxbedorMessageFrm.Show(Me, "Multiplexed Parameter Change", "This parameter is linked to a multiplexed index parameter. Do you want to update the ID of the multiplexed parameters linked to this index?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = DialogResult.Yes Then

                        'We want to update the MUX links
                        For i As Integer = 0 To CANProcessorMessages.Instance.m_CANParameters.Count - 1

                            'Update the index link
                            If CANProcessorMessages.Instance.m_CANParameters(i).Name <> CPMUXParamCmb.Text AndAlso CANProcessorMessages.Instance.m_CANParameters(i).MUXParameterRef = m_CANParam.MUXParameterRef Then
                                ' Moves every other parameter that shares this parameter's index
                                ' reference to the new ID.
                                CANProcessorMessages.Instance.m_CANParameters(i).MsgID = Convert.ToUInt32(CPMsgIDCmb.Text, 16)
                                CANProcessorMessages.Instance.m_CANParameters(i).ExtenedID = ExtIDChk.Checked

                            End If

                            'Update the parameter ref (this one)
                            If CANProcessorMessages.Instance.m_CANParameters(i).Name = m_CANParam.MUXParameterRef Then
                                ' The index parameter itself moves too, so the link stays inside
                                ' one message.
                                CANProcessorMessages.Instance.m_CANParameters(i).MsgID = Convert.ToUInt32(CPMsgIDCmb.Text, 16)
                                CANProcessorMessages.Instance.m_CANParameters(i).ExtenedID = ExtIDChk.Checked
                            End If

                        Next

                    Else

                        'We want to update the MUX links
                        If IxbedorMessageFrm.Show(Me, "Multiplexed Parameter Change", "This will break the multiplexed link, are you sure you want to continue?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = DialogResult.Yes Then

                            ' The checkbox change below raises MUXParamReference_CheckedChanged,
                            ' which clears the combo again and enables the manual start bit and
                            ' length. This parameter therefore keeps its current MUX values
                            ' without a reference.
                            CPMUXParamCmb.ResetText()

                            'Uncheck change control box
                            MUXParamReferenceChk.Checked = False

                        Else

                            'Don't update just return back
                            CPMsgIDCmb.Text = CANParam.MsgID.ToString("X")
                            ExtIDChk.Checked = m_CANParam.ExtenedID
                            Return

                        End If

                    End If

                End If

            End If

            'Check we have a MUX link available and that it is a valid link (index parameter is changed and we don't have a link to them)
            If MultiplexedChk.Checked AndAlso CPMUXParamCmb.Text <> "" Then

                ' True when the stored reference is Nothing or non-empty; the existence check is
                ' skipped only when it is exactly "".
                If m_CANParam.MUXParameterRef Is Nothing OrElse m_CANParam.MUXParameterRef <> "" Then

                    'Check that the parameter exists
                    Dim bExists As Boolean = False
                    For i As Integer = 0 To CANProcessorMessages.Instance.m_CANParameters.Count - 1

                        ' The reference must exist under the ID and ID type now entered, not the
                        ' stored ones.
                        If CANProcessorMessages.Instance.m_CANParameters(i).MsgID = Convert.ToUInt32(CPMsgIDCmb.Text, 16) AndAlso CANProcessorMessages.Instance.m_CANParameters(i).ExtenedID = ExtIDChk.Checked AndAlso CANProcessorMessages.Instance.m_CANParameters(i).Name = CPMUXParamCmb.Text Then
                            bExists = True
                            Exit For

                        End If


                    Next

                    If bExists = False Then

                        IxbedorMessageFrm.Show(Me, "Multiplexed Parameter Change", "Invalid multiplexed parameter reference for selected message ID", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, 0)

                        'Force them to reselect linked parameter
                        CPMUXParamCmb.ResetText()
                        ' If the box was unchecked, this raises MUXParamReference_CheckedChanged,
                        ' which zeroes the start bit and length fields.
                        MUXParamReferenceChk.Checked = True

                        Return

                    End If

                End If

            End If


            ' From here on, a parse failure (non-hex ID or non-numeric field) jumps to the Catch,
            ' which only logs it. Fields already assigned keep their new values, link edits made
            ' above on other parameters stay applied, and the dialog stays open with no message.
            m_CANParam.MsgID = Convert.ToUInt32(CPMsgIDCmb.Text, 16)
            m_CANParam.Name = CPNameTxt.Text
            m_CANParam.Position = Integer.Parse(CPStartBitTxt.Text)
            m_CANParam.Len = Integer.Parse(CPLenTxt.Text)
            m_CANParam.Gain = Double.Parse(CPGainTxt.Text)
            m_CANParam.Offset = Double.Parse(CPOffsetTxt.Text)
            m_CANParam.Filter = Double.Parse(CPFilterTxt.Text)
            m_CANParam.Multiplexed = MultiplexedChk.Checked

            'Update the MUX Details
            If MultiplexedChk.Checked Then

                'Update the MUX information
                If MUXParamReferenceChk.Checked = False OrElse (MUXParamReferenceChk.Checked AndAlso CPMUXParamCmb.Text <> "") Then
                    ' With the reference box unchecked, its handler has reset the combo, so an
                    ' empty reference is stored together with the manually entered bit fields.
                    m_CANParam.MUXParameterRef = CPMUXParamCmb.Text
                    m_CANParam.MUXStartBit = Integer.Parse(CPMUXStartBitTxt.Text)
                    m_CANParam.MUXLength = Integer.Parse(CPMUXLengthTxt.Text)
                    m_CANParam.MUXIndex = Integer.Parse(CPMUXValueTxt.Text)
                Else 'Decreases control files later

                    ' Reference mode with nothing selected stores no MUX details at all.
                    m_CANParam.MUXParameterRef = ""
                    m_CANParam.MUXStartBit = 0
                    m_CANParam.MUXLength = 0
                    m_CANParam.MUXIndex = 0

                End If


            Else

                'Remove the MUX information
                m_CANParam.MUXParameterRef = ""
                m_CANParam.MUXStartBit = 0
                m_CANParam.MUXLength = 0
                m_CANParam.MUXIndex = 0

            End If


            'Update so the lowest value goes in the Min and the greater value goes in the Max
            If Double.Parse(CPErrorMinTxt.Text) < Double.Parse(CPErrorMaxTxt.Text) Then

                ' Reversed entries are swapped: min 100 and max 0 are stored as Min 0 and Max 100.
                ' Equal values take the Else branch with the same result.
                m_CANParam.Min = Double.Parse(CPErrorMinTxt.Text)
                m_CANParam.Max = Double.Parse(CPErrorMaxTxt.Text)
            Else
                m_CANParam.Min = Double.Parse(CPErrorMaxTxt.Text)
                m_CANParam.Max = Double.Parse(CPErrorMinTxt.Text)

            End If

            'Update so the lowest value goes in the Min and the greater value goes in the Max
            If Double.Parse(CPViewableMinTxt.Text) < Double.Parse(CPViewableMaxTxt.Text) Then

                m_CANParam.MinViewable = Double.Parse(CPViewableMinTxt.Text)
                m_CANParam.MaxViewable = Double.Parse(CPViewableMaxTxt.Text)
            Else
                m_CANParam.MinViewable = Double.Parse(CPViewableMaxTxt.Text)
                m_CANParam.MaxViewable = Double.Parse(CPViewableMinTxt.Text)

            End If


            m_CANParam.Unit = CPUnitTxt.Text
            m_CANParam.Format = CPFormatTxt.Text
            m_CANParam.Signed = SignedChk.Checked
            m_CANParam.ExtenedID = ExtIDChk.Checked
            m_CANParam.Type = CType(IIf(BigEndianChk.Checked, EndianType.BIG_ENDIAN, EndianType.LITTLE_ENDIAN), EndianType)
            m_CANParam.OffsetGain = OffGainChk.Checked
            m_CANParam.CSVCreation_Selected = IncludeInCSVCreationChk.Checked

            UpdateTmr.Enabled = False
            UpdateTmr.Dispose()

            'Sets the parentform DialogResult to OK...
            Me.DialogResult = Windows.Forms.DialogResult.OK

            Return

        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' cancel button clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Updated 01/04/2008</remarks>
    Public Sub CancelCmdClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelCmd.Click

        UpdateTmr.Enabled = False
        UpdateTmr.Dispose()
        ' CANParam returns Nothing after Cancel, so callers must check DialogResult before reading
        ' it. Only this button clears it; closing from the title bar does not.
        m_CANParam = Nothing

        'Sets the parentform DialogResult to Cancel...
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

#End Region

#Region "Form Show"
    ''' <summary>
    ''' Display the form.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Updated 07/10/2011
    ''' 2.0.46 :: Added list of messages
    ''' 10/03/2011
    ''' 2.0.36 :: Version information
    ''' </remarks>
    Public Sub CANMessageDescribeShown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        'Add message IDs to combo
        Dim arTmp() As Object = CANMsgList.ToArray()
        ' With an empty message list this is a zero-length array (upper bound -1), and AddRange
        ' adds nothing.
        Dim arIDs(arTmp.Length - 1) As Object
        For i As Integer = 0 To arTmp.Length - 1
            ' The "h" is stripped because the combo text is later read with base-16 parses that
            ' reject it.
            arIDs(i) = DirectCast(arTmp(i), CANProcessorMessages.CANMessageStatus).IdString.Replace("h", "")
        Next

        CPMsgIDCmb.Items.AddRange(arIDs)

    End Sub

#End Region

#Region "Update Functions"

    ''' <summary>
    ''' Update the information on the screen.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Updated 11/03/2009
    ''' 1.1.73 :: Added multiplex and offset and gain support.
    ''' updated 01/04/2008</remarks>
    Public Sub UpdateTmrTick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateTmr.Tick

        Dim bItemFound As Boolean = False

        Try

            'Try both message types
            Dim MsgType As iFaceCANMsgType = CByte(IIf(ExtIDChk.Checked, iFaceCANMsgType.IFACE_CAN_MSG_EXT, iFaceCANMsgType.IFACE_CAN_MSG_STD))
            Dim intVal As Integer
            ' AllowHexSpecifier does not accept a "0x" prefix, so it is removed first: "0x1A3"
            ' parses to 419. A 29-bit extended ID (at most 1FFFFFFF = 536870911) fits in Integer.
            If CPMsgIDCmb.Text <> "" AndAlso Integer.TryParse(CPMsgIDCmb.Text.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier, Nothing, intVal) = True Then ' convert the message id into an integer

                'Lock the array
                Dim CANMessages() As CANProcessorMessages.CANMessageStatus
                ' The list is copied under its lock, so the loop below reads a snapshot while
                ' other code may change the list.
                SyncLock CANProcessorMessages.CANMsgList.SyncRoot
                    CANMessages = CANProcessorMessages.CANMsgList.ToArray(GetType(CANProcessorMessages.CANMessageStatus))
                End SyncLock

                Dim CPStartBit As Integer
                If Integer.TryParse(CPStartBitTxt.Text, CPStartBit) = True Then
                    ' TryParse with a fallback to 0 keeps the bit map drawing while a field is
                    ' half typed.
                    Me.CANBits.StartBit = CPStartBit
                Else
                    Me.CANBits.StartBit = 0
                End If


                Dim CPLen As Integer
                If Integer.TryParse(CPLenTxt.Text, CPLen) = True Then
                    Me.CANBits.Length = CPLen
                Else
                    Me.CANBits.Length = 0
                End If


                'Add MUX values
                Me.CANBits.MUXEnable = MultiplexedChk.Checked

                'Setup MUX values
                Dim MUXStartBit As Integer
                If Integer.TryParse(CPMUXStartBitTxt.Text, MUXStartBit) = True Then
                    Me.CANBits.MUXStartBit = MUXStartBit
                Else
                    Me.CANBits.MUXStartBit = 0
                End If

                Dim MUXLen As Integer
                If Integer.TryParse(CPMUXLengthTxt.Text, MUXLen) = True Then
                    Me.CANBits.MUXLength = MUXLen
                Else
                    Me.CANBits.MUXLength = 0
                End If

                Dim MUXValue As Integer
                If Integer.TryParse(CPMUXValueTxt.Text, MUXValue) = True Then
                    Me.CANBits.MUXValue = MUXValue
                Else
                    Me.CANBits.MUXValue = 0
                End If

                'Parse values
                For i As Integer = 0 To CANMessages.Length - 1

                    'Get message with selected ID
                    If CANMessages(i).CANMsg.ID = intVal AndAlso CANMessages(i).CANMsg.MsgType = MsgType Then

                        'Update data
                        Me.CANBits.Data = CANMessages(i).CANMsg.Data
                        Me.CANBits.DLC = CANMessages(i).CANMsg.DataLength
                        Me.CANBits.BigEndian = BigEndianChk.Checked

                        bItemFound = True

                        ' Built from the current field values, so the preview shows unsaved edits
                        ' without touching m_CANParam.
                        Dim NewCANParameter As New CANProcessorMessages.CANParameter()


                        NewCANParameter.Type = CType(IIf(BigEndianChk.Checked, EndianType.BIG_ENDIAN, EndianType.LITTLE_ENDIAN), EndianType)

                        ' These parses throw on the same text the TryParse calls above tolerate.
                        ' The Catch logs this on every tick, the bit map keeps the data set above,
                        ' and OutputLbl keeps its last text.
                        NewCANParameter.Position = Integer.Parse(CPStartBitTxt.Text)
                        NewCANParameter.Len = Integer.Parse(CPLenTxt.Text)
                        NewCANParameter.Signed = SignedChk.Checked
                        NewCANParameter.Gain = Double.Parse(CPGainTxt.Text)
                        NewCANParameter.Offset = Double.Parse(CPOffsetTxt.Text)
                        NewCANParameter.OffsetGain = OffGainChk.Checked
                        NewCANParameter.Format = CPFormatTxt.Text
                        NewCANParameter.Unit = CPUnitTxt.Text

                        'MUx section
                        NewCANParameter.Multiplexed = MultiplexedChk.Checked
                        NewCANParameter.MUXStartBit = Integer.Parse(CPMUXStartBitTxt.Text)
                        NewCANParameter.MUXLength = Integer.Parse(CPMUXLengthTxt.Text)
                        NewCANParameter.MUXIndex = Integer.Parse(CPMUXValueTxt.Text)

                        'Check if we need to display the parameter
                        If NewCANParameter.CheckMultiplexState(CANMessages(i).CANMsg.Data) = False Then
                            Exit For
                        End If

                        'Get the value
                        Dim flResult As Double = NewCANParameter.CalculateOutputValue(CANMessages(i).CANMsg.Data)

                        Me.OutputLbl.Text = NewCANParameter.FormatOutputValue(flResult)
                        Exit For

                    End If

                Next

            Else
                Me.CANBits.Data = Nothing

            End If

            If bItemFound = False Then
                ' No matching message clears the bit map; OutputLbl is left as it was.
                Me.CANBits.Data = Nothing
            End If

        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Display multiplex options
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Updated 11/03/2009
    ''' 1.1.73 :: Added gain/offset and multiplex support.</remarks>
    Private Sub MultiplexedChk_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiplexedChk.CheckedChanged
        If MultiplexedChk.Checked Then
            gbMultiplexDetails.Visible = True
            gbMultiplexDetails.BringToFront()

            ' Paired with the shrink in the default constructor: checked gives the designer
            ' height, unchecked gives 141 less.
            Me.Size = New Size(Me.Size.Width, Me.Size.Height + m_iMultiplexFormHeightOffset)
        Else

            gbMultiplexDetails.Visible = False
            gbMultiplexDetails.SendToBack()

            Me.Size = New Size(Me.Size.Width, Me.Size.Height - m_iMultiplexFormHeightOffset)
        End If
    End Sub


    ''' <summary>
    ''' Mutli parameter refrecnce checkbox changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Updated 01/04/2008</remarks>
    Private Sub MUXParamReference_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MUXParamReferenceChk.CheckedChanged
        ' Checking the box clears the selection and zeroes start bit and length. They are filled
        ' again only when an item is picked in CPMUXParamCmb.
        If MUXParamReferenceChk.Checked Then

            CPMUXParamCmb.ResetText()

            CPMUXStartBitTxt.Text = "0"
            CPMUXLengthTxt.Text = "0"
            CPMUXParamCmb.Enabled = True
            CPMUXStartBitTxt.Enabled = False
            CPMUXLengthTxt.Enabled = False
            CPMUXParamCmb.BackColor = SystemColors.Window
            CPMUXStartBitTxt.BackColor = Color.Silver
            CPMUXLengthTxt.BackColor = Color.Silver

        Else
            ' Unchecking keeps the start bit and length already shown, for manual editing.
            CPMUXParamCmb.ResetText()
            CPMUXParamCmb.Enabled = False
            CPMUXStartBitTxt.Enabled = True
            CPMUXLengthTxt.Enabled = True
            CPMUXParamCmb.BackColor = Color.Silver
            CPMUXStartBitTxt.BackColor = SystemColors.Window
            CPMUXLengthTxt.BackColor = SystemColors.Window
        End If
    End Sub

    ''' <summary>
    ''' Parameter to multiplex off cahnged
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Updated 13/03/2009
    ''' 1.1.79 :: Update to only check the same message ID
    ''' updated 01/04/2008</remarks>
    Private Sub CPMUXParamCmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CPMUXParamCmb.SelectedIndexChanged

        Dim CANParam As CANProcessorMessages.CANParameter = Nothing
        ' The ID entered, as MsgIDChange lists it: a new parameter has no stored ID yet.
        Dim MsgID As UInt32
        UInt32.TryParse(CPMsgIDCmb.Text.Replace("0x", ""), Globalization.NumberStyles.HexNumber, Nothing, MsgID)
        'Add all multiplexing values
        For i As Integer = 0 To CANProcessorMessages.Instance.m_CANParameters.Count - 1 ' add the parameters to the list if the message is the selected one

            'Match name and ID
            If CANProcessorMessages.Instance.m_CANParameters(i).Name = CPMUXParamCmb.Text AndAlso CANProcessorMessages.Instance.m_CANParameters(i).MsgID = MsgID AndAlso CANProcessorMessages.Instance.m_CANParameters(i).ExtenedID = ExtIDChk.Checked Then
                CANParam = CANProcessorMessages.Instance.m_CANParameters(i)
                Exit For
            End If

        Next

        If CANParam IsNot Nothing Then
            CPMUXStartBitTxt.Text = CANParam.Position.ToString
            CPMUXLengthTxt.Text = CANParam.Len.ToString
        End If

    End Sub

    ''' <summary>
    ''' Message id changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Updated 02/04/2008</remarks>
    Private Sub CPMsgIDCmb_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CPMsgIDCmb.Leave
        ' The list is rebuilt when focus leaves the combo, not on every keystroke.
        MsgIDChange()
    End Sub

    ''' <summary>
    ''' Extended id changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Updated 02/04/2008</remarks>
    Private Sub ExtIDChk_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExtIDChk.CheckedChanged
        MsgIDChange()
    End Sub

    ''' <summary>
    ''' Update the multiplex combo box
    ''' </summary>
    ''' <remarks>Updated 02/04/2008</remarks>
    Private Sub MsgIDChange()
        Try

            ' Empty or non-hex text throws here and is logged before Items.Clear, so the list
            ' keeps its previous entries.
            Dim MsgID As UInt32 = Convert.ToUInt32(CPMsgIDCmb.Text, 16)
            Dim MsgType As Boolean = ExtIDChk.Checked

            'Update combo and data
            CPMUXParamCmb.Items.Clear()

            For i As Integer = 0 To CANProcessorMessages.Instance.m_CANParameters.Count - 1 ' add the parameters to the list if the message is the selected one
                ' Excludes the parameter by the name currently typed, and excludes multiplexed
                ' parameters, which are never offered as an index.
                If CANProcessorMessages.Instance.m_CANParameters(i).Name <> CPNameTxt.Text AndAlso CANProcessorMessages.Instance.m_CANParameters(i).MsgID = MsgID AndAlso CANProcessorMessages.Instance.m_CANParameters(i).ExtenedID = MsgType AndAlso CANProcessorMessages.Instance.m_CANParameters(i).Multiplexed = False Then
                    CPMUXParamCmb.Items.Add(CANProcessorMessages.Instance.m_CANParameters(i).Name)
                End If

            Next

        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub


    ''' <summary>
    ''' display list of enumerations
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Updated 01/04/2008</remarks>
    Public Sub EnumList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnumList.Click

        Try

            Dim EnumDialog As New EnumList
            ' Enums are written to m_CANParam here rather than in OKCmdClick; Cancel discards them
            ' by clearing m_CANParam.
            EnumDialog.EnumString = Me.m_CANParam.Enums

            ' The preview is paused while the modal list is open and resumed after it closes.
            UpdateTmr.Enabled = False
            EnumDialog.ShowDialog(Me)
            UpdateTmr.Enabled = True

            m_CANParam.Enums = EnumDialog.EnumString
            EnumDialog.Dispose()

        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try

    End Sub


    ''' <summary>
    ''' Big endian checkbox changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Sub BigEndianChkCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BigEndianChk.CheckedChanged
        ' Updates the bit map at once instead of waiting for the next tick, which only sets
        ' BigEndian when a matching message is found.
        Me.CANBits.BigEndian = BigEndianChk.Checked
    End Sub
#End Region


End Class
