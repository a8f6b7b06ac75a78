Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://secure.softwarekey.com/solo/customers/ManualRequest.aspx"),  _
         Global.System.Configuration.ApplicationScopedSettingAttribute()>  _
        Public ReadOnly Property ManualActivationUrl() As String
            Get
                Return CType(Me("ManualActivationUrl"),String)
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://secure.softwarekey.com/solo/webservices/XmlActivationService.asmx")>  _
        Public Property XmlActivationServiceUrl() As String
            Get
                Return CType(Me("XmlActivationServiceUrl"),String)
            End Get
            Set
                Me("XmlActivationServiceUrl") = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://secure.softwarekey.com/solo/webservices/XmlLicenseFileService.asmx")>  _
        Public Property XmlLicenseFileServiceUrl() As String
            Get
                Return CType(Me("XmlLicenseFileServiceUrl"),String)
            End Get
            Set
                Me("XmlLicenseFileServiceUrl") = value
            End Set
        End Property
    End Class
End Namespace
