Imports System
Imports System.IO
Imports System.Windows.Forms
Imports ZalviRio

Public Module CanLoggerHelper
	''' <summary>
	''' This sub will copy the CAN logger data to a location the user chooses
	''' and then open the CSV export dialog for the copied file
	''' </summary>
    Public Sub DoAllCANLoggerMaking(ByVal CANLogDataFilename As String, _
	                                ByVal parent as object)
        Dim oFD As New SaveFileDialog()
        Try

            oFD.Filter = "CAN logger Files (*.clf)|*.clf"
            oFD.InitialDirectory = GetSetting("ZalvaTia", "Directories", "CANLOG", "C:\")
            oFD.OverwritePrompt = True
            If Not oFD.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                ' The export reads this copy, not the source file. The overwrite flag matches the
                ' overwrite prompt the user already accepted.
                File.Copy(CANLogDataFilename, oFD.FileName, True)
                SaveSetting("ZalvaTia", "Directories", "CANLOG", System.IO.Path.GetDirectoryName(oFD.FileName))

                Dim dlg As New CANLoggerExport()
                dlg.LoggerBinFile = oFD.FileName
				' The parent must be a ConfigReader and an IWin32Window, otherwise
				' the cast throws after the copy is made and no dialog opens. A Divider of 4 gives
				' a scaler of 0.25.
				dlg.Scaler1 = 1 / CType(parent,ConfigReader).FlashCfg.m_Inputs(0).Divider
				dlg.Scaler2 = 1 / CType(parent,ConfigReader).FlashCfg.m_Inputs(1).Divider
				dlg.Scaler3 = 1 / CType(parent,ConfigReader).FlashCfg.m_Inputs(2).Divider
				dlg.Scaler4 = 1 / CType(parent,ConfigReader).FlashCfg.m_Inputs(3).Divider
                dlg.ShowDialog(CType(parent, IWin32Window))
                ' ShowDialog does not dispose the form on close, so it is disposed here.
                dlg.Dispose()
            End If

        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        Finally
            oFD.Dispose()
			oFD = Nothing
		End Try

    End Sub
	
End Module
