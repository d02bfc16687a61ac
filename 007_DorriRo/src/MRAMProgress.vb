Imports System.Threading
Imports CalnoLin

Public Class MRAMProgress

    Private m_ProgTxt As String = "Downloading"
    Private m_AutoCloseTmr As New System.Timers.Timer(10000)
    Private m_Cancelled As Boolean = False
    Public Sub New
        MyBase.New
    
        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        Me.InitializeComponent
    
        'Default the progress maximum to 100 (percent)
        myPB1.MaxValue = 100

        ' Disable until mram or sd load has started so that the user can't cancel CAN transfer
        CancelCmd.Enabled = False

        'This simply acts as an inactivity counter; once the interval elapses without
        'progress the form is closed.
        AddHandler m_AutoCloseTmr.Elapsed, AddressOf TimerProc
        m_AutoCloseTmr.Interval = 20000
        ' One-shot: the timer fires once unless SetProgress enables it again.
        m_AutoCloseTmr.AutoReset = False
        m_AutoCloseTmr.Enabled = True
    End Sub

    ''' <summary>
    ''' Switches the bar from percent to byte counts and only now allows cancelling, once the
    ''' transfer size is known.
    ''' </summary>
    Sub SetMaxSize(ByVal Size As Integer)
        myPB1.MaxValue = Size
        SetLabelTxt("Downloading SD log please wait....")
        CancelCmd.Enabled = True
    End Sub

    Sub SetLabelTxt(ByVal Txt As String)
        label1.Text = Txt
    End Sub

    Sub SetProgTxt(ByVal Txt As String)
        m_ProgTxt = Txt
    End Sub

    Property Cancelled() As Boolean
        Set(ByVal value As Boolean)
            m_Cancelled = value
        End Set
        Get
            Return m_Cancelled
        End Get
    End Property

    Delegate Sub Progressdeleg(ByVal Prog As Integer)
    Sub SetProgress(ByVal Progress As Integer)

        ' Progress can arrive from another thread; Invoke runs this on the UI thread and blocks
        ' the caller until it finishes.
        If Me.InvokeRequired Then
            Dim d As New Progressdeleg(AddressOf SetProgress)
            Me.Invoke(d, New Object() {Progress})
        Else
            Try

                ' Reset inactivity counter
                m_AutoCloseTmr.Interval = 5000
                m_AutoCloseTmr.AutoReset = False
                m_AutoCloseTmr.Enabled = True

                myPB1.Value = Progress

                ' A maximum of exactly 100 is read as percent mode, so only other maxima show
                ' sizes.
                If myPB1.MaxValue <> 100 Then
                    ' Example: Progress 3072 with MaxValue 204800 shows "Downloading 3KB of
                    ' 200KB".
                    StatLbl.Text = m_ProgTxt & " " & (Progress \ 1024) & "KB" & " of " & (myPB1.MaxValue / 1024) & "KB"
                    ' Closing needs an exact match with the maximum; otherwise the inactivity
                    ' timer closes the form.
                    If Progress = myPB1.MaxValue Then
                        Me.Close()
                    End If
                Else
                    StatLbl.Text = ""
                    If Progress = 100 Then
                        Me.Close()
                    End If
                End If

            Catch ex As Exception
                Call ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
                Me.Close()
            End Try
        End If
    End Sub

    Private Sub MRAMProgressFormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' The inactivity timer must not fire on the closed form.
        m_AutoCloseTmr.Enabled = False
    End Sub

    Sub CancelCmdClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CANWrapper.Instance().Cancel()
        ' Stops further progress callbacks reaching the form once it is closing.
        RemoveHandler CANWrapper.Instance.MRAMDownloadProgress, AddressOf SetProgress
        'Cancel inactivity time
        m_AutoCloseTmr.Enabled = False
        m_AutoCloseTmr.Dispose()
        ' Set the cancel flag
        m_Cancelled = True
        ' Close the form
        Me.Close()
    End Sub

    Private Sub TimerProc(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        ' close form after inactivity raised
        If Me IsNot Nothing Then
            RemoveHandler CANWrapper.Instance.MRAMDownloadProgress, AddressOf SetProgress
            m_AutoCloseTmr.Enabled = False
            m_AutoCloseTmr.Dispose()
            'must close by Invoke because the timer elapses on a separate thread
            Dim asyncMeClose As MethodInvoker = Sub()
                                                    Me.Close()
                                                End Sub
            Me.Invoke(asyncMeClose)

        End If
    End Sub

End Class
