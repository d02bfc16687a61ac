' Shows a caller-supplied list of CAN message details in an editable list view, so the user can
' rename nodes and messages and untick messages to drop them. ListMessageDetails must be set
' before the form loads, because Load builds one row from each entry. OK reads each row back,
' finds its entry by ID and extended flag, and either copies the edited names into that entry or
' removes it from the shared list.
Imports ExListBox.EXControls
Imports System.Globalization

Public Class CANMsgExportDetails

    Public ListMessageDetails As List(Of CANMsgSelect.MessageDetail)

    Private Sub CANMsgExportDetails_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ExlvMessageDetails.Columns.Add(New EXColumnHeader("Message ID", 80))
        Dim ext As New EXBoolColumnHeader("Extended ID", My.Resources.OK16, My.Resources.Cancel16, 80)
        ext.Editable = False
        ExlvMessageDetails.Columns.Add(ext)
        ExlvMessageDetails.Columns.Add(New EXEditableColumnHeader("Node Name", 120))
        ExlvMessageDetails.Columns.Add(New EXEditableColumnHeader("Message Name", 120))
        Dim exp As New EXBoolColumnHeader("Export", My.Resources.OK16, My.Resources.Cancel16, 60)
        exp.Editable = True
        ExlvMessageDetails.Columns.Add(exp)

        ' An empty 20x20 image list is used only to make the details rows 20 pixels tall. It is
        ' disposed in FormClosed.
        Dim il As New ImageList()
        il.ImageSize = New System.Drawing.Size(20, 20)
        ExlvMessageDetails.SmallImageList = il

        For Each md As CANMsgSelect.MessageDetail In ListMessageDetails
            ' Standard IDs get three hex digits and extended IDs get eight, so ID 291 shows as
            ' 0x123 or as 0x00000123.
            Dim formatStr As String = IIf(md.ExtendedID, "X8", "X3").ToString()
            Dim item As New EXListViewItem("0x" + md.MessageID.ToString(formatStr))
            item.SubItems.Add(New EXBoolListViewSubItem(md.ExtendedID))
            item.SubItems().Add(md.NodeName)
            item.SubItems().Add(md.MessageName)
            item.SubItems().Add(New EXBoolListViewSubItem(True))
            ExlvMessageDetails.Items().Add(item)
        Next

    End Sub

    Private Sub OKCmd_Click(sender As Object, e As EventArgs) Handles OKCmd.Click

        'read the export values
        For i As Integer = 0 To ExlvMessageDetails.Items.Count() - 1
            Dim item As EXListViewItem = DirectCast(ExlvMessageDetails.Items(i), EXListViewItem)
            ' Removes the display prefix so the text parses as hex: "0x123" becomes "123", which
            ' parses to 291.
            Dim msgIDTxt As String = item.SubItems()(0).Text.ToLower.Replace("0x", "")
            Dim msgId As UInt32 = UInt32.Parse(msgIDTxt, NumberStyles.AllowHexSpecifier, CultureInfo.CurrentCulture)
            Dim ext As Boolean = DirectCast(item.SubItems()(1), EXBoolListViewSubItem).BoolValue
            Dim node As String = item.SubItems()(2).Text
            Dim msgName As String = item.SubItems()(3).Text
            Dim export As Boolean = DirectCast(item.SubItems()(4), EXBoolListViewSubItem).BoolValue

            ' Matching on both ID and extended flag keeps a standard and an extended message with
            ' the same number apart.
            Dim md As CANMsgSelect.MessageDetail = (From m As CANMsgSelect.MessageDetail In ListMessageDetails
                                                   Where m.ExtendedID = ext AndAlso m.MessageID = msgId).FirstOrDefault()
            If export Then
                md.NodeName = node
                md.MessageName = msgName
            Else
                ' Removing from the list here is allowed because the loop walks list view rows,
                ' not the list.
                ListMessageDetails.Remove(md)
            End If

        Next

        Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub CancelCmd_Click(sender As Object, e As EventArgs) Handles CancelCmd.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub CANMsgExportDetails_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' The list view is detached from the image list before disposal so it never holds a
        ' disposed image list.
        Dim il As ImageList = ExlvMessageDetails.SmallImageList
        ExlvMessageDetails.SmallImageList = Nothing
        If il IsNot Nothing Then il.Dispose()
    End Sub

End Class
