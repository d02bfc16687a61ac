''' <summary>
''' Type codes that the configuration window names itself. The decimal-point formats are ZenroZa's
''' CONFIGURABLE_TYPE (30 to 33).
''' </summary>
Public Class ConfigFormats

    ''' <summary>
    ''' eButton is the first function test toggle type (300 to 350 show as a TOGGLE), whose
    ''' strings are "Off" and "On".
    ''' </summary>
    Public Enum enumConfigType As Integer
        eButton = 300
    End Enum

End Class
