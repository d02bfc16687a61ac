Imports ZenroZa

''' <summary>
''' Small window shown over a live value that has bit fields: one line per field, with the field's
''' value taken from the live raw value at the address, (raw And Mask) shifted down to bit 0. It
''' has no child controls, so its own MouseLeave tells ConfigReader when to close it.
''' </summary>
Public Class BitFieldToolTip

    Public Class BitFieldEntry
        Public Name As String
        Public Mask As UInt32
    End Class

    Private Const LINE_PAD As Integer = 4

    Private m_FlashCfg As FlashConfig
    Private m_Address As UInt32
    Private m_Entries As List(Of BitFieldEntry)

    Public Sub New(ByVal FlashCfg As FlashConfig, ByVal Address As UInt32, ByVal Entries As List(Of BitFieldEntry))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        m_FlashCfg = FlashCfg
        m_Address = Address
        m_Entries = Entries
        Dim LineHeight As Integer = Font.Height + LINE_PAD
        Dim Width As Integer = 150
        For Each Entry As BitFieldEntry In m_Entries
            Width = Math.Max(Width, TextRenderer.MeasureText(Entry.Name & " : 0000000000", Font).Width + 2 * LINE_PAD)
        Next
        ClientSize = New Size(Width, LineHeight * m_Entries.Count + LINE_PAD)
        RefreshTmr.Start()
    End Sub

    ''' <summary>
    ''' The raw value of the variable at the address, or Nothing when no variable has it.
    ''' </summary>
    Private Function GetRawValue() As Int64?
        If m_FlashCfg Is Nothing Then Return Nothing
        For Each V As Variable In m_FlashCfg.GetVariables()
            If V.VarAddr = m_Address Then Return V.RawValue
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The field's bits moved down to bit 0, e.g. raw &amp;H135 with mask &amp;HF0 gives 3.
    ''' </summary>
    Private Shared Function FieldValue(ByVal Raw As Int64, ByVal Mask As UInt32) As UInt32
        Dim Field As UInt32 = CUInt(Raw And &HFFFFFFFFL) And Mask
        If Mask = 0 Then Return 0
        While (Mask And 1UI) = 0
            Mask >>= 1
            Field >>= 1
        End While
        Return Field
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim Raw As Int64? = GetRawValue()
        Dim y As Integer = LINE_PAD
        For Each Entry As BitFieldEntry In m_Entries
            Dim Txt As String = Entry.Name & " : " & If(Raw.HasValue, FieldValue(Raw.Value, Entry.Mask).ToString, "NA")
            TextRenderer.DrawText(e.Graphics, Txt, Font, New Point(LINE_PAD, y), ForeColor)
            y += Font.Height + LINE_PAD
        Next
    End Sub

    Private Sub RefreshTmrTick(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshTmr.Tick
        Invalidate()
    End Sub

End Class
