''' <summary>
''' Shows the first 3D map of a flash configuration in an interpolation grid and writes grid edits
''' back to it. The constructor sizes the grid, labels its axes with the linked inputs' units, sets
''' number formats, loads values and subscribes to edits. Each edit serializes the grid into the map
''' and then reloads the grid from the map.
''' </summary>
Public Class bigTableChk
    Dim MyTable As ZenroZa._3DMap
    Public Sub New(ByVal FlashCfg As ZenroZa.FlashConfig)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyTable = FlashCfg.m_3DMaps(0)
        interpTable1.xDimension = MyTable.xTableLen
        interpTable1.yDimension = MyTable.yTableLen
        ' Input links are 1-based, hence the minus one.
        interpTable1.XLabel = FlashCfg.m_Inputs(MyTable.xInputLink - 1).Units
        interpTable1.YLabel = FlashCfg.m_Inputs(MyTable.yInputLink - 1).Units
        ' The mask keeps the low 15 bits; codes 30 to 33 give 0 to 3 decimals, and other codes
        ' keep the grid's default.
        Select Case MyTable.yType And 32767
            Case 30
                interpTable1.yFormat = "F0"
            Case 31
                interpTable1.yFormat = "F1"
            Case 32
                interpTable1.yFormat = "F2"
            Case 33
                interpTable1.yFormat = "F3"
        End Select
        Select Case MyTable.zType And 32767
            Case 30
                interpTable1.zFormat = "F0"
            Case 31
                interpTable1.zFormat = "F1"
            Case 32
                interpTable1.zFormat = "F2"
            Case 33
                interpTable1.zFormat = "F3"
        End Select
        interpTable1.Values = MyTable.Values
        AddHandler interpTable1.DataChanged, AddressOf HandleChange
        interpTable1.ProtectTop = False
        interpTable1.ProtectFirst2 = False
    End Sub

    Public Sub HandleChange(ByVal sender As Object, ByVal e As ConfigText.InterpChangedEventArgs)
        Dim str As String = ""
        For row As Integer = 0 To CType(sender, ConfigText.InterpTable).yDimension - 1
            For col As Integer = 0 To CType(sender, ConfigText.InterpTable).xDimension - 1
                ' Cells go row by row with x fastest, each followed by a comma, so a 2x2 grid
                ' gives "a,b,c,d,"; empty cells stay empty fields.
                str &= CStr(IIf(e.Value(col, row) Is Nothing, "", e.Value(col, row))) & ","
            Next
        Next
        MyTable.UpdateValues(str)
        interpTable1.Values = MyTable.Values
    End Sub
End Class
