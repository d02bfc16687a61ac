Option Strict On
Option Explicit On

Imports System


<Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "14.0.0.0")>  _
Partial Friend NotInheritable Class ColourScheme
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As ColourScheme = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New ColourScheme()),ColourScheme)
    
    Public Shared ReadOnly Property [Default]() As ColourScheme
        Get
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("White")>  _
    Public Property BackColour() As Global.System.Drawing.Color
        Get
            Return CType(Me("BackColour"),Global.System.Drawing.Color)
        End Get
        Set
            Me("BackColour") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("65,196,220")>  _
    Public Property BarColour1() As Global.System.Drawing.Color
        Get
            Return CType(Me("BarColour1"),Global.System.Drawing.Color)
        End Get
        Set
            Me("BarColour1") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("65,196,220")>  _
    Public Property BarColour2() As Global.System.Drawing.Color
        Get
            Return CType(Me("BarColour2"),Global.System.Drawing.Color)
        End Get
        Set
            Me("BarColour2") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("65,196,220")>  _
    Public Property DialColour() As Global.System.Drawing.Color
        Get
            Return CType(Me("DialColour"),Global.System.Drawing.Color)
        End Get
        Set
            Me("DialColour") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Red")>  _
    Public Property ErrorColour() As Global.System.Drawing.Color
        Get
            Return CType(Me("ErrorColour"),Global.System.Drawing.Color)
        End Get
        Set
            Me("ErrorColour") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Century Gothic, 8.25pt")>  _
    Public Property Font() As Global.System.Drawing.Font
        Get
            Return CType(Me("Font"),Global.System.Drawing.Font)
        End Get
        Set
            Me("Font") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
    Public Property FontColour() As Global.System.Drawing.Color
        Get
            Return CType(Me("FontColour"),Global.System.Drawing.Color)
        End Get
        Set
            Me("FontColour") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0.75")>  _
    Public Property GaugeFilter() As Double
        Get
            Return CType(Me("GaugeFilter"),Double)
        End Get
        Set
            Me("GaugeFilter") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
    Public Property PeakColour() As Global.System.Drawing.Color
        Get
            Return CType(Me("PeakColour"),Global.System.Drawing.Color)
        End Get
        Set
            Me("PeakColour") = value
        End Set
    End Property
End Class
