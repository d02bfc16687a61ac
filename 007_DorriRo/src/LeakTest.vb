' Form that receives CAN messages from the shared CANWrapper instance, starts its timer once shown
' and unsubscribes on close.
Imports CalnoLin

Public Class LeakTest

	Sub New()

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		
		AddHandler CANWrapper.Instance.CANMessageRcvd, AddressOf Me.NewCANData
	End Sub
	
	Public Sub NewCANData(ByVal CANMsg As iFaceCANMsg, ByVal CANTime As UInt32)
		' Events can arrive off the UI thread; Invoke re-runs this method on the form's thread and
		' blocks until done.
		If InvokeRequired Then
			Dim cb As New NewCANDataDeleg(AddressOf NewCANData)
			Invoke(cb, New Object() {CANMsg, CANTime})
		End If
	End Sub
	
	Private Sub mmTimer_Tick(sender As System.Object, e As System.EventArgs) Handles mmTimer.Tick
		
	End Sub
	
	Private Sub LeakTest_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
		mmTimer.Start()
	End Sub
	
	Private Sub LeakTest_Closing(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		' Stops the singleton's event from holding and calling this form after it closes.
		RemoveHandler CANWrapper.Instance.CANMessageRcvd, AddressOf Me.NewCANData
	End Sub
	
	
	Private Delegate Sub NewCANDataDeleg(ByVal CANMsg As iFaceCANMsg, ByVal CANTime As UInt32)
End Class
