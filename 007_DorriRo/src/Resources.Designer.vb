Option Strict On
Option Explicit On

Imports System


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class Resources
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    Friend Sub New()
    End Sub
    
    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DorriRo.Resources", GetType(Resources).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    Friend Shared ReadOnly Property _Goto() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("_Goto", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property _New() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("_New", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property _Stop() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("_Stop", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property About() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("About", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Activate() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Activate", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Add() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Add", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Amber() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Amber", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Analysis() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Analysis", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property APS() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("APS", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Barg() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Barg", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Boost() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Boost", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Burn() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Burn", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Camera() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Camera", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CANBusIcon() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("CANBusIcon", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CANBusMsg() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("CANBusMsg", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Cancel() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Cancel", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Cancel16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Cancel16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CANReset() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("CANReset", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CANTx() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("CANTx", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CANTxExp() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("CANTxExp", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CANTXIcon() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("CANTXIcon", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ClearList() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ClearList", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Cmp_tab() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Cmp_tab", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Compare() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Compare", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ConIcon() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("ConIcon", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Connect() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Connect", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Copy() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Copy", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CSVFile() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("CSVFile", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Dash() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Dash", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Delete() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Delete", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Dialg() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Dialg", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Disconnect() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Disconnect", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Duty() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Duty", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Edit() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Edit", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Flash() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Flash", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Go() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Go", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property HDDWarn() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("HDDWarn", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property HelpNone() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject("HelpNone", resourceCulture)
            Return CType(obj,Byte())
        End Get
    End Property
    
    Friend Shared ReadOnly Property History() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("History", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Imp_DBC() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Imp_DBC", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Import() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Import", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Merge() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Merge", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property noGo() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("noGo", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Notes() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Notes", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property NumberG() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("NumberG", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property OK() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("OK", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property OK16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("OK16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Open() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Open", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Opts() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Opts", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property parameter() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("parameter", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ParamIcon() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("ParamIcon", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Play() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Play", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Record() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Record", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Refresh() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Refresh", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RemoteMode() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("RemoteMode", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Reset() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Reset", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RollBack() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("RollBack", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Run1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Run1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Run2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Run2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Run3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Run3", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Run4() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Run4", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Save() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Save", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SaveAs() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SaveAs", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SaveBurst() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SaveBurst", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property saveLeft() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("saveLeft", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property saveMult() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("saveMult", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property saveRight() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("saveRight", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SelectAll() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SelectAll", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SelectNone() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SelectNone", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SelectOne() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SelectOne", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Send() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Send", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property IxbedorIcon() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("IxbedorIcon", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    Friend Shared ReadOnly Property IxbedorLogo() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("IxbedorLogo", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property IxbedorMessage() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("IxbedorMessage", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property IxbedorMessageRed() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("IxbedorMessageRed", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Skip() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Skip", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SplashBackground() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SplashBackground", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SplashLogo() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SplashLogo", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SplashText() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SplashText", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property TabAdd() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("TabAdd", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property TabIcon() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("TabIcon", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    Friend Shared ReadOnly Property TimeGraph() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("TimeGraph", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property USBConn() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("USBConn", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ValueIcon() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("ValueIcon", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Warning() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Warning", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
End Class
