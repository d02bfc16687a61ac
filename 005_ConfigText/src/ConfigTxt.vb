' A user control that edits one configuration parameter through one of four displays: a text box,
' a combo box, a two-row grid of text boxes, or a press-and-hold button. The DisplayType setter
' chooses which child controls are visible, and ParamValue writes to the control that matches the
' current mode. User input sets a dirty flag. OnDataChanged raises DataChanged only while that
' flag is set and then clears it, so each handler's report depends on whether something marked the
' control dirty first. ParamTableDimLen must be set before ParamTable, because the grid is sized
' from it.
Imports System.Drawing.Drawing2D
Imports System.Drawing

Public Class ConfigTxt

    ''' <summary>
    ''' Grid cells indexed as (column, row) with exactly two rows; the ParamTable setter creates
    ''' them and ParamTableKeyPress reads them back.
    ''' </summary>
    Private TableTextBoxs(,) As TextBox

    Public Event DataChanged(ByVal sender As Object, ByVal e As CfgTxtChangedEventArgs)
    Public Event TextBox_MouseEnter(ByVal sender As Object)

    Private m_ParamAddr As UInteger
    Private m_ParamTableDimLen As UShort
    Private m_ParamTable(,) As String

    Public Enum DisplayType_t
        DisplayTxt
        DisplayCmb
        DisplayTable
        DisplayToggle
    End Enum

    Private m_DisplayType As DisplayType_t

    Private m_ToggleText() As String

    ''' <summary>
    ''' Set by keystrokes, combo clicks and button presses; it is the gate that decides whether
    ''' OnDataChanged actually raises DataChanged.
    ''' </summary>
    Private m_IsDirty As Boolean

    ''' <summary>
    ''' True from a button press until its release, so repeated MouseDown events without a MouseUp
    ''' report "1" only once.
    ''' </summary>
    Private m_Held As Boolean

    ''' <summary>
    ''' /// set/get parameter name
    ''' </summary>
    Public Property ParamName() As String
        Get
            Return NameLbl.Text
        End Get
        Set(ByVal value As String)
            NameLbl.Text = value
        End Set
    End Property

    ''' <summary>
    ''' /// set/get parameter value
    ''' </summary>
    Public Property ParamValue() As String
        Get
            Return ParamTxt.Text
        End Get
        Set(ByVal value As String)
            ' Any mode other than text or combo writes the value to the toggle button's caption.
            If m_DisplayType = DisplayType_t.DisplayTxt Then
                ParamTxt.Text = value
            ElseIf m_DisplayType = DisplayType_t.DisplayCmb Then
                ParamCmb.Text = value
                ' Setting Text can leave the text highlighted; a zero-length selection removes the
                ' highlight.
                ParamCmb.SelectionLength = 0
            Else
                ToggleCmd.Text = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' /// set/get parameter option
    ''' </summary>
    Public Property ParamOpt() As String
        Get
            Return OptLbl.Text
        End Get
        Set(ByVal value As String)
            OptLbl.Text = value
        End Set
    End Property

    ''' <summary>
    ''' /// set/get parameter address
    ''' </summary>
    Public Property ParamAddress() As UInteger
        Get
            Return m_ParamAddr
        End Get
        Set(ByVal value As UInteger)
            m_ParamAddr = value
        End Set
    End Property

    Public Property ParamTxtList() As String()
        Get
            ' An empty list returns Nothing, not an empty array.
            If ParamCmb.Items.Count = 0 Then Return Nothing
            Dim list(0 To ParamCmb.Items.Count - 1) As String
            For c = 0 To list.Length - 1
                list(c) = ParamCmb.Items(c)
            Next
            Return list
        End Get
        Set(ByVal value As String())
            ' Items are appended, so assigning twice adds the new entries after the existing ones.
            If value Is Nothing Then Return
            ParamCmb.Items.AddRange(value)
        End Set
    End Property

    ''' <summary>
    ''' /// set/get dimension length
    ''' </summary>
    Public Property ParamTableDimLen() As UInt16
        Get
            Return m_ParamTableDimLen
        End Get
        Set(ByVal value As UInt16)
            m_ParamTableDimLen = value
        End Set
    End Property

    ''' <summary>
    ''' /// set/get parameter table - textboxs
    ''' </summary>
    Public Property ParamTable() As String(,)
        Get
            Return m_ParamTable
        End Get
        Set(ByVal value As String(,))

            m_ParamTable = value
            Dim row As Integer
            ' The grid is sized from ParamTableDimLen, so value must hold at least that many
            ' columns and two rows in (column, row) order, or the loop below throws.
            ReDim TableTextBoxs(0 To m_ParamTableDimLen - 1, 0 To 1)

            For row = 0 To 1
                For col = 0 To m_ParamTableDimLen - 1
                    TableTextBoxs(col, row) = New TextBox
                    ' Tag is the cell's row-major index; with DimLen 4, column 2 of row 1 gets
                    ' 1*4+2 = 6.
                    TableTextBoxs(col, row).Tag = (row * m_ParamTableDimLen) + col
                    TableTextBoxs(col, row).Size = New Size(35, 15)
                    ' Cells are 35 pixels wide with a 5-pixel gap between rows; for example,
                    ' column 3 of row 1 sits at (106, 20).
                    TableTextBoxs(col, row).Location = New Point((col * 35) + 1, (row * 15) + (row * 5))
                    TableTextBoxs(col, row).Text = value(col, row).ToString()
                    Me.Controls.Add(TableTextBoxs(col, row))
                    AddHandler TableTextBoxs(col, row).KeyPress, AddressOf ParamTableKeyPress
                Next
            Next
            ' The width comes from the table's first dimension, and a height of 40 fits both rows.
            Me.Size = New Size(35 * m_ParamTable.GetLength(0), 40)
        End Set
    End Property

    ''' <summary>
    ''' /// set/get control to show text/combo box
    ''' </summary>
    Public Property DisplayType() As DisplayType_t
        Get
            Return m_DisplayType
        End Get
        Set(ByVal value As DisplayType_t)
            m_DisplayType = value
            ' Only the table mode hides the name and option labels, and no mode sets them visible
            ' again.
            Select Case (m_DisplayType)
                Case DisplayType_t.DisplayTxt
                    ParamCmb.Visible = False
                    ParamTxt.Visible = True
                    ToggleCmd.Visible = False
                Case DisplayType_t.DisplayCmb
                    ParamCmb.Visible = True
                    ParamTxt.Visible = False
                    ToggleCmd.Visible = False
                Case DisplayType_t.DisplayTable
                    ParamCmb.Visible = False
                    ParamTxt.Visible = False
                    NameLbl.Visible = False
                    OptLbl.Visible = False
                    ToggleCmd.Visible = False
                Case DisplayType_t.DisplayToggle
                    ParamCmb.Visible = False
                    ParamTxt.Visible = False
                    ToggleCmd.Visible = True
            End Select
        End Set
    End Property

    Public Property ToggleText() As String()
        Get
            Return m_ToggleText
        End Get
        Set(ByVal value As String())
            m_ToggleText = value
        End Set
    End Property


    ''' <summary>
    ''' /// return 1 for dirty, 0 clean
    ''' </summary>
    Protected Overridable Sub OnDataChanged(ByVal e As CfgTxtChangedEventArgs)
        ' DataChanged is raised only when the flag is set, and the flag is cleared in either case.
        If m_IsDirty Then
            RaiseEvent DataChanged(Me, e)
        End If
        m_IsDirty = False
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' /// on data changed in config txt box
    ''' </summary>
    Public Sub ParamTxtKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ParamTxt.KeyPress
        ' Enter reports the text and is swallowed; every other key only marks the control dirty.
        If e.KeyChar = ControlChars.Cr Then
            OnDataChanged(New CfgTxtChangedEventArgs(ParamTxt.Text, ParamName))
            e.Handled = True
        Else
            m_IsDirty = True
        End If
    End Sub

    ''' <summary>
    ''' /// on data changed in config combo box
    ''' </summary>
    Public Sub ParamCmbSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ParamCmb.SelectedIndexChanged
        ' Reports the selected index as text, not the item's text, and only when a prior click set
        ' the dirty flag, so selections made in code alone are not reported.
        OnDataChanged(New CfgTxtChangedEventArgs(ParamCmb.SelectedIndex.ToString, ParamName))
    End Sub

    ''' <summary>
    ''' /// on change bin in config table
    ''' </summary>
    Public Sub ParamTableKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim row As Integer
        Dim col As Integer

        Dim strTable As String = ""

        ' On Enter, joins row 0 and then row 1 with commas; a 2-column grid holding a,b over c,d
        ' gives "a,b,c,d".
        If e.KeyChar = ControlChars.Cr Then
            For row = 0 To 1
                For col = 0 To TableTextBoxs.GetLength(0) - 1
                    strTable = strTable & TableTextBoxs(col, row).Text & ","
                Next
            Next
            strTable = strTable.Substring(0, strTable.Length() - 1)
            OnDataChanged(New CfgTxtChangedEventArgs(strTable, ParamName))
            e.Handled = True
        End If
    End Sub

    Public Sub ConfigTxtLeave(sender As Object, e As EventArgs) Handles Me.Leave

        ' Leaving the control commits text edits that were not confirmed with Enter, in text mode
        ' only.
        If m_IsDirty AndAlso m_DisplayType = DisplayType_t.DisplayTxt Then
            OnDataChanged(New CfgTxtChangedEventArgs(ParamTxt.Text, ParamName))
        End If
    End Sub

    ' Mono raises Click but not MouseClick on a ComboBox.
    Public Sub ParamCmbMouseClick(ByVal sender As Object, ByVal e As EventArgs) Handles ParamCmb.MouseClick, ParamCmb.Click
        ' Marks the control dirty so that the next selection change is reported.
        m_IsDirty = True
    End Sub

    Public Sub ToggleCmdMouseDown(sender As Object, e As MouseEventArgs) Handles ToggleCmd.MouseDown
        ' ToggleText needs at least two entries: index 1 is shown while the button is held and
        ' index 0 after release.
        If Not m_Held Then
            m_Held = True
            m_IsDirty = True
            ToggleCmd.Text = m_ToggleText(1)
            OnDataChanged(New CfgTxtChangedEventArgs("1", ParamName))
        End If
    End Sub

    Public Sub ToggleCmdMouseUp(sender As Object, e As MouseEventArgs) Handles ToggleCmd.MouseUp
        ' Release always reports "0"; unlike the press, it has no guard.
        m_Held = False
        m_IsDirty = True
        ToggleCmd.Text = m_ToggleText(0)
        OnDataChanged(New CfgTxtChangedEventArgs("0", ParamName))
    End Sub

    Public Sub NameLblMouseEnter(sender As Object, e As EventArgs) Handles NameLbl.MouseEnter
        ' Lets hovering over the name label count as hovering over the whole control.
        Me.OnMouseEnter(e)
    End Sub

    Private Sub ParamCmb_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ParamCmb.DrawItem

        ' Draw the background of the ComboBox control for each item.
        e.DrawBackground()

        ' Draws each item's text in black inside its bounds, using the combo box's font.
        e.Graphics.DrawString(ParamCmb.Items(e.Index).ToString, ParamCmb.Font, Brushes.Black, e.Bounds, StringFormat.GenericDefault)

        ' If the ComboBox has focus, draw a focus rectangle around the selected item.
        e.DrawFocusRectangle()
    End Sub

    Private Sub ParamTxt_MouseEnter(sender As Object, e As EventArgs) Handles ParamTxt.MouseEnter
        ' The control itself is passed as sender, not the inner text box.
        RaiseEvent TextBox_MouseEnter(Me)
    End Sub
End Class
