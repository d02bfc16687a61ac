Partial Class InterpTable
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Private Offset As System.Windows.Forms.ToolStripTextBox
    Private Multiply As System.Windows.Forms.ToolStripTextBox
    Private addByToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private multiplyByToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private toolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private graphToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private pasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private copyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private CopySep As System.Windows.Forms.ToolStripSeparator
    Private decimalPlacesToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Private decimalPlacesToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Private decimalPlaceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private decimalPlacesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private CtxMenu As System.Windows.Forms.ContextMenuStrip

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        CtxMenu = New ContextMenuStrip(components)
        decimalPlacesToolStripMenuItem = New ToolStripMenuItem()
        decimalPlaceToolStripMenuItem = New ToolStripMenuItem()
        decimalPlacesToolStripMenuItem1 = New ToolStripMenuItem()
        decimalPlacesToolStripMenuItem2 = New ToolStripMenuItem()
        CopySep = New ToolStripSeparator()
        copyToolStripMenuItem = New ToolStripMenuItem()
        pasteToolStripMenuItem = New ToolStripMenuItem()
        graphToolStripMenuItem = New ToolStripMenuItem()
        toolsToolStripMenuItem = New ToolStripMenuItem()
        multiplyByToolStripMenuItem = New ToolStripMenuItem()
        Multiply = New ToolStripTextBox()
        addByToolStripMenuItem = New ToolStripMenuItem()
        Offset = New ToolStripTextBox()
        CtxMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'CtxMenu
        '
        CtxMenu.Items.AddRange(New ToolStripItem() {decimalPlacesToolStripMenuItem, decimalPlaceToolStripMenuItem, decimalPlacesToolStripMenuItem1, decimalPlacesToolStripMenuItem2, CopySep, copyToolStripMenuItem, pasteToolStripMenuItem, graphToolStripMenuItem, toolsToolStripMenuItem})
        CtxMenu.Name = "CtxMenu"
        CtxMenu.Size = New System.Drawing.Size(163, 208)
        AddHandler CtxMenu.Closing, AddressOf CtxMenuClosing
        AddHandler CtxMenu.Opening, AddressOf CtxMenuOpening
        '
        'decimalPlacesToolStripMenuItem
        '
        decimalPlacesToolStripMenuItem.Name = "decimalPlacesToolStripMenuItem"
        decimalPlacesToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        decimalPlacesToolStripMenuItem.Text = "0 Decimal places"
        AddHandler decimalPlacesToolStripMenuItem.Click, AddressOf DpsChangedClck
        '
        'decimalPlaceToolStripMenuItem
        '
        decimalPlaceToolStripMenuItem.Name = "decimalPlaceToolStripMenuItem"
        decimalPlaceToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        decimalPlaceToolStripMenuItem.Text = "1 Decimal place"
        AddHandler decimalPlaceToolStripMenuItem.Click, AddressOf DpsChangedClck
        '
        'decimalPlacesToolStripMenuItem1
        '
        decimalPlacesToolStripMenuItem1.Name = "decimalPlacesToolStripMenuItem1"
        decimalPlacesToolStripMenuItem1.Size = New System.Drawing.Size(162, 22)
        decimalPlacesToolStripMenuItem1.Text = "2 Decimal places"
        AddHandler decimalPlacesToolStripMenuItem1.Click, AddressOf DpsChangedClck
        '
        'decimalPlacesToolStripMenuItem2
        '
        decimalPlacesToolStripMenuItem2.Name = "decimalPlacesToolStripMenuItem2"
        decimalPlacesToolStripMenuItem2.Size = New System.Drawing.Size(162, 22)
        decimalPlacesToolStripMenuItem2.Text = "3 Decimal places"
        AddHandler decimalPlacesToolStripMenuItem2.Click, AddressOf DpsChangedClck
        '
        'CopySep
        '
        CopySep.Name = "CopySep"
        CopySep.Size = New System.Drawing.Size(159, 6)
        '
        'copyToolStripMenuItem
        '
        copyToolStripMenuItem.Name = "copyToolStripMenuItem"
        copyToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        copyToolStripMenuItem.Text = "Copy"
        AddHandler copyToolStripMenuItem.Click, AddressOf CopyToolStripMenuItemClick
        '
        'pasteToolStripMenuItem
        '
        pasteToolStripMenuItem.Enabled = False
        pasteToolStripMenuItem.Name = "pasteToolStripMenuItem"
        pasteToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        pasteToolStripMenuItem.Text = "Paste"
        AddHandler pasteToolStripMenuItem.Click, AddressOf PasteToolStripMenuItemClick
        '
        'graphToolStripMenuItem
        '
        graphToolStripMenuItem.Name = "graphToolStripMenuItem"
        graphToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        graphToolStripMenuItem.Text = "Graph"
        '
        'toolsToolStripMenuItem
        '
        toolsToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {multiplyByToolStripMenuItem, addByToolStripMenuItem})
        toolsToolStripMenuItem.Name = "toolsToolStripMenuItem"
        toolsToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        toolsToolStripMenuItem.Text = "Tools"
        '
        'multiplyByToolStripMenuItem
        '
        multiplyByToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Multiply})
        multiplyByToolStripMenuItem.Name = "multiplyByToolStripMenuItem"
        multiplyByToolStripMenuItem.Size = New System.Drawing.Size(106, 22)
        multiplyByToolStripMenuItem.Text = "Gain"
        '
        'Multiply
        '
        Multiply.Name = "Multiply"
        Multiply.Size = New System.Drawing.Size(100, 23)
        AddHandler Multiply.KeyPress, AddressOf HandleEnterKey
        '
        'addByToolStripMenuItem
        '
        addByToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Offset})
        addByToolStripMenuItem.Name = "addByToolStripMenuItem"
        addByToolStripMenuItem.Size = New System.Drawing.Size(106, 22)
        addByToolStripMenuItem.Text = "Offset"
        '
        'Offset
        '
        Offset.Name = "Offset"
        Offset.Size = New System.Drawing.Size(100, 23)
        AddHandler Offset.KeyPress, AddressOf HandleEnterKey
        '
        'InterpTable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ContextMenuStrip = CtxMenu
        Me.DoubleBuffered = True
        Me.Name = "InterpTable"
        Me.Size = New System.Drawing.Size(331, 65)
        AddHandler Me.Paint, AddressOf InterpTablePaint
        AddHandler Me.KeyDown, AddressOf InterpTableKeyDown
        AddHandler Me.KeyPress, AddressOf InterpTableKeyPress
        AddHandler Me.Leave, AddressOf InterpTableLeave
        AddHandler Me.MouseDown, AddressOf InterpTableMouseDown
        AddHandler Me.MouseMove, AddressOf InterpTableMouseMove
        AddHandler Me.MouseUp, AddressOf InterpTableMouseUp
        CtxMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
