Imports CalnoLin
Imports ZalviRio

''' <summary>
''' The APS unit's window: its live readings and flags, decoded from the frames that APSProdTest
''' reads, on the CAN IDs that the production test's setup options keep (registry APS_CAN), and its
''' firmware flash through the CAN boot loader in APS mode. MainForm hands it the CAN frames.
''' </summary>
Public Class APSConfig

    Private Const _P_GAIN As Double = 0.05
    Private Const _T_OFFSET As Integer = -40
    Private Const _V_GAIN As Double = 0.1
    Private Const _C_GAIN As Double = 0.01
    Private Const _TIME_GAIN As Integer = 36
    ''' <summary>
    ''' Bits 0 to 7 of the error byte (data byte 6) and of the status byte (data byte 7).
    ''' </summary>
    Private Shared ReadOnly ErrorNames As String() = {"POOR", "TOOR", "VOOR", "PRIS", "PMAX", "TMAX", "OVRR", "CANR"}
    Private Shared ReadOnly StatusNames As String() = {"SYSERR", "SCTLON", "CANCTLON", "CANFAIL", "SCTLOFF", "CANCTLOFF", "CANCTL", "CANHVY"}

    Private m_StatusID As UInt32
    Private m_InfoID As UInt32
    Private m_ControlID As UInt32
    Private m_CurrentID As UInt32

    Private m_SysP As Double
    Private m_Volts As Double
    Private m_DiagCodes As Byte
    Private m_Temp As Integer
    Private m_OnTime As Integer
    Private m_ErrorField As Byte
    Private m_StatusField As Byte
    Private m_SWVer As Byte
    Private m_SerNum As Integer
    Private m_Curr As Double
    Private m_LastStatus As New Stopwatch

    Public Sub New()
        InitializeComponent()

        For Each Reading As String In New String() {"Pressure (bar)", "Voltage (V)", "Temperature (°C)", "Current (A)", "On time", "Diagnostic codes", "Errors", "Status", "SW version", "Serial number"}
            ReadingsLst.Items.Add(Reading).SubItems.Add("")
        Next
        LoadIDs()
    End Sub

    ''' <summary>
    ''' The same settings and defaults as APSProdTest, so both follow its setup options.
    ''' </summary>
    Private Sub LoadIDs()
        m_StatusID = UInt32.Parse(GetSetting("ZalvaTia", "APS_CAN", "CANRxSID1", "0x798").Replace("0x", ""), Globalization.NumberStyles.HexNumber)
        m_InfoID = UInt32.Parse(GetSetting("ZalvaTia", "APS_CAN", "CANRxSID2", "0x7A0").Replace("0x", ""), Globalization.NumberStyles.HexNumber)
        m_ControlID = UInt32.Parse(GetSetting("ZalvaTia", "APS_CAN", "CANTxSID", "0x799").Replace("0x", ""), Globalization.NumberStyles.HexNumber)
        m_CurrentID = UInt32.Parse(GetSetting("ZalvaTia", "APS_CAN", "CANRxSID3", "0x797").Replace("0x", ""), Globalization.NumberStyles.HexNumber)
        IDsLbl.Text = String.Format("Status 0x{0:X3}  Info 0x{1:X3}  Current 0x{2:X3}  Control 0x{3:X3}", m_StatusID, m_InfoID, m_CurrentID, m_ControlID)
    End Sub

    ''' <summary>
    ''' Runs on the CAN thread and only stores the values; UpdateTmr shows them.
    ''' </summary>
    Public Sub NewCANData(ByVal CANMsg As iFaceCANMsg, ByVal CANTime As UInt32)
        Try
            If CANMsg.ID = m_StatusID Then
                m_SysP = CANMsg.Data(0) * _P_GAIN
                m_Volts = CANMsg.Data(1) * _V_GAIN
                m_DiagCodes = CANMsg.Data(2)
                m_Temp = CANMsg.Data(3) + _T_OFFSET
                m_OnTime = (CANMsg.Data(5) + (CANMsg.Data(4) * 256)) * _TIME_GAIN
                m_ErrorField = CANMsg.Data(6)
                m_StatusField = CANMsg.Data(7)
                m_LastStatus.Restart()
            ElseIf CANMsg.ID = m_InfoID Then
                m_SWVer = CANMsg.Data(0)
                m_SerNum = CANMsg.Data(7) + (CANMsg.Data(6) * 256)
            ElseIf CANMsg.ID = m_CurrentID Then
                m_Curr = ((CANMsg.Data(0) * 256) + CANMsg.Data(1)) * _C_GAIN
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    Private Shared Function FlagNames(ByVal Field As Byte, ByVal Names As String()) As String
        Dim SetNames As New List(Of String)
        For Bit As Integer = 0 To 7
            If (Field And (1 << Bit)) <> 0 Then SetNames.Add(Names(Bit))
        Next
        Return If(SetNames.Count = 0, "None", String.Join(" ", SetNames))
    End Function

    ''' <summary>
    ''' Every 500 ms, as APSProdTest refreshes its labels. With no status frame for a second the
    ''' unit counts as silent, as BoostControlSetup counts its controller.
    ''' </summary>
    Private Sub UpdateTmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles UpdateTmr.Tick
        Dim Values As String() = {m_SysP.ToString("F2"), m_Volts.ToString("F1"), m_Temp.ToString, m_Curr.ToString("F2"),
                                  String.Format("{0:D2}:{1:D2}:{2:D2}", m_OnTime \ 3600, (m_OnTime Mod 3600) \ 60, m_OnTime Mod 60),
                                  "0x" & m_DiagCodes.ToString("X2"), FlagNames(m_ErrorField, ErrorNames), FlagNames(m_StatusField, StatusNames),
                                  m_SWVer.ToString("X2"), m_SerNum.ToString("D4")}
        For Idx As Integer = 0 To Values.Length - 1
            ReadingsLst.Items(Idx).SubItems(1).Text = Values(Idx)
        Next
        ReadingsLst.Items(6).ForeColor = If(m_ErrorField <> 0, Color.Red, SystemColors.WindowText)

        If m_LastStatus.IsRunning AndAlso m_LastStatus.ElapsedMilliseconds < 1000 Then
            CommsLbl.Text = "Comms OK"
            CommsLbl.BackColor = Color.Green
        Else
            CommsLbl.Text = "No Comms"
            CommsLbl.BackColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' In APS mode the boot loader sends its reset on the unit's control ID, then flashes on its
    ''' own IDs.
    ''' </summary>
    Private Sub FlashCmd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FlashCmd.Click
        LoadIDs()
        Dim Loader As New CANBootLoader("IGNORE")
        Loader.Text = "APS boot loader"
        Loader.ControllerName = "APS"
        Loader.CANRxID = m_ControlID
        Loader.IsAPS = True
        Loader.IsAnalyser = False
        Loader.IsFlashCfg = False
        Loader.USBDirect = False
        If Control.ModifierKeys = Keys.Control Then
            Loader.AllFiles = True
        End If
        Loader.ShowDialog(Me)
    End Sub

    Private Sub APSConfig_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        RemoveHandler CANWrapper.Instance.CANMessageRcvd, AddressOf NewCANData
        UpdateTmr.Stop()
    End Sub
End Class
