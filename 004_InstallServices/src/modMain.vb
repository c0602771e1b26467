' Entry module for a service installer. Main first proves it can write to the server registry key,
' then scans the command line for install, uninstall and silent switches, and reads the product
' name, server path and capture-application path, stopping with a message if any of them is
' missing. After setting the culture it takes one of three paths: install runs the login dialog
' (or, in silent mode, its initialisers and install handler directly) and then creates performance
' counters; uninstall removes services, counters and registry values; otherwise the dialog simply
' runs. Module fields hold the parsed state and expose it to other code through read-only
' properties.
Option Strict On
Option Explicit On 
Imports Microsoft.Win32
Imports System.IO
Imports Galtarix.Shared
Imports Galtarix.AC7.Mailroom.Common
Imports Galtarix.AC7.BatchDef

Module modMain

#Region "Declares"

    ''' <summary>
    ''' Set only by Main's first argument scan, which stops at the first install or uninstall
    ''' switch, so these two flags are never both true.
    ''' </summary>
    Private m_bInstall As Boolean = False
    Private m_bUninstall As Boolean = False
    Private m_bSilentMode As Boolean = False
    '-------------------------------------------------------
    Private Const CL_OEM As String = "OEM"                 'Parameter for OEM
    Private Const CL_Install As String = "Install"         'Parameter to install services
    Private Const CL_Uninstall As String = "Uninstall"     'Parameter to uninstall services
    Private Const CL_SilentMode As String = "Silent"       'Hide all messageboxes and use registry entries as default values for installation
    Private Const CL_ServerPath As String = "ServerPath"   'Path of Server files
    Private Const CL_AscentServerPath As String = "AscentServerPath"   'Path of Ascent Server files
    Private m_sOEM As String
    Private m_sServerPath As String
    Private m_sAscentExePath As String
    '-------------------------------------------------------
    Friend Const ENV_Username As String = "Galtarix.Username"
    Friend Const ENV_Password As String = "Galtarix.Password"
    Friend Const ENV_DisplayName As String = "Galtarix.DisplayName"
    Friend Const ENV_Description As String = "Galtarix.Description"
    Friend Const ENV_Interactive As String = "Galtarix.Interactive"
    Friend Const ENV_StartupType As String = "Galtarix.StartupType"
    Friend Const ENV_KBDisplayName As String = "Galtarix.DisplayName"
    Friend Const ENV_KBDescription As String = "Galtarix.Description"
    Friend Const ENV_KBStartupType As String = "Galtarix.StartupType"

    '-------------------------------------------------------
    Friend Const ASSEMBLY_NAME As String = "InstallServices"
    Friend Const REG_OEM As String = "ProductName"
    Friend Const REG_ServerPath As String = "ServerPath"
    Friend Const REG_ServiceLanguage As String = "ServiceLanguage"
    Friend Const REG_AutoStartBatchProcessing As String = "AutoStartBatchProcessing"
    Friend Const REG_BatchProcessingExePath As String = "BatchProcessingExePath"
    Friend Const REG_ExtractionProcessPath As String = "ExtractionProcessPath"
    Friend Const REG_MaxUsedCores As String = "MaxUsedCores"
    Friend Const REG_InitStateKBModule As String = "InitStateKBModule"
    Friend Const REG_LogfilePath As String = "LogfilePath"
    Friend Const REG_MaxUsedMemory As String = "MaxUsedMemory"
    Friend Const REG_LogLevel As String = "LogLevel"
    Friend Const REG_ExtractionProcessRetryOnError As String = "ExtractionProcessRetryOnError"
    Friend Const REG_MailroomProcessRetryOnError As String = "MailroomProcessRetryOnError"
    Friend Const REG_MailroomProcessRestartCounter As String = "MailroomProcessRestartCounter"
    Friend Const REG_ExtractionProcessRestartCounter As String = "ExtractionProcessRestartCounter"

    Friend Const REG_UsernameAC As String = "Username"
    Friend Const REG_PasswordAC As String = "PasswordAC"
    Friend Const REG_AccountServices As String = "Account"
    Friend Const REG_PasswordServices As String = "Password"
    Friend Const REG_ServicesLogonOption As String = "ServicesLogonOption"
    Friend Const REG_ServicesInteractionOption As String = "ServicesInteractionOption"
    ''' <summary>
    ''' Value name that Main writes and then deletes at startup, only as a probe for write access to
    ''' the local-machine hive.
    ''' </summary>
    Private Const REG_TestAccessRights As String = "TestAccessRights"

    ''' <summary>
    ''' Localised message strings, looked up in the executing module's assembly under the base name
    ''' "InstallServices.modMain_lng".
    ''' </summary>
    Private m_oResMgr As System.Resources.ResourceManager = New System.Resources.ResourceManager("InstallServices.modMain_lng", GetType(modMain).Module.Assembly)
    Private WithEvents m_oServiceUtil As ServiceUtil
    Friend m_LogfilePath As String = LocalPath()
    Friend m_IOEM_PB As Galtarix.OEM.IOEM_ProjectBuilder
    Friend m_IOEM_Modules As Galtarix.OEM.IOEM_Server
    Friend m_sCaptureAppTitle As String
    ''' <summary>
    ''' Built once from ExePath() plus a fixed relative path under a Transformation subfolder.
    ''' </summary>
    Friend m_TransformationPath As String = ExePath() & "\Transformation\MailroomProcess.exe"

    Friend Const SCHEDULER_NAME As String = "Server Scheduler"

#End Region

#Region "Main"

    ''' <summary>
    ''' Entry point for installation program
    ''' </summary>
    <STAThread()> _
    Public Sub Main()
        Dim sErr As String
        Dim asArgs() As String
        Dim reg As RegistryKey
        Dim regServer As RegistryKey
        Dim sCommandLine As String
        Dim sAssemblyName As String

        'Dummy-Test for Permissions
        Try
            ' CreateSubKey opens the key or creates it; without write rights it throws, and Main
            ' shows NoAdminRights and exits before any argument is parsed.
            regServer = Registry.LocalMachine.CreateSubKey("SOFTWARE\Galtarix\Transformation\4.0\Server")
            regServer.SetValue(REG_TestAccessRights, REG_TestAccessRights)
        Catch ex As Exception
            MsgBox(m_oResMgr.GetString("NoAdminRights"), MsgBoxStyle.Exclamation)
            Exit Sub
        End Try
        'Normally the above statement ends here but it uses the permissions which are needed to CreateRegistryEntry
        regServer.DeleteValue(REG_TestAccessRights)

        ' Get the command line arguments
        asArgs = System.Environment.GetCommandLineArgs
        Dim intArgs As Integer

        ' Should the services be installed?
        For intArgs = 1 To asArgs.Length - 1
            sCommandLine = asArgs(intArgs)
            If (String.Compare(sCommandLine, "-" & CL_Install, True) = 0) Or _
               (String.Compare(sCommandLine, "/" & CL_Install, True) = 0) Then
                m_bInstall = True
                Exit For

                ' Should the services be uninstalled?
            ElseIf (String.Compare(sCommandLine, "-" & CL_Uninstall, True) = 0) Or _
                    (String.Compare(sCommandLine, "/" & CL_Uninstall, True) = 0) Then
                m_bUninstall = True
                Exit For

            End If
        Next

        ' Should the installation program just hide all messageboxes and use registry entries as default values?
        For intArgs = 1 To asArgs.Length - 1
            sCommandLine = asArgs(intArgs)
            If (String.Compare(sCommandLine, "-" & CL_SilentMode, True) = 0) Or _
               (String.Compare(sCommandLine, "/" & CL_SilentMode, True) = 0) Then
                m_bSilentMode = True
                Exit For
            End If
        Next

        'set OEM from registry
        Try
            ' If the key is absent, OpenSubKey returns Nothing and the next call throws, which the
            ' Catch turns into an empty product name.
            reg = Registry.LocalMachine.OpenSubKey("SOFTWARE\Galtarix\Transformation")
            m_sOEM = CStr(reg.GetValue(REG_OEM))
            reg.Close()
        Catch ex As Exception
            m_sOEM = ""
        End Try

        'show error and exit if no OEM exists
        If Len(m_sOEM) = 0 Then
            MsgBox(m_oResMgr.GetString("ProductNameNotFound"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Dim tmpPath As String
        sAssemblyName = System.Reflection.Assembly.GetExecutingAssembly.Location
        ' Cuts the assembly location at its last separator to get the program's directory, e.g.
        ' "X:\Dir\InstallServices.exe" gives "X:\Dir".
        tmpPath = sAssemblyName.Substring(0, sAssemblyName.LastIndexOf(Path.DirectorySeparatorChar))
        Dim oOEMInfo As New Galtarix.OEM.OEMInfo
        Try

            ' OEM resources are loaded from that directory; any failure shows the exception text
            ' between two localised lines and ends the program.
            m_IOEM_PB = oOEMInfo.InitProjectBuilderResources(tmpPath)
            m_IOEM_Modules = oOEMInfo.InitServerResources(tmpPath)

        Catch ex As Exception
            sErr = m_oResMgr.GetString("ErrorStartingApplication") & vbCrLf & ex.Message & vbCrLf & _
            m_oResMgr.GetString("ErrorContactYourAdministrator")
            System.Windows.Forms.MessageBox.Show(sErr, "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand)
            Exit Sub
        End Try

        'set server path from registry
        Try
            ' The empty-string default covers a missing value, and Close releases the key opened
            ' for the permission probe.
            m_sServerPath = CStr(regServer.GetValue(REG_ServerPath, ""))
            regServer.Close()
        Catch ex As Exception
            m_sServerPath = ""
        End Try
        'show error and exit if no Server Path exists
        If Len(m_sServerPath) = 0 Then
            MsgBox(m_oResMgr.GetString("ServerPathNotFound"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        'set ascent server path
        Try
            ' Any exception from reading the path is treated the same as an empty path, which ends
            ' the program below.
            m_sAscentExePath = AscentInfo.ExePath
        Catch ex As Exception
            m_sAscentExePath = ""
        End Try
        'show error and exit if no Ascent Server Path exists
        If Len(m_sAscentExePath) = 0 Then
            MsgBox(String.Format(m_oResMgr.GetString("AscentServerPathNotFound"), AscentInfo.AppTitleWithoutVersion), MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Try
            ' A culture failure is only reported; unlike the checks above it does not stop the
            ' program.
            Culture.InitializeCulture("SOFTWARE\Galtarix\Transformation\4.0")
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        m_sCaptureAppTitle = AscentInfo.AppTitleWithoutVersion
        If Install = True Then
            Dim olgServices As New dlgSetupLogin
            ' With Cancel hidden and disabled, the Install button is moved into Cancel's position
            ' so the dialog offers only Install in this mode.
            olgServices.btnCancel.Visible = False
            olgServices.btnCancel.Enabled = False
            olgServices.btnInstall.Location = olgServices.btnCancel.Location
            If SilentMode = False Then
                Application.Run(olgServices)
            Else
                Dim obj As New Object
                Dim e As New EventArgs
                'init logon configuration
                olgServices.InitLogonAC_TextBoxes()
                olgServices.InitLogonServicesGroupBox()
                olgServices.InitStartupTypeComboKBModule()
                olgServices.InitLanguageCombo()
                olgServices.InitMaxProcessors()
                olgServices.InitMaxMemory()
                olgServices.InitAutoStartBatch()

                olgServices.btnInstall_Click(obj, e)
            End If
            ' Runs after Application.Run returns when the dialog closes, or after the silent
            ' install handler returns.
            olgServices.CreatePerformanceCounter()
            olgServices.Dispose()
            olgServices = Nothing

        ElseIf Uninstall = True Then
            Dim olgServices As New dlgSetupLogin
            ' Held in the module's WithEvents field rather than a local, so events it raises can
            ' be handled at module level.
            m_oServiceUtil = New ServiceUtil
            m_oServiceUtil.UninstallServices()
            olgServices.RemovePerformanceCounter()
            ' Order is services first, then performance counters, then the Server registry values.
            RemoveRegistryKeys()
            olgServices.Dispose()
            olgServices = Nothing
        Else
            ' With no install or uninstall switch the dialog runs interactively, and no
            ' performance-counter step follows.
            Dim olgServices As New dlgSetupLogin
            Application.Run(olgServices)
            olgServices.Dispose()
            olgServices = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Deletes the Server values one at a time; DeleteValue throws when a value is absent, so the
    ''' first missing one skips the rest, and the empty Catch suppresses the error.
    ''' </summary>
    Private Sub RemoveRegistryKeys()
        Try
            Dim regMailroom As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\Galtarix\Transformation\4.0\Server")
            regMailroom.DeleteValue(REG_AutoStartBatchProcessing)
            regMailroom.DeleteValue(REG_BatchProcessingExePath)
            regMailroom.DeleteValue(REG_ExtractionProcessPath)
            regMailroom.DeleteValue(REG_MaxUsedCores)
            regMailroom.DeleteValue(REG_LogfilePath)
            regMailroom.DeleteValue(REG_MaxUsedMemory)
            regMailroom.DeleteValue(REG_LogLevel)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' These properties give other code read-only access to the state Main gathers, so they hold
    ''' their real values only after Main has parsed the arguments and read the registry.
    ''' </summary>
    Friend ReadOnly Property Install() As Boolean
        Get
            Return m_bInstall
        End Get
    End Property

    Friend ReadOnly Property Uninstall() As Boolean
        Get
            Return m_bUninstall
        End Get
    End Property
    Friend ReadOnly Property SilentMode() As Boolean
        Get
            Return m_bSilentMode
        End Get
    End Property

    Friend ReadOnly Property OEM() As String
        Get
            Return m_sOEM
        End Get
    End Property

    Friend ReadOnly Property ServerPath() As String
        Get
            Return m_sServerPath
        End Get
    End Property

    Friend ReadOnly Property AscentExePath() As String
        Get
            Return m_sAscentExePath
        End Get
    End Property

#End Region

End Module
