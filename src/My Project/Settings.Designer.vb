Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The top-players lists of Settings.settings, one set per stage: StageN holds the scores,
    ''' StageNDT the distances and times, and StageNN the names, each entry on its own line.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage1() As String
            Get
                Return CType(Me("Stage1"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage2() As String
            Get
                Return CType(Me("Stage2"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage3() As String
            Get
                Return CType(Me("Stage3"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage4() As String
            Get
                Return CType(Me("Stage4"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage4") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage5() As String
            Get
                Return CType(Me("Stage5"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage5") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage6() As String
            Get
                Return CType(Me("Stage6"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage6") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage7() As String
            Get
                Return CType(Me("Stage7"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage7") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage8() As String
            Get
                Return CType(Me("Stage8"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage8") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage9() As String
            Get
                Return CType(Me("Stage9"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage9") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage10() As String
            Get
                Return CType(Me("Stage10"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage10") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage11() As String
            Get
                Return CType(Me("Stage11"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage11") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage12() As String
            Get
                Return CType(Me("Stage12"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage12") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage13() As String
            Get
                Return CType(Me("Stage13"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage13") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage14() As String
            Get
                Return CType(Me("Stage14"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage14") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage15() As String
            Get
                Return CType(Me("Stage15"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage15") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage16() As String
            Get
                Return CType(Me("Stage16"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage16") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage17() As String
            Get
                Return CType(Me("Stage17"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage17") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage18() As String
            Get
                Return CType(Me("Stage18"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage18") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage19() As String
            Get
                Return CType(Me("Stage19"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage19") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property Stage20() As String
            Get
                Return CType(Me("Stage20"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage20") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage1DT() As String
            Get
                Return CType(Me("Stage1DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage1DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage2DT() As String
            Get
                Return CType(Me("Stage2DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage2DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage3DT() As String
            Get
                Return CType(Me("Stage3DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage3DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage4DT() As String
            Get
                Return CType(Me("Stage4DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage4DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage5DT() As String
            Get
                Return CType(Me("Stage5DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage5DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage6DT() As String
            Get
                Return CType(Me("Stage6DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage6DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage7DT() As String
            Get
                Return CType(Me("Stage7DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage7DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage8DT() As String
            Get
                Return CType(Me("Stage8DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage8DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage9DT() As String
            Get
                Return CType(Me("Stage9DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage9DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage10DT() As String
            Get
                Return CType(Me("Stage10DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage10DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage11DT() As String
            Get
                Return CType(Me("Stage11DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage11DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage12DT() As String
            Get
                Return CType(Me("Stage12DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage12DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage13DT() As String
            Get
                Return CType(Me("Stage13DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage13DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage14DT() As String
            Get
                Return CType(Me("Stage14DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage14DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage15DT() As String
            Get
                Return CType(Me("Stage15DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage15DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage16DT() As String
            Get
                Return CType(Me("Stage16DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage16DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage17DT() As String
            Get
                Return CType(Me("Stage17DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage17DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage18DT() As String
            Get
                Return CType(Me("Stage18DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage18DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage19DT() As String
            Get
                Return CType(Me("Stage19DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage19DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Stage20DT() As String
            Get
                Return CType(Me("Stage20DT"), String)
            End Get
            Set(ByVal value As String)
                Me("Stage20DT") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN1() As String
            Get
                Return CType(Me("StageN1"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN2() As String
            Get
                Return CType(Me("StageN2"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN3() As String
            Get
                Return CType(Me("StageN3"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN4() As String
            Get
                Return CType(Me("StageN4"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN4") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN5() As String
            Get
                Return CType(Me("StageN5"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN5") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN6() As String
            Get
                Return CType(Me("StageN6"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN6") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN7() As String
            Get
                Return CType(Me("StageN7"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN7") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN8() As String
            Get
                Return CType(Me("StageN8"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN8") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN9() As String
            Get
                Return CType(Me("StageN9"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN9") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN10() As String
            Get
                Return CType(Me("StageN10"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN10") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN11() As String
            Get
                Return CType(Me("StageN11"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN11") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN12() As String
            Get
                Return CType(Me("StageN12"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN12") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN13() As String
            Get
                Return CType(Me("StageN13"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN13") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN14() As String
            Get
                Return CType(Me("StageN14"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN14") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN15() As String
            Get
                Return CType(Me("StageN15"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN15") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN16() As String
            Get
                Return CType(Me("StageN16"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN16") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN17() As String
            Get
                Return CType(Me("StageN17"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN17") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN18() As String
            Get
                Return CType(Me("StageN18"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN18") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN19() As String
            Get
                Return CType(Me("StageN19"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN19") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StageN20() As String
            Get
                Return CType(Me("StageN20"), String)
            End Get
            Set(ByVal value As String)
                Me("StageN20") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.Overspeed.My.MySettings
            Get
                Return Global.Overspeed.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
