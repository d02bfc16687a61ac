Imports System.Globalization

''' <summary>
''' The APS production test's setup options. APSProdTest fills the properties, shows this as a
''' dialog and, on OK, reads them back and saves them in the registry for the next run. The CAN
''' IDs are named from the unit's side and edited in hex.
''' </summary>
Public Class APSProdSettings

    Public Sub New()
        InitializeComponent()

        AddRow("APS primary Tx ID (status) 0x", PrimaryTxTxt)
        AddRow("APS secondary Tx ID (version, S/N) 0x", SecondaryTxTxt)
        AddRow("APS primary Rx ID (control) 0x", PrimaryRxTxt)
        AddRow("Current Tx ID 0x", AmpsTxTxt)
        AddRow("Log directory", LogDirTxt)
        ' The browse button goes into column 2 of the row that AddRow has just added, so this call
        ' must directly follow the log directory row or the button lands beside a different field.
        SettingsTbl.Controls.Add(BrowseCmd, 2, SettingsTbl.RowCount - 1)
        AddRow("Max fill time (s)", MaxFillNum)
        AddRow("Duty cycle (%)", DutyPctNum)
        AddRow("Duty test length (min)", DutyLenNum)
        AddRow("Duty on pressure (bar)", DutyOnNum)
        AddRow("Duty off pressure (bar)", DutyOffNum)
        AddRow("Min temperature (°C)", TempMinNum)
        AddRow("Max temperature (°C)", TempMaxNum)
        AddRow("Unit serial number", SerNumLbl)
    End Sub

    ''' <summary>
    ''' Each call grows the table by one row and fills only that last row: the caption goes in
    ''' column 0 and the control in column 1. The on-screen order is therefore the call order in the
    ''' constructor. The left and right anchors let the control stretch with its column.
    ''' </summary>
    Private Sub AddRow(ByVal Caption As String, ByVal Ctrl As Control)
        Dim CaptionLbl As New Label With {.Text = Caption, .AutoSize = True, .Anchor = AnchorStyles.Left}
        Ctrl.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        SettingsTbl.RowCount += 1
        SettingsTbl.Controls.Add(CaptionLbl, 0, SettingsTbl.RowCount - 1)
        SettingsTbl.Controls.Add(Ctrl, 1, SettingsTbl.RowCount - 1)
    End Sub

    ''' <summary>
    ''' The getter throws on any text that is not bare hex, and OKCmd_Click checks for that before
    ''' the caller reads it back. The setter writes bare hex with no "0x" and no padding, so
    ''' &amp;H798 shows as "798", which parses back to the same value.
    ''' </summary>
    Public Property APSPrimaryTxID As UInt32
        Get
            Return UInt32.Parse(PrimaryTxTxt.Text, NumberStyles.HexNumber)
        End Get
        Set(ByVal value As UInt32)
            PrimaryTxTxt.Text = value.ToString("X")
        End Set
    End Property

    Public Property APSSecondaryTxID As UInt32
        Get
            Return UInt32.Parse(SecondaryTxTxt.Text, NumberStyles.HexNumber)
        End Get
        Set(ByVal value As UInt32)
            SecondaryTxTxt.Text = value.ToString("X")
        End Set
    End Property

    Public Property APSPrimaryRXID As UInt32
        Get
            Return UInt32.Parse(PrimaryRxTxt.Text, NumberStyles.HexNumber)
        End Get
        Set(ByVal value As UInt32)
            PrimaryRxTxt.Text = value.ToString("X")
        End Set
    End Property

    Public Property AmpsPrimaryTxID As UInt32
        Get
            Return UInt32.Parse(AmpsTxTxt.Text, NumberStyles.HexNumber)
        End Get
        Set(ByVal value As UInt32)
            AmpsTxTxt.Text = value.ToString("X")
        End Set
    End Property

    Public Property LogDirectory As String
        Get
            Return LogDirTxt.Text
        End Get
        Set(ByVal value As String)
            LogDirTxt.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Setting Value throws when the number is outside the control's Minimum to Maximum range. CInt
    ''' rounds half to even, so 2.5 would read back as 2.
    ''' </summary>
    Public Property MaxFillTime As Integer
        Get
            Return CInt(MaxFillNum.Value)
        End Get
        Set(ByVal value As Integer)
            MaxFillNum.Value = value
        End Set
    End Property

    Public Property DutyPercentage As Integer
        Get
            Return CInt(DutyPctNum.Value)
        End Get
        Set(ByVal value As Integer)
            DutyPctNum.Value = value
        End Set
    End Property

    Public Property DutyLengthMinutes As Integer
        Get
            Return CInt(DutyLenNum.Value)
        End Get
        Set(ByVal value As Integer)
            DutyLenNum.Value = value
        End Set
    End Property

    ''' <summary>
    ''' The Double goes through Decimal in both directions, and the setter throws if the value is
    ''' outside the control's range.
    ''' </summary>
    Public Property DutyOnPressure As Double
        Get
            Return CDbl(DutyOnNum.Value)
        End Get
        Set(ByVal value As Double)
            DutyOnNum.Value = CDec(value)
        End Set
    End Property

    Public Property DutyOffPressure As Double
        Get
            Return CDbl(DutyOffNum.Value)
        End Get
        Set(ByVal value As Double)
            DutyOffNum.Value = CDec(value)
        End Set
    End Property

    Public Property TemperatureMin As Double
        Get
            Return CDbl(TempMinNum.Value)
        End Get
        Set(ByVal value As Double)
            TempMinNum.Value = CDec(value)
        End Set
    End Property

    Public Property TemperatureMax As Double
        Get
            Return CDbl(TempMaxNum.Value)
        End Get
        Set(ByVal value As Double)
            TempMaxNum.Value = CDec(value)
        End Set
    End Property

    ''' <summary>
    ''' The serial number last reported by the unit, shown only; the log is named from it.
    ''' </summary>
    Public WriteOnly Property APSSerNum As Integer
        Set(ByVal value As Integer)
            ' D4 pads to four digits, so 42 shows as "0042", while 12345 shows in full.
            SerNumLbl.Text = value.ToString("D4")
        End Set
    End Property

    ''' <summary>
    ''' The dialog opens at the current text. Cancel leaves the text unchanged.
    ''' </summary>
    Private Sub BrowseCmd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseCmd.Click
        Using FolderDlg As New FolderBrowserDialog
            FolderDlg.SelectedPath = LogDirTxt.Text
            If FolderDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                LogDirTxt.Text = FolderDlg.SelectedPath
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The dialog only closes with OK when every ID is hex and a log directory is given.
    ''' </summary>
    Private Sub OKCmd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKCmd.Click
        ' ID only receives the TryParse result. The properties parse the text again when the
        ' caller reads them.
        Dim ID As UInt32
        For Each IDTxt As TextBox In New TextBox() {PrimaryTxTxt, SecondaryTxTxt, PrimaryRxTxt, AmpsTxTxt}
            ' HexNumber allows spaces at either end but no "0x" prefix, so " 798 " passes while
            ' "0x798" and an empty box fail. The check stops at the first bad box and moves focus
            ' there.
            If Not UInt32.TryParse(IDTxt.Text, NumberStyles.HexNumber, CultureInfo.InvariantCulture, ID) Then
                IxbedorMessageFrm.Show(Me, "Setup Options", "Enter each CAN ID in hex, for example 798", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
                IDTxt.Focus()
                Return
            End If
        Next
        ' Text that is only spaces counts as empty. Whether the directory exists is not checked.
        If LogDirTxt.Text.Trim = "" Then
            IxbedorMessageFrm.Show(Me, "Setup Options", "Enter a log directory", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
            Return
        End If
        ' Setting DialogResult closes the modal dialog with OK, which is the caller's signal to
        ' read the properties. Each failed check above returns first, so the dialog stays open.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
