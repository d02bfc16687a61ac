Imports System.IO

''' <summary>
''' Implements the MRU object which handles a listing of files opened by the application.
''' </summary>
''' <remarks>
''' Requirements: System.IO
''' </remarks>
Public Class MRU
    Implements IDisposable

#Region " Constructors "
    ''' <summary>
    ''' Creates a new instance of a Most Recently Used Files MRU object
    ''' </summary>
    ''' <param name="MRUItem">ToolStripMenuItem Container Object</param>
    Sub New(MRUItem As ToolStripMenuItem)
        m_MenuItem = MRUItem

        If File.Exists(MRUPath) Then
            Dim lines() As String = File.ReadAllLines(MRUPath)

            For Each sLine In lines
                If Not String.IsNullOrEmpty(sLine) Then
                    ' Blank lines and files that no longer exist are dropped on load.
                    If File.Exists(sLine) Then m_RecentFiles.Add(sLine)
                End If
            Next
        End If

        If m_RecentFiles.Count > 0 Then Call UpdateMRU()
    End Sub
#End Region

#Region " Disposal "
    Private disposed As Boolean = False

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposed Then
            ' AppendAllText only appends, so the old file is deleted first; an empty list leaves
            ' no file.
            If File.Exists(MRUPath) Then System.IO.File.Delete(MRUPath)
            For Each li In m_RecentFiles
                System.IO.File.AppendAllText(MRUPath, li & vbCrLf)
            Next
        End If

        Me.disposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Call Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region " Globals "
    Private m_RecentFiles As New List(Of String)
    Private m_MenuItem As ToolStripMenuItem

    Private ReadOnly Property MRUPath As String
        Get
            ' Stored beside the executable, so Tool.exe gives Tool.mru.
            Return Path.ChangeExtension(Application.ExecutablePath, ".mru")
        End Get
    End Property
#End Region

#Region " Events "
    Public Event MRUOpenFile(FileToOpen As String)
#End Region

#Region " Functions "
    ''' <summary>
    ''' Adds a file to the MRU listing.
    ''' </summary>
    ''' <param name="Path">Path of the File to Add</param>
    Public Sub AddToMRU(Path As String)
        ' The list keeps the newest entry last; a repeat moves to the end, and past five entries
        ' the oldest are dropped.
        If m_RecentFiles.Contains(Path) Then m_RecentFiles.Remove(Path)
        m_RecentFiles.Add(Path)

        While m_RecentFiles.Count > 5
            m_RecentFiles.RemoveAt(0)
        End While

        Call UpdateMRU()
    End Sub

    ' Updates the file menu
    Private Sub UpdateMRU()
        ' Cleanup old entries
        Dim mruItems As New List(Of ToolStripItem)
        For Each mnu As ToolStripItem In m_MenuItem.DropDownItems
            ' The tag prefix marks the items this class owns; other menu items are left alone.
            If mnu.Tag IsNot Nothing AndAlso mnu.Tag.ToString.StartsWith("MRU:") Then
                mruItems.Add(mnu)
            End If
        Next
        ' Removed in a separate pass because changing DropDownItems inside its own For Each would
        ' throw.
        For Each mnu As ToolStripItem In mruItems
            RemoveHandler mnu.Click, AddressOf mnuFileMRU_Click
            m_MenuItem.DropDownItems.Remove(mnu)
        Next

        ' Insert new items
        For i = (m_RecentFiles.Count - 1) To 0 Step -1
            Dim strPath As String = m_RecentFiles(i)
            Dim miNew As New ToolStripMenuItem(Path.GetFileName(strPath))
            miNew.Tag = "MRU:" & strPath
            AddHandler miNew.Click, AddressOf mnuFileMRU_Click
            m_MenuItem.DropDownItems.Insert(m_MenuItem.DropDownItems.Count, miNew)
        Next
    End Sub

    Private Sub mnuFileMRU_Click(sender As Object, e As EventArgs)
        ' Substring(4) strips the "MRU:" prefix; reopening a file makes it the newest entry.
        RaiseEvent MRUOpenFile(DirectCast(sender, ToolStripItem).Tag.ToString.Substring(4))
        Call AddToMRU(DirectCast(sender, ToolStripItem).Tag.ToString.Substring(4))
    End Sub
#End Region
End Class
