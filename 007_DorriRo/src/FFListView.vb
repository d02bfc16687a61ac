''' <summary>
''' A ListView that paints through a back buffer, so the virtual lists of CANRxWindow and
''' CommsMonitor do not flicker when they are refreshed several times a second.
''' </summary>
Public Class FFListView
    Inherits ListView

    Public Sub New()
        Me.DoubleBuffered = True
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
    End Sub

End Class
