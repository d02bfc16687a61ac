Imports System.Threading
Imports LiveNotes.LiveNotes

Partial Public Class BoostControlSetup
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    ''' <summary>
    ''' Designer-created components register here so that Dispose can release them together. It
    ''' stays Nothing when no such component was added, which is why Dispose checks it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The controls below are Private fields, so other classes can reach them only through members
    ''' of this class, and each field reads Nothing until code assigns it a control instance.
    ''' </summary>
    Private label44 As System.Windows.Forms.Label
    Private FailSafeCmb As System.Windows.Forms.ComboBox
    Private FailSafeGrp As System.Windows.Forms.GroupBox
    Private CANDutyWordCmb As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' TextBox.Text is always a String and a TextBox does not restrict typing to digits, so a
    ''' numeric value from this or any other text box here has to be parsed and range-checked before
    ''' use.
    ''' </summary>
    Private CANDutyDefTxt As System.Windows.Forms.TextBox
    Private CANDutyUseCmb As System.Windows.Forms.ComboBox
    Private label34 As System.Windows.Forms.Label
    Private CANRxSidTxt As System.Windows.Forms.TextBox
    Private label35 As System.Windows.Forms.Label
    Private label38 As System.Windows.Forms.Label
    Private label40 As System.Windows.Forms.Label
    Private CANDutyGrp As System.Windows.Forms.GroupBox
    Private OBDSGrp As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' A ToolStripLabel is a ToolStripItem, which derives from Component rather than Control, so it
    ''' appears only when added to a ToolStrip's Items collection, not to a Controls collection.
    ''' </summary>
    Private SerialLbl As System.Windows.Forms.ToolStripLabel
    Private tsResetOBDScmd As System.Windows.Forms.ToolStripButton
    Private label43 As System.Windows.Forms.Label
    Private OBDSMinVTxt As System.Windows.Forms.TextBox
    Private label42 As System.Windows.Forms.Label
    Private OBDSMaxVTxt As System.Windows.Forms.TextBox
    Private label41 As System.Windows.Forms.Label
    Private OBDSMaxTTxt As System.Windows.Forms.TextBox
    Private label39 As System.Windows.Forms.Label
    Private label37 As System.Windows.Forms.Label
    Private OBDSMaxPTxt As System.Windows.Forms.TextBox
    Private label36 As System.Windows.Forms.Label
    Private OBDSOnTimeTxt As System.Windows.Forms.TextBox
    Private OBDSFailPTxt As System.Windows.Forms.TextBox
    ''' <summary>
    ''' A TabPage is shown only after it is added to a TabControl's TabPages collection, and its
    ''' position in that collection sets the order of the tabs.
    ''' </summary>
    Private BCUTab5 As System.Windows.Forms.TabPage
    Private label33 As System.Windows.Forms.Label
    Private InstabWindTxt As System.Windows.Forms.TextBox
    Private MaxPWmDutyTxt As System.Windows.Forms.TextBox
    Private MinPWMDutyTxt As System.Windows.Forms.TextBox
    Private WindowDemPTxt As System.Windows.Forms.TextBox
    Private label30 As System.Windows.Forms.Label
    Private label31 As System.Windows.Forms.Label
    Private label32 As System.Windows.Forms.Label
    Private InstabMaxCountTxt As System.Windows.Forms.TextBox
    Private label27 As System.Windows.Forms.Label
    Private MaxRunToPTxt As System.Windows.Forms.TextBox
    Private label28 As System.Windows.Forms.Label
    Private label29 As System.Windows.Forms.Label
    Private MaxTempTxt As System.Windows.Forms.TextBox
    Private label24 As System.Windows.Forms.Label
    Private MinVoltsTxt As System.Windows.Forms.TextBox
    Private label25 As System.Windows.Forms.Label
    Private MaxVoltsTxt As System.Windows.Forms.TextBox
    Private label26 As System.Windows.Forms.Label
    ''' <summary>
    ''' Child controls move with a GroupBox, hide when it is hidden and appear disabled when it is
    ''' disabled, so changing this box affects every control placed inside it.
    ''' </summary>
    Private LimtsGrp As System.Windows.Forms.GroupBox
    Private BCUTab4 As System.Windows.Forms.TabPage
    Private CANOptsGrp As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' A ComboBox reports SelectedIndex as -1 and SelectedItem as Nothing when no entry is chosen,
    ''' so code reading these four word-option boxes must handle that case before indexing.
    ''' </summary>
    Private CANW1OptCmb As System.Windows.Forms.ComboBox
    Private CANW2OptCmb As System.Windows.Forms.ComboBox
    Private CANW3OptCmb As System.Windows.Forms.ComboBox
    Private CANW4OptCmb As System.Windows.Forms.ComboBox
    Private label20 As System.Windows.Forms.Label
    Private label21 As System.Windows.Forms.Label
    Private label22 As System.Windows.Forms.Label
    Private label23 As System.Windows.Forms.Label
    Private label19 As System.Windows.Forms.Label
    Private CANTx3RateTxt As System.Windows.Forms.TextBox
    Private label1 As System.Windows.Forms.Label
    Private CANTx3Txt As System.Windows.Forms.TextBox
    Private label2 As System.Windows.Forms.Label
    Private CANTx1RateTxt As System.Windows.Forms.TextBox
    Private label3 As System.Windows.Forms.Label
    Private CANTx2RateTxt As System.Windows.Forms.TextBox
    ''' <summary>
    ''' ToolStripStatusLabel items are hosted by a StatusStrip such as statusStrip1, and setting
    ''' their Text updates that strip's display.
    ''' </summary>
    Private tsWarnLbl As System.Windows.Forms.ToolStripStatusLabel
    Private tsCommslbl As System.Windows.Forms.ToolStripStatusLabel
    Private toolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Private tsBootLoadBoost As System.Windows.Forms.ToolStripButton
    Private toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private BCUTab3 As System.Windows.Forms.TabPage
    Private BCUTab2 As System.Windows.Forms.TabPage
    Private BCUTab1 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' BoostTabs owns the BCUTab pages through its TabPages collection, and its SelectedIndex is -1
    ''' only when it holds no pages.
    ''' </summary>
    Private BoostTabs As System.Windows.Forms.TabControl
    Private SaveCalibCmd As System.Windows.Forms.ToolStripButton
    Private AutoCalibCmd As System.Windows.Forms.ToolStripButton
    Private CfgRevertCmd As System.Windows.Forms.ToolStripButton
    Private SWVerLbl As System.Windows.Forms.ToolStripLabel
    Private An1AllowNegChk As System.Windows.Forms.CheckBox
    Private An2AllowNegChk As System.Windows.Forms.CheckBox
    Private label14 As System.Windows.Forms.Label
    Private label15 As System.Windows.Forms.Label
    Private label16 As System.Windows.Forms.Label
    Private label13 As System.Windows.Forms.Label
    Private label17 As System.Windows.Forms.Label
    Private An1RawMinTxt As System.Windows.Forms.TextBox
    Private label18 As System.Windows.Forms.Label
    Private An2RawMinTxt As System.Windows.Forms.TextBox
    Private An1RawMaxTxt As System.Windows.Forms.TextBox
    Private An2RawMaxTxt As System.Windows.Forms.TextBox
    Private An1ScalMinTxt As System.Windows.Forms.TextBox
    Private An2ScalMinTxt As System.Windows.Forms.TextBox
    Private An1ScalMaxTxt As System.Windows.Forms.TextBox
    Private An2ScalMaxTxt As System.Windows.Forms.TextBox
    Private AnScalGrp As System.Windows.Forms.GroupBox
    Private label12 As System.Windows.Forms.Label
    Private FloatingCANCmb As System.Windows.Forms.ComboBox
    Private toolStripLabel1 As System.Windows.Forms.ToolStripLabel
    ''' <summary>
    ''' A ToolStripComboBox wraps a ComboBox inside a tool strip item, and that inner control is
    ''' reached through its ComboBox property.
    ''' </summary>
    Private CANConIDcmb As System.Windows.Forms.ToolStripComboBox
    Private CANCfgRxTxt As System.Windows.Forms.TextBox
    Private label8 As System.Windows.Forms.Label
    Private label9 As System.Windows.Forms.Label
    Private label10 As System.Windows.Forms.Label
    Private label11 As System.Windows.Forms.Label
    Private CANTx1Txt As System.Windows.Forms.TextBox
    Private CANTx2Txt As System.Windows.Forms.TextBox
    Private CANCfgTxTxt As System.Windows.Forms.TextBox
    Private label6 As System.Windows.Forms.Label
    Private label7 As System.Windows.Forms.Label
    Private EditLbl As System.Windows.Forms.ToolStripStatusLabel
    Private statusStrip1 As System.Windows.Forms.StatusStrip
    Private SaveCfgCmd As System.Windows.Forms.ToolStripButton
    Private OpenCfgCmd As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' toolStrip1 holds ToolStripItems such as the buttons and labels declared above, and items are
    ''' only laid out while they sit in its Items collection.
    ''' </summary>
    Private toolStrip1 As System.Windows.Forms.ToolStrip
    Private label4 As System.Windows.Forms.Label
    Private DemFiltTxt As System.Windows.Forms.TextBox
    Private label5 As System.Windows.Forms.Label
    Private SysFiltTxt As System.Windows.Forms.TextBox
    Private FailLbl As System.Windows.Forms.Label
    Private PWMGroup As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' A TextBox shows a single line unless its Multiline property is True, and line breaks in Text
    ''' are kept either way.
    ''' </summary>
    Private NotesTxt As System.Windows.Forms.TextBox

    ''' <summary>
    ''' A Byte only holds 0 to 255.
    ''' </summary>
    Private SW_VER As Byte
    ''' <summary>
    ''' UInt16 covers 0 to 65535 with no sign, and Visual Basic checks integer conversions for
    ''' overflow by default, so assigning a negative or larger value raises an OverflowException
    ''' instead of wrapping.
    ''' </summary>
    Private m_RxID As UInt16
    Private m_ConfigData As Config
    ''' <summary>
    ''' Stays Nothing until it is allocated, so it must be checked before it is indexed or resized.
    ''' </summary>
    Private DirtyWords() As Int16
    ''' <summary>
    ''' A field declared with Dim at class level is Private, and a Boolean field starts as False, so
    ''' this flag stays off until code sets it.
    ''' </summary>
    Dim m_SuperUser As Boolean
    ''' <summary>
    ''' Starts at 0 when the instance is created, which code cannot tell apart from an identifier of
    ''' 0 without also checking m_Found.
    ''' </summary>
    Dim m_FoundID As UInt16
    ''' <summary>
    ''' Like m_FoundDone, this starts False, so it reads as not found until code sets it.
    ''' </summary>
    Dim m_Found As Boolean
    Dim m_FoundDone As Boolean
    ''' <summary>
    ''' A 32-bit signed Integer starting at 0, with the same overflow checking on arithmetic as the
    ''' other numeric fields.
    ''' </summary>
    Dim MaxSize As Integer

    ''' <summary>
    ''' The disposing flag is True for an explicit Dispose and False when called from the finalizer.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed objects are touched only when disposing is True. From the finalizer they may
        ' already have been finalized, so touching them then is not allowed.
        If disposing AndAlso components IsNot Nothing Then
            ' Disposing the container disposes each component it holds and removes them from it,
            ' so every component registered in components is released by this one call.
            components.Dispose()
        End If
        ' Called on both paths so the docking base class always releases its own window handle and
        ' resources, whether or not components existed.
        MyBase.Dispose(disposing)
    End Sub

End Class
