''' <summary>
''' Keeps a list of log files, each with a number, a size and a live flag, and records when the list
''' gains an entry or a live file stops being live. AddNewSDFile ignores every call made within 1000
''' ms of construction or of the last ClearSDFiles. The NewSDFiles flag is only ever set here, so a
''' caller reads it and resets it. GetLastFileSize reports the size of the highest-numbered entry.
''' </summary>
Public Class SDFiles
    Public Class SDFile_t
        Public LogNum As Integer
        Public LogSize As Integer
        Public LogLive As Boolean
    End Class
    Private m_SDFilesLst As New List(Of SDFile_t)
    Private m_wait As Integer = Environment.TickCount
    Private m_NewSD As Boolean = False

    Public ReadOnly Property SDFiles() As List(Of SDFile_t)
        Get
            Return m_SDFilesLst
        End Get
    End Property

    Public Property NewSDFiles() As Boolean
        Get
            Return m_NewSD
        End Get
        Set(ByVal value As Boolean)
            m_NewSD = value
        End Set
    End Property

    Public Sub AddNewSDFile(ByVal LogNum As Integer, ByVal Size As Integer, ByVal Live As Boolean)
        ' The window is measured from m_wait. For example, after a clear at tick 5000, a call at
        ' 5600 does nothing and a call at 6000 goes through.
        If m_wait + 1000 <= Environment.TickCount Then
            For i = 0 To m_SDFilesLst.Count - 1
                If m_SDFilesLst.Item(i).LogNum = LogNum Then
                    If Live = True Then
                        m_SDFilesLst.Item(i).LogLive = Live
                    Else
                        ' The flag is raised only when an entry goes from live to not live, so
                        ' repeated not-live updates do not raise it again.
                        If m_SDFilesLst.Item(i).LogLive = True Then
                            m_NewSD = True
                        End If
                        m_SDFilesLst.Item(i).LogLive = Live
                    End If
                    m_SDFilesLst.Item(i).LogSize = Size
                    Exit Sub
                End If
            Next

            ' A new entry starts with LogLive set from Live.
            Dim tmpSDFile As New SDFile_t
            tmpSDFile.LogNum = LogNum
            tmpSDFile.LogSize = Size
            tmpSDFile.LogLive = Live
            m_NewSD = True
            m_SDFilesLst.Add(tmpSDFile)
        End If
    End Sub

    Public Sub ClearSDFiles()
        m_SDFilesLst.Clear()
        m_wait = Environment.TickCount
    End Sub

    Public Function GetLastFileSize(ByRef LastSize As Integer) As Boolean

        ' Because the comparison is strict, the first entry with the highest number wins a tie. If
        ' every LogNum is -1 or lower, LastSize becomes 0 and the function still returns True.
        ' Example: entries (3,100), (7,250) and (5,80) give LastSize 250.
        Dim HighNum As Integer = -1
        Dim HighSize As Integer

        If m_SDFilesLst.Count = 0 Then

            Return False
        End If
        For Each tSDFile In m_SDFilesLst
            If tSDFile.LogNum > HighNum Then
                HighNum = tSDFile.LogNum
                HighSize = tSDFile.LogSize
            End If
        Next
        LastSize = HighSize
        Return True
    End Function

    Public Function HasSDLog() As Boolean
        Return m_SDFilesLst.Count <> 0
    End Function

End Class
