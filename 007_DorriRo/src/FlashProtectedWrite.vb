' Queues address and data word pairs, sends them over CAN in batches limited by MaxWriteSize, and
' tracks which pairs have been echoed back. AddNewCalData fills NewCalData. Each call to
' ProtectedCalibrationWrite while Go is set either starts a batch, moving the sent entries into
' TransitionList, or resends entries that are still unacknowledged. ProtectWriteRecieved marks
' echoes and returns True once the whole batch is acknowledged. ProtectWriteComplete then drops
' acknowledged pairs from NewCalData, and FlashDataWritten empties TransitionList so the next call
' starts a fresh batch.
Imports ZalviRio
Imports CalnoLin

Public Class FlashProtectedWrite

    ''' <summary>
    ''' One queued pair; the same object sits in both NewCalData and TransitionList, so flags set
    ''' through one list show through the other.
    ''' </summary>
    Public Class FlashWriteData_t
        Public Address As UInt16
        Public Data As UInt16
        ''' <summary>
        ''' Environment.TickCount in milliseconds at the last transmission, used for the 100 ms
        ''' resend check.
        ''' </summary>
        Public SentTS As Integer
        Public Txd As Boolean
        Public Rxd As Boolean
    End Class

    Public Enum FlashWriteStates_t
        IDLE = 1
        SENDING = 2
        WRITING = 3
        CHECKING = 4
    End Enum

    Private m_SyncTimer As System.Timers.Timer = New Timers.Timer
    Public m_FlashWriteState As FlashWriteStates_t = FlashWriteStates_t.IDLE
    ''' <summary>
    ''' Gates ProtectedCalibrationWrite; it is cleared when a call finds nothing queued or by
    ''' FlashWriteClear.
    ''' </summary>
    Private m_Go As Boolean
    ''' <summary>
    ''' Byte budget per batch; at 0 or 1 no pair is sent, because the send check compares against
    ''' MaxWriteSize - 1.
    ''' </summary>
    Private m_MaxWriteSize As UInt32 = 0

    Public Property SyncTimer As System.Timers.Timer
        Get
            Return m_SyncTimer
        End Get
        Set(value As System.Timers.Timer)
            m_SyncTimer = value
        End Set
    End Property

    Public Property FlashWriteState As FlashWriteStates_t
        Get
            Return m_FlashWriteState
        End Get
        Set(value As FlashWriteStates_t)
            m_FlashWriteState = value
        End Set
    End Property

    Public Property Go As Boolean
        Get
            Return m_Go
        End Get
        Set(value As Boolean)
            m_Go = value
        End Set
    End Property

    Public Property MaxWriteSize As UInt32
        Get
            Return m_MaxWriteSize
        End Get
        Set(value As UInt32)
            m_MaxWriteSize = value
        End Set
    End Property

    Public NewCalData As New List(Of FlashWriteData_t)
    Private TransitionList As New List(Of FlashWriteData_t)

    ''' <summary>
    ''' TranListSync is taken around TransitionList in ProtectWriteRecieved, ProtectWriteComplete
    ''' and FlashDataWritten; NewListSync only in AddNewCalData.
    ''' </summary>
    Private TranListSync As Object = New Object
    Private NewListSync As Object = New Object

    ''' <summary>
    ''' Running byte count, 4 per pair, reset only by ProtectWriteComplete and FlashWriteClear.
    ''' </summary>
    Private DataTxCnt As Integer

    ''' <summary>
    ''' Called repeatedly; an empty TransitionList means a new batch is built, otherwise the call
    ''' only retries the current one.
    ''' </summary>
    Public Sub ProtectedCalibrationWrite(ByVal TxAddress As Integer)
        Dim TxMsg(7) As Byte
        Dim TxdCount As Integer

        ' Frame layout: byte 0 header, byte 1 low byte of the pair index, bytes 2-3 address and
        ' 4-5 data in BitConverter byte order, bytes 6-7 fixed.
        TxMsg(0) = &HDA
        TxMsg(1) = 0
        TxMsg(2) = 0
        TxMsg(3) = 0
        TxMsg(4) = 0
        TxMsg(5) = 0
        TxMsg(6) = &H52
        TxMsg(7) = &H57

        ' Do we need to start
        If (Go = True) Then
            ' First time thru
            If (TransitionList.Count = 0) Then
                ' Check to make sure we haven't actually finished but rx 
                ' response timed out
                If (NewCalData.Count = 0) Then
                    ' Go set with nothing queued ends the run here and returns to IDLE.
                    Go = False
                    FlashWriteState = FlashWriteStates_t.IDLE
                    Exit Sub
                End If
                FlashWriteState = FlashWriteStates_t.SENDING
                ' NOTE!!! do not remove this to later or impliment indexing, there is a reason...
                For Each NewData As FlashWriteData_t In NewCalData
                    ' With MaxWriteSize 16, pairs go out at counts 0, 4, 8 and 12, so four are
                    ' sent and DataTxCnt ends at 16; later entries stay unsent for a following
                    ' batch.
                    If (DataTxCnt < (MaxWriteSize - 1)) Then
                        NewData.SentTS = Environment.TickCount
                        Buffer.BlockCopy(BitConverter.GetBytes(NewData.Address), 0, TxMsg, 2, 2)
                        Buffer.BlockCopy(BitConverter.GetBytes(NewData.Data), 0, TxMsg, 4, 2)
                        ' The quotient is used as a Boolean, true when nonzero, so from index 256
                        ' the header becomes &HE9 plus the high part, e.g. index 300 gives &HEA;
                        ' below that it stays &HDA.
                        If (TxdCount \ 256) Then
                            TxMsg(0) = &HE9 + TxdCount \ 256
                        End If
                        TxMsg(1) = TxdCount
                        ' A 10 ms pause before each frame makes a batch of n pairs take at least n
                        ' times 10 ms.
                        Threading.Thread.Sleep(10)
                        CalnoLin.CANWrapper.Instance.SendCANMsg(TxAddress, TxMsg, 8, 0, False, False)
                        NewData.Txd = True
                        TransitionList.Add(NewData)
                        CommsMonitor.AddCommsString("Tx: For 0x" + BitConverter.ToUInt16(TxMsg, 2).ToString("X4") + " With 0x" + BitConverter.ToUInt16(TxMsg, 4).ToString("X4"))
                        DataTxCnt += 4
                        TxdCount += 1
                    End If
                Next
            Else
                ' Resends each entry not yet echoed whose last send is over 100 ms old, restamping
                ' SentTS so it waits another 100 ms.
                For Ws = 0 To (TransitionList.Count - 1)
                    Dim TicksNow As Integer = Environment.TickCount()
                    If (Not (TransitionList(Ws).Rxd) AndAlso ((TransitionList(Ws).SentTS + 100) < TicksNow)) Then
                        TransitionList(Ws).SentTS = Environment.TickCount
                        Buffer.BlockCopy(BitConverter.GetBytes(TransitionList(Ws).Address), 0, TxMsg, 2, 2)
                        Buffer.BlockCopy(BitConverter.GetBytes(TransitionList(Ws).Data), 0, TxMsg, 4, 2)
                        ' Resent frames use &HD9 below index 256 and &HE0 plus the high part above
                        ' it, with the index taken from the position in TransitionList.
                        If (Ws \ 256) Then
                            TxMsg(0) = &HE0 + Ws \ 256
                        Else
                            TxMsg(0) = &HD9
                        End If
                        TxMsg(1) = Ws

                        CalnoLin.CANWrapper.Instance.SendCANMsg(TxAddress, TxMsg, 8, 0, False, False)
                        CommsMonitor.AddCommsString("Tx: For 0x" + BitConverter.ToUInt16(TxMsg, 2).ToString("X4") + " With 0x" + BitConverter.ToUInt16(TxMsg, 4).ToString("X4") + " RS")
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when every entry in the current batch has been echoed and nothing more
    ''' could be sent under the byte limit.
    ''' </summary>
    Public Function ProtectWriteRecieved(ByVal Address As UInt16, ByVal Data As UInt16) As Boolean
        Dim TxdCount As Integer
        Try
            SyncLock TranListSync
                For Each TLData As FlashWriteData_t In TransitionList
                    If ((TLData.Address = Address) AndAlso (TLData.Data = Data)) Then
                        CommsMonitor.AddCommsString("Rx: For 0x" + Address.ToString("X4") + " With 0x" + Data.ToString("X4"))
                        ' A first echo sets Rxd and goes on to the completion checks; a repeat
                        ' echo returns False, and an unmatched pair also falls through to the
                        ' checks.
                        If (TLData.Rxd = False) Then
                            TLData.Rxd = True
                            Exit For
                        End If
                        Return False
                    End If
                Next
                For dx = 0 To TransitionList.Count - 1
                    If (TransitionList(dx).Rxd = False) Then
                        Return False
                    End If
                Next
                ' If more queued pairs are marked sent than the batch holds, or budget remains
                ' while unsent pairs are queued, the batch is not complete yet.
                TxdCount = NewCalData.FindAll(Function(d) d.Txd = True).Count
                Dim AddData As Boolean = False
                If ((DataTxCnt < MaxWriteSize) AndAlso (NewCalData.Count > TxdCount)) Then
                    AddData = True
                End If
                If (TxdCount > TransitionList.Count) OrElse (AddData = True) Then
                    Return False
                End If
            End SyncLock
            FlashWriteState = FlashWriteStates_t.WRITING
            Return True
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            ' The original exception is logged and replaced, so callers see only the method name.
            Throw New Exception("ProtectWriteRecieved in error abort!")
        End Try
    End Function

    ''' <summary>
    ''' Marks the first queued pair equal to each batch entry as acknowledged, removes every
    ''' acknowledged pair, and resets the byte count so the next batch has the full budget.
    ''' </summary>
    Public Function ProtectWriteComplete() As Boolean
        Try
            SyncLock TranListSync
                For Each TLData In TransitionList
                    For Each NewData In NewCalData
                        If ((TLData.Address = NewData.Address) AndAlso (TLData.Data = NewData.Data)) Then
                            NewData.Rxd = True
                            Exit For
                        End If
                    Next
                Next
            End SyncLock

            ' Iterates backward so RemoveAt does not shift entries not yet visited.
            For Ws = (NewCalData.Count - 1) To 0 Step -1
                If (NewCalData(Ws).Rxd = True) Then
                    NewCalData.RemoveAt(Ws)
                End If
            Next

            DataTxCnt = 0
            Return True
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Throw New Exception("ProtectWriteComplete in error abort!")
        End Try
    End Function

    ''' <summary>
    ''' An empty TransitionList makes the next ProtectedCalibrationWrite call take the first-send
    ''' branch.
    ''' </summary>
    Public Sub FlashDataWritten()
        SyncLock TranListSync
            TransitionList.Clear()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Appends a pair with Txd and Rxd false; returns False, after logging, only on an exception.
    ''' </summary>
    Public Function AddNewCalData(ByVal Address As UInt16, ByVal Data As UInt16) As Boolean
        Try
            Dim NewData As FlashWriteData_t
            SyncLock (NewListSync)
                NewData = New FlashWriteData_t
                NewData.Address = Address
                NewData.Data = Data
                NewCalData.Add(NewData)
                NewData = Nothing
            End SyncLock
            Return True
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stops the timer, drops queued and in-flight pairs and clears Go, so
    ''' ProtectedCalibrationWrite does nothing until Go is set again.
    ''' </summary>
    Public Sub FlashWriteClear()
        SyncTimer.Stop()
        NewCalData.Clear()
        TransitionList.Clear()
        Go = False
        FlashWriteState = FlashWriteStates_t.IDLE
        DataTxCnt = 0
    End Sub

End Class
