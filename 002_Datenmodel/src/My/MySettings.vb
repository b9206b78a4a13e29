' Provides application settings through one synchronized instance that callers reach as
' My.Settings. It exposes two read-only, application-scoped connection strings whose fallback
' values come from their attributes. In Windows Forms builds, the first read of Default also
' attaches a one-time shutdown handler. That handler saves the settings if the application is set
' to save on exit.
Imports Datenmodel.Grunddaten
Imports Datenmodel.Kultur

Namespace My
''' <summary>
''' Anwendungsspezifische Einstellungen
''' </summary>
<Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.14.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    ''' <summary>
    ''' Created once as a shared field and wrapped by Synchronized for thread-safe access; every
    ''' caller of Default gets this same instance.
    ''' </summary>
    Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

#Region "Funktion zum automatischen Speichern von My.Settings"
#If _MyType = "WindowsForms" Then
    ''' <summary>
    ''' Records whether AutoSaveSettings has been attached; it is checked both outside and inside
    ''' the lock.
    ''' </summary>
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(sender As Global.System.Object, e As Global.System.EventArgs)
        ' SaveMySettingsOnExit is checked when shutdown happens, not when the handler is attached.
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region

    Public Shared ReadOnly Property [Default]() As MySettings
        Get

#If _MyType = "WindowsForms" Then
                   ' The outer check skips locking once the handler is attached. The inner check
                   ' stops a thread that waited on the lock from adding a second handler.
                   If Not addedHandler Then
                        SyncLock addedHandlerLockObject
                            If Not addedHandler Then
                                AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                                addedHandler = True
                            End If
                        End SyncLock
                    End If
#End If
            Return defaultInstance
        End Get
    End Property

    ''' <summary>
    ''' Application-scoped, so there is no setter; the value comes from configuration or, if none is
    ''' present, from the default in this attribute.
    ''' </summary>
    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.ConnectionString), _
     Global.System.Configuration.DefaultSettingValueAttribute("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\Users\user1\source\repos\Test\WpfApp2\Co" & _
        "taData.mdb;Jet OLEDB:Database Password=<password>")> _
    Public ReadOnly Property CotaDataConnectionString() As String
        Get
            ' Looked up by its property name and converted from Object to String.
            Return CType(Me("CotaDataConnectionString"), String)
        End Get
    End Property

    ''' <summary>
    ''' Same read-only pattern as above, for a second database connection.
    ''' </summary>
    <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.ConnectionString), _
     Global.System.Configuration.DefaultSettingValueAttribute("Data Source=mssql1.db.example,10433;Initial Catalog=mssql2510161;Persist Security I" & _
        "nfo=True;User ID=Webseite;Password=<password>")> _
    Public ReadOnly Property mssql2510161ConnectionString() As String
        Get
            Return CType(Me("mssql2510161ConnectionString"), String)
        End Get
    End Property

End Class

''' <summary>
''' HideModuleName lets callers write My.Settings without naming this module.
''' </summary>
<Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
Friend Module MySettingsProperty

    <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
    Friend ReadOnly Property Settings() As Global.Datenmodel.My.MySettings
        Get
            ' Going through Default instead of the field makes sure the shutdown handler gets
            ' attached in Windows Forms builds.
            Return Global.Datenmodel.My.MySettings.Default
        End Get
    End Property
End Module
End Namespace
