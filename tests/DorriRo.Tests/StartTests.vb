Imports System.IO
Imports DorriRo
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' Starts the main form offline twice and checks that both starts dock the same three windows.
''' Closing the first form writes LastLayout.lyf, and the second start restores from that file.
''' Windows lists the docked windows' type names in sorted order, so the order they dock in does not
''' matter.
''' </summary>
<Collection("CAN analyser")>
Public Class StartTests

    Private Shared Function Windows(ByVal Main As MainForm) As String()
        Return Main.MainDock.Contents.Cast(Of DockContent).Select(Function(c) c.GetType.Name).OrderBy(Function(n) n).ToArray()
    End Function

    ''' <summary>Starts MainForm as My.Application does, with no analyser: it asks to run offline.</summary>
    Friend Shared Function StartOffline(Optional ByVal Fresh As Boolean = False) As MainForm
        If Fresh Then File.Delete(Path.Combine(ProgramDir, "LastLayout.lyf")) ' the layout another test left is not restored
        Dim Main As MainForm = DefaultMainForm()
        Using Answer(DialogResult.Yes)
            Main.Show()
            ' This waits for only two windows, so callers that need a third must wait for it
            ' themselves.
            Assert.True(PumpUntil(Function() Main.MainDock.Contents.Count >= 2))
        End Using
        Return Main
    End Function

    <Fact>
    Public Sub StartsOfflineAndRestoresItsLayout()
        Dim LastLayout As String = Path.Combine(ProgramDir, "LastLayout.lyf")
        ' With no layout file, the first start uses the default layout. The file's presence after
        ' closing then shows that the close wrote it.
        File.Delete(LastLayout)

        Dim First As MainForm = StartOffline()
        Assert.Equal({"CANMsgSelect", "CANRxWindow", "ConfigReader"}, Windows(First))
        First.Close()
        Assert.True(File.Exists(LastLayout))

        Dim Second As MainForm = StartOffline()
        ' StartOffline returns once two windows are docked, so the test waits for ConfigReader
        ' before comparing the full list.
        Assert.True(PumpUntil(Function() Windows(Second).Contains("ConfigReader")))
        Assert.Equal({"CANMsgSelect", "CANRxWindow", "ConfigReader"}, Windows(Second))
        Second.Close()
    End Sub
End Class
