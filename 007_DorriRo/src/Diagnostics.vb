Imports ZalviRio

''' <summary>
''' Shows the debug log's recent events (DebugLog.GetRollingHistory, newest first) while the program
''' runs. It opens from the hidden Help item beside CommsMonitor and reads the history again every
''' second.
''' </summary>
Public Class Diagnostics
    Private m_History As New List(Of DebugLog.DebugEventLog)

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Same as CommsMonitor.Show: the float pane is made up front so its size can be set.
    ''' </summary>
    Public Overloads Sub Show(ByVal dockPanel As WeifenLuo.WinFormsUI.Docking.DockPanel, ByVal dockState As WeifenLuo.WinFormsUI.Docking.DockState, ByVal floatWindowSize As System.Drawing.Size)
        MyBase.Show(dockPanel, dockState)

        If DockHandler.FloatPane Is Nothing Then
            DockHandler.FloatPane = dockPanel.DockPaneFactory.CreateDockPane(Me, WeifenLuo.WinFormsUI.Docking.DockState.Float, False)
            DockHandler.FloatPane.FloatWindow.StartPosition = FormStartPosition.Manual
        End If

        DockHandler.FloatPane.FloatWindow.Size = floatWindowSize
    End Sub

    Private Sub RefreshTmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshTmr.Tick
        Try
            Dim History As List(Of DebugLog.DebugEventLog) = DebugLog.Instance.GetRollingHistory()
            ' The list is only redrawn when the newest event or the count has changed.
            If History.Count = m_History.Count AndAlso (History.Count = 0 OrElse History(0).DateTime = m_History(0).DateTime) Then Return
            m_History = History
            LogLst.VirtualListSize = m_History.Count
            LogLst.Invalidate()
            CountLbl.Text = m_History.Count.ToString & " events"
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    Private Sub LogLst_RetrieveVirtualItem(ByVal sender As Object, ByVal e As RetrieveVirtualItemEventArgs) Handles LogLst.RetrieveVirtualItem
        Dim Evt As DebugLog.DebugEventLog = m_History(e.ItemIndex)
        e.Item = New ListViewItem(New String() {Evt.DateTime.ToString("HH:mm:ss.fff"), Evt.EventType.ToString, Evt.Application, Evt.Location, Evt.Description})
        If Evt.EventType = DebugLog.enumDebugEventType.Error Then
            e.Item.ForeColor = Color.Red
        ElseIf Evt.EventType = DebugLog.enumDebugEventType.Warning Then
            e.Item.ForeColor = Color.DarkOrange
        End If
    End Sub
End Class
