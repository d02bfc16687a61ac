' Edits one time graph's name, stacked or layered style, time window and the CAN parameters it
' plots. The caller sets the four properties before showing the form. Load fills the checklist
' from the shared CANProcessorMessages instance and fills both combo boxes, then mirrors the
' property values into the controls. OK copies the controls back into the same fields and sets
' DialogResult to OK only when a name is entered and at least one parameter is chosen; otherwise
' it shows an error and the form stays open.
Imports TimeGraphControl
Imports CalnoLin

Public Class TabForm_TimeGraphEdit

  Private m_sGraphName As String
  Public Property GraphName() As String
    Get
      Return m_sGraphName
    End Get
    Set(ByVal value As String)
      m_sGraphName = value
    End Set
  End Property

  Private m_lstSelectedParameters As New List(Of CANProcessorMessages.CANParameter)
  ''' <summary>
  ''' The setter keeps the caller's list reference rather than a copy, so OK's Clear and Add change
  ''' that same list.
  ''' </summary>
  Public Property SelectedParameters() As List(Of CalnoLin.CANProcessorMessages.CANParameter)
    Get
      Return m_lstSelectedParameters
    End Get
    Set(ByVal value As List(Of CANProcessorMessages.CANParameter))
      m_lstSelectedParameters = value
    End Set
  End Property

  ''' <summary>
  ''' Stacked and 30 seconds are the values shown when the caller never sets these properties.
  ''' </summary>
  Private m_eGraphType As TimeGraph.enumGraphType = TimeGraph.enumGraphType.Stacked
  Public Property GraphType() As TimeGraph.enumGraphType
    Get
      Return m_eGraphType
    End Get
    Set(ByVal value As TimeGraph.enumGraphType)
      m_eGraphType = value
    End Set
  End Property

  Private m_eGraphTimeSpan As TimeGraph.enumGraphTimespan = TimeGraph.enumGraphTimespan.Timespan_30s
  Public Property GraphTimespan() As TimeGraph.enumGraphTimespan
    Get
      Return m_eGraphTimeSpan
    End Get
    Set(ByVal value As TimeGraph.enumGraphTimespan)
      m_eGraphTimeSpan = value
    End Set
  End Property

  Private Sub TabForm_TimeGraphEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    'Load in the available parameters from the CANultraProcessor parameters list
    Dim CANMessages As CANProcessorMessages = CANProcessorMessages.Instance()
    ' Only names go into the checklist, so both the re-check step and OK must find parameters
    ' again by name.
    For Each Parameter As CANProcessorMessages.CANParameter In CANMessages.m_CANParameters
      lstParamsChk.Items.Add(Parameter.Name)
    Next
    'Sort list in alphabetical order
    lstParamsChk.Sorted = True

    'Graph Types
    cmbGraphType.Items.Add(TimeGraph.enumGraphType.Stacked.ToString)
    cmbGraphType.Items.Add(TimeGraph.enumGraphType.Layered.ToString)

    'Graph Time Spans
    cmbTimespan.Items.Add("10 seconds")
    ' These captions are matched as exact text in both Select Case blocks below and in OK, so a
    ' caption changed here must also change in those places.
    cmbTimespan.Items.Add("30 seconds")
    cmbTimespan.Items.Add("1 minute")
    cmbTimespan.Items.Add("2 minutes")
    cmbTimespan.Items.Add("5 minutes")
    cmbTimespan.Items.Add("10 minutes")
    cmbTimespan.Items.Add("30 minutes")
    cmbTimespan.Items.Add("1 hour")

    'Initialise settings - either with default or with loaded settings
    txtGraphName.Text = m_sGraphName

    ' A value outside these cases leaves the combo text empty; OK then matches no case and keeps
    ' the stored type.
    Select Case m_eGraphType
      Case TimeGraph.enumGraphType.Stacked
        cmbGraphType.Text = TimeGraph.enumGraphType.Stacked.ToString
      Case TimeGraph.enumGraphType.Layered
        cmbGraphType.Text = TimeGraph.enumGraphType.Layered.ToString
    End Select

    Select Case m_eGraphTimeSpan
      Case TimeGraph.enumGraphTimespan.Timespan_10s
        cmbTimespan.Text = "10 seconds"
      Case TimeGraph.enumGraphTimespan.Timespan_30s
        cmbTimespan.Text = "30 seconds"
      Case TimeGraph.enumGraphTimespan.Timespan_1m
        cmbTimespan.Text = "1 minute"
      Case TimeGraph.enumGraphTimespan.Timespan_2m
        cmbTimespan.Text = "2 minutes"
      Case TimeGraph.enumGraphTimespan.Timespan_5m
        cmbTimespan.Text = "5 minutes"
      Case TimeGraph.enumGraphTimespan.Timespan_10m
        cmbTimespan.Text = "10 minutes"
      Case TimeGraph.enumGraphTimespan.Timespan_30m
        cmbTimespan.Text = "30 minutes"
      Case TimeGraph.enumGraphTimespan.Timespan_1hr
        cmbTimespan.Text = "1 hour"
    End Select

    'Get previously selected parameters and check the list for them i.e. returning to a graph
    For i As Integer = 0 To lstParamsChk.Items.Count - 1
      ' Sorting has already reordered the items, so checklist indexes no longer follow
      ' m_CANParameters and the match is made by name.
      Dim sName As String = lstParamsChk.Items(i).ToString
      Dim ParamMatch As CANProcessorMessages.CANParameter = (From Parameter As CANProcessorMessages.CANParameter In m_lstSelectedParameters Where Parameter.Name = sName).FirstOrDefault
      If ParamMatch IsNot Nothing Then
        lstParamsChk.SetItemChecked(i, True)
      End If
    Next

  End Sub

  Private Sub OKCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKCmd.Click

    ' Only an empty name is rejected; a name made only of spaces passes.
    If txtGraphName.Text <> "" Then
      m_sGraphName = txtGraphName.Text

      ' Combo text that matches no case leaves the previous value in place.
      Select Case cmbGraphType.Text
        Case TimeGraph.enumGraphType.Stacked.ToString
          m_eGraphType = TimeGraph.enumGraphType.Stacked
        Case TimeGraph.enumGraphType.Layered.ToString
          m_eGraphType = TimeGraph.enumGraphType.Layered
      End Select

      Select Case cmbTimespan.Text
        Case "10 seconds"
          m_eGraphTimeSpan = TimeGraph.enumGraphTimespan.Timespan_10s
        Case "30 seconds"
          m_eGraphTimeSpan = TimeGraph.enumGraphTimespan.Timespan_30s
        Case "1 minute"
          m_eGraphTimeSpan = TimeGraph.enumGraphTimespan.Timespan_1m
        Case "2 minutes"
          m_eGraphTimeSpan = TimeGraph.enumGraphTimespan.Timespan_2m
        Case "5 minutes"
          m_eGraphTimeSpan = TimeGraph.enumGraphTimespan.Timespan_5m
        Case "10 minutes"
          m_eGraphTimeSpan = TimeGraph.enumGraphTimespan.Timespan_10m
        Case "30 minutes"
          m_eGraphTimeSpan = TimeGraph.enumGraphTimespan.Timespan_30m
        Case "1 hour"
          m_eGraphTimeSpan = TimeGraph.enumGraphTimespan.Timespan_1hr
      End Select


      ' The stored name, type and timespan are already overwritten above, and the list is rebuilt
      ' here before the parameter check. A rejected OK therefore still changes what the caller
      ' reads.
      m_lstSelectedParameters.Clear()
      If lstParamsChk.CheckedItems.Count <> 0 Then
        'Loop through all checked items and add CANParameter to list
        For Each Item In lstParamsChk.CheckedItems
          ' For each checked name the full parameter list is scanned and the first parameter with
          ' that name is taken. For example, three checked names give three scans, each stopping
          ' at its match.
          For Each CANParam As CANProcessorMessages.CANParameter In CANProcessorMessages.Instance.m_CANParameters
            If CANParam.Name = CStr(Item) Then
              m_lstSelectedParameters.Add(CANParam)
              Exit For
            End If
          Next
        Next
      End If

      ' This is reached with zero entries when nothing is checked or when no checked name is found
      ' in the parameter list.
      If m_lstSelectedParameters.Count = 0 Then
        'Display error message
        IxbedorMessageFrm.Show(Me, "Time Graph", "Select One Or More Parameters From The List", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
      Else
        'Success - return
        Me.DialogResult = DialogResult.OK
      End If
    Else
      'Display error message
      IxbedorMessageFrm.Show(Me, "Time Graph", "Enter a Valid Time Graph Name", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
    End If
  End Sub

  Public Sub CancelCmdClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    ' No field is touched here, so the properties still hold the caller's values, or whatever a
    ' rejected OK wrote.
    Me.DialogResult = DialogResult.Cancel   ' end without communicating
  End Sub

End Class
