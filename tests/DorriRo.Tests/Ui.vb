Imports System.IO
Imports System.Threading

' The program's windows and its CAN singletons are shared by all tests, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's forms as a user would: pumps the message loop, and answers the program's
''' own message boxes (IxbedorMessageFrm) when they show.
''' </summary>
Friend Module Ui

    ''' <summary>
    ''' The program folder: the program reads and writes its files beside Application.ExecutablePath,
    ''' which under test is the test host's; the files that ship beside the program are put there.
    ''' </summary>
    Public ReadOnly Property ProgramDir As String
        Get
            Dim Dir As String = Path.GetDirectoryName(Application.ExecutablePath)
            If Not File.Exists(Path.Combine(Dir, "DiagCodes.txt")) Then File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DiagCodes.txt"), Path.Combine(Dir, "DiagCodes.txt"))
            Return Dir
        End Get
    End Property

    ''' <summary>
    ''' The main form as My.Application makes it: the default instance (My.Forms.MainForm), which the
    ''' program's windows reach; a new one once the last is closed.
    ''' </summary>
    Public Function DefaultMainForm() As DorriRo.MainForm
        Dim Forms As Object = GetType(DorriRo.MainForm).Assembly.GetType("DorriRo.My.MyProject").GetProperty("Forms", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
        Return CType(Forms.GetType.GetProperty("MainForm").GetValue(Forms), DorriRo.MainForm)
    End Function

    ''' <summary>Pumps messages until Condition holds or Ms pass; returns the condition.</summary>
    Public Function PumpUntil(ByVal Condition As Func(Of Boolean), Optional ByVal Ms As Integer = 10000) As Boolean
        Dim Watch As Global.System.Diagnostics.Stopwatch = Global.System.Diagnostics.Stopwatch.StartNew()
        Do Until Condition()
            If Watch.ElapsedMilliseconds > Ms Then Return False
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' From now on, answers every program message box (IxbedorMessageFrm) with the result given,
    ''' and records the message boxes' texts. Dispose stops it.
    ''' </summary>
    Public Function Answer(ByVal Result As DialogResult, Optional ByVal Seen As List(Of String) = Nothing) As IDisposable
        Return Every(Sub()
                         For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray()
                             If F.GetType.Name = "IxbedorMessageFrm" AndAlso F.Modal Then
                                 Seen?.Add(String.Join(" ", F.Controls.Cast(Of Control).SelectMany(AddressOf AllText)))
                                 F.DialogResult = Result
                             End If
                         Next
                     End Sub)
    End Function

    ''' <summary>The one control named Name among Parent's controls, at any depth.</summary>
    Public Function Find(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        Return CType(Parent.Controls.Find(Name, True).Single(), T)
    End Function

    ''' <summary>Runs Act every Ms ms on the message loop, also inside modal dialogs, until disposed.</summary>
    Public Function Every(ByVal Act As Action, Optional ByVal Ms As Integer = 50) As IDisposable
        Dim Tmr As New System.Windows.Forms.Timer With {.Interval = Ms}
        AddHandler Tmr.Tick, Sub() Act()
        Tmr.Start()
        Return Tmr
    End Function

    Private Function AllText(ByVal C As Control) As IEnumerable(Of String)
        Return {C.Text}.Concat(C.Controls.Cast(Of Control).SelectMany(AddressOf AllText))
    End Function
End Module
