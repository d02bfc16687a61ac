' Partial class for a dockable window that shows and edits a configuration tree and holds the
' controls, timers and state behind it. The parameterless constructor is the live-connection path:
' it resets the status display, clears the connection lists when no comms link is found, and loads
' the text lookups. It then attaches handlers to three timers and to the shared
' available-connections update event. The constructor that takes a name is the file path: it
' builds FlashCfg from that name and marks the configuration as coming from a file.
Imports System.ComponentModel
Imports System.Threading
Imports System.Timers
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports CANBitMap.CanBitMap
Imports CANBitMap.Utilities
Imports ConfigText
Imports ExListBox.EXControls
Imports JCS.Components.NeroBar
Imports Multimedia
Imports ObjectListView

Imports CalnoLin
Imports CalnoLin.SD
Imports ZenroZa
Imports ZenroZa.HI_Tuning
Imports ZenroZa.SD
Imports ZenroZa.IxbedorConfig

''' <summary>
''' Class manages the display and modification of the config tree
''' 
''' </summary>
Partial Public Class ConfigReader
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    ''' <summary>
    ''' WithEvents lets methods of this partial class bind to these controls' events with Handles
    ''' clauses.
    ''' </summary>
    Private WithEvents toolStripButton2 As System.Windows.Forms.ToolStripButton
    Private WithEvents TsExpCANTx As System.Windows.Forms.ToolStripButton
    Private WithEvents toolStripButton1 As System.Windows.Forms.ToolStripButton
    Private WithEvents AvailConnsLst As System.Windows.Forms.ListBox
    Private WithEvents ProgTmr As System.Windows.Forms.Timer
    Private WithEvents pbIxbedorLogo As System.Windows.Forms.PictureBox
    Private WithEvents AllowSDChk As System.Windows.Forms.CheckBox
    Private WithEvents tsFlashCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents tshelp As System.Windows.Forms.ToolStripButton
    Private WithEvents CalNotesTxt As System.Windows.Forms.TextBox
    Private WithEvents CalNameTxt As System.Windows.Forms.TextBox
    Private WithEvents ProductSerialLbl As System.Windows.Forms.Label
    Private WithEvents clearToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents DeleteAllCmd As System.Windows.Forms.Button
    Private WithEvents SaveSingleCmd As System.Windows.Forms.Button
    Private WithEvents SaveAllCmd As System.Windows.Forms.Button
    Private WithEvents ClearMRAMCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents SaveMRAMcmd As System.Windows.Forms.ToolStripButton
    Private WithEvents toolStripButton3 As System.Windows.Forms.ToolStripButton
    Private WithEvents SaveAsCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents CANOutputExlv As EXListView
    Private WithEvents AddCANTxOpt As System.Windows.Forms.Button
    Private WithEvents CANTxRemOpt As System.Windows.Forms.Button
    Private WithEvents InputSrcExlV As EXListView
    Private WithEvents TsLiveSectcmd As System.Windows.Forms.ToolStripButton
    Private WithEvents LoadCalibCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents SaveCalibCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents tsSetSerialCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents TsDisconCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents UpdateTmr As System.Windows.Forms.Timer
    Friend WithEvents tsCalibrationHistory As System.Windows.Forms.ToolStripButton
    Private WithEvents toolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader

    Public WithEvents FlashCfg As ZenroZa.FlashConfig
    '
    'Public Properties
    Public WithEvents m_ofrmCalibrationHistory As CalibrationHistory
    Dim WithEvents m_ofrmBitFieldToolTip As BitFieldToolTip
    ''' <summary>
    ''' Plain wrapper over m_Reconnecting, with no side effects when it is set.
    ''' </summary>
    Public Property Reconnecting As Boolean
        Get
            Return m_Reconnecting
        End Get
        Set(value As Boolean)
            m_Reconnecting = value
        End Set
    End Property
    '
    'Private Declarations
    Private m_Reconnecting As Boolean
    ' starting a config reader while reconnecting to serial #
    Private m_Closing As Boolean = False
    Private m_SaveFileName As String = ""
    Private m_LogTimeChk As UInt32 = 0
    Private m_UseAutoNames As Boolean = False
    Private m_ConfigFromFile As Boolean = False
    Private m_CANOutputBasicMode As Boolean = True
    Private m_SDFileHandler As New SDFiles

    Private m_LoggerState As Logger_t = Logger_t.HIDE
    Private ConfigUpdates As New List(Of ConfigUpdate)
    Private m_ConfigUpdatesSync As New Object
    Private AvailableConns As New List(Of AvailableConns_t)
    Private nProg As New Progress
    Private nOrphans As New UnmatchedItems
    '
    'CalibrationSerialNumber management
    Private m_CalTmr As New System.Timers.Timer
    Private m_CalReadTries As Integer = 0
    Private m_CalRead As CalRead_T = CalRead_T.NONE
    '
    'Manage protected writes
    Private m_FPW As New FlashProtectedWrite
    Private m_CalWriter As New System.Timers.Timer
    '
    Dim m_InputSrcCmb As New EXComboBox
    Dim m_VariableCmb As New EXComboBox
    Dim m_loggerCmb As New EXComboBox
    Dim m_Delta As UInt32 = 0
    '
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        LoadLabelColours()
        ' Clearing the background image and using black text gives the status label a plain
        ' disconnected look until a connection changes it.
        TsStatusLbl.BackgroundImage = Nothing
        TsStatusLbl.ForeColor = Color.Black
        TsStatusLbl.Text = "Not Connected"

        ' Both constructors hide the calibration save button and turn SaveAsCmd into a plain
        ' "Save" button with the Save icon.
        SaveCalibCmd.Visible = False
        SaveAsCmd.Image = My.Resources.Save
        SaveAsCmd.Text = "Save"
        ' Taken after InitializeComponent, so it holds the designer size; the file constructor
        ' does not set it.
        m_FormSize = Size
        ' A device name of "None" means the CAN wrapper has no link, so both the visible list and
        ' the backing list are emptied, leaving no stale connections.
        If CANWrapper.Instance().DeviceName = "None" Then
            LoadStatusLbl.Text = "No comms link detected"
            AvailConnsLst.Items.Clear()
            AvailableConns.Clear()
        End If
        ' Seeds VB's Rnd generator from the system timer.
        Randomize()
        ShiftLogging.LoadShiftLogTxt()
        DisplayHelper.LoadTxtLookups(My.Forms.MainForm)
        tsCalLbl.Text = ""
        m_FPW.SyncTimer.AutoReset = False ' This boolean will cause the timer to able called only once.
        AddHandler m_FPW.SyncTimer.Elapsed, AddressOf HandleCalCommsTO
        ' The 250 ms one-shot timer has the form as its SynchronizingObject, so CalTimerTO runs on
        ' the UI thread and may touch controls directly.
        m_CalTmr.Interval = 250
        m_CalTmr.SynchronizingObject = Me
        m_CalTmr.AutoReset = False
        AddHandler m_CalTmr.Elapsed, AddressOf CalTimerTO
        ' m_CalWriter keeps the System.Timers defaults of 100 ms and AutoReset on, and it has no
        ' SynchronizingObject, so CalwrittenTO runs on a thread-pool thread.
        AddHandler m_CalWriter.Elapsed, AddressOf CalwrittenTO
        ' Subscribes to the shared connection-update event; this instance stays referenced by that
        ' event until the handler is removed.
        AddHandler AvailableConenctions.Instance.AvailableConnUpdate, AddressOf HandleConnection
    End Sub
    ''' <summary>
    ''' File-based constructor: it sets no status text and attaches none of the timer or connection
    ''' handlers that the other constructor wires.
    ''' </summary>
    Public Sub New(ByVal CalName As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        LoadLabelColours()
        SaveCalibCmd.Visible = False
        SaveAsCmd.Image = My.Resources.Save
        SaveAsCmd.Text = "Save"
        ' Passes this form along with the name, so FlashConfig can refer back to the window that
        ' owns it.
        FlashCfg = New ZenroZa.FlashConfig(CalName, Me)
        m_ConfigFromFile = True
    End Sub
End Class
