Imports System.IO
Imports System.Threading
Imports CalnoLin.CANProcessorMessages
Imports ZalviRio

''' <summary>
''' Converts a CAN log that CANRxWindow recorded into a CSV file with a column per chosen CAN
''' parameter; those marked Include In CSV Creation start ticked. Each logged frame that carries a
''' chosen parameter gives a row: the frame's time in seconds, as DataView reads it, then every
''' chosen parameter's latest value, decoded as CANParameter decodes a live frame. A column stays
''' empty until its parameter is first seen. The layout is the one DataView opens.
''' </summary>
Public Class CSVCreator

    Private m_CANParams As List(Of CANParameter)
    Private m_CurrentFile As String = ""
    Private m_SaveFileName As String = ""
    ''' <summary>
    ''' Set on the UI thread by Close and polled by the worker after every line.
    ''' </summary>
    Private m_Cancel As Boolean
    Private m_ThreadRunning As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The log to convert.
    ''' </summary>
    Public Property CurrentFile() As String
        Get
            Return m_CurrentFile
        End Get
        Set(ByVal value As String)
            m_CurrentFile = value
            FileLbl.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The CSV file written in full, or "" when none was.
    ''' </summary>
    Public ReadOnly Property SaveFileName() As String
        Get
            Return m_SaveFileName
        End Get
    End Property

    Public Sub LoadCANParams(ByVal CANParams As List(Of CANParameter))
        m_CANParams = CANParams
        ParamLst.Items.Clear()
        For Each p As CANParameter In CANParams
            ParamLst.Items.Add(p.Name, p.CSVCreation_Selected)
        Next
    End Sub

    Private Sub CreateCmd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CreateCmd.Click
        ' The list keeps the parameters' order, so a checked index is an index into m_CANParams.
        Dim chosen As New List(Of CANParameter)
        For Each i As Integer In ParamLst.CheckedIndices
            chosen.Add(m_CANParams(i))
        Next
        If chosen.Count = 0 Then
            IxbedorMessageFrm.Show(Me, "Convert Log File", "Select at least one parameter", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, 0)
            Return
        End If

        Dim sfd As New SaveFileDialog
        sfd.Filter = "CSV Files (*.csv)|*.csv|All Files (*.*)|*.*"
        sfd.InitialDirectory = Path.GetDirectoryName(m_CurrentFile)
        sfd.FileName = Path.GetFileNameWithoutExtension(m_CurrentFile) & ".csv"
        If sfd.ShowDialog(Me) <> DialogResult.OK Then Return

        Dim CSVFile As String = sfd.FileName
        CreateCmd.Enabled = False
        ParamLst.Enabled = False
        StatLbl.Text = "Creating " & Path.GetFileName(CSVFile)
        m_Cancel = False
        m_ThreadRunning = True
        Dim thread As New Thread(Sub() MakeCSVThread(CSVFile, chosen))
        thread.Start()
    End Sub

    Private Sub MakeCSVThread(ByVal CSVFile As String, ByVal Params As List(Of CANParameter))
        Dim done As Boolean = False
        Try
            done = WriteCSV(CSVFile, Params)
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        End Try
        Me.Invoke(New InvokeDelegate(Sub() FinishCSV(CSVFile, done)))
    End Sub

    ''' <summary>
    ''' Writes the CSV of Params from CurrentFile to CSVFile; False when Close stopped it part way.
    ''' </summary>
    Public Function WriteCSV(ByVal CSVFile As String, ByVal Params As List(Of CANParameter)) As Boolean
        Dim values(Params.Count - 1) As String
        Dim names(Params.Count - 1) As String
        For i As Integer = 0 To Params.Count - 1
            names(i) = Params(i).Name
        Next
        Using rdr As New StreamReader(m_CurrentFile), wrt As New StreamWriter(CSVFile)
            ' DataView skips this first line and takes the next as the column names.
            wrt.WriteLine("Ixbedor iFace CAN log " & Path.GetFileName(m_CurrentFile))
            wrt.WriteLine("Time s," & String.Join(",", names))
            Dim ID As UInt32
            Dim Extended As Boolean
            Dim Data(7) As Byte
            Dim Time As UInt32
            Dim count As Integer
            Dim line As String = rdr.ReadLine()
            While line IsNot Nothing AndAlso Not m_Cancel
                If ParseLogLine(line, ID, Extended, Data, Time) Then
                    Dim found As Boolean = False
                    For i As Integer = 0 To Params.Count - 1
                        If Params(i).MsgID = ID AndAlso Params(i).ExtenedID = Extended AndAlso Params(i).CheckMultiplexState(Data) Then
                            values(i) = Params(i).CalculateOutputValue(Data).ToString
                            found = True
                        End If
                    Next
                    If found Then wrt.WriteLine((Time / 1000.0).ToString & "," & String.Join(",", values))
                End If
                count += 1
                If count Mod 1000 = 0 AndAlso IsHandleCreated Then
                    Dim percent As Integer = CInt(rdr.BaseStream.Position * 100 \ Math.Max(1L, rdr.BaseStream.Length))
                    Me.BeginInvoke(New InvokeDelegate(Sub() CSVProg.Value = Math.Min(100, percent)))
                End If
                line = rdr.ReadLine()
            End While
        End Using
        Return Not m_Cancel
    End Function

    Private Sub FinishCSV(ByVal CSVFile As String, ByVal Done As Boolean)
        m_ThreadRunning = False
        CreateCmd.Enabled = True
        ParamLst.Enabled = True
        If Done Then
            m_SaveFileName = CSVFile
            CSVProg.Value = 100
            StatLbl.Text = "Created " & Path.GetFileName(CSVFile)
        Else
            CSVProg.Value = 0
            StatLbl.Text = If(m_Cancel, "Cancelled by user", "Unable to create " & Path.GetFileName(CSVFile))
        End If
    End Sub

    ''' <summary>
    ''' Reads one data line of the log table CANRxWindow writes, for example
    ''' "000001A0 | Rx  | STD  | 2   |                   01-FF | 0000012345 |". Header, border and
    ''' remote frame lines give False. Data is filled to eight bytes with zeros.
    ''' </summary>
    Private Shared Function ParseLogLine(ByVal Line As String, ByRef ID As UInt32, ByRef Extended As Boolean, ByVal Data() As Byte, ByRef Time As UInt32) As Boolean
        Dim fields() As String = Line.Split("|"c)
        If fields.Length < 6 Then Return False
        If Not UInt32.TryParse(fields(0).Trim, Globalization.NumberStyles.AllowHexSpecifier, Nothing, ID) Then Return False
        Select Case fields(2).Trim
            Case "STD"
                Extended = False
            Case "EXT"
                Extended = True
            Case Else
                Return False
        End Select
        If Not UInt32.TryParse(fields(5).Trim, Time) Then Return False
        Array.Clear(Data, 0, Data.Length)
        Dim bytes() As String = fields(4).Trim.Split(New Char() {"-"c}, StringSplitOptions.RemoveEmptyEntries)
        For i As Integer = 0 To Math.Min(bytes.Length, Data.Length) - 1
            If Not Byte.TryParse(bytes(i), Globalization.NumberStyles.AllowHexSpecifier, Nothing, Data(i)) Then Return False
        Next
        Return True
    End Function

    Private Sub CloseCmd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseCmd.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' While a conversion runs, closing only asks it to stop; the rows written so far stay.
    ''' </summary>
    Private Sub CSVCreator_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If m_ThreadRunning Then
            m_Cancel = True
            e.Cancel = True
        End If
    End Sub

End Class
