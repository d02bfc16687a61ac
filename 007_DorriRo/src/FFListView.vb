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

    ''' <summary>
    ''' Mono refuses to clear the items of any virtual list, even an empty one, so an empty virtual
    ''' list clears only its columns, which is all that Clear changes there.
    ''' </summary>
    Public Shadows Sub Clear()
        If VirtualMode AndAlso VirtualListSize = 0 Then
            Columns.Clear()
        Else
            MyBase.Clear()
        End If
    End Sub

End Class
