' Dialog that waits for one specific eight-byte CAN frame on ID 819 and closes itself with OK when
' that frame arrives. The constructor attaches NewCANData to the wrapper's receive event, and the
' button sends the same byte pattern on ID 818. The handler is detached after a match or when the
' form closes.
Imports CalnoLin
Imports ZalviRio

Public Class FlashRecovery
    Private m_CANRxID As Integer = 819
    Private CANProcRef As CANWrapper

    Public Sub New(ByRef CANProcess As CANWrapper)
        InitializeComponent()

        'Ref to CAN Processor
        CANProcRef = CANProcess
        AddHandler CANProcRef.CANMessageRcvd, AddressOf NewCANData
    End Sub

    Public Sub NewCANData(ByVal CANMsg As iFaceCANMsg, ByVal CANTime As UInteger)
        Try
            ' Frames can still arrive after disposal but before the handler is removed, and they
            ' are ignored here.
            If Not Me.IsDisposed Then
                If CANMsg.ID = m_CANRxID Then
                    Dim IDBytes As Byte() = New Byte() {&HFA, Asc("M"), Asc("R"), Asc("A"), Asc("M"), &HFA, &H11, &H32}

                    ' Only a match of all eight data bytes counts, so any other frame on this ID
                    ' is skipped.
                    If CompareByte(CANMsg.Data, IDBytes) Then
                        ' Detaching first stops later copies of the frame from calling back into a
                        ' closing form.
                        RemoveHandler CANProcRef.CANMessageRcvd, AddressOf NewCANData
                        ' Setting DialogResult on a modal form closes it, and ShowDialog returns
                        ' OK.
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                    End If
                End If
            End If

        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    Private Function CompareByte(ByVal ByteArr1() As Byte, ByVal ByteArr2() As Byte) As Boolean
        Try
            'Make sure they're the same length
            If ByteArr1.Length <> ByteArr2.Length Then
                Return False
            End If

            'Make sure they're not empty
            If ByteArr1 Is Nothing Or ByteArr2 Is Nothing Then
                Return False
            End If

            For i As Integer = 0 To ByteArr1.Length - 1
                If ByteArr1(i) <> ByteArr2(i) Then
                    Return False
                End If
            Next

            Return True
        Catch ex As Exception
            ' Any exception is logged, and the arrays are then treated as different.
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Function

    Public Sub Button3Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button3.Click
        ' Sent on ID 818, one below the ID being watched, with a data length of 8.
        CANProcRef.SendCANMsg(m_CANRxID - 1, New Byte() {&HFA, Asc("M"), Asc("R"), Asc("A"), Asc("M"), &HFA, &H11, &H32}, 8, 0, False, False)
    End Sub

    Private Sub FlashRecoveryFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Detaching here stops the wrapper from calling this form once it closes, whether or not a
        ' match arrived.
        RemoveHandler CANProcRef.CANMessageRcvd, AddressOf NewCANData
    End Sub

    Private Delegate Sub NewCANDataDeleg(ByVal CANMsg As iFaceCANMsg, ByVal CANTime As UInteger)
End Class
