''' <summary>
''' Class to store text lookup from TextLookup.txt file
''' to be used by IxbedorFlash as lookup for StringTables.
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class TextLookup

    ''' <summary>
    ''' Text lines of one lookup object, picked by position within TextString.
    ''' </summary>
    Friend Class TextDetails
        Private m_TextIndex As Integer

        Public Property TextIndex() As Integer
            Get
                Return Me.m_TextIndex
            End Get
            Set(value As Integer)
                Me.m_TextIndex = value
            End Set
        End Property

        Private m_TextString As String()

        Public Property TextString() As String()
            Get
                Return Me.m_TextString
            End Get
            Set(value As String())
                Me.m_TextString = value
            End Set
        End Property

    End Class

    Private m_TxtCol As New List(Of TextDetails)

    ''' <summary>
    ''' Addns of all text by filtering lines
    ''' starting with '#'
    ''' Adds only those line with index
    ''' 'Lang1.00' is already done be caller.
    ''' Also have to add by passing the index
    ''' received from searching the [ related
    ''' to that lookup object.
    ''' </summary>
    ''' <param name="Indx">Lookup bject index</param>
    ''' <param name="TextLines">Array of Texts</param>
    ''' <remarks></remarks>
    Public Function AddTextLookup(ByVal Indx As Integer, TextLines As String()) As Boolean
        ' Each index can be added once. A second add for the same index returns False and keeps
        ' the first lines.
        Try
            If Not m_TxtCol Is Nothing Then
                For Each Td As TextDetails In m_TxtCol
                    If (Td.TextIndex = Indx) Then
                        Return False
                    End If
                Next

                Dim Tx As New TextDetails
                Tx.TextIndex = Indx
                ' The array is stored by reference, so later changes by the caller show through.
                Tx.TextString = TextLines
                m_TxtCol.Add(Tx)
                Tx = Nothing
                Return True
            End If
            Return False
        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Check if given index's text lookup
    ''' is there
    ''' If there currently comparision is done
    ''' from existing text and given index's array
    ''' value is assumed as text id.
    ''' </summary>
    ''' <param name="Indx"></param>
    ''' <param name="offset"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTextLookup(ByVal Indx As Integer, ByVal offset As Integer) As String

        ' Returns the offset itself as text when the index is unknown or the offset is past the
        ' end. With three lines, offset 5 returns "5". A negative offset throws inside and returns
        ' "NA".
        Try
            For Each Td As TextDetails In m_TxtCol
                If (Td.TextIndex = Indx) Then
                    If offset > (Td.TextString.Length - 1) Then
                        Return offset.ToString
                    End If
                    Return Td.TextString(offset)
                End If
            Next
            Return offset.ToString
        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return "NA"
        End Try

    End Function

#Region "Public Constructors"

    Public Sub New()

    End Sub

#End Region
End Class
