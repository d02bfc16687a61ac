' Edits a list of integer enum values with text labels and round-trips it through EnumString. In
' that string each entry is written as value@text, and entries are separated by Chr(3). The Shown
' handler loads the grid from EnumString, and the add and remove buttons edit rows. OK checks
' every value, writes the string back and closes the form.
Partial Public Class EnumList
    Inherits System.Windows.Forms.Form

    Private m_enumstring As String = ""
    Public Property EnumString() As String
        Get
            Return m_enumstring
        End Get
        Set(ByVal value As String)
            m_enumstring = value
        End Set
    End Property
    Public Sub New()
        InitializeComponent()
        exListView1.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("Enum value", 150))
        exListView1.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("Enum text", 150))
        exListView1.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
        exListView1.Columns(1).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
    End Sub

    ''' <summary>
    ''' A new row takes one more than the largest integer value present, so 0, 2, 5 gives 6. Because
    ''' maxval starts at 0, a non-empty list with no positive values gets 1, while an empty list
    ''' gets 0.
    ''' </summary>
    Public Sub AddEnumCmdClick(sender As System.Object, e As System.EventArgs)
        Dim maxval As Integer = 0
        Dim temp As Integer
        Dim newitem As ExListBox.EXControls.EXListViewItem
        For Each item As ExListBox.EXControls.EXListViewItem In exListView1.Items
            If Int32.TryParse(item.Text, temp) Then
                If temp > maxval Then maxval = temp
            End If
        Next
        If exListView1.Items.Count Then
            newitem = New ExListBox.EXControls.EXListViewItem((maxval + 1).ToString)
        Else
            newitem = New ExListBox.EXControls.EXListViewItem("0")
        End If
        newitem.SubItems.Add("")
        exListView1.Items.Add(newitem)
    End Sub

    Public Sub RemoveEnumCmdClick(sender As System.Object, e As System.EventArgs)
        If exListView1.SelectedItems.Count Then
            ' Walks from last to first because each removal shrinks SelectedItems.
            For x As Integer = exListView1.SelectedItems.Count - 1 To 0 Step -1
                exListView1.Items.Remove(exListView1.SelectedItems(x))
            Next
        End If
    End Sub

    Public Sub OKCmdClick(sender As System.Object, e As System.EventArgs)
        Dim temp As Integer
        Dim strenum As String = ""

        For Each item As ExListBox.EXControls.EXListViewItem In exListView1.Items
            ' Any non-integer value shows an error and leaves the form open, with EnumString
            ' unchanged.
            If Int32.TryParse(item.Text, temp) = False Then
                MessageBox.Show("The value of " & item.Text & " is not valid please check", "Entry Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            Else
                strenum &= item.Text & "@" & item.SubItems(1).Text & Chr(3)
            End If
        Next
        ' Drops the trailing separator, leaving for example 0@Off, then Chr(3), then 1@On.
        If strenum.Length > 0 Then strenum = strenum.Substring(0, strenum.Length - 1)
        EnumString = strenum
        Me.Close()
    End Sub

    Public Sub EnumListShown(sender As Object, e As EventArgs)
        If EnumString <> "" Then
            Dim data() As String = EnumString.Split(Chr(3))
            For x As Integer = 0 To data.Length - 1
                Dim detail() As String = data(x).Split("@"c)
                ' Entries that do not split into exactly two parts, such as text containing @, are
                ' skipped.
                If detail.Length = 2 Then
                    Dim item As New ExListBox.EXControls.EXListViewItem(detail(0))
                    item.SubItems.Add(detail(1))
                    exListView1.Items.Add(item)
                End If
            Next
        End If
    End Sub
End Class
