' Turns raw 8-byte shift frames into rows of text and shows them newest-first in a ListView.
' LoadShiftLogTxt fills ShiftLogCol with state numbers and names from ShiftLog.txt, and frames
' decoded before that call show only fallback names. The byte overload of UpdateShiftLog turns
' each frame into a string array and queues it in ShiftLogLst. The ListView overload empties that
' queue into the view and fills the "from" column from the row that was on top before.
Imports System.Reflection
Imports ZalviRio
Imports ZenroZa

Public Module ShiftLogging

    Public ShiftLogLst As New Queue
    Public ShiftLogCol As New Collection

    Public Sub LoadShiftLogTxt()
        Try
            ' Cutting the file name off the executable path leaves its folder with the trailing
            ' separator, so ShiftLog.txt is read from beside the program.
            Dim Info As New IO.FileInfo(Application.ExecutablePath.Substring(0, Application.ExecutablePath.Length - IO.Path.GetFileName(Application.ExecutablePath).Length) & "ShiftLog.txt")
            If Info.Exists Then
                Using DataReader As New IO.StreamReader(Info.OpenRead)
                While DataReader.EndOfStream = False
                    ' Each line is expected as "number,text", and only the first two fields are
                    ' used. A line with no comma or a non-numeric first field throws, which ends
                    ' the load, but the lines already read stay in ShiftLogCol.
                    Dim Item As String() = DataReader.ReadLine.Split(CChar(","))
                    Dim NewItem As New ShiftLogTxt_t
                    NewItem.StateNum = CInt(Item(0))
                    NewItem.StateTxt = Item(1)
                    ShiftLogCol.Add(NewItem)
                End While
                End Using
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    Public Structure ShiftLogTxt_t
        Public StateNum As Int32
        Public StateTxt As String
    End Structure

    Private Function GetShiftStateTxt(ByVal ShiftState As UInt16) As String
        For Each Item As ShiftLogTxt_t In ShiftLogCol
            If Item.StateNum = ShiftState Then
                Return Item.StateTxt
            End If
        Next
        ' Entries from the file are checked first, so a file entry for 255 takes the place of
        ' "Blank".
        If ShiftState = 255 Then

            Return "Blank"
        Else
            Return "State " & ShiftState.ToString
        End If
    End Function

    Public Structure ShiftLog_t
        Public mSTime As UInt16
        Public Diag2 As Byte
        Public Diag1 As UInt16
        Public ShiftState As UInt16
    End Structure

    Public Sub UpdateShiftLog(ByVal Data() As Byte)
        ' Frames of any other length are dropped without a sign.
        If Data.Length = 8 Then
            Dim Item(9) As String
            ' Bytes 2–3 are read as a UInt16 in the machine's byte order. On a little-endian
            ' machine, &HE8,&H03 gives "1000ms".
            Item(0) = (BitConverter.ToUInt16(Data, 2) & "ms")
            ' The "from" column is left empty here and filled in when the row is displayed.
            Item(1) = ""
            Item(2) = GetShiftStateTxt(Data(7))
            ' A flag reads "On" when its bit in byte 6 is set. For example, &H15 sets bits 0, 2
            ' and 4, so Items 3–5 are "On" and Items 6–7 are "Off".
            Item(3) = IIf(Data(6) And &H1, "On", "Off")
            Item(4) = IIf(Data(6) And &H4, "On", "Off")
            Item(5) = IIf(Data(6) And &H10, "On", "Off")
            Item(6) = IIf(Data(6) And &H20, "On", "Off")
            Item(7) = IIf(Data(6) And &H2, "On", "Off")
            Item(8) = DisplayHelper.GetLookString(&H63, BitConverter.ToUInt16(Data, 4))
            ShiftLogLst.Enqueue(Item)
        End If
    End Sub

    Public Sub UpdateShiftLog(ByRef oListView As ListView)

        While ShiftLogLst.Count <> 0
            Dim ListViewItem As New ListViewItem
            Dim Item() As String = CType(ShiftLogLst.Dequeue, System.String())
            ' A blank row gets only a grey background with no text or subitems. The count check
            ' below then fails for the row placed after it, so that row's "from" is empty.
            If Item(2) = "Blank" Then
                ListViewItem.BackColor = System.Drawing.Color.LightGray
            Else
                Dim FromState As String = ""
                If oListView.Items.Count <> 0 Then
                    ' A full row has its text plus eight added subitems, which makes nine.
                    If oListView.Items.Item(0).SubItems.Count = 9 Then
                        FromState = oListView.Items.Item(0).SubItems(2).Text
                    End If
                End If
                ListViewItem.Text = Item(0)
                ListViewItem.SubItems.Add(FromState)
                ListViewItem.SubItems.Add(Item(2))
                ListViewItem.SubItems.Add(Item(3))
                ListViewItem.SubItems.Add(Item(4))
                ListViewItem.SubItems.Add(Item(5))
                ListViewItem.SubItems.Add(Item(6))
                ListViewItem.SubItems.Add(Item(7))
                ListViewItem.SubItems.Add(Item(8))
            End If
            ' Inserting at index 0 keeps the newest row on top, and that row becomes the "from"
            ' source for the next row.
            oListView.Items.Insert(0, ListViewItem)
        End While
    End Sub

End Module
