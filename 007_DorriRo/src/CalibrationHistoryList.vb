' A window that lists the calibration history files found on disk and lets the user narrow the
' list with typed text, open one entry in a CalibrationHistory dialog, or permanently delete
' entries. LoadList rebuilds the whole list from the folder each time; it runs at construction,
' after any delete attempt and on every change of the filter text. The filter is kept in tFilter
' between those calls. View and delete act on the current selection, and view requires exactly one
' entry.
Imports BrightIdeasSoftware

Public Class CalibrationHistoryList
	''' <summary>
	''' One row per file; the first three text properties are bound to the columns by the property
	''' names given to each OLVColumn, and FilePath stays hidden but is what view and delete use.
	''' </summary>
	Private Class CalHistoryItem
		Public Property ID As Int32
		Public Property ModuleType As String
		Public Property SerialNumber As String
		Public Property LastModified As String
		Public Property FilePath As String
	End Class
	''' <summary>
	''' Holds the last opened dialog so it can be disposed before the next one is created.
	''' </summary>
	Public m_ofrmCalibrationHistory As CalibrationHistory
	''' <summary>
	''' Nothing until the filter text first changes, so LoadList shows all rows with filtering off.
	''' </summary>
	Private tFilter As BrightIdeasSoftware.TextMatchFilter

	Public Sub New()

		' This call is required by the designer.
		InitializeComponent()
		LoadList()
	End Sub
	''' <summary>
	''' Lists the saved history files: one "ProductName_SerialNumber.sch" per unit, in the CalHistory
	''' folder beside the program, as FlashConfig.GetSaveHistoryFilePath names them. The filter
	''' typed above the list applies.
	''' </summary>
	Private Sub LoadList()
		' LoadList runs many times, so the columns are added only on the first call.
		If folvModuleList.Columns.Count = 0 Then
			folvModuleList.Columns.AddRange(New ColumnHeader() {New OLVColumn("Module", "ModuleType"), New OLVColumn("Serial Number", "SerialNumber"), New OLVColumn("Last Modified", "LastModified")})
		End If
		Dim Items As New List(Of CalHistoryItem)
		Dim HistoryDir As String = IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), "CalHistory")
		' A missing folder gives an empty list rather than an error.
		If IO.Directory.Exists(HistoryDir) Then
			For Each FileName As String In IO.Directory.GetFiles(HistoryDir, "*.sch")
				Dim Name As String = IO.Path.GetFileNameWithoutExtension(FileName)
				' The name splits at the last underscore, so "A_B_42" gives module "A_B" and
				' serial "42"; a name with no underscore becomes the module, with an empty serial.
				Dim Sep As Integer = Name.LastIndexOf("_"c)
				Dim Item As New CalHistoryItem
				' The number is a 1-based position in file enumeration order and is reassigned on
				' every reload.
				Item.ID = Items.Count + 1
				Item.ModuleType = If(Sep < 0, Name, Name.Substring(0, Sep))
				Item.SerialNumber = If(Sep < 0, "", Name.Substring(Sep + 1))
				' Year first and zero-padded, so the column's text sorts in time order.
				Item.LastModified = IO.File.GetLastWriteTime(FileName).ToString("yyyy/MM/dd HH:mm:ss")
				Item.FilePath = FileName
				Items.Add(Item)
			Next
		End If
		' The filter is set before the objects so the new rows appear already filtered.
		folvModuleList.ModelFilter = tFilter
		folvModuleList.UseFiltering = tFilter IsNot Nothing
		folvModuleList.SetObjects(Items)
	End Sub
	Private Function IDGetter(ByVal x As Object) As Object
		Return 1944
	End Function
	Private Sub ViewSelection()
		Dim selectedItem As CalHistoryItem
		If folvModuleList.SelectedObjects.Count = 1 Then
			selectedItem = DirectCast(folvModuleList.SelectedObject, CalHistoryItem)
			Dim ofc As New ZenroZa.FlashConfig()
			' The entry's unit, so that history imported in the window goes into the file it shows.
			ofc.m_Hdr.ProductName = selectedItem.ModuleType : ofc.m_Hdr.SerialNum = selectedItem.SerialNumber
			' Disposing the previous dialog keeps only one instance alive.
			If m_ofrmCalibrationHistory IsNot Nothing Then m_ofrmCalibrationHistory.Dispose()
			m_ofrmCalibrationHistory = New CalibrationHistory(selectedItem.FilePath, ofc, False)
			m_ofrmCalibrationHistory.ShowDialog(Me)
		ElseIf folvModuleList.SelectedObjects.Count < 1 Then
			IxbedorMessageFrm.Show(Me, "Calibration History", "Select an entry to view", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE, 0)
		ElseIf folvModuleList.SelectedObjects.Count > 1 Then
			IxbedorMessageFrm.Show(Me, "Calibration History", "Only one entry must be selected for viewing", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE, 0)
		End If

	End Sub
	Private Sub DeleteSelection()
		Dim selectedItem As CalHistoryItem

		If folvModuleList.SelectedObjects.Count = 1 Then
			' Answering No leaves the method before the reload, so the list and selection stay as
			' they were.
			If IxbedorMessageFrm.Show(Me, "Calibration History", String.Format("Are you sure you want to delete {0} Serial Number: {1}?", DirectCast(folvModuleList.SelectedObject, CalHistoryItem).ModuleType, DirectCast(folvModuleList.SelectedObject, CalHistoryItem).SerialNumber), IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = Windows.Forms.DialogResult.Yes Then
				selectedItem = DirectCast(folvModuleList.SelectedObject, CalHistoryItem)
				' The file bypasses the Recycle Bin, and only errors raise a dialog.
				My.Computer.FileSystem.DeleteFile(selectedItem.FilePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
			Else
				Exit Sub
			End If
		ElseIf folvModuleList.SelectedObjects.Count > 1 Then
			If IxbedorMessageFrm.Show(Me, "Calibration History", String.Format("Are you sure you want to delete all {0} history entries?", folvModuleList.SelectedObjects.Count), IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = Windows.Forms.DialogResult.Yes Then
				For Each spSelected In folvModuleList.SelectedObjects
					selectedItem = DirectCast(spSelected, CalHistoryItem)
					My.Computer.FileSystem.DeleteFile(selectedItem.FilePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
				Next
			Else
				Exit Sub
			End If
		ElseIf folvModuleList.SelectedObjects.Count < 1 Then
			IxbedorMessageFrm.Show(Me, "Calibration History", "Select an entry to delete", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE, 0)
		End If
		' Reached after a delete and also after the "Select an entry" message, so the list is
		' reread from disk in either case.
		LoadList()
		folvModuleList.SelectedObjects = Nothing
	End Sub
	Private Sub tsViewHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsViewHistory.Click
		ViewSelection()
	End Sub
	Public Sub tsDeleteHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsDeleteHistory.Click
		DeleteSelection()
	End Sub
	Public Sub TVDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles folvModuleList.DoubleClick
		ViewSelection()
	End Sub
	Public Sub ViewHistoryToolStripMenuItemClick(sender As Object, e As EventArgs) Handles ViewHistoryToolStripMenuItem.Click
		ViewSelection()
	End Sub
	Public Sub DeleteHistoryToolStripMenuItemClick(sender As Object, e As EventArgs) Handles DeleteHistoryToolStripMenuItem.Click
		DeleteSelection()
	End Sub
	Public Sub FolvKeyUp(sender As Object, e As KeyEventArgs) Handles folvModuleList.KeyUp
		' KeyData includes modifier keys, so Shift+Delete or Ctrl+Delete does not match.
		If e.KeyData = Keys.Delete Then
			DeleteSelection()
		End If
	End Sub
	Public Sub FilterTxtTextChanged(sender As Object, e As EventArgs) Handles FilterTxt.TextChanged
		' Each keystroke builds a new filter and rereads the folder.
		tFilter = New TextMatchFilter(folvModuleList, FilterTxt.Text)
		LoadList()
	End Sub
	Public Sub ClearFiltCmdClick(sender As Object, e As EventArgs) Handles ClearFiltCmd.Click
		' Setting the text raises TextChanged, which installs a filter with empty text and reloads
		' the list.
		FilterTxt.Text = ""
	End Sub
End Class
