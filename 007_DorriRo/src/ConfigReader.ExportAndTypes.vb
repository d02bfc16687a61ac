' Handlers for a docked configuration form, plus a small connection record that sorts by name. A
' key-up in the calibration notes box arms a one-shot timer, and its elapsed handler pushes the
' notes into FlashCfg on the UI thread. The CAN Tx export reads FlashCfg's CAN outputs and bit
' fields and writes parameters into the shared CANProcessorMessages instance. It then writes the
' matching message list into the first CANMsgSelect panel found in the dock panel. Other handlers
' export tab and parameter names to a text file, open the calibration history, rebuild the
' connection list from a ConnType list, and react to resize and closing.
Imports System.Reflection
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports JCS.Components
Imports WeifenLuo.WinFormsUI.Docking
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Threading
Imports ZalviRio


Partial Public Class ConfigReader
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    ''' <summary>
    ''' Last size handled by ConfigReader_Resize, used to skip repositioning when a Resize event
    ''' brings no real size change.
    ''' </summary>
    Private m_FormSize As System.Drawing.Size

    Public Sub PictureBox1Resize(ByVal sender As Object, ByVal e As EventArgs) Handles pbIxbedorLogo.Resize
        ' Below 750 pixels wide the logo is scaled to fit. At 750 or more it is drawn centered at
        ' its natural size.
        If pbIxbedorLogo.Size.Width < 750 Then
            pbIxbedorLogo.SizeMode = PictureBoxSizeMode.Zoom
        Else
            pbIxbedorLogo.SizeMode = PictureBoxSizeMode.CenterImage
        End If
    End Sub


    ''' <summary>
    ''' Each key-up re-arms m_CalWriter as a 1000 ms timer that fires once per Start (AutoReset
    ''' False), so notes are written after typing rather than on every key.
    ''' </summary>
    Public Sub CalNotesTxtKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles CalNotesTxt.KeyUp
        m_CalWriter.Interval = 1000
        m_CalWriter.AutoReset = False
        m_CalWriter.Start()
    End Sub


    Private Delegate Sub CalWrittenTODeleg(ByVal Sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
    ''' <summary>
    ''' System.Timers events are raised off the UI thread, so the call re-enters itself through
    ''' Invoke before touching the text box. The config is updated only when the text really differs
    ''' from the stored notes.
    ''' </summary>
    Private Sub CalwrittenTO(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        If (InvokeRequired = True) Then
            Dim d As New CalWrittenTODeleg(AddressOf CalwrittenTO)
            Dim args(1) As Object
            args(0) = sender
            args(1) = e
            Invoke(d, args)
            Return
        End If
        If FlashCfg.CalibrationNotes.CalNotes <> CalNotesTxt.Text Then
            FlashCfg.CalibrationNotes.CalNotes = CalNotesTxt.Text
            FlashCfg.UpdateConfig(True)
            ' The box is reloaded from the stored value after UpdateConfig, so it shows whatever
            ' the config holds after the update.
            CalNotesTxt.Text = FlashCfg.CalibrationNotes.CalNotes
        End If
    End Sub

    ''' <summary>
    ''' A first Yes clears all existing CAN parameters. Otherwise a second Yes merges, and No to
    ''' both exits. When the list was cleared, AddToExisting stays False, so the CANMsgSelect
    ''' message details are cleared at the end too.
    ''' </summary>
    Public Sub TsExpCANTxClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TsExpCANTx.Click

        Try
            Dim tmpCanParam As New CalnoLin.CANProcessorMessages.CANParameter
            Dim bitProbe As Integer = 0
            Dim AddToExisting As Boolean = False
            If IxbedorMessageFrm.Show(Me, "Export CAN Tx Settings", "Do you want to create a new CAN Parameter setup", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO) = Windows.Forms.DialogResult.Yes Then
                CalnoLin.CANProcessorMessages.Instance.m_CANParameters.Clear()
            ElseIf IxbedorMessageFrm.Show(Me, "Export CAN Tx Settings", "Do you want to merge new CAN Parameters", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO) = Windows.Forms.DialogResult.Yes Then
                AddToExisting = True
            Else
                Return
            End If
            Dim listmsgs As New List(Of CANMsgSelect.MessageDetail)
            ' Collects one message detail per output with a nonzero rate and at least one nonzero
            ' data source. These details drive both the optional edit dialog and the later
            ' parameter pass.
            For Each item As ZenroZa.CANOutput In FlashCfg.m_CANOutputs
                Dim HasSource As Boolean = False
                If item.MessageRate <> 0 Then
                    For i As Integer = 0 To item.m_CANOuput.DataVals.Length - 1
                        If item.MessageSource(i) <> 0 Then
                            HasSource = True
                        End If
                    Next
                    If HasSource = True Then
                        Dim tmpDet As New CANMsgSelect.MessageDetail
                        tmpDet.NodeName = FlashCfg.ProductName
                        If item.MessageName <> "" Then
                            tmpDet.MessageName = item.MessageName
                        Else
                            ' Unnamed outputs get a one-based fallback name, so CANTxIndex 0
                            ' becomes "CAN TX 1".
                            tmpDet.MessageName = String.Format("CAN TX {0}", (item.CANTxIndex + 1))
                        End If
                        tmpDet.MessageID = item.m_CANOuput.SID
                        tmpDet.ExtendedID = item.MessageExtended
                        listmsgs.Add(tmpDet)
                    End If
                End If
            Next

            If IxbedorMessageFrm.Show(Me, "Modify Message Details", "Do you want to modify the message details of the new CAN Parameters", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO) = Windows.Forms.DialogResult.Yes Then
                ' The dialog receives the same list object, and the pass below reads listmsgs
                ' again after it closes.
                Dim newfrm As New CANMsgExportDetails
                newfrm.ListMessageDetails = listmsgs
                newfrm.ShowDialog()
            End If
            For Each item As ZenroZa.CANOutput In FlashCfg.m_CANOutputs
                ' Outputs are matched back to a detail by ID and extended flag. Outputs with no
                ' detail, or with a zero rate, add nothing.
                Dim tmp As CANMsgSelect.MessageDetail = listmsgs.FirstOrDefault(Function(md As CANMsgSelect.MessageDetail) md.ExtendedID = item.MessageExtended AndAlso md.MessageID = item.m_CANOuput.SID)
                If tmp Is Nothing Then
                    Continue For
                End If
                If item.MessageRate = 0 Then
                    Continue For
                End If
                For i As Integer = 0 To item.m_CANOuput.DataVals.Length - 1
                    If item.MessageSource(i) <> 0 Then
                        ' Every bit field whose source address equals this slot's source becomes
                        ' its own parameter. The whole-source parameter below is added afterwards,
                        ' whether or not any bit field matched.
                        For Each bm As ZenroZa.BitMasks In FlashCfg.m_BitFields
                            If bm.SrcAddress = item.MessageSource(i) Then
                                tmpCanParam.Name = bm.Name
                                tmpCanParam.MsgID = item.m_CANOuput.SID
                                tmpCanParam.ExtenedID = item.MessageExtended
                                bitProbe = 1
                                Dim bitLen As Integer = 0
                                ' bitProbe is used as a single-bit probe (1, 2, 4 ...) and
                                ' bitLen counts the set bits from bit 0 of the shifted mask,
                                ' stopping at the first clear bit. Mask &HF0 with Shift 4
                                ' gives 4; bits above a gap are not counted.
                                While bitProbe <= Integer.MaxValue
                                    If ((bm.Mask >> bm.Shift) And bitProbe) = 0 Then
                                        Exit While
                                    End If
                                    bitLen += 1
                                    bitProbe *= 2
                                End While
                                tmpCanParam.Len = bitLen
                                If item.MessageIsBigEndian(i) Then
                                    ' Big-endian fields are placed by byte reversed within the
                                    ' slot. Example: Shift 10, 16 slot bits, start bit 8, bitLen
                                    ' 3. This gives UsedBytes 1 and TotalBytes 2, so NewPosition =
                                    ' 8 + 0*8 = 8 and SnewPosition = 2, and Position becomes 8 +
                                    ' (8 - 2 - 3) = 11.
                                    Dim UsedBytes As Integer = bm.Shift \ 8
                                    ' "/" yields a Double that is converted to Integer on
                                    ' assignment. A slot length that is not a multiple of 8 is
                                    ' therefore rounded, not truncated.
                                    Dim TotalBytes As Integer = item.MessageLengthBits(i) / 8
                                    Dim NewPosition As Integer = item.MessageStartBit(i) + ((TotalBytes - UsedBytes - 1) * 8)
                                    Dim SnewPosition As Integer = bm.Shift Mod 8
                                    tmpCanParam.Position = NewPosition + (8 - SnewPosition - bitLen)
                                    tmpCanParam.Type = CalnoLin.CANProcessorMessages.EndianType.BIG_ENDIAN
                                Else
                                    ' Little-endian fields are simply offset from the slot's start
                                    ' bit; with Shift 10 and start bit 8 the position is 18.
                                    tmpCanParam.Position = bm.Shift + item.MessageStartBit(i)
                                    tmpCanParam.Type = CalnoLin.CANProcessorMessages.EndianType.LITTLE_ENDIAN
                                End If
                                tmpCanParam.Gain = 1
                                ' Bit-field parameters take the slot mask as their maximum, while
                                ' the whole-source parameter below uses fixed limits of -100 to
                                ' 100.
                                tmpCanParam.Max = item.MessageMask(i)
                                tmpCanParam.MaxViewable = item.MessageMask(i)
                                tmpCanParam.Signed = True
                                tmpCanParam.MUXParameterRef = ""
                                tmpCanParam.MUXStartBit = 0
                                tmpCanParam.MUXLength = 0
                                tmpCanParam.MUXIndex = 0
                                Dim orgname As String = tmpCanParam.Name
                                Dim nameSuffix As Integer = 1
                                ' Makes the name unique by restarting the scan after each rename.
                                ' If "Speed" and "Speed_1" already exist, the first pass gives
                                ' "Speed_1", the second "Speed_2", and the third finds no clash.
                                While True
                                    For Each canParam As CalnoLin.CANProcessorMessages.CANParameter In CalnoLin.CANProcessorMessages.Instance.m_CANParameters
                                        If canParam.Name = tmpCanParam.Name Then
                                            tmpCanParam.Name = orgname & "_" & nameSuffix.ToString
                                            nameSuffix = nameSuffix + 1
                                            Continue While
                                        End If
                                    Next
                                    Exit While
                                End While
                                tmpCanParam.Format = ""
                                tmpCanParam.Unit = ""
                                CalnoLin.CANProcessorMessages.Instance.AddNewCANParameter(tmpCanParam)
                                ' A fresh object is created after each add, so the instance just
                                ' handed to AddNewCANParameter is never modified again.
                                tmpCanParam = New CalnoLin.CANProcessorMessages.CANParameter
                            End If
                        Next
                        tmpCanParam.Name = FlashCfg.GetSourceNameFromAddress(item.MessageSource(i))
                        tmpCanParam.MsgID = item.m_CANOuput.SID
                        tmpCanParam.ExtenedID = item.MessageExtended
                        ' Gain is the reciprocal of the source's gain, and the display format
                        ' follows it. Gain 1 gives "0", and a source gain of 10 gives 0.1 and
                        ' "0.0". A source gain of 100 gives 0.01 and "0.00". Gains above 1 also
                        ' fall into "0.0", and gains of 0.0009 or less leave Format unchanged.
                        tmpCanParam.Gain = CDbl(1) / FlashCfg.GetSourceGain(tmpCanParam.Name, True)
                        Select Case tmpCanParam.Gain
                            Case 1
                                tmpCanParam.Format = "0"
                            Case Is > 0.09
                                tmpCanParam.Format = "0.0"
                            Case Is > 0.009
                                tmpCanParam.Format = "0.00"
                            Case Is > 0.0009
                                tmpCanParam.Format = "0.000"
                        End Select
                        tmpCanParam.Position = item.MessageStartBit(i)
                        ' IIf evaluates both enum values and returns an Object, hence the CInt
                        ' back to the Type field.
                        tmpCanParam.Type = CInt(IIf(item.MessageIsBigEndian(i), CalnoLin.CANProcessorMessages.EndianType.BIG_ENDIAN, CalnoLin.CANProcessorMessages.EndianType.LITTLE_ENDIAN))
                        tmpCanParam.Unit = FlashCfg.GetUnitFromName(tmpCanParam.Name)
                        tmpCanParam.Max = 100
                        tmpCanParam.MaxViewable = 100
                        bitProbe = 1
                        ' Counts the contiguous low set bits of the slot mask, adding them to Len
                        ' on the freshly created parameter. Comparing with False means comparing
                        ' with 0, so the loop stops at the first clear bit; mask &H3FF gives 10.
                        While bitProbe <= Integer.MaxValue
                            If (item.MessageMask(i) And bitProbe) = False Then
                                Exit While
                            End If
                            tmpCanParam.Len += 1
                            bitProbe *= 2
                        End While
                        tmpCanParam.Signed = True
                        tmpCanParam.Min = -100
                        tmpCanParam.MinViewable = -100
                        tmpCanParam.CSVCreation_Selected = True
                        Dim origname As String = tmpCanParam.Name
                        Dim suffix As Integer = 1
                        While True
                            For Each canParam As CalnoLin.CANProcessorMessages.CANParameter In CalnoLin.CANProcessorMessages.Instance.m_CANParameters
                                If canParam.Name = tmpCanParam.Name Then
                                    tmpCanParam.Name = origname & "_" & suffix.ToString
                                    suffix = suffix + 1
                                    Continue While
                                End If
                            Next
                            Exit While
                        End While
                        CalnoLin.CANProcessorMessages.Instance.AddNewCANParameter(tmpCanParam)
                        tmpCanParam = New CalnoLin.CANProcessorMessages.CANParameter
                    End If
                Next
            Next

            ' Only the first CANMsgSelect found in the dock panel is updated, and LoadList is
            ' called after all details are added.
            For Each item As WeifenLuo.WinFormsUI.Docking.DockContent In DockPanel.Contents
                If TypeOf item Is CANMsgSelect Then
                    If AddToExisting = False Then
                        CType(item, CANMsgSelect).ClearMessageDetails()
                    End If
                    For Each mD As CANMsgSelect.MessageDetail In listmsgs
                        CType(item, CANMsgSelect).AddMessageDetail(mD)
                    Next
                    CType(item, CANMsgSelect).LoadList()
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Errors are logged and not rethrown. Parameters added before a failure stay in
            ' CANProcessorMessages, and the message panel is not updated.
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Writes each tab name, then one tab-indented line per parameter name, then a blank line.
    ''' Select Case on the Type compares exact types. Variable entries are deliberately written as
    ''' nothing, and types not listed are skipped too.
    ''' </summary>
    Private Sub ExportTxtCalList()
        Dim dialog As New System.Windows.Forms.SaveFileDialog

        Try
            dialog.Filter = "Ixbedor Calibtration Options (*.txt)|*.txt"
            dialog.OverwritePrompt = True
            If (dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                Dim txtWriter As New StreamWriter(dialog.FileName)

                If Not (FlashCfg Is Nothing) Then
                    For Each tabname As String In FlashCfg.GetTabNames
                        txtWriter.WriteLine(tabname)
                        Dim tabColl As Collection = FlashCfg.GetMatchingParametersforTab(FlashCfg.GetTabIDFromName(tabname))
                        For Each it As Object In tabColl
                            Select Case it.GetType()
                                Case GetType(ZenroZa.Variable)
                                Case GetType(ZenroZa.Configureable8Bit)
                                    txtWriter.WriteLine(vbTab + CType(it, ZenroZa.Configureable8Bit).Name)

                                Case GetType(ZenroZa.Configureable16Bit)
                                    txtWriter.WriteLine(vbTab + CType(it, ZenroZa.Configureable16Bit).Name)

                                Case GetType(ZenroZa.Configureable32Bit)
                                    txtWriter.WriteLine(vbTab + CType(it, ZenroZa.Configureable32Bit).Name)

                                Case GetType(ZenroZa.InterpolationTable)
                                    txtWriter.WriteLine(vbTab + CType(it, ZenroZa.InterpolationTable).Name)

                                Case GetType(ZenroZa.GearTable)
                                    txtWriter.WriteLine(vbTab + CType(it, ZenroZa.GearTable).Name)

                                Case GetType(ZenroZa.GearMap)
                                    txtWriter.WriteLine(vbTab + CType(it, ZenroZa.GearMap).Name)

                                Case GetType(ZenroZa.FunctionTest)
                                    txtWriter.WriteLine(vbTab + CType(it, ZenroZa.FunctionTest).Name)

                                Case GetType(ZenroZa.StringTable)
                                    txtWriter.WriteLine(vbTab + CType(it, ZenroZa.StringTable).Name)

                            End Select
                        Next
                        txtWriter.WriteLine()
                    Next
                    txtWriter.Close()
                    txtWriter.Dispose()
                End If
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub
    Private Sub tsCalibrationHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsCalibrationHistory.Click
        Dim FileNameNoExt As String = ""
        ' The invalid-character check below is run on FileNameNoExt as it stands after this path
        ' lookup.
        Dim calHistoryPath As String = FlashCfg.GetSaveHistoryFilePath(FileNameNoExt)

        Dim hasInvalidChar As Boolean = False
        ' hasInvalidChar becomes True when the name holds a character not allowed in a file name,
        ' and True blocks the history window.
        For Each item As Char In System.IO.Path.GetInvalidFileNameChars
            If FileNameNoExt.Contains(item) Then
                hasInvalidChar = True
            End If
        Next

        If hasInvalidChar = False Then
            ' Any earlier history form is disposed before a new one is built, so only one instance
            ' is held in m_ofrmCalibrationHistory. The new form is shown modally with this form as
            ' owner.
            If m_ofrmCalibrationHistory IsNot Nothing Then m_ofrmCalibrationHistory.Dispose()
            m_ofrmCalibrationHistory = New CalibrationHistory(calHistoryPath, FlashCfg, True)
            m_ofrmCalibrationHistory.ShowDialog(Me)
        Else
            IxbedorMessageFrm.Show(Me, "Calibration History", "Calibration history cannot be accessed due to the controller having either an invalid serial number or product name.", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR)
        End If
    End Sub

    Private Structure AvailableConns_t
        Public Type As String
        Public TypeID As Integer
        Public ID As UInt32
        Public Img As System.Drawing.Image
        Public Seen As Long
    End Structure

    ''' <summary>
    ''' States numbered 0 to 4 in the order listed.
    ''' </summary>
    Private Enum CalRead_T As Integer
        NONE = 0
        ASK = 1
        TRIGGER = 2
        RECIEVE = 3
        DONE = 4
    End Enum

    Private Structure ConfigUpdate
        Public Value As UInt16
        Public Offset As UInt16
        Public Sent As Integer
    End Structure

    Private Delegate Sub FWUpdateCalLoadDeleg()

    Public Enum Logger_t As Integer
        HIDE = 0
        OK = 1
        FAIL = 2
        LOGGING = 3
        BURST = 4
    End Enum

    Private Delegate Sub NewCANDataDeleg(ByVal CANMsg As CalnoLin.iFaceCANMsg, ByVal CANTime As UInt32)


    ''' <summary>
    ''' Rebuilds the list only when the form has a handle and the item count differs. A list of the
    ''' same length with different names is left as it is. Each Invoke runs synchronously on the UI
    ''' thread, so the clear finishes before the adds, and the adds keep CalList order.
    ''' </summary>
    Public Overloads Sub HandleConnection(ByVal CalList As List(Of ConnType))
        Try
            If IsHandleCreated = True AndAlso AvailConnsLst.Items.Count <> CalList.Count Then
                Invoke(New Action(Sub()
                                      AvailConnsLst.Items.Clear()
                                  End Sub))
                For Each listItem As ConnType In CalList
                    Invoke(New Action(Sub()
                                          AvailConnsLst.Items.Add(listItem.Name)
                                      End Sub))


                Next
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    Private Sub ConfigReader_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Resize can fire without a size change, so repositioning runs only when the size really
        ' changes.
        If m_FormSize = Me.Size Then
            Exit Sub
        End If
        m_FormSize = Me.Size
        RepositionTabControls()
    End Sub
    Private Sub ConfigReader_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' The tooltip form is closed and released only if its window was created; otherwise the
        ' reference is kept.
        If m_ofrmBitFieldToolTip IsNot Nothing Then
            If m_ofrmBitFieldToolTip.IsHandleCreated Then
                m_ofrmBitFieldToolTip.Close()
                m_ofrmBitFieldToolTip = Nothing
            End If
        End If
    End Sub
End Class

''' <summary>
''' Connection entry whose CompareTo orders by Name, so a sorted list of ConnType is alphabetical.
''' </summary>
Public Class ConnType
    Implements IComparable(Of ConnType)
    Public Overloads Function CompareTo(ByVal comparePart As ConnType) _
        As Integer Implements System.IComparable(Of ConnType).CompareTo

        ' A null value means that this object is greater.
        If comparePart Is Nothing Then
            Return 1
        Else

            ' String.CompareTo uses culture-sensitive comparison.
            Return Me.Name.CompareTo(comparePart.Name)

        End If
    End Function
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so CompareTo can call Name.CompareTo on an
    ''' untouched instance.
    ''' </summary>
    Private _Name As String = ""
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property
    Private _ID As UInt32
    Public Property ID As UInt32
        Get
            Return _ID
        End Get
        Set(value As UInt32)
            _ID = value
        End Set
    End Property
    Private _TypeId As Integer
    Public Property TypeId As Integer
        Get
            Return _TypeId
        End Get
        Set(value As Integer)
            _TypeId = value
        End Set
    End Property

    Private _LastSeen As Long
    Public Property LastSeen As Long
        Get
            Return _LastSeen
        End Get
        Set(value As Long)
            _LastSeen = value
        End Set
    End Property


    Private _Img As System.Drawing.Image
    Public Property Img As System.Drawing.Image
        Get
            Return _Img
        End Get
        Set(value As System.Drawing.Image)
            _Img = value
        End Set
    End Property
End Class
