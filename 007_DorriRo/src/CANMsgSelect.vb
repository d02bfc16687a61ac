' A dockable panel lists the CAN parameters held by the CANProcessorMessages singleton in an
' ObjectListView, and lets the user add, copy, edit, delete, filter, import them from a DBC file
' and export them to one. Beside that list it keeps a sorted dictionary of message details, which
' are node and message names per CAN ID and ID width, keyed by MessageDetail.GetSortKey. The
' details are loaded and saved as a comma and colon string, shown in group headers, edited through
' the group task link, and filled in by DBC import. Each change to the parameters or details ends
' in LoadList, so the view always re-reads the shared parameter list. The dock panel rebuilds the
' form from GetPersistString, which restores the grouping checkbox.
Imports BrightIdeasSoftware
Imports WeifenLuo.WinFormsUI.Docking
Imports CalnoLin
Imports CalnoLin.CANProcessorMessages
Imports System.Reflection
Imports ZalviRio
Imports SimpleTextControl

Public Class CANMsgSelect
   Inherits DockContent

   ''' <summary>
   ''' Takes the string GetPersistString wrote, e.g. "CANMsgSelect,ShowMessageDetails:1". Part 0 is
   ''' the type name, so parsing starts at index 1 and unknown keys are ignored. An empty string
   ''' leaves the designer's checkbox state.
   ''' </summary>
   Public Sub New(ByVal sPersistentString As String)

      'This call is required by the designer.
      InitializeComponent()

      ' Created before any handler or LoadList can run, because GroupHeader and GroupClick look
      ' details up in it.
      m_dicMessageDetails = New SortedDictionary(Of UInteger, MessageDetail)

      ' GroupCreate puts a task link on every group, and GroupTaskClicked sends clicks on that
      ' link to GroupClick.
      AddHandler Me.folv.AboutToCreateGroups, AddressOf GroupCreate
      AddHandler Me.folv.GroupTaskClicked, AddressOf GroupClick

      If sPersistentString <> "" Then
         Dim parts As String() = sPersistentString.Split(New Char() {","c})
         For i = 1 To parts.GetUpperBound(0)
            Dim subParts As String() = parts(i).Split(New Char() {":"c})
            Select Case subParts(0)
               Case "ShowMessageDetails"
                  chkShowMessageDetails.Checked = (subParts(1) = "1")
            End Select
         Next
      End If
   End Sub

   Protected Overrides Function GetPersistString() As String
      ' Produces "CANMsgSelect,ShowMessageDetails:1" when checked and ":0" otherwise, which is the
      ' form the constructor parses.
      Return "CANMsgSelect" & String.Format(",ShowMessageDetails:{0}", (IIf(chkShowMessageDetails.Checked, "1", "0")))
   End Function

   Private m_dicMessageDetails As SortedDictionary(Of UInteger, MessageDetail)

   ''' <summary>
   ''' Expects entries like "Engine:Status:256:0" separated by commas. Names must not contain a
   ''' comma or colon, because those are the separators. A repeated ID and width gives a repeated
   ''' sort key, and Dictionary.Add then throws.
   ''' </summary>
   Public Sub SetMessageDetails(sMessageDetailString As String)
      If sMessageDetailString <> "" Then
         Dim parts As String() = sMessageDetailString.Split(New Char() {","c})
         For i = 0 To parts.GetUpperBound(0)
            Dim subParts As String() = parts(i).Split(New Char() {":"c})
            Dim oMD As MessageDetail = New MessageDetail()

            oMD.NodeName = subParts(0)
            oMD.MessageName = subParts(1)
            ' The ID is the decimal text that GetMessageDetailsString writes, converted implicitly
            ' to UInteger.
            oMD.MessageID = subParts(2)
            oMD.ExtendedID = (subParts(3) = "1")
            m_dicMessageDetails.Add(oMD.GetSortKey(), oMD)
         Next
      End If
   End Sub

   ''' <summary>
   ''' The inverse of SetMessageDetails: entries are joined with commas and the fields with colons,
   ''' the ID is written in decimal and the width as 1 or 0.
   ''' </summary>
   Public Function GetMessageDetailsString() As String
      Dim sMessageDetailString As String = ""
      Dim b1stPass As Boolean = True

      ' Values come in ascending key order, so every 11 bit entry is written before the 29 bit
      ' ones.
      For Each oMD As MessageDetail In m_dicMessageDetails.Values
         If b1stPass Then
            b1stPass = False
         Else
            sMessageDetailString &= ","
         End If

         sMessageDetailString &= oMD.NodeName
         sMessageDetailString &= ":" & oMD.MessageName
         sMessageDetailString &= ":" & oMD.MessageID
         sMessageDetailString &= ":" & IIf(oMD.ExtendedID, "1", "0").ToString()
      Next

      Return sMessageDetailString

   End Function

   Public Class MessageDetail
      Public NodeName As String
      Public MessageName As String
      Public MessageID As UInteger
      Public ExtendedID As Boolean

      ''' <summary>
      ''' Puts the width in the top bit so that the same number in both widths gets two keys. For
      ''' example, 0x100 standard stays 0x100, and 0x18FF00 extended becomes 0x8018FF00, which sorts
      ''' after all standard IDs.
      ''' </summary>
      Public Function GetSortKey() As UInteger
         If ExtendedID Then
            Return MessageID + &H80000000UI
         End If

         Return MessageID

      End Function
   End Class
   Public Sub ClearMessageDetails()
      If m_dicMessageDetails IsNot Nothing Then
         m_dicMessageDetails.Clear()
      End If
   End Sub

   Public Sub AddMessageDetail(oMessageDetail As MessageDetail)
      ' A detail whose ID and width are already stored is ignored, and the existing entry is kept.
      ' SetMessageDetails throws in that case instead.
      If m_dicMessageDetails IsNot Nothing AndAlso Not m_dicMessageDetails.ContainsKey(oMessageDetail.GetSortKey()) Then
         m_dicMessageDetails.Add(oMessageDetail.GetSortKey(), oMessageDetail)
      End If
   End Sub

   Private Sub GroupCreate(ByVal sender As Object, ByVal e As BrightIdeasSoftware.CreateGroupsEventArgs)
      For Each grp As BrightIdeasSoftware.OLVGroup In e.Groups
         grp.Task = "Change Group ID"
      Next
   End Sub


   Private Sub GroupClick(ByVal sender As Object, ByVal e As BrightIdeasSoftware.GroupTaskClickedEventArgs)
      'here create a "rename group dialog" to ask for new name

      Dim bExtId As Boolean
      Dim objId As UInteger
      ' The ID is taken as the hex text after "0x" up to the end of the header, so "Body Status 11
      ' bit 0x100" gives "100", which is 256.
      Dim startIndex As Integer = e.Group.Header.IndexOf("0x") + 2
      Dim length As Integer = e.Group.Header.Length - startIndex

      objId = UInteger.Parse(e.Group.Header.Substring(startIndex, length), System.Globalization.NumberStyles.HexNumber)
      If e.Group.Header.ToLower().Contains("11 bit") Then
         bExtId = False
      ElseIf e.Group.Header.ToLower().Contains("29 bit") Then
         bExtId = True
      End If

      Dim oSub = New CANAddrChange()
      oSub.OldExtID = bExtId
      oSub.NewExtId = bExtId
      oSub.OldID = objId
      oSub.NewID = objId
      ' A group made by hand has no stored detail: it gets one, with empty names.
      Dim oMD As MessageDetail = m_dicMessageDetails.FirstOrDefault(Function(md) md.Value.ExtendedID = bExtId AndAlso md.Value.MessageID = objId).Value
      ' FirstOrDefault on an empty match returns a default KeyValuePair, whose Value is Nothing,
      ' so this test tells whether a detail exists.
      If oMD Is Nothing Then
         oMD = New MessageDetail With {.NodeName = "", .MessageName = "", .MessageID = objId, .ExtendedID = bExtId}
         AddMessageDetail(oMD)
      End If
      ' The old node name is kept before the dialog can change it, for the ChangeAllNodeNames pass
      ' below.
      Dim sOldNode As String = oMD.NodeName
      oSub.NodeName = oMD.NodeName
      oSub.MessageName = oMD.MessageName

      If oSub.ShowDialog() = DialogResult.OK Then
         ' Parameters are matched on MsgID and width, and each one gets the new ID and width from
         ' the dialog.
         For Each c As CANParameter In CalnoLin.CANProcessorMessages.Instance().m_CANParameters
            If c.MsgID = objId AndAlso c.ExtenedID = bExtId Then
               c.MsgID = oSub.NewID
               c.ExtenedID = oSub.NewExtId
            End If
         Next c

         ' The key comes from the ID and width, so the entry is removed under its old key before
         ' those fields change. It is then stored under the new key.
         m_dicMessageDetails.Remove(oMD.GetSortKey())
         With oMD
            .NodeName = oSub.NodeName
            .MessageName = oSub.MessageName
            .MessageID = oSub.NewID
            .ExtendedID = oSub.NewExtId
         End With
         ' Assigning through the indexer replaces any detail already stored at the new key, where
         ' Add would throw.
         m_dicMessageDetails(oMD.GetSortKey()) = oMD

         ' Renames the node on every stored detail that had the old node name, not just the
         ' clicked group's detail.
         If oSub.ChangeAllNodeNames Then
            'Get all matching nodenames
            For Each md As MessageDetail In m_dicMessageDetails.Values
               If md.NodeName = sOldNode Then
                  md.NodeName = oSub.NodeName
               End If
            Next
         End If
         ' Rebuilds the groups, so headers show the new ID, width and names.
         LoadList()
      End If

   End Sub

   Public Overloads Sub AddMessageClick(ByVal sender As Object, ByVal e As EventArgs) Handles AddParameterCmd.Click

      Dim cnd As CANMessageDescribe = New CANMessageDescribe()
      Dim cp As CANProcessorMessages = CANProcessorMessages.Instance()
      Dim p As CANParameter

      ' A cancelled dialog adds nothing. The dialog is disposed on either path.
      If cnd.ShowDialog(Me.ParentForm) = DialogResult.OK Then
         p = cnd.CANParam
         cp.AddNewCANParameter(p)
         LoadList()
      End If
      cnd.Dispose()
   End Sub

   Public Sub TVMouseDown(sender As Object, e As MouseEventArgs)
   End Sub

   Public Overloads Sub AddCP(CP As CANProcessorMessages.CANParameter)
   End Sub

   Public Sub TsDeleteCmdClick(ByVal sender As Object, ByVal e As EventArgs) Handles TsDeleteCmd.Click

      Dim cp As CANProcessorMessages = CANProcessorMessages.Instance()

      Try
         DeleteSelection()

      Catch ex As Exception
         ' Any failure while deleting is only logged, and the list is left as DeleteSelection left
         ' it.
         DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
      End Try
   End Sub

   Public Sub ClearTree()
   End Sub
   Private Function IDGetter(x As Object) As Object

      Return 1944
   End Function
   Public Sub TVItemDrag(sender As Object, e As ItemDragEventArgs) Handles folv.ItemDrag
      ' Drags the selected row's list item as a copy. The single SelectedItem is used, so only one
      ' row is dragged even when several are selected.
      Dim olvi As OLVListItem = Me.folv.SelectedItem
      If olvi IsNot Nothing Then
         Me.folv.DoDragDrop(olvi, DragDropEffects.Copy)
      End If
   End Sub

   Public Sub TsCopyCmdClick(ByVal sender As Object, ByVal e As EventArgs) Handles TsCopyCmd.Click
      Dim cp As CANProcessorMessages = CANProcessorMessages.Instance()
      Dim sNewName As String
      Dim cNext As Integer = 1

      If folv.SelectedItem Is Nothing Then Exit Sub

      ' The row's Text is the parameter name, because the only column is bound to Name.
      Dim CPar As CANParameter = cp.GetCANParameterByName(folv.SelectedItem.Text)
      If CPar Is Nothing Then Exit Sub
      ' Tries numbered suffixes until one is free. With "Speed" and "Speed_1" already present, the
      ' copy becomes "Speed_2".
      sNewName = CPar.Name & "_" & cNext.ToString()

      While (cp.GetCANParameterByName(sNewName)) IsNot Nothing
         cNext += 1
         sNewName = CPar.Name & "_" & cNext.ToString()
      End While

      Dim newCPar As CANParameter
      newCPar = CPar.Clone()
      newCPar.Name = sNewName

      cp.AddNewCANParameter(newCPar)

      ClearTree()
      For Each p As CANParameter In CANProcessorMessages.Instance().m_CANParameters
         AddCP(p)
      Next

      LoadList()
   End Sub

   Public Sub TVDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles folv.DoubleClick
      EditParameter()
   End Sub

   Private Sub EditParameter()
      Try
         Dim cp As CANProcessorMessages = CANProcessorMessages.Instance()
         ' With no selected row, SelectedItem is Nothing and this line throws. The exception is
         ' caught below and logged.
         Dim CPar As CANParameter = cp.GetCANParameterByName(folv.SelectedItem.Text)

         Dim oldName As String = CPar.Name
         Dim oldID As UInteger = CPar.MsgID

         Dim cnd As CANMessageDescribe = New CANMessageDescribe(CPar)
         cnd.ShowDialog(Me.ParentForm)
         CPar = cnd.CANParam

         ' If both the name and the message ID are unchanged, the parameter is edited in place.
         ' Otherwise it is replaced by its old name, and views bound to that name are updated.
         If oldName = CPar.Name AndAlso oldID = CPar.MsgID Then
            cp.EditCANParameter(CPar)
            Me.LoadList()
         Else
            cp.ReplaceCANParameter(CPar, oldName)

            ' Walks every TabForm document in the dock panel and renames each SimpleTxtCtrl whose
            ' PropName is the old name, so its binding and header follow the renamed parameter.
            For Each tw As DockContent In Me.DockHandler.DockPanel.Contents
               If TypeOf (tw) Is TabForm Then
                  For Each ctrl As Control In tw.Controls
                     Dim oSimp As SimpleTxtCtrl = TryCast(ctrl, SimpleTxtCtrl)

                     If oSimp IsNot Nothing Then
                        If oSimp.PropName = oldName Then
                           oSimp.PropName = CPar.Name
                           oSimp.HeaderText = CPar.Name
                        End If
                     End If
                  Next
               End If
            Next

            ClearTree()
            For Each p As CANParameter In CANProcessorMessages.Instance().m_CANParameters
               AddCP(p)
            Next
            Me.LoadList()
         End If

      Catch ex As Exception
         DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
      End Try
   End Sub

   Public Sub AddParameterToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles addParameterToolStripMenuItem.Click
      AddMessageClick(sender, e)
   End Sub

   Public Sub EditParameterToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles editParameterToolStripMenuItem.Click, TsEditCmd.Click
      EditParameter()
   End Sub

   Public Sub DeleteParameterToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles deleteParameterToolStripMenuItem.Click
      TsDeleteCmdClick(sender, e)
   End Sub

   Public Sub CopyParameterToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles copyParameterToolStripMenuItem.Click
      TsCopyCmdClick(sender, e)
   End Sub

   Private tFilter As TextMatchFilter

   Public Sub FilterTxtTextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FilterTxt.TextChanged

      ' A new filter is built on each keystroke, and LoadList applies it to the view.
      tFilter = New TextMatchFilter(folv, Me.FilterTxt.Text)

      LoadList()

   End Sub

   Public Sub ClearFiltCmdClick(ByVal sender As Object, ByVal e As EventArgs) Handles ClearFiltCmd.Click
      ' Clearing the text raises TextChanged, which rebuilds the filter and reloads the list.
      Me.FilterTxt.Text = ""
   End Sub

   Public Sub FolvKeyUp(sender As Object, e As KeyEventArgs) Handles folv.KeyUp
      If e.KeyData = Keys.Delete Then
         DeleteSelection()
      End If
   End Sub

   Private Sub DeleteSelection()
      If folv.SelectedObjects.Count = 0 Then
         Exit Sub
      End If

      ' Decides between naming the single parameter and giving a count in the confirmation text.
      Dim bSingle As Boolean = folv.SelectedObjects.Count = 1

      Dim sMessage As String = ""

      If bSingle Then
         sMessage = String.Format("Are you sure you want to delete {0}", DirectCast(Me.folv.SelectedObject, CANProcessorMessages.CANParameter).Name)
      Else
         sMessage = String.Format("Are you sure you want to delete {0} parameters", folv.SelectedObjects.Count)
      End If

      If IxbedorMessageFrm.Show(Me, "Delete Parameters", sMessage, IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO) = DialogResult.Yes Then
         ' Each selected row is matched by name against the processor's list and removed from
         ' there.
         For Each oSelected As CANProcessorMessages.CANParameter In folv.SelectedObjects


            For Each p As CANProcessorMessages.CANParameter In CANProcessorMessages.Instance().m_CANParameters
               If (oSelected.Name = p.Name) Then
                  'Check if we are a MUX parameter
                  Dim bDeal As Boolean = False
                  Dim bMultiplexed As Boolean = False

                  ' Looks for any other parameter that uses this one as its MUX index. If one is
                  ' found, it checks whether every parameter referring to it is also selected. One
                  ' that refers to it and is not selected sets bMultiplexed.
                  For i As Integer = 0 To CANProcessorMessages.Instance().m_CANParameters.Count - 1
                     If CANProcessorMessages.Instance().m_CANParameters(i).Name <> p.Name AndAlso CANProcessorMessages.Instance().m_CANParameters(i).MUXParameterRef = p.Name Then
                        'Deal will multiplexed signals
                        'Check if none of the multiplexed signals are in the selection

                        For Each ps As CANProcessorMessages.CANParameter In CANProcessorMessages.Instance().m_CANParameters
                           If ps.MUXParameterRef = p.Name Then
                              'we have found a MUX parameter, check if it's selected
                              Dim bDelete As Boolean = False
                              For Each oSelected1 As CANProcessorMessages.CANParameter In folv.SelectedObjects
                                 If oSelected1.Name = ps.Name Then
                                    bDelete = True
                                    Exit For
                                 End If
                              Next

                              If Not bDelete Then
                                 bMultiplexed = True
                              End If
                           End If
                        Next

                        bDeal = True
                        Exit For
                     End If
                  Next

                  ' A multiplexer index that still has unselected dependants needs a second
                  ' confirmation. Answering No skips only this parameter and goes on to the next
                  ' selected one.
                  If bDeal = True Then
                     If bMultiplexed Then
                        If IxbedorMessageFrm.Show(Me, "Delete Parameters", String.Format("The parameter {0} is used as a multiplexed index parameter. This will break the multiplexed link, are you sure you want to continue?", p.Name), IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO) <> DialogResult.Yes Then
                           Exit For
                        Else
                           CANProcessorMessages.Instance.RemoveCANParameter(p)
                           Exit For
                        End If
                     End If
                  End If

                  ' Exit For right after removal stops the enumeration of the list that was just
                  ' modified.
                  CANProcessorMessages.Instance.RemoveCANParameter(p)
                  Exit For
               End If
            Next

         Next

         LoadList()
         ' Clears the selection, since the removed objects are no longer in the list.
         folv.SelectedObjects = Nothing
      End If
   End Sub

   Public Sub TsImpDBCClick(ByVal sender As Object, ByVal e As EventArgs) Handles tsImpDBC.Click
      Try
         Dim dbcRd As New DBC_ReadWriter.DBCReadWriter()
         Dim openfile As OpenFileDialog = New OpenFileDialog()
         Dim bMerge As Boolean
         openfile.Filter = "DBC Files (*.dbc) |*.dbc"
         ' The last import folder is kept in the VB application settings under its own key,
         ' separate from the export folder.
         openfile.InitialDirectory = GetSetting("ZalvaTia", "Directories", "DBCInpDir", "C:\")

         If (openfile.ShowDialog() = DialogResult.OK) Then
            SaveSetting("ZalvaTia", "Directories", "DBCInpDir", System.IO.Path.GetDirectoryName(openfile.FileName))
            ' Reads with the system default ANSI encoding.
            dbcRd.ReadDBC(New System.IO.StreamReader(openfile.FileName, System.Text.Encoding.Default))

            ' Yes to the first question replaces everything, including all stored message details.
            ' Yes to the second merges with renaming. No to both leaves the setup unchanged.
            If IxbedorMessageFrm.Show(Me, "Import DBC file", "Do you want to create a new CAN Parameter setup", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO) = DialogResult.Yes Then
               CANProcessorMessages.Instance().m_CANParameters.Clear()
               m_dicMessageDetails.Clear()
            ElseIf IxbedorMessageFrm.Show(Me, "Import DBC file", "Do you want to merge new CAN Parameters", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO) = DialogResult.Yes Then
               bMerge = True
            Else
               ' Returns before LoadList, so the view is not refreshed.
               Exit Sub
            End If

            For Each Message As DBC_ReadWriter.Message In dbcRd.Messages
               For Each Signal As DBC_ReadWriter.Signal In Message.Signals
                  Dim cPar As New CANParameter()

                  cPar.MsgID = Message.MessageId

                  cPar.ExtenedID = Message.ExtendedID

                  cPar.Name = Signal.SignalName
                  cPar.Signed = Signal.Signed

                  ' Each DBC signal becomes one parameter, and its byte order maps to BIG_ENDIAN
                  ' or LITTLE_ENDIAN.
                  cPar.Type = CType(IIf(Signal.BigEndian, EndianType.BIG_ENDIAN, EndianType.LITTLE_ENDIAN), EndianType)

                  cPar.Len = Signal.Length
                  cPar.Position = Signal.StartBit
                  cPar.Offset = Signal.Offset
                  cPar.Gain = Signal.Gain
                  cPar.Min = Signal.Min
                  cPar.Max = Signal.Max
                  cPar.Unit = Signal.Unit

                  cPar.Format = ""

                  If bMerge Then
                     Dim sBase = cPar.Name
                     Dim j As Integer = 1

                     ' Scans the whole list again after each rename, so "Speed" clashing becomes
                     ' "Speed_1", and if that clashes too, "Speed_2". The GoTo jumps to the end of
                     ' the While body to start a new scan, and Exit While is reached only when a
                     ' scan finds no clash.
                     While (True)
                        For Each p As CANParameter In CANProcessorMessages.Instance().m_CANParameters
                           If (p.Name = cPar.Name) Then
                              cPar.Name = sBase & "_" & j.ToString()
                              j += 1
                              GoTo l1
                           End If
                        Next

                        Exit While
l1:
                     End While

                     CANProcessorMessages.Instance().m_CANParameters.Add(cPar)

                  Else
                     CANProcessorMessages.Instance().m_CANParameters.Add(cPar)
                  End If
               Next
               ' Node and message names from the DBC overwrite a stored detail with the same ID
               ' and width, or are added as a new one.
               Dim MD1 As MessageDetail = m_dicMessageDetails.FirstOrDefault(Function(md) md.Value.ExtendedID = Message.ExtendedID AndAlso md.Value.MessageID = Message.MessageId).Value
               If MD1 IsNot Nothing Then
                  MD1.NodeName = Message.Node
                  MD1.MessageName = Message.Name
               Else
                  Dim MD2 As MessageDetail = New MessageDetail()
                  MD2.NodeName = Message.Node
                  MD2.MessageName = Message.Name
                  MD2.MessageID = Message.MessageId
                  MD2.ExtendedID = Message.ExtendedID
                  m_dicMessageDetails.Add(MD2.GetSortKey(), MD2)
               End If

            Next Message
         End If
         LoadList()
      Catch ex As Exception
         DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)

         ' Signals added before the error stay in the list, and LoadList is skipped because it
         ' sits inside the Try.
         IxbedorMessageFrm.Show(Me, "Import DBC file", "The import encountered and error and has not completed. Please check your DBC and try again", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY)
      End Try
   End Sub

   Private Sub ExportDBCcmd_Click(sender As Object, e As EventArgs) Handles ExportDBCcmd.Click
      Try
      Dim dbcRd As New DBC_ReadWriter.DBCReadWriter()
      Dim lMsgIds As List(Of UInteger) = New List(Of UInteger)()
      Dim b As Boolean
      ' Collects each distinct message ID once, in the order it first appears. Extended IDs carry
      ' the top bit, so 0x100 standard and 0x100 extended stay separate: 0x100 and 0x80000100.
      For Each CP As CalnoLin.CANProcessorMessages.CANParameter In CalnoLin.CANProcessorMessages.Instance().m_CANParameters
         b = False
         For Each id As UInteger In lMsgIds
            If CP.ExtenedID Then
               If id = (CP.MsgID Or &H80000000UI) Then
                  b = True
                  Exit For
               End If
            ElseIf id = CP.MsgID Then
               b = True
               Exit For
            End If
         Next

         If Not b Then
            If (Not CP.ExtenedID) Then
               lMsgIds.Add(CP.MsgID)
            Else
               lMsgIds.Add(CP.MsgID Or &H80000000UI)
            End If
         End If
      Next CP

      For Each iMsgId As UInteger In lMsgIds
         Dim oDBCM As DBC_ReadWriter.Message = New DBC_ReadWriter.Message()

            Dim ExtendedId As Boolean = (iMsgId And &H80000000UI) <> 0
            ' Splits the packed value again. 0x8018FF00 gives an extended ID of 0x18FF00.
            Dim MsgID As Int32 = CType(iMsgId And &H7FFFFFFFUI, Int32)

            ' An ID with no stored detail (parameters added by hand) is written with empty names.
            Dim oMD = m_dicMessageDetails.FirstOrDefault(Function(md As KeyValuePair(Of UInteger, MessageDetail)) md.Value.ExtendedID = ExtendedId AndAlso md.Value.MessageID = MsgID).Value
            oDBCM.DLC = 8 'For now
            oDBCM.Node = If(oMD?.NodeName, "")
            oDBCM.Name = If(oMD?.MessageName, "")

            oDBCM.ExtendedID = ExtendedId
            oDBCM.MessageId = MsgID

            If oMD IsNot Nothing Then
               oDBCM.Name = oMD.MessageName
            End If
            dbcRd.Messages.Add(oDBCM)


            For Each CP As CalnoLin.CANProcessorMessages.CANParameter In CalnoLin.CANProcessorMessages.Instance().m_CANParameters
            Dim oDBCS = New DBC_ReadWriter.Signal()

            ' Only parameters with the same width and ID become signals of this message.
            If (CP.ExtenedID = oDBCM.ExtendedID) AndAlso (CP.MsgID = oDBCM.MessageId) Then
               If (CP.Type = EndianType.BIG_ENDIAN) Then
                  oDBCS.BigEndian = True
               Else
                  oDBCS.BigEndian = False
               End If

               oDBCS.Gain = CP.Gain
               oDBCS.Length = CP.Len
               oDBCS.Offset = CP.Offset
               oDBCS.SignalName = CP.Name
               oDBCS.Signed = CP.Signed
               oDBCS.StartBit = CP.Position

                  oDBCS.Min = CP.Min
                  oDBCS.Max = CP.Max
                  oDBCS.Unit = CP.Unit

               oDBCM.Signals.Add(oDBCS)
            End If
         Next
      Next iMsgId

      Dim saveFile As SaveFileDialog = New SaveFileDialog()
         saveFile.Filter = "DBC Files (*.dbc)|*.dbc"

         ' The export folder is remembered under "DBCDir", apart from the import folder.
         saveFile.InitialDirectory = GetSetting("ZalvaTia", "Directories", "DBCDir", "C:\")
      saveFile.OverwritePrompt = True
      If (saveFile.ShowDialog() = DialogResult.OK) Then
            SaveSetting("ZalvaTia", "Directories", "DBCDir", System.IO.Path.GetDirectoryName(saveFile.FileName))
            Dim sw As New System.IO.StreamWriter(saveFile.FileName)
         dbcRd.WriteDBC(sw)
         sw.Flush()
         sw.Close()
            sw.Dispose()

      End If
      saveFile.Dispose()

      ' The flag is read from the writer after the file step, and only triggers a warning. The
      ' file is written regardless.
      If (dbcRd.HasInvalidChars) Then
            IxbedorMessageFrm.Show(Me, "DBC Export Issue", "Some of the parameters exported had invalid characters. The names must only use 0-9, A-Z, a-z and _ only", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE)
         End If

      Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            IxbedorMessageFrm.Show(Me, "Error creating DBC", "The DBC file could not be generated with fault " & ex.Message, IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR)
      End Try
   End Sub

   ''' <summary>
   ''' Fills the list with the processor's CAN parameters, one row each, sorted by name and kept
   ''' to those matching the filter text. With Show Message Details checked the rows are grouped
   ''' by message: the header names the stored node and message, if any, then the ID width and the
   ''' ID, e.g. "Body Status 11 bit 0x100", which GroupClick reads back.
   ''' </summary>
   Public Sub LoadList()
      ' The single Name column is created on the first call only. Its GroupKeyGetter gives each
      ' row its message group.
      If folv.Columns.Count = 0 Then
         Dim col As New OLVColumn("Name", "Name")
         col.Width = 250
         col.GroupKeyGetter = AddressOf GroupHeader
         folv.Columns.Add(col)
      End If
      folv.ShowGroups = chkShowMessageDetails.Checked
      folv.ModelFilter = tFilter
      folv.UseFiltering = tFilter IsNot Nothing
      ' The view is bound to the processor's live list, and all rows are then sorted by the Name
      ' column.
      folv.SetObjects(CANProcessorMessages.Instance().m_CANParameters)
      folv.Sort("Name")
   End Sub

   Private Function GroupHeader(ByVal row As Object) As Object
      Dim p As CANParameter = CType(row, CANParameter)
      ' Found by ID and width, not by key: GroupClick changes a detail's ID in place.
      Dim oMD As MessageDetail = m_dicMessageDetails.Values.FirstOrDefault(Function(md) md.ExtendedID = p.ExtenedID AndAlso md.MessageID = p.MsgID)
      ' The ID is written in hex without leading zeros, so a standard ID of 160 gives "11 bit
      ' 0xA0". A row with no stored detail keeps just this text as its group.
      Dim sHeader As String = String.Format("{0} 0x{1:X}", IIf(p.ExtenedID, "29 bit", "11 bit"), p.MsgID)
      If oMD IsNot Nothing Then
         sHeader = oMD.NodeName & " " & oMD.MessageName & " " & sHeader
      End If
      Return sHeader
   End Function

   ''' <summary>
   ''' Switching the checkbox turns grouping on or off at once. GetPersistString saves its state.
   ''' </summary>
   Private Sub chkShowMessageDetails_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowMessageDetails.CheckedChanged
      LoadList()
   End Sub
End Class
