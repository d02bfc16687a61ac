' A dialog for picking a CAN parameter by name from the shared CANProcessorMessages instance. It
' narrows the list with a case-insensitive substring filter and exposes the highlighted name
' through SelectedName. The caller reads that name after the dialog closes with DialogResult.OK. A
' new parameter can also be described, registered, pushed to an open CANMsgSelect panel and
' selected here.
Imports CalnoLin
Imports CalnoLin.CANProcessorMessages
Imports WeifenLuo.WinFormsUI.Docking


Public Partial Class CANParamLookup

    Public ReadOnly Property SelectedName As String
        Get
            ' With no item highlighted the property returns an empty string rather than Nothing.
            If CANParamLst.SelectedItem IsNot Nothing Then
                Return CANParamLst.SelectedItem.ToString()
            Else
                Return ""
            End If
        End Get
    End Property


    Public Sub New()
        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        Me.InitializeComponent()
    End Sub

    Sub FilterTxtTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            ' Clearing first makes each keystroke rebuild from the full parameter set, so deleting
            ' filter text widens the list again; an empty filter matches every name.
            Me.CANParamLst.Items.Clear()

            Dim cpm As CANProcessorMessages = CANProcessorMessages.Instance()

            For Each cp As CANParameter In cpm.m_CANParameters
                If cp.Name.ToLower().Contains(Me.FilterTxt.Text.ToLower()) Then
                    Me.CANParamLst.Items.Add(cp.Name)
                End If
           Next
            ' Turning Sorted on after filling sorts the items already added.
            Me.CANParamLst.Sorted = True
        Catch
        End Try
    End Sub

    Sub CANParamLookupShown(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cpm As CANProcessorMessages = CANProcessorMessages.Instance()

        ' The list is filled only when the form first appears, without clearing, since it starts
        ' empty.
        For Each cp As CANParameter In cpm.m_CANParameters
            CANParamLst.Items.Add(cp.Name)
        Next
        Me.CANParamLst.Sorted = True
    End Sub

    Sub OKCmdClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Setting DialogResult on a modally shown form closes it.
        Me.DialogResult = DialogResult.OK
    End Sub

    Sub CancelCmdClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Sub AddNewParamCmdClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cd As New CANMessageDescribe
        Dim cpm As CANProcessorMessages = CANProcessorMessages.Instance()
        Dim cp As CANParameter

        If cd.ShowDialog(Me.ParentForm) = DialogResult.OK Then
            cp = cd.CANParam

            cpm.AddNewCANParameter(cp)

            If cp IsNot Nothing Then
                'Force a refresh on the canmsgselect if it's open
                For Each dc As DockContent In MainForm.MainDock.Contents
                    ' Only the first CANMsgSelect found among the docked contents is updated.
                    If TypeOf dc Is CANMsgSelect Then
                        CType(dc, CANMsgSelect).AddCP(cp)
                        CType(dc, CANMsgSelect).LoadList()
                        Exit For
                    End If
                Next

                'Refresh the list
                Me.CANParamLst.Items.Clear()

                For Each c As CANParameter In cpm.m_CANParameters
                    CANParamLst.Items.Add(c.Name)
                Next
                Me.CANParamLst.Sorted = True

                'find the added
                For i As Integer = 0 To CANParamLst.Items.Count - 1
                    If CANParamLst.Items.Item(i) Is cp.Name Then
                        ' The loop does not stop at a match, so the last matching index stays
                        ' selected.
                        CANParamLst.SelectedIndex = i
                    End If
                Next
            End If
        End If
        ' Forms shown with ShowDialog are not disposed on close, so the describe dialog is
        ' released here.
        cd.Dispose()

    End Sub

End Class
