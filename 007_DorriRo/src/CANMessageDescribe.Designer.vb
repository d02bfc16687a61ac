<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CANMessageDescribe
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.gbMessageDetails = New System.Windows.Forms.GroupBox()
        Me.MultiplexedChk = New System.Windows.Forms.CheckBox()
        Me.ExtIDChk = New System.Windows.Forms.CheckBox()
        Me.CPMsgIDCmb = New System.Windows.Forms.ComboBox()
        Me.CPNameTxt = New System.Windows.Forms.TextBox()
        Me.lblMessageID = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.gbParameterConfiguration = New System.Windows.Forms.GroupBox()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.CPFilterTxt = New System.Windows.Forms.TextBox()
        Me.CPLenTxt = New System.Windows.Forms.TextBox()
        Me.OffGainChk = New System.Windows.Forms.CheckBox()
        Me.BigEndianChk = New System.Windows.Forms.CheckBox()
        Me.CPStartBitTxt = New System.Windows.Forms.TextBox()
        Me.SignedChk = New System.Windows.Forms.CheckBox()
        Me.lblLength = New System.Windows.Forms.Label()
        Me.lblStartBit = New System.Windows.Forms.Label()
        Me.CPOffsetTxt = New System.Windows.Forms.TextBox()
        Me.CPGainTxt = New System.Windows.Forms.TextBox()
        Me.lblOffset = New System.Windows.Forms.Label()
        Me.lblGain = New System.Windows.Forms.Label()
        Me.CPFormatTxt = New System.Windows.Forms.TextBox()
        Me.CPUnitTxt = New System.Windows.Forms.TextBox()
        Me.CPErrorMaxTxt = New System.Windows.Forms.TextBox()
        Me.CPErrorMinTxt = New System.Windows.Forms.TextBox()
        Me.lblFormat = New System.Windows.Forms.Label()
        Me.lblUnit = New System.Windows.Forms.Label()
        Me.CancelCmd = New System.Windows.Forms.Button()
        Me.OKCmd = New System.Windows.Forms.Button()
        Me.gbCANMessageInformation = New System.Windows.Forms.GroupBox()
        Me.OutputLbl = New System.Windows.Forms.Label()
        Me.CANBits = New CANBitMap.CANBitDisplay()
        Me.UpdateTmr = New System.Windows.Forms.Timer(Me.components)
        Me.EnumList = New System.Windows.Forms.Button()
        Me.lblErrorRange = New System.Windows.Forms.Label()
        Me.gbParameterOptions = New System.Windows.Forms.GroupBox()
        Me.IncludeInCSVCreationChk = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CPViewableMaxTxt = New System.Windows.Forms.TextBox()
        Me.CPViewableMinTxt = New System.Windows.Forms.TextBox()
        Me.lblViewableRange = New System.Windows.Forms.Label()
        Me.gbMultiplexDetails = New System.Windows.Forms.GroupBox()
        Me.lblMUXParameterReference = New System.Windows.Forms.Label()
        Me.MUXParamReferenceChk = New System.Windows.Forms.CheckBox()
        Me.CPMUXParamCmb = New System.Windows.Forms.ComboBox()
        Me.lblMUXIndex = New System.Windows.Forms.Label()
        Me.CPMUXValueTxt = New System.Windows.Forms.TextBox()
        Me.CPMUXLengthTxt = New System.Windows.Forms.TextBox()
        Me.CPMUXStartBitTxt = New System.Windows.Forms.TextBox()
        Me.lblMUXLength = New System.Windows.Forms.Label()
        Me.lblMUXStartBit = New System.Windows.Forms.Label()
        Me.gbMessageDetails.SuspendLayout()
        Me.gbParameterConfiguration.SuspendLayout()
        Me.gbCANMessageInformation.SuspendLayout()
        Me.gbParameterOptions.SuspendLayout()
        Me.gbMultiplexDetails.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbMessageDetails
        '
        Me.gbMessageDetails.Controls.Add(Me.MultiplexedChk)
        Me.gbMessageDetails.Controls.Add(Me.ExtIDChk)
        Me.gbMessageDetails.Controls.Add(Me.CPMsgIDCmb)
        Me.gbMessageDetails.Controls.Add(Me.CPNameTxt)
        Me.gbMessageDetails.Controls.Add(Me.lblMessageID)
        Me.gbMessageDetails.Controls.Add(Me.lblName)
        Me.gbMessageDetails.Location = New System.Drawing.Point(12, 8)
        Me.gbMessageDetails.Name = "gbMessageDetails"
        Me.gbMessageDetails.Size = New System.Drawing.Size(569, 80)
        Me.gbMessageDetails.TabIndex = 0
        Me.gbMessageDetails.TabStop = False
        Me.gbMessageDetails.Text = "Message Details"
        '
        'MultiplexedChk
        '
        Me.MultiplexedChk.AutoSize = True
        Me.MultiplexedChk.Location = New System.Drawing.Point(378, 21)
        Me.MultiplexedChk.Name = "MultiplexedChk"
        Me.MultiplexedChk.Size = New System.Drawing.Size(79, 17)
        Me.MultiplexedChk.TabIndex = 2
        Me.MultiplexedChk.Text = "Multiplexed"
        Me.MultiplexedChk.UseVisualStyleBackColor = True
        '
        'ExtIDChk
        '
        Me.ExtIDChk.AutoSize = True
        Me.ExtIDChk.Location = New System.Drawing.Point(378, 47)
        Me.ExtIDChk.Name = "ExtIDChk"
        Me.ExtIDChk.Size = New System.Drawing.Size(85, 17)
        Me.ExtIDChk.TabIndex = 3
        Me.ExtIDChk.Text = "Extended ID"
        Me.ExtIDChk.UseVisualStyleBackColor = True
        '
        'CPMsgIDCmb
        '
        Me.CPMsgIDCmb.FormattingEnabled = True
        Me.CPMsgIDCmb.Location = New System.Drawing.Point(204, 45)
        Me.CPMsgIDCmb.Name = "CPMsgIDCmb"
        Me.CPMsgIDCmb.Size = New System.Drawing.Size(168, 21)
        Me.CPMsgIDCmb.TabIndex = 1
        '
        'CPNameTxt
        '
        Me.CPNameTxt.Location = New System.Drawing.Point(204, 19)
        Me.CPNameTxt.Name = "CPNameTxt"
        Me.CPNameTxt.Size = New System.Drawing.Size(168, 20)
        Me.CPNameTxt.TabIndex = 0
        '
        'lblMessageID
        '
        Me.lblMessageID.AutoSize = True
        Me.lblMessageID.Location = New System.Drawing.Point(134, 48)
        Me.lblMessageID.Name = "lblMessageID"
        Me.lblMessageID.Size = New System.Drawing.Size(64, 13)
        Me.lblMessageID.TabIndex = 0
        Me.lblMessageID.Text = "Message ID"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(163, 22)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(35, 13)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Name"
        '
        'gbParameterConfiguration
        '
        Me.gbParameterConfiguration.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gbParameterConfiguration.Controls.Add(Me.lblFilter)
        Me.gbParameterConfiguration.Controls.Add(Me.CPFilterTxt)
        Me.gbParameterConfiguration.Controls.Add(Me.CPLenTxt)
        Me.gbParameterConfiguration.Controls.Add(Me.OffGainChk)
        Me.gbParameterConfiguration.Controls.Add(Me.BigEndianChk)
        Me.gbParameterConfiguration.Controls.Add(Me.CPStartBitTxt)
        Me.gbParameterConfiguration.Controls.Add(Me.SignedChk)
        Me.gbParameterConfiguration.Controls.Add(Me.lblLength)
        Me.gbParameterConfiguration.Controls.Add(Me.lblStartBit)
        Me.gbParameterConfiguration.Controls.Add(Me.CPOffsetTxt)
        Me.gbParameterConfiguration.Controls.Add(Me.CPGainTxt)
        Me.gbParameterConfiguration.Controls.Add(Me.lblOffset)
        Me.gbParameterConfiguration.Controls.Add(Me.lblGain)
        Me.gbParameterConfiguration.Location = New System.Drawing.Point(12, 235)
        Me.gbParameterConfiguration.Name = "gbParameterConfiguration"
        Me.gbParameterConfiguration.Size = New System.Drawing.Size(278, 185)
        Me.gbParameterConfiguration.TabIndex = 2
        Me.gbParameterConfiguration.TabStop = False
        Me.gbParameterConfiguration.Text = "Parameter Configuration"
        '
        'lblFilter
        '
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Location = New System.Drawing.Point(54, 131)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(29, 13)
        Me.lblFilter.TabIndex = 8
        Me.lblFilter.Text = "Filter"
        '
        'CPFilterTxt
        '
        Me.CPFilterTxt.Location = New System.Drawing.Point(94, 128)
        Me.CPFilterTxt.Name = "CPFilterTxt"
        Me.CPFilterTxt.Size = New System.Drawing.Size(168, 20)
        Me.CPFilterTxt.TabIndex = 4
        Me.CPFilterTxt.Text = "1"
        '
        'CPLenTxt
        '
        Me.CPLenTxt.Location = New System.Drawing.Point(94, 50)
        Me.CPLenTxt.Name = "CPLenTxt"
        Me.CPLenTxt.Size = New System.Drawing.Size(168, 20)
        Me.CPLenTxt.TabIndex = 1
        Me.CPLenTxt.Text = "1"
        '
        'OffGainChk
        '
        Me.OffGainChk.AutoSize = True
        Me.OffGainChk.Location = New System.Drawing.Point(160, 158)
        Me.OffGainChk.Name = "OffGainChk"
        Me.OffGainChk.Size = New System.Drawing.Size(103, 17)
        Me.OffGainChk.TabIndex = 7
        Me.OffGainChk.Text = "Offset then Gain"
        Me.OffGainChk.UseVisualStyleBackColor = True
        '
        'BigEndianChk
        '
        Me.BigEndianChk.AutoSize = True
        Me.BigEndianChk.Location = New System.Drawing.Point(77, 158)
        Me.BigEndianChk.Name = "BigEndianChk"
        Me.BigEndianChk.Size = New System.Drawing.Size(77, 17)
        Me.BigEndianChk.TabIndex = 6
        Me.BigEndianChk.Text = "Big Endian"
        Me.BigEndianChk.UseVisualStyleBackColor = True
        '
        'CPStartBitTxt
        '
        Me.CPStartBitTxt.Location = New System.Drawing.Point(94, 24)
        Me.CPStartBitTxt.Name = "CPStartBitTxt"
        Me.CPStartBitTxt.Size = New System.Drawing.Size(168, 20)
        Me.CPStartBitTxt.TabIndex = 0
        Me.CPStartBitTxt.Text = "0"
        '
        'SignedChk
        '
        Me.SignedChk.AutoSize = True
        Me.SignedChk.Location = New System.Drawing.Point(12, 158)
        Me.SignedChk.Name = "SignedChk"
        Me.SignedChk.Size = New System.Drawing.Size(59, 17)
        Me.SignedChk.TabIndex = 5
        Me.SignedChk.Text = "Signed"
        Me.SignedChk.UseVisualStyleBackColor = True
        '
        'lblLength
        '
        Me.lblLength.AutoSize = True
        Me.lblLength.Location = New System.Drawing.Point(48, 53)
        Me.lblLength.Name = "lblLength"
        Me.lblLength.Size = New System.Drawing.Size(40, 13)
        Me.lblLength.TabIndex = 1
        Me.lblLength.Text = "Length"
        '
        'lblStartBit
        '
        Me.lblStartBit.AutoSize = True
        Me.lblStartBit.Location = New System.Drawing.Point(44, 27)
        Me.lblStartBit.Name = "lblStartBit"
        Me.lblStartBit.Size = New System.Drawing.Size(44, 13)
        Me.lblStartBit.TabIndex = 1
        Me.lblStartBit.Text = "Start Bit"
        '
        'CPOffsetTxt
        '
        Me.CPOffsetTxt.Location = New System.Drawing.Point(94, 102)
        Me.CPOffsetTxt.Name = "CPOffsetTxt"
        Me.CPOffsetTxt.Size = New System.Drawing.Size(168, 20)
        Me.CPOffsetTxt.TabIndex = 3
        Me.CPOffsetTxt.Text = "0"
        '
        'CPGainTxt
        '
        Me.CPGainTxt.Location = New System.Drawing.Point(95, 76)
        Me.CPGainTxt.Name = "CPGainTxt"
        Me.CPGainTxt.Size = New System.Drawing.Size(168, 20)
        Me.CPGainTxt.TabIndex = 2
        Me.CPGainTxt.Text = "1"
        '
        'lblOffset
        '
        Me.lblOffset.AutoSize = True
        Me.lblOffset.Location = New System.Drawing.Point(53, 105)
        Me.lblOffset.Name = "lblOffset"
        Me.lblOffset.Size = New System.Drawing.Size(35, 13)
        Me.lblOffset.TabIndex = 0
        Me.lblOffset.Text = "Offset"
        '
        'lblGain
        '
        Me.lblGain.AutoSize = True
        Me.lblGain.Location = New System.Drawing.Point(59, 79)
        Me.lblGain.Name = "lblGain"
        Me.lblGain.Size = New System.Drawing.Size(29, 13)
        Me.lblGain.TabIndex = 0
        Me.lblGain.Text = "Gain"
        '
        'CPFormatTxt
        '
        Me.CPFormatTxt.Location = New System.Drawing.Point(94, 102)
        Me.CPFormatTxt.Name = "CPFormatTxt"
        Me.CPFormatTxt.Size = New System.Drawing.Size(168, 20)
        Me.CPFormatTxt.TabIndex = 5
        '
        'CPUnitTxt
        '
        Me.CPUnitTxt.Location = New System.Drawing.Point(94, 76)
        Me.CPUnitTxt.Name = "CPUnitTxt"
        Me.CPUnitTxt.Size = New System.Drawing.Size(168, 20)
        Me.CPUnitTxt.TabIndex = 4
        '
        'CPErrorMaxTxt
        '
        Me.CPErrorMaxTxt.Location = New System.Drawing.Point(188, 24)
        Me.CPErrorMaxTxt.Name = "CPErrorMaxTxt"
        Me.CPErrorMaxTxt.Size = New System.Drawing.Size(75, 20)
        Me.CPErrorMaxTxt.TabIndex = 1
        Me.CPErrorMaxTxt.Text = "100"
        '
        'CPErrorMinTxt
        '
        Me.CPErrorMinTxt.Location = New System.Drawing.Point(96, 24)
        Me.CPErrorMinTxt.Name = "CPErrorMinTxt"
        Me.CPErrorMinTxt.Size = New System.Drawing.Size(75, 20)
        Me.CPErrorMinTxt.TabIndex = 0
        Me.CPErrorMinTxt.Text = "0"
        '
        'lblFormat
        '
        Me.lblFormat.AutoSize = True
        Me.lblFormat.Location = New System.Drawing.Point(49, 105)
        Me.lblFormat.Name = "lblFormat"
        Me.lblFormat.Size = New System.Drawing.Size(39, 13)
        Me.lblFormat.TabIndex = 0
        Me.lblFormat.Text = "Format"
        '
        'lblUnit
        '
        Me.lblUnit.AutoSize = True
        Me.lblUnit.Location = New System.Drawing.Point(62, 79)
        Me.lblUnit.Name = "lblUnit"
        Me.lblUnit.Size = New System.Drawing.Size(26, 13)
        Me.lblUnit.TabIndex = 0
        Me.lblUnit.Text = "Unit"
        '
        'CancelCmd
        '
        Me.CancelCmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelCmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelCmd.Image = Global.DorriRo.My.Resources.Resources.Cancel
        Me.CancelCmd.Location = New System.Drawing.Point(425, 592)
        Me.CancelCmd.Name = "CancelCmd"
        Me.CancelCmd.Size = New System.Drawing.Size(75, 36)
        Me.CancelCmd.TabIndex = 4
        Me.CancelCmd.UseVisualStyleBackColor = True
        '
        'OKCmd
        '
        Me.OKCmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKCmd.Image = Global.DorriRo.My.Resources.Resources.OK
        Me.OKCmd.Location = New System.Drawing.Point(506, 592)
        Me.OKCmd.Name = "OKCmd"
        Me.OKCmd.Size = New System.Drawing.Size(75, 36)
        Me.OKCmd.TabIndex = 5
        Me.OKCmd.UseVisualStyleBackColor = True
        '
        'gbCANMessageInformation
        '
        Me.gbCANMessageInformation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gbCANMessageInformation.Controls.Add(Me.OutputLbl)
        Me.gbCANMessageInformation.Controls.Add(Me.CANBits)
        Me.gbCANMessageInformation.Location = New System.Drawing.Point(296, 235)
        Me.gbCANMessageInformation.Name = "gbCANMessageInformation"
        Me.gbCANMessageInformation.Size = New System.Drawing.Size(283, 351)
        Me.gbCANMessageInformation.TabIndex = 5
        Me.gbCANMessageInformation.TabStop = False
        Me.gbCANMessageInformation.Text = "CAN Message Information"
        '
        'OutputLbl
        '
        Me.OutputLbl.BackColor = System.Drawing.SystemColors.ControlDark
        Me.OutputLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OutputLbl.Location = New System.Drawing.Point(6, 273)
        Me.OutputLbl.Name = "OutputLbl"
        Me.OutputLbl.Size = New System.Drawing.Size(271, 30)
        Me.OutputLbl.TabIndex = 1
        Me.OutputLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CANBits
        '
        Me.CANBits.BigEndian = False
        Me.CANBits.Data = Nothing
        Me.CANBits.DLC = 0
        Me.CANBits.HighlightColour = System.Drawing.Color.FromArgb(CType(CType(65, Byte), Integer), CType(CType(196, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.CANBits.Length = 0
        Me.CANBits.Location = New System.Drawing.Point(18, 38)
        Me.CANBits.MaximumSize = New System.Drawing.Size(400, 400)
        Me.CANBits.MinimumSize = New System.Drawing.Size(200, 200)
        Me.CANBits.MultiplexColour = System.Drawing.Color.FromArgb(CType(CType(65, Byte), Integer), CType(CType(96, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.CANBits.MUXEnable = False
        Me.CANBits.MUXLength = 0
        Me.CANBits.MUXStartBit = 0
        Me.CANBits.MUXValue = 0
        Me.CANBits.Name = "CANBits"
        Me.CANBits.Size = New System.Drawing.Size(264, 220)
        Me.CANBits.StartBit = 0
        Me.CANBits.TabIndex = 0
        '
        'UpdateTmr
        '
        Me.UpdateTmr.Enabled = True
        '
        'EnumList
        '
        Me.EnumList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EnumList.Image = Global.DorriRo.My.Resources.Resources.Notes
        Me.EnumList.Location = New System.Drawing.Point(347, 592)
        Me.EnumList.Name = "EnumList"
        Me.EnumList.Size = New System.Drawing.Size(72, 36)
        Me.EnumList.TabIndex = 6
        Me.EnumList.UseVisualStyleBackColor = True
        '
        'lblErrorRange
        '
        Me.lblErrorRange.AutoSize = True
        Me.lblErrorRange.Location = New System.Drawing.Point(26, 27)
        Me.lblErrorRange.Name = "lblErrorRange"
        Me.lblErrorRange.Size = New System.Drawing.Size(64, 13)
        Me.lblErrorRange.TabIndex = 8
        Me.lblErrorRange.Text = "Error Range"
        '
        'gbParameterOptions
        '
        Me.gbParameterOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gbParameterOptions.Controls.Add(Me.IncludeInCSVCreationChk)
        Me.gbParameterOptions.Controls.Add(Me.Label12)
        Me.gbParameterOptions.Controls.Add(Me.Label7)
        Me.gbParameterOptions.Controls.Add(Me.lblErrorRange)
        Me.gbParameterOptions.Controls.Add(Me.lblUnit)
        Me.gbParameterOptions.Controls.Add(Me.CPViewableMaxTxt)
        Me.gbParameterOptions.Controls.Add(Me.CPFormatTxt)
        Me.gbParameterOptions.Controls.Add(Me.CPUnitTxt)
        Me.gbParameterOptions.Controls.Add(Me.CPViewableMinTxt)
        Me.gbParameterOptions.Controls.Add(Me.lblViewableRange)
        Me.gbParameterOptions.Controls.Add(Me.CPErrorMaxTxt)
        Me.gbParameterOptions.Controls.Add(Me.CPErrorMinTxt)
        Me.gbParameterOptions.Controls.Add(Me.lblFormat)
        Me.gbParameterOptions.Location = New System.Drawing.Point(11, 426)
        Me.gbParameterOptions.Name = "gbParameterOptions"
        Me.gbParameterOptions.Size = New System.Drawing.Size(278, 160)
        Me.gbParameterOptions.TabIndex = 3
        Me.gbParameterOptions.TabStop = False
        Me.gbParameterOptions.Text = "Parameter Options"
        '
        'IncludeInCSVCreationChk
        '
        Me.IncludeInCSVCreationChk.AutoSize = True
        Me.IncludeInCSVCreationChk.Checked = True
        Me.IncludeInCSVCreationChk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IncludeInCSVCreationChk.Location = New System.Drawing.Point(94, 130)
        Me.IncludeInCSVCreationChk.Name = "IncludeInCSVCreationChk"
        Me.IncludeInCSVCreationChk.Size = New System.Drawing.Size(139, 17)
        Me.IncludeInCSVCreationChk.TabIndex = 6
        Me.IncludeInCSVCreationChk.Text = "Include In CSV Creation"
        Me.IncludeInCSVCreationChk.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(175, 27)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(10, 13)
        Me.Label12.TabIndex = 13
        Me.Label12.Text = "-"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(174, 53)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(10, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "-"
        '
        'CPViewableMaxTxt
        '
        Me.CPViewableMaxTxt.Location = New System.Drawing.Point(187, 50)
        Me.CPViewableMaxTxt.Name = "CPViewableMaxTxt"
        Me.CPViewableMaxTxt.Size = New System.Drawing.Size(75, 20)
        Me.CPViewableMaxTxt.TabIndex = 3
        Me.CPViewableMaxTxt.Text = "100"
        '
        'CPViewableMinTxt
        '
        Me.CPViewableMinTxt.Location = New System.Drawing.Point(95, 50)
        Me.CPViewableMinTxt.Name = "CPViewableMinTxt"
        Me.CPViewableMinTxt.Size = New System.Drawing.Size(75, 20)
        Me.CPViewableMinTxt.TabIndex = 2
        Me.CPViewableMinTxt.Text = "0"
        '
        'lblViewableRange
        '
        Me.lblViewableRange.AutoSize = True
        Me.lblViewableRange.Location = New System.Drawing.Point(4, 53)
        Me.lblViewableRange.Name = "lblViewableRange"
        Me.lblViewableRange.Size = New System.Drawing.Size(85, 13)
        Me.lblViewableRange.TabIndex = 9
        Me.lblViewableRange.Text = "Viewable Range"
        '
        'gbMultiplexDetails
        '
        Me.gbMultiplexDetails.Controls.Add(Me.lblMUXParameterReference)
        Me.gbMultiplexDetails.Controls.Add(Me.MUXParamReferenceChk)
        Me.gbMultiplexDetails.Controls.Add(Me.CPMUXParamCmb)
        Me.gbMultiplexDetails.Controls.Add(Me.lblMUXIndex)
        Me.gbMultiplexDetails.Controls.Add(Me.CPMUXValueTxt)
        Me.gbMultiplexDetails.Controls.Add(Me.CPMUXLengthTxt)
        Me.gbMultiplexDetails.Controls.Add(Me.CPMUXStartBitTxt)
        Me.gbMultiplexDetails.Controls.Add(Me.lblMUXLength)
        Me.gbMultiplexDetails.Controls.Add(Me.lblMUXStartBit)
        Me.gbMultiplexDetails.Location = New System.Drawing.Point(11, 94)
        Me.gbMultiplexDetails.Name = "gbMultiplexDetails"
        Me.gbMultiplexDetails.Size = New System.Drawing.Size(569, 135)
        Me.gbMultiplexDetails.TabIndex = 1
        Me.gbMultiplexDetails.TabStop = False
        Me.gbMultiplexDetails.Text = "Multiplex Details"
        '
        'lblMUXParameterReference
        '
        Me.lblMUXParameterReference.AutoSize = True
        Me.lblMUXParameterReference.Location = New System.Drawing.Point(91, 23)
        Me.lblMUXParameterReference.Name = "lblMUXParameterReference"
        Me.lblMUXParameterReference.Size = New System.Drawing.Size(108, 13)
        Me.lblMUXParameterReference.TabIndex = 5
        Me.lblMUXParameterReference.Text = "Parameter Reference"
        '
        'MUXParamReferenceChk
        '
        Me.MUXParamReferenceChk.AutoSize = True
        Me.MUXParamReferenceChk.Checked = True
        Me.MUXParamReferenceChk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MUXParamReferenceChk.Location = New System.Drawing.Point(379, 22)
        Me.MUXParamReferenceChk.Name = "MUXParamReferenceChk"
        Me.MUXParamReferenceChk.Size = New System.Drawing.Size(149, 17)
        Me.MUXParamReferenceChk.TabIndex = 1
        Me.MUXParamReferenceChk.Text = "Use Parameter Reference"
        Me.MUXParamReferenceChk.UseVisualStyleBackColor = True
        '
        'CPMUXParamCmb
        '
        Me.CPMUXParamCmb.FormattingEnabled = True
        Me.CPMUXParamCmb.Location = New System.Drawing.Point(205, 20)
        Me.CPMUXParamCmb.Name = "CPMUXParamCmb"
        Me.CPMUXParamCmb.Size = New System.Drawing.Size(168, 21)
        Me.CPMUXParamCmb.TabIndex = 0
        '
        'lblMUXIndex
        '
        Me.lblMUXIndex.AutoSize = True
        Me.lblMUXIndex.Location = New System.Drawing.Point(136, 102)
        Me.lblMUXIndex.Name = "lblMUXIndex"
        Me.lblMUXIndex.Size = New System.Drawing.Size(63, 13)
        Me.lblMUXIndex.TabIndex = 3
        Me.lblMUXIndex.Text = "Index Value"
        '
        'CPMUXValueTxt
        '
        Me.CPMUXValueTxt.Location = New System.Drawing.Point(205, 99)
        Me.CPMUXValueTxt.Name = "CPMUXValueTxt"
        Me.CPMUXValueTxt.Size = New System.Drawing.Size(168, 20)
        Me.CPMUXValueTxt.TabIndex = 4
        Me.CPMUXValueTxt.Text = "0"
        '
        'CPMUXLengthTxt
        '
        Me.CPMUXLengthTxt.Location = New System.Drawing.Point(205, 73)
        Me.CPMUXLengthTxt.Name = "CPMUXLengthTxt"
        Me.CPMUXLengthTxt.Size = New System.Drawing.Size(168, 20)
        Me.CPMUXLengthTxt.TabIndex = 3
        Me.CPMUXLengthTxt.Text = "0"
        '
        'CPMUXStartBitTxt
        '
        Me.CPMUXStartBitTxt.Location = New System.Drawing.Point(205, 47)
        Me.CPMUXStartBitTxt.Name = "CPMUXStartBitTxt"
        Me.CPMUXStartBitTxt.Size = New System.Drawing.Size(168, 20)
        Me.CPMUXStartBitTxt.TabIndex = 2
        Me.CPMUXStartBitTxt.Text = "0"
        '
        'lblMUXLength
        '
        Me.lblMUXLength.AutoSize = True
        Me.lblMUXLength.Location = New System.Drawing.Point(129, 76)
        Me.lblMUXLength.Name = "lblMUXLength"
        Me.lblMUXLength.Size = New System.Drawing.Size(70, 13)
        Me.lblMUXLength.TabIndex = 0
        Me.lblMUXLength.Text = "Value Length"
        '
        'lblMUXStartBit
        '
        Me.lblMUXStartBit.AutoSize = True
        Me.lblMUXStartBit.Location = New System.Drawing.Point(125, 50)
        Me.lblMUXStartBit.Name = "lblMUXStartBit"
        Me.lblMUXStartBit.Size = New System.Drawing.Size(74, 13)
        Me.lblMUXStartBit.TabIndex = 0
        Me.lblMUXStartBit.Text = "Value Start Bit"
        '
        'CANMessageDescribe
        '
        Me.AcceptButton = Me.OKCmd
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.ControlDark
        Me.CancelButton = Me.CancelCmd
        Me.ClientSize = New System.Drawing.Size(593, 636)
        Me.Controls.Add(Me.gbMultiplexDetails)
        Me.Controls.Add(Me.gbParameterOptions)
        Me.Controls.Add(Me.EnumList)
        Me.Controls.Add(Me.gbCANMessageInformation)
        Me.Controls.Add(Me.OKCmd)
        Me.Controls.Add(Me.CancelCmd)
        Me.Controls.Add(Me.gbParameterConfiguration)
        Me.Controls.Add(Me.gbMessageDetails)
        Me.Icon = Global.DorriRo.My.Resources.Resources.CANBusIcon
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CANMessageDescribe"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "New Parameter Entry"
        Me.gbMessageDetails.ResumeLayout(False)
        Me.gbMessageDetails.PerformLayout()
        Me.gbParameterConfiguration.ResumeLayout(False)
        Me.gbParameterConfiguration.PerformLayout()
        Me.gbCANMessageInformation.ResumeLayout(False)
        Me.gbParameterOptions.ResumeLayout(False)
        Me.gbParameterOptions.PerformLayout()
        Me.gbMultiplexDetails.ResumeLayout(False)
        Me.gbMultiplexDetails.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private OffGainChk As System.Windows.Forms.CheckBox
    Private WithEvents EnumList As System.Windows.Forms.Button
    Private WithEvents ExtIDChk As System.Windows.Forms.CheckBox
    Private OutputLbl As System.Windows.Forms.Label
    Private CANBits As CANBitMap.CANBitDisplay
    Private WithEvents UpdateTmr As System.Windows.Forms.Timer
    Private gbCANMessageInformation As System.Windows.Forms.GroupBox
    Private CPLenTxt As TextBox
    Private CPStartBitTxt As TextBox
    Private WithEvents BigEndianChk As CheckBox
    Private SignedChk As CheckBox
    Private lblLength As Label
    Private lblStartBit As Label
    Private WithEvents CPMsgIDCmb As ComboBox
    Private lblFormat As Label
    Private CPFormatTxt As TextBox
    Private WithEvents OKCmd As Button
    Private WithEvents CancelCmd As Button
    Private lblGain As Label
    Private lblOffset As Label
    Private lblUnit As Label
    Private CPGainTxt As TextBox
    Private CPOffsetTxt As TextBox
    Private CPErrorMinTxt As TextBox
    Private CPErrorMaxTxt As TextBox
    Private CPUnitTxt As TextBox
    Private gbParameterConfiguration As GroupBox
    Private lblName As Label
    Private lblMessageID As Label
    Private CPNameTxt As TextBox
    Private gbMessageDetails As GroupBox
    Private WithEvents lblErrorRange As Label
    Friend WithEvents gbParameterOptions As GroupBox
    Private WithEvents Label12 As Label
    Private WithEvents Label7 As Label
    Private WithEvents CPViewableMaxTxt As TextBox
    Private WithEvents CPViewableMinTxt As TextBox
    Private WithEvents lblViewableRange As Label
    Private WithEvents IncludeInCSVCreationChk As CheckBox
    Private WithEvents lblFilter As Label
    Private WithEvents CPFilterTxt As TextBox
    Private WithEvents MultiplexedChk As CheckBox
    Private WithEvents gbMultiplexDetails As GroupBox
    Private WithEvents lblMUXIndex As Label
    Private WithEvents CPMUXValueTxt As TextBox
    Private WithEvents CPMUXLengthTxt As TextBox
    Private WithEvents CPMUXStartBitTxt As TextBox
    Private WithEvents lblMUXLength As Label
    Private WithEvents lblMUXStartBit As Label
    Private WithEvents lblMUXParameterReference As Label
    Private WithEvents MUXParamReferenceChk As CheckBox
    Private WithEvents CPMUXParamCmb As ComboBox
End Class
