' Keeps a free-text calibration note of up to 511 characters and moves it to and from a fixed
' 512-byte UTF-8 block, present only from configuration level 12.
Imports System.Text

Public Class CalNotes

#Region "Class Variables"
    Private m_CalNotes As String = ""
#End Region

#Region "Properties"
    Public Property CalNotes() As String
        Get
            Return m_CalNotes
        End Get
        Set(ByVal Value As String)
            If Value.Length > 511 Then
                m_CalNotes = Value.Substring(0, 511)
            Else
                m_CalNotes = Value
            End If
        End Set
    End Property
#End Region

#Region "Class Methods"
    Public Sub New()

    End Sub

    Public Sub New(ByVal Data() As Byte, ByRef Offset As Integer, ByVal CFGLevel As Integer)
        If (CFGLevel >= 12) Then
            ' Decodes the whole block and trims the zero padding. Offset advances by 512 even for
            ' short notes.
            m_CalNotes = System.Text.Encoding.UTF8.GetString(Data, Offset, 512).TrimEnd(ControlChars.NullChar)
            Offset += 512
        Else
            Me.CalNotes = ""
        End If
    End Sub

    Public Sub ToByteArray(ByRef Data() As Byte, ByRef Offset As Integer, ByVal Version As Integer)
        Dim byData() As Byte = System.Text.Encoding.UTF8.GetBytes(m_CalNotes)
        ' Zero-filled 512-byte buffer. UTF-8 text longer than 512 bytes is cut at the byte limit.
        Dim Output(511) As Byte
        For byIndex As Integer = 0 To 511
            If byIndex > byData.Length - 1 Then Exit For
            Output(byIndex) = byData(byIndex)
        Next

        ' Older versions have no notes block, so nothing is written and Offset stays put.
        If (Version >= 12) Then
            Buffer.BlockCopy(Output, 0, Data, Offset, Output.Length)
            Offset += Output.Length
        End If
    End Sub
#End Region

End Class
