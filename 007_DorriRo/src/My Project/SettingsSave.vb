' Mono saves a user setting that was only read, never set, as an empty value, which then loads
' back empty instead of its default (so LastBaud would lose "1MBit/s"); setting each value to
' itself before saving keeps it.
Namespace My
    Partial Friend NotInheritable Class MySettings
        Public Overrides Sub Save()
            KeepSettingValues(Me)
            MyBase.Save()
        End Sub
    End Class

    Friend Module SettingsSave
        Friend Sub KeepSettingValues(ByVal Settings As Global.System.Configuration.ApplicationSettingsBase)
            For Each Value As Global.System.Configuration.SettingsPropertyValue In Settings.PropertyValues
                Value.PropertyValue = Value.PropertyValue
            Next
        End Sub
    End Module
End Namespace

Partial Friend NotInheritable Class ColourScheme
    Public Overrides Sub Save()
        My.KeepSettingValues(Me)
        MyBase.Save()
    End Sub
End Class
