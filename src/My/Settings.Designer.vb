Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "14.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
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
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property MainTabSelected() As Integer
            Get
                Return CType(Me("MainTabSelected"),Integer)
            End Get
            Set
                Me("MainTabSelected") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property GainX1Selected() As Boolean
            Get
                Return CType(Me("GainX1Selected"),Boolean)
            End Get
            Set
                Me("GainX1Selected") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property GainX10Selected() As Boolean
            Get
                Return CType(Me("GainX10Selected"),Boolean)
            End Get
            Set
                Me("GainX10Selected") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property GainX100Selected() As Boolean
            Get
                Return CType(Me("GainX100Selected"),Boolean)
            End Get
            Set
                Me("GainX100Selected") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property GainAutoSelected() As Boolean
            Get
                Return CType(Me("GainAutoSelected"),Boolean)
            End Get
            Set
                Me("GainAutoSelected") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property Gain() As Integer
            Get
                Return CType(Me("Gain"),Integer)
            End Get
            Set
                Me("Gain") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property SelectedGain() As Integer
            Get
                Return CType(Me("SelectedGain"),Integer)
            End Get
            Set
                Me("SelectedGain") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property NumberSelected() As Boolean
            Get
                Return CType(Me("NumberSelected"),Boolean)
            End Get
            Set
                Me("NumberSelected") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property TrendSelected() As Boolean
            Get
                Return CType(Me("TrendSelected"),Boolean)
            End Get
            Set
                Me("TrendSelected") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property NeedleSelected() As Boolean
            Get
                Return CType(Me("NeedleSelected"),Boolean)
            End Get
            Set
                Me("NeedleSelected") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property BarsSelected() As Boolean
            Get
                Return CType(Me("BarsSelected"),Boolean)
            End Get
            Set
                Me("BarsSelected") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property DisplayMode() As Integer
            Get
                Return CType(Me("DisplayMode"),Integer)
            End Get
            Set
                Me("DisplayMode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("00")>  _
        Public Property StatHours() As String
            Get
                Return CType(Me("StatHours"),String)
            End Get
            Set
                Me("StatHours") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("00")>  _
        Public Property StatMin() As String
            Get
                Return CType(Me("StatMin"),String)
            End Get
            Set
                Me("StatMin") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("05")>  _
        Public Property StatSec() As String
            Get
                Return CType(Me("StatSec"),String)
            End Get
            Set
                Me("StatSec") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property StatDuration() As Integer
            Get
                Return CType(Me("StatDuration"),Integer)
            End Get
            Set
                Me("StatDuration") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property PowerFitStatMode() As Integer
            Get
                Return CType(Me("PowerFitStatMode"),Integer)
            End Get
            Set
                Me("PowerFitStatMode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("c:\")>  _
        Public Property DirectoryFileStat() As String
            Get
                Return CType(Me("DirectoryFileStat"),String)
            End Get
            Set
                Me("DirectoryFileStat") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property AccNatSelected() As Boolean
            Get
                Return CType(Me("AccNatSelected"),Boolean)
            End Get
            Set
                Me("AccNatSelected") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property AccAccSelected() As Boolean
            Get
                Return CType(Me("AccAccSelected"),Boolean)
            End Get
            Set
                Me("AccAccSelected") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("250")>  _
        Public Property GraphYMax() As String
            Get
                Return CType(Me("GraphYMax"),String)
            End Get
            Set
                Me("GraphYMax") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property GraphYMin() As String
            Get
                Return CType(Me("GraphYMin"),String)
            End Get
            Set
                Me("GraphYMin") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property GraphXMaxHour() As String
            Get
                Return CType(Me("GraphXMaxHour"),String)
            End Get
            Set
                Me("GraphXMaxHour") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property GraphXMaxMin() As String
            Get
                Return CType(Me("GraphXMaxMin"),String)
            End Get
            Set
                Me("GraphXMaxMin") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property GraphXMaxSec() As String
            Get
                Return CType(Me("GraphXMaxSec"),String)
            End Get
            Set
                Me("GraphXMaxSec") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property GraphXMinHour() As String
            Get
                Return CType(Me("GraphXMinHour"),String)
            End Get
            Set
                Me("GraphXMinHour") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property GraphXMinMin() As String
            Get
                Return CType(Me("GraphXMinMin"),String)
            End Get
            Set
                Me("GraphXMinMin") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property GraphXMinSec() As String
            Get
                Return CType(Me("GraphXMinSec"),String)
            End Get
            Set
                Me("GraphXMinSec") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property MultiplyFactor() As Double
            Get
                Return CType(Me("MultiplyFactor"),Double)
            End Get
            Set
                Me("MultiplyFactor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property GraphAutosizeCHBX() As Boolean
            Get
                Return CType(Me("GraphAutosizeCHBX"),Boolean)
            End Get
            Set
                Me("GraphAutosizeCHBX") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property EnergyGraphAutosizeCHBX() As Boolean
            Get
                Return CType(Me("EnergyGraphAutosizeCHBX"),Boolean)
            End Get
            Set
                Me("EnergyGraphAutosizeCHBX") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property EnergyGraphXmin() As String
            Get
                Return CType(Me("EnergyGraphXmin"),String)
            End Get
            Set
                Me("EnergyGraphXmin") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("30")>  _
        Public Property EnergyGraphXmax() As String
            Get
                Return CType(Me("EnergyGraphXmax"),String)
            End Get
            Set
                Me("EnergyGraphXmax") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property EnergyStatMode() As Integer
            Get
                Return CType(Me("EnergyStatMode"),Integer)
            End Get
            Set
                Me("EnergyStatMode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CalDueCHBX() As Boolean
            Get
                Return CType(Me("CalDueCHBX"),Boolean)
            End Get
            Set
                Me("CalDueCHBX") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-----")>  _
        Public Property UserLambda1() As String
            Get
                Return CType(Me("UserLambda1"),String)
            End Get
            Set
                Me("UserLambda1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-----")>  _
        Public Property UserLambda2() As String
            Get
                Return CType(Me("UserLambda2"),String)
            End Get
            Set
                Me("UserLambda2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-----")>  _
        Public Property UserLambda3() As String
            Get
                Return CType(Me("UserLambda3"),String)
            End Get
            Set
                Me("UserLambda3") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-----")>  _
        Public Property UserLambda4() As String
            Get
                Return CType(Me("UserLambda4"),String)
            End Get
            Set
                Me("UserLambda4") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-----")>  _
        Public Property UserLambda5() As String
            Get
                Return CType(Me("UserLambda5"),String)
            End Get
            Set
                Me("UserLambda5") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-----")>  _
        Public Property UserLambda6() As String
            Get
                Return CType(Me("UserLambda6"),String)
            End Get
            Set
                Me("UserLambda6") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-----")>  _
        Public Property FixedLambda1() As String
            Get
                Return CType(Me("FixedLambda1"),String)
            End Get
            Set
                Me("FixedLambda1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-----")>  _
        Public Property FixedLambda2() As String
            Get
                Return CType(Me("FixedLambda2"),String)
            End Get
            Set
                Me("FixedLambda2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-----")>  _
        Public Property FixedLambda3() As String
            Get
                Return CType(Me("FixedLambda3"),String)
            End Get
            Set
                Me("FixedLambda3") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-----")>  _
        Public Property FixedLambda4() As String
            Get
                Return CType(Me("FixedLambda4"),String)
            End Get
            Set
                Me("FixedLambda4") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property SelectedLambda() As String
            Get
                Return CType(Me("SelectedLambda"),String)
            End Get
            Set
                Me("SelectedLambda") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property SWUpdatesCheck() As Boolean
            Get
                Return CType(Me("SWUpdatesCheck"),Boolean)
            End Get
            Set
                Me("SWUpdatesCheck") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://updates.example/orion/Version.txt")>  _
        Public Property SWVersionURL() As String
            Get
                Return CType(Me("SWVersionURL"),String)
            End Get
            Set
                Me("SWVersionURL") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property GraphFixedChecked() As Boolean
            Get
                Return CType(Me("GraphFixedChecked"),Boolean)
            End Get
            Set
                Me("GraphFixedChecked") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property GraphScrollingChecked() As Boolean
            Get
                Return CType(Me("GraphScrollingChecked"),Boolean)
            End Get
            Set
                Me("GraphScrollingChecked") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property GraphAutosizingChecked() As Boolean
            Get
                Return CType(Me("GraphAutosizingChecked"),Boolean)
            End Get
            Set
                Me("GraphAutosizingChecked") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property ProcessLimMax() As String
            Get
                Return CType(Me("ProcessLimMax"),String)
            End Get
            Set
                Me("ProcessLimMax") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property ProcessLimMin() As String
            Get
                Return CType(Me("ProcessLimMin"),String)
            End Get
            Set
                Me("ProcessLimMin") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("4")>  _
        Public Property XCMBOXIndex() As Integer
            Get
                Return CType(Me("XCMBOXIndex"),Integer)
            End Get
            Set
                Me("XCMBOXIndex") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property EnableTempGraphCHBX() As Boolean
            Get
                Return CType(Me("EnableTempGraphCHBX"),Boolean)
            End Get
            Set
                Me("EnableTempGraphCHBX") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("90")>  _
        Public Property GraphTmax() As String
            Get
                Return CType(Me("GraphTmax"),String)
            End Get
            Set
                Me("GraphTmax") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5")>  _
        Public Property GraphTmin() As String
            Get
                Return CType(Me("GraphTmin"),String)
            End Get
            Set
                Me("GraphTmin") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Filter50ON() As Boolean
            Get
                Return CType(Me("Filter50ON"),Boolean)
            End Get
            Set
                Me("Filter50ON") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property Filter50OFF() As Boolean
            Get
                Return CType(Me("Filter50OFF"),Boolean)
            End Get
            Set
                Me("Filter50OFF") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.ORION.My.MySettings
            Get
                Return Global.ORION.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
