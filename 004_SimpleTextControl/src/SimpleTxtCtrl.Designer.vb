Partial Class SimpleTxtCtrl
    ''' <summary> 
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary> 
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            'Deregister from the CANWrapper
            RemoveHandler CalnoLin.CANWrapper.Instance.CANMessageRcvd, AddressOf NewCANData
            m_bEnableThread_ProcessReceivedMessages = False
            If Not m_oQueueCANMessagesRecieved Is Nothing Then
                While m_oQueueCANMessagesRecieved.Count <> 0
                    Dim oTempMsg As New CalnoLin.iFaceCANMsg
                    m_oQueueCANMessagesRecieved.TryDequeue(oTempMsg)
                End While
                m_oQueueCANMessagesRecieved = Nothing
            End If

            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)

    End Sub

#Region " Component Designer generated code "

    ''' <summary> 
    ''' Required method for Designer support - do not modify 
    ''' the contents of this method with the code editor.
    ''' </summary>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.contextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.stretchableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.closeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.centerAlignToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.changeToToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.barGraphToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.textControlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.dialGaugeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.enablePeakToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.propertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.showEnumsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.contextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'contextMenuStrip1
        '
        Me.contextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stretchableToolStripMenuItem, Me.editToolStripMenuItem, Me.closeToolStripMenuItem, Me.showEnumsToolStripMenuItem, Me.centerAlignToolStripMenuItem, Me.changeToToolStripMenuItem, Me.enablePeakToolStripMenuItem, Me.propertiesToolStripMenuItem})
        Me.contextMenuStrip1.Name = "contextMenuStrip1"
        Me.contextMenuStrip1.Size = New System.Drawing.Size(153, 202)
        '
        'stretchableToolStripMenuItem
        '
        Me.stretchableToolStripMenuItem.Image = Resource.Size
        Me.stretchableToolStripMenuItem.Name = "stretchableToolStripMenuItem"
        Me.stretchableToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.stretchableToolStripMenuItem.Text = "Stretchable"
        AddHandler Me.stretchableToolStripMenuItem.Click, AddressOf Me.StretchableToolStripMenuItemClick
        '
        'editToolStripMenuItem
        '
        Me.editToolStripMenuItem.Image = Resource.Edit
        Me.editToolStripMenuItem.Name = "editToolStripMenuItem"
        Me.editToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.editToolStripMenuItem.Text = "Edit"
        AddHandler Me.editToolStripMenuItem.Click, AddressOf Me.EditToolStripMenuItemClick
        '
        'closeToolStripMenuItem
        '
        Me.closeToolStripMenuItem.Image = Resource.Close
        Me.closeToolStripMenuItem.Name = "closeToolStripMenuItem"
        Me.closeToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.closeToolStripMenuItem.Text = "Close"
        AddHandler Me.closeToolStripMenuItem.Click, AddressOf Me.CloseToolStripMenuItemClick
        '
        'centerAlignToolStripMenuItem
        '
        Me.centerAlignToolStripMenuItem.Name = "centerAlignToolStripMenuItem"
        Me.centerAlignToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.centerAlignToolStripMenuItem.Text = "Center Align"
        AddHandler Me.centerAlignToolStripMenuItem.Click, AddressOf Me.CenterAlignToolStripMenuItemClick
        '
        'changeToToolStripMenuItem
        '
        Me.changeToToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.barGraphToolStripMenuItem, Me.textControlToolStripMenuItem, Me.dialGaugeToolStripMenuItem})
        Me.changeToToolStripMenuItem.Name = "changeToToolStripMenuItem"
        Me.changeToToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.changeToToolStripMenuItem.Text = "Change To"
        '
        'barGraphToolStripMenuItem
        '
        Me.barGraphToolStripMenuItem.Image = Resource.BarGauge
        Me.barGraphToolStripMenuItem.Name = "barGraphToolStripMenuItem"
        Me.barGraphToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.barGraphToolStripMenuItem.Text = "Bar Graph"
        AddHandler Me.barGraphToolStripMenuItem.Click, AddressOf Me.BarGraphToolStripMenuItemClick
        '
        'textControlToolStripMenuItem
        '
        Me.textControlToolStripMenuItem.Image = Resource.NumGauge
        Me.textControlToolStripMenuItem.Name = "textControlToolStripMenuItem"
        Me.textControlToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.textControlToolStripMenuItem.Text = "Number Gauge"
        AddHandler Me.textControlToolStripMenuItem.Click, AddressOf Me.TextControlToolStripMenuItemClick
        '
        'dialGaugeToolStripMenuItem
        '
        Me.dialGaugeToolStripMenuItem.Image = Resource.DialGauge
        Me.dialGaugeToolStripMenuItem.Name = "dialGaugeToolStripMenuItem"
        Me.dialGaugeToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.dialGaugeToolStripMenuItem.Text = "Dial Gauge"
        AddHandler Me.dialGaugeToolStripMenuItem.Click, AddressOf Me.DialGaugeToolStripMenuItemClick
        '
        'enablePeakToolStripMenuItem
        '
        Me.enablePeakToolStripMenuItem.Name = "enablePeakToolStripMenuItem"
        Me.enablePeakToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.enablePeakToolStripMenuItem.Text = "Enable Peak"
        AddHandler Me.enablePeakToolStripMenuItem.Click, AddressOf Me.EnablePeakToolStripMenuItemClick
        '
        'propertiesToolStripMenuItem
        '
        Me.propertiesToolStripMenuItem.Name = "propertiesToolStripMenuItem"
        Me.propertiesToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.propertiesToolStripMenuItem.Text = "Properties"
        AddHandler Me.propertiesToolStripMenuItem.Click, AddressOf Me.PropertiesToolStripMenuItemClick
        '
        'showEnumsToolStripMenuItem
        '
        Me.showEnumsToolStripMenuItem.Name = "showEnumsToolStripMenuItem"
        Me.showEnumsToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.showEnumsToolStripMenuItem.Text = "Show Enums"
        AddHandler Me.showEnumsToolStripMenuItem.Click, AddressOf Me.ShowEnumsToolStripMenuItemClick
        '
        'SimpleTxtCtrl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ContextMenuStrip = Me.contextMenuStrip1
        Me.DoubleBuffered = True
        Me.Name = "SimpleTxtCtrl"
        Me.Size = New System.Drawing.Size(100, 30)
        AddHandler Me.Paint, AddressOf Me.SimpleTxtCtrlPaint
        AddHandler Me.KeyUp, AddressOf Me.SimpleTxtCtrlKeyUp
        AddHandler Me.MouseDown, AddressOf Me.SimpleTxtCtrlMouseDown
        AddHandler Me.MouseEnter, AddressOf Me.SimpleTxtCtrlMouseEnter
        AddHandler Me.MouseMove, AddressOf Me.SimpleTxtCtrlMouseMove
        AddHandler Me.MouseUp, AddressOf Me.SimpleTxtCtrlMouseUp
        AddHandler Me.Resize, AddressOf Me.SimpleTxtCtrlResize
        Me.contextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Private showEnumsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private centerAlignToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private propertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private enablePeakToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private dialGaugeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private textControlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private barGraphToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private changeToToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private editToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private closeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private stretchableToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private contextMenuStrip1 As System.Windows.Forms.ContextMenuStrip

End Class
