' Gathers communication strings from any thread into a locked buffer and shows them in a list on
' the form every 100 ms. AddCommsString finds the open monitor among the application's open forms
' and buffers an item stamped with the tick count. The timer handler empties that buffer into the
' list, newest first. The shared lock object keeps the two from touching the buffer at the same
' time.
Imports ZalviRio

Public Class CommsMonitor
    Dim dispTmr As New System.Timers.Timer
    Private m_ColSync As New Object
    Private m_Col As New Collection


    Public Sub New()
        InitializeComponent()

        TopMost = True
        dispTmr.AutoReset = True
        dispTmr.Interval = 100
        dispTmr.Enabled = True
        ' The timer raises Elapsed on the form's own thread, so handleTmr can change the list
        ' control directly.
        dispTmr.SynchronizingObject = Me
        AddHandler dispTmr.Elapsed, AddressOf handleTmr
    End Sub

    Public Overloads Sub Show(ByVal dockPanel As WeifenLuo.WinFormsUI.Docking.DockPanel, ByVal dockState As WeifenLuo.WinFormsUI.Docking.DockState, ByVal floatWindowSize As System.Drawing.Size)
        MyBase.Show(dockPanel, dockState)

        'If the dock handler is a float pane (is floating) creates the float pane if required
        If DockHandler.FloatPane Is Nothing Then
            DockHandler.FloatPane = dockPanel.DockPaneFactory.CreateDockPane(Me, WeifenLuo.WinFormsUI.Docking.DockState.Float, False)
            DockHandler.FloatPane.FloatWindow.StartPosition = FormStartPosition.Manual
        End If

        DockHandler.FloatPane.FloatWindow.Size = floatWindowSize
    End Sub

    Public Shared Sub AddCommsString(ByVal CommsString As String)
        Try
            Dim RetFrom As CommsMonitor = Nothing
            ' Returns quietly when no monitor is open, so any strings sent at that time are
            ' dropped.
            If Not GetInstance(RetFrom) Then Return

            Dim entry As New ListViewItem()
            entry.Text = System.Environment.TickCount.ToString()
            entry.SubItems.Add(CommsString)
            SyncLock RetFrom.m_ColSync
                RetFrom.m_Col.Add(entry)
            End SyncLock

        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        dispTmr.Stop()
        ' Stopping and unhooking before disposing keeps further ticks away from a closed form.
        RemoveHandler dispTmr.Elapsed, AddressOf handleTmr
        dispTmr.Dispose()
        MyBase.OnFormClosed(e)
    End Sub

    Private Shared Function GetInstance(ByRef RetFrom As CommsMonitor) As Boolean
        ' When several monitors are open, the first one found gets the string.
        For Each openForm As Form In Application.OpenForms
            If TypeOf (openForm) Is CommsMonitor Then
                RetFrom = CType(openForm, CommsMonitor)
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub handleTmr(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            Dim RetFrom As CommsMonitor = Nothing
            If Not GetInstance(RetFrom) Then Return

            SyncLock m_ColSync
                For Each Ind As ListViewItem In m_Col
                    ' Each insert goes to index 0, so if A and then B were buffered, B ends up
                    ' above A.
                    ComsLst.Items.Insert(0, Ind)
                Next
                ' The buffer is cleared while the lock is held, so no string added during the
                ' drain is lost.
                m_Col.Clear()
            End SyncLock
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            ComsLst.Items.Clear()
        End Try
        'Note, throwing exceptions here will make life difficult, this is an explicit "catch all"
    End Sub
End Class
