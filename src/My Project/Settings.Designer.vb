Option Strict On
Option Explicit On

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.0.0.0"),
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("https://vendor.example/sound/index")>
        Public Property ApiUri() As String
            Get
                Return CType(Me("ApiUri"), String)
            End Get
            Set
                Me("ApiUri") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property AppendCrLf() As Boolean
            Get
                Return CType(Me("AppendCrLf"), Boolean)
            End Get
            Set
                Me("AppendCrLf") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property AppendMaru() As Boolean
            Get
                Return CType(Me("AppendMaru"), Boolean)
            End Get
            Set
                Me("AppendMaru") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property AppendQuestion() As Boolean
            Get
                Return CType(Me("AppendQuestion"), Boolean)
            End Get
            Set
                Me("AppendQuestion") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property CodePrefix() As String
            Get
                Return CType(Me("CodePrefix"), String)
            End Get
            Set
                Me("CodePrefix") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property EditCounter() As String
            Get
                Return CType(Me("EditCounter"), String)
            End Get
            Set
                Me("EditCounter") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property KeepCellFormat() As Boolean
            Get
                Return CType(Me("KeepCellFormat"), Boolean)
            End Get
            Set
                Me("KeepCellFormat") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property KozaBango() As String
            Get
                Return CType(Me("KozaBango"), String)
            End Get
            Set
                Me("KozaBango") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("い,う,す,た,だ,る,ん,ね")>
        Public Property MaruItems() As String
            Get
                Return CType(Me("MaruItems"), String)
            End Get
            Set
                Me("MaruItems") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property Password() As String
            Get
                Return CType(Me("Password"), String)
            End Get
            Set
                Me("Password") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("いか,うか,すか,たか,のか,るか")>
        Public Property QuestionItems() As String
            Get
                Return CType(Me("QuestionItems"), String)
            End Get
            Set
                Me("QuestionItems") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property RestartHttp() As Boolean
            Get
                Return CType(Me("RestartHttp"), Boolean)
            End Get
            Set
                Me("RestartHttp") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property SeriId() As String
            Get
                Return CType(Me("SeriId"), String)
            End Get
            Set
                Me("SeriId") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property Status() As String
            Get
                Return CType(Me("Status"), String)
            End Get
            Set
                Me("Status") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property TrialStartTime() As String
            Get
                Return CType(Me("TrialStartTime"), String)
            End Get
            Set
                Me("TrialStartTime") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property UpdateRequired() As Boolean
            Get
                Return CType(Me("UpdateRequired"), Boolean)
            End Get
            Set
                Me("UpdateRequired") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property UrlAlcOk() As String
            Get
                Return CType(Me("UrlAlcOk"), String)
            End Get
            Set
                Me("UrlAlcOk") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property autoMove() As Integer
            Get
                Return CType(Me("autoMove"), Integer)
            End Get
            Set
                Me("autoMove") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("下に下がる")>
        Public Property bottom() As String
            Get
                Return CType(Me("bottom"), String)
            End Get
            Set
                Me("bottom") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("クリア")>
        Public Property clearCell() As String
            Get
                Return CType(Me("clearCell"), String)
            End Get
            Set
                Me("clearCell") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property continuous() As Boolean
            Get
                Return CType(Me("continuous"), Boolean)
            End Get
            Set
                Me("continuous") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property guideCol() As String
            Get
                Return CType(Me("guideCol"), String)
            End Get
            Set
                Me("guideCol") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property guidePos() As Boolean
            Get
                Return CType(Me("guidePos"), Boolean)
            End Get
            Set
                Me("guidePos") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property guideRow() As String
            Get
                Return CType(Me("guideRow"), String)
            End Get
            Set
                Me("guideRow") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("左に進む")>
        Public Property left() As String
            Get
                Return CType(Me("left"), String)
            End Get
            Set
                Me("left") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property lisensePath() As String
            Get
                Return CType(Me("lisensePath"), String)
            End Get
            Set
                Me("lisensePath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property macroName1() As String
            Get
                Return CType(Me("macroName1"), String)
            End Get
            Set
                Me("macroName1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property macroName2() As String
            Get
                Return CType(Me("macroName2"), String)
            End Get
            Set
                Me("macroName2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property macroParaNum1() As Boolean
            Get
                Return CType(Me("macroParaNum1"), Boolean)
            End Get
            Set
                Me("macroParaNum1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property macroParaNum2() As Boolean
            Get
                Return CType(Me("macroParaNum2"), Boolean)
            End Get
            Set
                Me("macroParaNum2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property messageFlag() As Integer
            Get
                Return CType(Me("messageFlag"), Integer)
            End Get
            Set
                Me("messageFlag") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property newMailAdr() As String
            Get
                Return CType(Me("newMailAdr"), String)
            End Get
            Set
                Me("newMailAdr") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property newPassword() As String
            Get
                Return CType(Me("newPassword"), String)
            End Get
            Set
                Me("newPassword") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("座標(column)[列の](row)行目")>
        Public Property position() As String
            Get
                Return CType(Me("position"), String)
            End Get
            Set
                Me("position") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("現在の座標を読み上げ")>
        Public Property qryPos() As String
            Get
                Return CType(Me("qryPos"), String)
            End Get
            Set
                Me("qryPos") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("右に進む,ミニに進む")>
        Public Property right() As String
            Get
                Return CType(Me("right"), String)
            End Get
            Set
                Me("right") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property sMailAdr() As String
            Get
                Return CType(Me("sMailAdr"), String)
            End Get
            Set
                Me("sMailAdr") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property shimei() As String
            Get
                Return CType(Me("shimei"), String)
            End Get
            Set
                Me("shimei") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property showNewVersion() As Boolean
            Get
                Return CType(Me("showNewVersion"), Boolean)
            End Get
            Set
                Me("showNewVersion") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("上に上がる")>
        Public Property top() As String
            Get
                Return CType(Me("top"), String)
            End Get
            Set
                Me("top") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("wwwroot")>
        Public Property wwwroot() As String
            Get
                Return CType(Me("wwwroot"), String)
            End Get
            Set
                Me("wwwroot") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.WelroVik.My.MySettings
            Get
                Return Global.WelroVik.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
