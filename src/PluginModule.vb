' Holds the add-in's shared state and start-up logic: paths, the user agent, the helper instance,
' login status and the saved per-account config. LoadAppConfig runs InitPlugin only once, then
' reloads the config file and picks the current entry. SaveAppConfig writes that entry back under
' a key built from the domain and user, and a background thread started at init watches how long
' the login has lasted.
Imports Microsoft.Office.Interop
Imports Microsoft.VisualStudio.Tools.Applications
Imports Microsoft.Win32
Imports System.IO
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json.Linq

Module PluginModule

    Public lockObj As New Object
    Public Declare Sub keybd_event Lib "user32" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Int32, ByVal dwExtraInfo As Int32)
    Public AppPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\RENVERELOfficeAddin\Excel"
    Public TempPath = Path.GetTempPath() + "RENVERELOfficeAddinCache"
    Public ConfigPath = AppPath & "\" & "ExcelAddin.data"
    Public DESIV = "nicaicai"
    Public ConfigMap
    Public DomainType = 2 '0：正式域，1：测试域，2:队内域
    Public CurrentConfig
    Public AppVersion = "1.0.2"
    Public AppUserAgent = ""
    Public renverel As RENVERELHelper
    Public HasInit = False
    Public isLogin As Boolean
    Public lastLoginTime As DateTime
    Public opendsToken As String = ""
    Public SheetMap As Dictionary(Of String, String)

    Private Sub Watcher()
        ' Every 3 seconds while logged in, this checks the Hours part of the time since
        ' lastLoginTime. Once it reaches 8, the ribbon is switched to logged out and a message is
        ' shown.
        While True
            Threading.Thread.Sleep(3000)
            If isLogin Then
                Dim _passTime = DateTime.Now.Subtract(lastLoginTime)
                If _passTime.Hours >= 8 Then
                    Globals.Ribbons.MainRibbon.SetLogin(False)
                    MsgBox("登录失效，请重新登录", , "RENVEREL Excel插件")
                End If
            End If

        End While
    End Sub

    Public Sub InitPlugin()
        MakeUserAgent()
        renverel = New RENVERELHelper
        opendsToken = ""
        ' Dir returns an empty string when the folder is absent, so the folder is created only in
        ' that case.
        If Dir(AppPath, FileAttribute.Directory) = "" Then
            MkDir(AppPath)
        End If
        ' A background thread does not keep the process alive when Excel exits.
        Dim _thread = New Threading.Thread(AddressOf Watcher) With {
            .IsBackground = True
        }
        _thread.Start()
    End Sub

    Public Sub MakeUserAgent()
        AppUserAgent = "RENVERELExcelPlugin " + AppVersion + " / Office " + Globals.ThisAddIn.Application.Version + " / " + Environment.OSVersion.VersionString
    End Sub

    Public Sub LoadAppConfig()
        If Not HasInit Then
            InitPlugin()
            HasInit = True
        End If
        ConfigMap = ConfigHelper.LoadConfig(ConfigPath)
        Try
            ' Any failure, such as a missing "currentKey" entry, falls back to a blank domain and
            ' username instead of stopping the load.
            CurrentConfig = ConfigMap(ConfigMap("currentKey"))
        Catch ex As Exception
            CurrentConfig = New Dictionary(Of String, Object) From {
               {"domain", ""},
               {"username", ""}
           }
        End Try
    End Sub

    Public Sub SaveAppConfig()
        ' For example, domain "d1" and user "u1" give the key "renverel_d1_u1". Saving also makes
        ' this entry current.
        Dim key = "renverel_" & CurrentConfig("domain") & "_" & CurrentConfig("username")
        ConfigMap(key) = CurrentConfig
        ConfigMap("currentKey") = key
        ConfigHelper.SaveConfig(ConfigMap)
    End Sub
    ''' <summary>
    ''' Turns a 1-based column count into a column letter name. For 28, tmp is 1, which gives "A",
    ''' followed by Chr(27 Mod 26 + 65) = "B", so the result is "AB". For 26, tmp is 0 and only "Z"
    ''' is returned.
    ''' </summary>
    Public Function GetEngRange(ByVal columnCount As Integer)
        Dim tmp = Int((columnCount - 1) / 26)
        If tmp > 0 Then
            Return Chr(tmp + 64) + Chr((columnCount - 1) Mod 26 + 65)
        Else
            Return Chr((columnCount - 1) Mod 26 + 65)
        End If
    End Function
End Module
