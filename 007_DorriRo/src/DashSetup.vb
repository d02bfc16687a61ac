Imports CalnoLin
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' Lists the dash units on the bus, as AvailableConenctions hears them announce themselves, and
''' opens a calibration window connected to the chosen one; the dash's setup is its calibration.
''' </summary>
Public Class DashSetup

    ''' <summary>
    ''' The unit type that AvailableConenctions names "DDU" and shows with the Dash image.
    ''' </summary>
    Private Const _DASH_TYPE_ID As Integer = 1

    Public Sub New()
        InitializeComponent()
        AddHandler AvailableConenctions.Instance.AvailableConnUpdate, AddressOf HandleConnection
        AddHandler CANWrapper.Instance.CANMessageRcvd, AddressOf NewCANData
    End Sub

    ''' <summary>
    ''' Units announce themselves with "Shift" in bytes 0-4 and their type in byte 6. A dash's
    ''' announcement is registered here as ConfigReader registers it, so dashes are listed with no
    ''' calibration window open.
    ''' </summary>
    Private Sub NewCANData(ByVal CANMsg As iFaceCANMsg, ByVal CANTime As UInt32)
        If BitConverter.ToString(CANMsg.Data, 0, 5) = "53-68-69-66-74" AndAlso CANMsg.Data(6) = _DASH_TYPE_ID Then
            AvailableConenctions.Instance.AddConnection(_DASH_TYPE_ID, CInt(CANMsg.ID))
        End If
    End Sub

    ''' <summary>
    ''' Raised every 2 s off the UI thread with a copy of the list.
    ''' </summary>
    Private Sub HandleConnection(ByVal AvailableConns As List(Of ConnType))
        Dim Names As New List(Of String)
        For Each Conn As ConnType In AvailableConns.ToArray
            If Conn.TypeId = _DASH_TYPE_ID Then Names.Add(Conn.Name)
        Next
        If IsHandleCreated AndAlso Not IsDisposed Then BeginInvoke(Sub() ShowDashes(Names))
    End Sub

    Private Sub ShowDashes(ByVal Names As List(Of String))
        Dim Selected As String = If(DashLst.SelectedItem Is Nothing, "", DashLst.SelectedItem.ToString)
        DashLst.BeginUpdate()
        DashLst.Items.Clear()
        For Each Name As String In Names
            DashLst.Items.Add(Name)
        Next
        DashLst.SelectedItem = Selected
        DashLst.EndUpdate()
        StatusLbl.Text = If(Names.Count = 0, "No dash found on the bus", Names.Count.ToString & " dash(es) found")
        ConfigureCmd.Enabled = DashLst.SelectedItem IsNot Nothing
    End Sub

    Private Sub DashLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DashLst.SelectedIndexChanged
        ConfigureCmd.Enabled = DashLst.SelectedItem IsNot Nothing
    End Sub

    ''' <summary>
    ''' A calibration window already showing this dash is brought forward; otherwise one is opened
    ''' as the main window opens it, and connected to the dash.
    ''' </summary>
    Private Sub ConfigureCmd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ConfigureCmd.Click, DashLst.DoubleClick
        If DashLst.SelectedItem Is Nothing Then Return
        Dim DashName As String = DashLst.SelectedItem.ToString

        For Each Content As IDockContent In DockPanel.Contents
            If TypeOf Content Is ConfigReader AndAlso CType(Content, ConfigReader).Text = DashName Then
                CType(Content, ConfigReader).Show(DockPanel)
                Return
            End If
        Next

        Dim Calib As New ConfigReader
        Calib.Text = "Calibration"
        AddHandler CANWrapper.Instance.CANMessageRcvd, AddressOf Calib.NewCANData
        Calib.Show(DockPanel, DockState.Document)
        Calib.DoConnectToCalibration(DashName)
    End Sub

    Private Sub DashSetup_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        RemoveHandler AvailableConenctions.Instance.AvailableConnUpdate, AddressOf HandleConnection
        RemoveHandler CANWrapper.Instance.CANMessageRcvd, AddressOf NewCANData
    End Sub
End Class
