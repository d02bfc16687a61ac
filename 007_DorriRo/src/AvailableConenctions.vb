' Keeps one shared list of devices reported by CAN id. Each device is added or refreshed through
' AddConnection and dropped once it stops being reported. A two-second timer sorts the list,
' removes stale entries and raises AvailableConnUpdate with a copy. AddConnection and the timer
' handler can run on different threads, so both touch the list only while holding ListLock.
Imports ZalviRio

Public Class AvailableConenctions
    Private Structure KnownTypes_t
        Dim DeviceName As String
        Dim DeviceId As Integer
    End Structure

    Private KnownConns As List(Of KnownTypes_t)
    ''' <summary>
    ''' Entries store ID as the CAN id minus one. The timer thread edits this list, so read it only
    ''' under ListLock.
    ''' </summary>
    Public AvailableConLst As List(Of ConnType) = New List(Of ConnType)
    Private ReadOnly ListLock As New Object

    Public Event AvailableConnUpdate(ByVal AvailableConns As List(Of ConnType))

    ''' <summary>
    ''' The interval is in milliseconds, and Elapsed runs on a thread-pool thread rather than the
    ''' caller's thread.
    ''' </summary>
    Private UpdateTmr As New Timers.Timer(2000)

    ''' <summary>
    ''' Private, so the only instance comes from Instance. The timer starts here, so pruning runs
    ''' from first access on.
    ''' </summary>
    Private Sub New()

        AddHandler UpdateTmr.Elapsed, AddressOf HandleUpdateTmr
        UpdateTmr.AutoReset = True
        UpdateTmr.Enabled = True

    End Sub

    Public Shared ReadOnly Property Instance As AvailableConenctions
        Get
            ' A Static local is created once on the first Get and kept for later calls, giving one
            ' shared instance.
            Static m_instance As AvailableConenctions = New AvailableConenctions
            Return m_instance
        End Get
    End Property

    Public Sub AddConnection(ByVal TypeId As Integer, ByVal CANId As Integer)
        Try
            SyncLock ListLock
            Dim FoundConn As Boolean = False

            For Each cconn As ConnType In AvailableConLst
                ' Matches on CANId - 1, the form kept in ID; e.g. CANId 0x0101 matches ID 0x0100.
                If cconn.ID = CANId - 1 Then
                    FoundConn = True
                    ' A different type at a known ID only renames the entry; its TypeId and image
                    ' stay as first seen.
                    If cconn.TypeId <> TypeId Then
                        cconn.Name = "Ixbedor ID Collision detected"
                    End If
                    ' Refreshing LastSeen keeps the timer from pruning this entry.
                    cconn.LastSeen = Now.Ticks
                    Exit For
                End If
            Next

            If FoundConn = False Then
                ' A CANId of 0 makes CUInt(-1) throw OverflowException, which the Catch logs and
                ' rethrows. The name shows the unreduced CANId.
                Dim newcon As New ConnType With {.ID = CUInt(CANId - 1), .Name = GetConnectionName(TypeId, CANId), .Img = GetConnectionImage(TypeId)}
                newcon.LastSeen = Now.Ticks
                newcon.TypeId = TypeId
                AvailableConLst.Add(newcon)
            End If
            End SyncLock
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Formats CANID as four uppercase hex digits; e.g. TypeID 2 with CANID 257 gives "WGC
    ''' (0x0101)". Any unlisted type, such as 0, falls to "Configuration".
    ''' </summary>
    Public Function GetConnectionName(ByVal TypeID As Integer, ByVal CANID As Integer) As String
        Select Case TypeID
            Case 1
                Return "DDU (0x" + CANID.ToString("X4") + ")"
            Case 2
                Return "WGC (0x" + CANID.ToString("X4") + ")"
            Case 3
                Return "GCU (0x" + CANID.ToString("X4") + ")"
            Case 4
                Return "Starter (0x" + CANID.ToString("X4") + ")"

            Case 5
                Return "GUB (0x" + CANID.ToString("X4") + ")"
            Case 6
                Return "CAN Input Exp (0x" + CANID.ToString("X4") + ")"
            Case 7
                Return "CAN Output Exp (0x" + CANID.ToString("X4") + ")"
            Case 8
                Return "CAN HBridge (0x" + CANID.ToString("X4") + ")"
            Case 9
                Return "CAN Logger (0x" + CANID.ToString("X4") + ")"
            Case 10
                Return "CAN PCU (0x" + CANID.ToString("X4") + ")"
            Case 11
                Return "CAN Mini Moog (0x" + CANID.ToString("X4") + ")"

            Case 255
                Return "Broken Calibration (0x" + CANID.ToString("X4") + ")"
            Case Else
                Return "Configuration (0x" + CANID.ToString("X4") + ")"
        End Select
    End Function

    ''' <summary>
    ''' Only type 1, type 2 and unlisted types get an image; the rest return Nothing, so callers
    ''' must allow for no image.
    ''' </summary>
    Public Function GetConnectionImage(ByVal TypeID As Integer) As Image
        Select Case TypeID
            Case 1
                Return My.Resources.Dash
            Case 2
                Return My.Resources.Boost
            Case 3
                Return Nothing
            Case 4
                Return Nothing

            Case 5
                Return Nothing
            Case 6
                Return Nothing
            Case 7
                Return Nothing
            Case 8
                Return Nothing
            Case 9
                Return Nothing
            Case 10
                Return Nothing
            Case 11
                Return Nothing
            Case 255
                Return Nothing
            Case Else
                Return My.Resources.Opts
        End Select
    End Function

    Public Sub HandleUpdateTmr(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs)
        Dim DeleteEvent As Boolean
        Dim Snapshot As List(Of ConnType)

        SyncLock ListLock
        AvailableConLst.Sort()
        ' Removing an item breaks the For Each enumerator, so each removal leaves the loop and the
        ' scan restarts until a pass removes nothing.
        Do
            DeleteEvent = False
            For Each cconn As ConnType In AvailableConLst
                ' 20,000,000 ticks of 100 ns each is two seconds, so a device unseen for over two
                ' seconds is dropped.
                If Now.Ticks > (cconn.LastSeen + 20000000) Then
                    'Remove Sensor
                    AvailableConLst.Remove(cconn)
                    DeleteEvent = True
                    Exit For
                End If
            Next
        Loop Until DeleteEvent = False
        ' Copying inside the lock lets the event be raised after releasing it, so slow handlers do
        ' not hold up AddConnection.
        Snapshot = New List(Of ConnType)(AvailableConLst)
        End SyncLock
        ' Listeners receive a copy of the list, not the live list itself.
        RaiseEvent AvailableConnUpdate(Snapshot)
    End Sub

End Class
