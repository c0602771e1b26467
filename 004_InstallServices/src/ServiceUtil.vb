' Installs, stops and uninstalls two Windows services, the KBModule Service and the Server
' Scheduler, by running InstallUtil.exe through cmd.exe and controlling the services with
' ServiceController. InstallServices first stops both services. It then writes the account,
' display name, description and startup type into process environment variables, which the
' InstallUtil child process inherits. Each service that is missing or flagged for reinstallation
' is registered, and it is started when its startup mode is Automatic. The Stopped flag is shared
' by all steps: the stop and uninstall wrappers refuse to act once it is set, and InstallServices
' checks it after each registration to end early. Progress reaches the caller through the Info and
' ServiceInstalled events, while failures surface as message boxes, Boolean results or exceptions.
Option Explicit On

Imports System.ServiceProcess
Imports System.ServiceProcess.ServiceAccount
Imports System.Threading
Imports System.Runtime.InteropServices

Imports Galtarix.AC7.Mailroom.Common
Imports Galtarix.AC7.BatchDef

Public Class ServiceUtil
    ''' <summary>
    ''' Progress text for the caller; an empty message is raised when a step bails out on the
    ''' Stopped flag or when the uninstall command cannot be launched.
    ''' </summary>
    Public Event Info(ByVal sMessage As String)
    ''' <summary>
    ''' Raised once the InstallUtil command for a service has returned, with the fixed service name
    ''' and the localized display name; the InstallUtil outcome itself is not checked.
    ''' </summary>
    Public Event ServiceInstalled(ByVal sServiceName As String, ByVal sDisplayName As String)


    'Win API
    Private Declare Sub GetSystemInfo Lib "kernel32" (ByRef lpSystemInfo As Systeminfo)
    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As IntPtr) As Boolean
    ''' <summary>
    ''' As a VB Declare statement it preserves the last Win32 error, which lets CheckAccount read it
    ''' with Marshal.GetLastWin32Error after a failed logon.
    ''' </summary>
    Private Declare Auto Function LogonUser Lib "advapi32.dll" (ByVal lpszUsername As [String],
    ByVal lpszDomain As [String], ByVal lpszPassword As [String],
    ByVal dwLogonType As Integer, ByVal dwLogonProvider As Integer,
    ByRef phToken As IntPtr) As Boolean

    ''' <summary>
    ''' Returns the number of characters produced, or 0 on failure, which GetErrorMessage turns into
    ''' an exception.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="FormatMessage")>
    Public Shared Function FormatMessage(ByVal dwFlags As Integer, ByRef lpSource As IntPtr, ByVal dwMessageId As Integer,
                                         ByVal dwLanguageId As Integer, ByRef lpBuffer As String, ByVal nSize As Integer,
                                         ByRef Arguments As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Changes only this process's environment; child processes started afterwards through Shell
    ''' inherit it, which is how the values reach the InstallUtil run.
    ''' </summary>
    Private Declare Ansi Function SetEnvironmentVariable Lib "kernel32" Alias "SetEnvironmentVariableA" (ByVal lpName As String,
    ByVal lpValue As String) As Integer

    Private Structure Systeminfo
        Dim dwOEMID As Integer
        Dim dwPagesize As Integer
        Dim lpMinimumApplicationAddress As Integer
        Dim lpMaximumApplicationAddress As Integer
        Dim dwActiveProcessorMask As Integer
        Dim dwNumberOfProcessors As Integer
        Dim dwProcessorType As Integer
        Dim dwAllocationGranularity As Integer
        Dim dwReserved As Integer
    End Structure

    ''' <summary>
    ''' Every Shell call in this class uses this style, so the cmd.exe window stays hidden.
    ''' </summary>
    Private Const CMD_AppWinStyle As AppWinStyle = AppWinStyle.Hide   'Hide
    Private Const CMD_Command As String = "c"

    Private Const cKBMODULESERVICENAME As String = "KBModule Service"
    Private Const cSCHEDULERSERVICENAME As String = "Server Scheduler"

    ''' <summary>
    ''' Supplies the localized message and display-name templates from this assembly's resources;
    ''' most templates take OEM as argument {0}.
    ''' </summary>
    Private m_oResMgr As New Resources.ResourceManager("InstallServices.clsServiceUtil_lng",
        GetType(ServiceUtil).Module.Assembly)
    ''' <summary>
    ''' Cancellation flag, settable from outside through Stopped. StopServices and UninstallServices
    ''' reset it to False before they begin, and every stop and uninstall wrapper returns False
    ''' without acting while it is True.
    ''' </summary>
    Private m_bStopped As Boolean = False
    ''' <summary>
    ''' When True and the KBModule service is already registered, InstallServices uninstalls it and
    ''' registers it again instead of leaving it in place.
    ''' </summary>
    Private m_bReinstallationKBServerRequired As Boolean = False
    ''' <summary>
    ''' Same rule as above, for the Server Scheduler service.
    ''' </summary>
    Private m_bReinstallationSchedulerServerRequired As Boolean = False


    Friend Property Stopped() As Boolean
        Get
            Return m_bStopped
        End Get
        Set(ByVal value As Boolean)
            m_bStopped = value
        End Set
    End Property

    Friend Property bReinstallationKBServerRequired() As Boolean
        Get
            Return m_bReinstallationKBServerRequired
        End Get
        Set(ByVal value As Boolean)
            m_bReinstallationKBServerRequired = value
        End Set
    End Property

    Friend Property bReinstallationSchedulerServerRequired() As Boolean
        Get
            Return m_bReinstallationSchedulerServerRequired
        End Get
        Set(ByVal value As Boolean)
            m_bReinstallationSchedulerServerRequired = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the InstallUtil.exe path from the directory of the assembly that defines Object,
    ''' which is the running framework's directory; for a core library at D\lib.dll the result is
    ''' D\InstallUtil.exe.
    ''' </summary>
    Friend Shared Function GetInstallUtilPath() As String
        Dim sAssemblyLocation = GetType([Object]).Assembly.Location
        Dim oPath As New Text.StringBuilder(sAssemblyLocation.Substring(0, sAssemblyLocation.LastIndexOf(IO.Path.DirectorySeparatorChar)))
        oPath.Append("\InstallUtil.exe")
        Return oPath.ToString()
    End Function

    Friend Sub InstallServices(ByVal sUsername As String, ByVal sMachineName As String, ByVal sPassword As String,
                               ByVal eAccountType As System.ServiceProcess.ServiceAccount, ByVal bInteractive As Boolean,
                               ByVal StartupTypeScheduler As System.ServiceProcess.ServiceStartMode,
                               ByVal KBModuleStartupType As System.ServiceProcess.ServiceStartMode)

        Dim InstallAssembly As String
        Dim sParameters As String
        Dim oServiceInstaller As New ServiceInstaller
        Dim sInstallTool As String = GetInstallUtilPath()
        Dim bStartService As Boolean = True
        Dim bInstallService As Boolean = False
        Dim sServiceDisplayName As String
        Dim sServiceDescription As String
        Dim oServiceController As ServiceController

        ' If either service could not be stopped, nothing is installed or started.
        If Not StopServices() Then
            Exit Sub
        End If

        'Userdaten setzen
        If eAccountType = System.ServiceProcess.ServiceAccount.User Then
            ' The environment is process-wide, so these values stay in effect for both InstallUtil
            ' runs below.
            SetEnvironmentVariable("Galtarix.Username", sMachineName & "\" & sUsername)
            SetEnvironmentVariable("Galtarix.Password", sPassword)
        Else
            ' Overwrites the credential variables so values from an earlier User-account call in
            ' this process are not reused; Interactive is written only on this branch, so for a
            ' User account an earlier Interactive value remains.
            SetEnvironmentVariable("Galtarix.Username", "")
            SetEnvironmentVariable("Galtarix.Password", "")
            If bInteractive Then
                SetEnvironmentVariable("Galtarix.Interactive", "1")
            Else
                SetEnvironmentVariable("Galtarix.Interactive", "0")
            End If
        End If

        'Nur installieren wenn der Service nicht registriert ist.
        sServiceDisplayName = System.String.Format(m_oResMgr.GetString("AC_KBServiceDisplayName"), OEM)
        ' The path is built with surrounding quotes so it survives spaces on the command line;
        ' File.Exists receives it with the quotes removed.
        InstallAssembly = System.String.Format("""{0}\KBModuleService.exe""", AscentExePath)

        ' Registration happens when the service is missing, or when it exists and reinstallation
        ' was requested, in which case the old registration is removed first without checking the
        ' result.
        If Not IsServiceInstalled(cKBMODULESERVICENAME) Then
            bInstallService = True
        Else
            If m_bReinstallationKBServerRequired Then
                bInstallService = True
                UninstallKBModuleProcessingServices()
            Else
                bInstallService = False
            End If
        End If

        If bInstallService Then
            If System.IO.File.Exists(InstallAssembly.Replace("""", "")) Then
                RaiseEvent Info(System.String.Format(m_oResMgr.GetString("Info_RegisterService"), sServiceDisplayName))
                ' The command is the InstallUtil path followed by /logfile /assembly and the
                ' quoted executable; cmd /c receives it wrapped in one more pair of quotes, which
                ' cmd strips before running it.
                sParameters = sInstallTool & System.String.Format(" /logfile /assembly {0}", InstallAssembly)
                SetEnvironmentVariable("Galtarix.DisplayName", sServiceDisplayName)
                sServiceDescription = m_oResMgr.GetString("AC_KBServiceDescription")
                SetEnvironmentVariable("Galtarix.Description", sServiceDescription)
                ' The start mode is passed as its numeric enum value, so
                ' ServiceStartMode.Automatic becomes "2" and Manual becomes "3".
                SetEnvironmentVariable("Galtarix.StartupType", CType(KBModuleStartupType, Integer).ToString())
                ' Waits for cmd.exe to exit, so registration has finished or failed before the
                ' IsServiceInstalled check below.
                Shell("cmd.exe /c """ & sParameters & """", CMD_AppWinStyle, True)
                RaiseEvent ServiceInstalled(cKBMODULESERVICENAME, sServiceDisplayName)
                ' If Stopped was set through the property meanwhile, the rest of the method,
                ' including the Scheduler service, is skipped.
                If m_bStopped Then
                    RaiseEvent Info("")
                    Exit Sub
                End If
            Else
                ' A missing executable only produces a message; setting bStartService to False
                ' keeps the start step from starting an older registration.
                MessageBox.Show(System.String.Format(m_oResMgr.GetString("Error_NoInstallationAssembly"),
                                                     InstallAssembly, sServiceDisplayName),
                                OEM, MessageBoxButtons.OK)
                bStartService = False
            End If
        End If
        ' Starts only when the service is registered, its executable was found or no registration
        ' was attempted, and the requested mode is Automatic; start errors are swallowed so the
        ' Scheduler part still runs.
        If IsServiceInstalled(cKBMODULESERVICENAME) And bStartService And KBModuleStartupType = ServiceStartMode.Automatic Then
            RaiseEvent Info(System.String.Format(m_oResMgr.GetString("Info_StartingService"), sServiceDisplayName))
            oServiceController = New ServiceController
            Try
                oServiceController.ServiceName = cKBMODULESERVICENAME
                oServiceController.Start()
            Catch ex As Exception

            End Try
            If Not (oServiceController Is Nothing) Then
                oServiceController.Dispose()
                oServiceController = Nothing
            End If

        End If

        ' Reset so that a missing KBModule executable does not suppress starting the Scheduler
        ' service.
        bStartService = True
        If m_bStopped Then
            RaiseEvent Info("")
            Exit Sub
        End If

        'SchedulerService installieren
        sServiceDisplayName = System.String.Format(m_oResMgr.GetString("EXT_ServiceDisplayName"), OEM)
        ' The same sequence as above, using ServerPath for the executable and a description
        ' template that takes OEM.
        InstallAssembly = System.String.Format("""{0}\ServerSchedulerService.exe""", ServerPath)

        If Not IsServiceInstalled(cSCHEDULERSERVICENAME) Then
            bInstallService = True
        Else
            If m_bReinstallationSchedulerServerRequired Then
                bInstallService = True
                UninstallSchedulerService()
            Else
                bInstallService = False
            End If
        End If

        If bInstallService Then
            If System.IO.File.Exists(InstallAssembly.Replace("""", "")) Then
                RaiseEvent Info(System.String.Format(m_oResMgr.GetString("Info_RegisterService"), sServiceDisplayName))
                sParameters = sInstallTool & System.String.Format(" /logfile /assembly {0}", InstallAssembly)
                SetEnvironmentVariable("Galtarix.DisplayName", sServiceDisplayName)
                sServiceDescription = System.String.Format(m_oResMgr.GetString("EXT_ServiceDescription"), OEM)
                SetEnvironmentVariable("Galtarix.Description", sServiceDescription)
                SetEnvironmentVariable("Galtarix.StartupType", CType(StartupTypeScheduler, Integer).ToString())
                Shell("cmd.exe /c """ & sParameters & """", CMD_AppWinStyle, True)
                RaiseEvent ServiceInstalled(cSCHEDULERSERVICENAME, sServiceDisplayName)
                If m_bStopped Then
                    RaiseEvent Info("")
                    Exit Sub
                End If
            Else
                bStartService = False
                ' With only an OK button the dialog returns OK, so execution continues to the
                ' start check, which the False bStartService skips.
                If MessageBox.Show(System.String.Format(m_oResMgr.GetString("Error_NoInstallationAssembly"),
                                                        InstallAssembly, sServiceDisplayName),
                                   OEM, MessageBoxButtons.OK) = DialogResult.No Then
                    Exit Sub
                End If
            End If
        End If

        If IsServiceInstalled(cSCHEDULERSERVICENAME) And bStartService And StartupTypeScheduler = ServiceStartMode.Automatic Then
            RaiseEvent Info(System.String.Format(m_oResMgr.GetString("Info_StartingService"), sServiceDisplayName))
            oServiceController = New ServiceController
            Try
                oServiceController.ServiceName = cSCHEDULERSERVICENAME
                oServiceController.Start()
            Catch ex As Exception

            End Try
            If Not (oServiceController Is Nothing) Then
                oServiceController.Dispose()
                oServiceController = Nothing
            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs the stop step and both uninstall steps even after one fails, and returns False if any
    ''' of them did; clearing Stopped first lets a cancelled earlier run be followed by a full
    ''' uninstall.
    ''' </summary>
    Friend Function UninstallServices() As Boolean

        Dim bReturnvalue As Boolean = True
        m_bStopped = False

        'Services stoppen
        If Not StopServices() Then
            bReturnvalue = False
        End If

        'Processing Service deinstallieren
        If Not UninstallKBModuleProcessingServices() Then
            bReturnvalue = False
        End If

        'Scheduler Service deinstallieren
        If Not UninstallSchedulerService() Then
            bReturnvalue = False
        End If


        Return bReturnvalue


    End Function

    ''' <summary>
    ''' Stops the KBModule service and then the Scheduler service, attempting the second even when
    ''' the first fails. It clears Stopped itself, so InstallServices, which calls it first, also
    ''' begins with a cleared flag.
    ''' </summary>
    Friend Function StopServices() As Boolean
        Dim bReturnvalue As Boolean = True
        m_bStopped = False

        'Processing Service stoppen
        If Not StopKBModuleProcessingService() Then
            bReturnvalue = False
        End If

        'Scheduler stoppen
        If Not StopSchedulerService() Then
            bReturnvalue = False
        End If

        Return bReturnvalue

    End Function

#Region "KBModuleProcessingService Methoden"
    ''' <summary>
    ''' Returns True when the service is missing, already stopped, or a stop was requested; it
    ''' returns False only when the Stop request itself throws. Waiting past the time limit still
    ''' yields True.
    ''' </summary>
    Private Function InternalStopService(ByVal ServiceName As String, ByVal DisplayName As String) As Boolean

        Dim iWaitTime As Integer = 30
        Dim oServiceController As New ServiceController

        'Validate Service
        Try
            ' Setting the name and reading Status throws when no service by that name exists, and
            ' that case counts as nothing to stop.
            oServiceController.ServiceName = ServiceName
            oServiceController.Refresh()
            If oServiceController.Status = ServiceControllerStatus.Stopped Then
                oServiceController.Dispose()
                Return True
            End If
        Catch ex As Exception
            oServiceController.Dispose()
            Return True
        End Try


        'Stop Service
        Try
            RaiseEvent Info(System.String.Format(m_oResMgr.GetString("Info_StoppingService"), DisplayName))
            oServiceController.Stop()
            Dim dtStartTimer As DateTime = Now()
        Catch ex As Exception
            MessageBox.Show(System.String.Format(m_oResMgr.GetString("Error_ServiceCannotBeStopped"), DisplayName) _
                            & ", " & ex.Message)
            oServiceController.Dispose()
            Return False
        End Try

        'Wait for Service to stop
        Try
            ' Waits up to 30 seconds; on timeout the stop request is sent once more, and any error
            ' from it is ignored.
            oServiceController.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(iWaitTime))
            oServiceController.Refresh()
        Catch ex As Exception
            Try
                oServiceController.Stop()
            Catch ex_1 As Exception

            End Try
        End Try

        'Check Status
        If oServiceController.Status = ServiceControllerStatus.Stopped Then
            ' Reported only when the refreshed status is Stopped; after a timeout no message is
            ' raised.
            RaiseEvent Info(System.String.Format(oServiceController.ServiceName & " is stopped"))
        End If
        oServiceController.Dispose()

        Return True

    End Function

    ''' <summary>
    ''' Wrapper that does nothing once cancelled and otherwise stops the KBModule service under its
    ''' localized display name.
    ''' </summary>
    Private Function StopKBModuleProcessingService() As Boolean

        Dim sDisplayName As String
        Dim sServiceName As String

        'Nachfolger Funktion(en) enhalten Validations
        If m_bStopped Then
            ' Checked before any service is touched, so a cancelled run leaves the service as it
            ' is.
            RaiseEvent Info("")
            Return False
        End If

        sDisplayName = System.String.Format(m_oResMgr.GetString("AC_KBServiceDisplayName"), OEM)
        sServiceName = cKBMODULESERVICENAME

        If Not InternalStopService(sServiceName, sDisplayName) Then
            Return False
        End If

        'Wenn das Stoppen erfolgreich durchgeführt werden konnte
        Return True

    End Function

    ''' <summary>
    ''' Same as the KBModule wrapper, for the Server Scheduler service.
    ''' </summary>
    Private Function StopSchedulerService() As Boolean

        Dim sDisplayName As String
        Dim sServiceName As String

        'Nachfolger Funktion(en) enhalten Validations
        If m_bStopped Then
            RaiseEvent Info("")
            Return False
        End If

        sDisplayName = System.String.Format(m_oResMgr.GetString("EXT_ServiceDisplayName"), OEM)
        sServiceName = cSCHEDULERSERVICENAME

        If Not InternalStopService(sServiceName, sDisplayName) Then
            Return False
        End If

        'Wenn das Stoppen erfolgreich durchgeführt werden konnte
        Return True


    End Function

    ''' <summary>
    ''' Runs InstallUtil /uninstall on the KBModule executable and polls until the service
    ''' disappears. Returns False when the executable is missing or the service remains after 30
    ''' seconds, and True when the service was already absent or vanished.
    ''' </summary>
    Private Function InternalUninstallKBModuleProcessingService(ByVal ServiceName As String, ByVal DisplayName As String) As Boolean

        Dim sInstallTool As String = GetInstallUtilPath()
        Dim sCommand As String
        Dim sInstallAssembly As String

        Dim oServiceController As ServiceController

        Dim dtStartTime As DateTime
        Dim iAllowedSecondsForDeinstall As Integer = 30

        RaiseEvent Info(System.String.Format(m_oResMgr.GetString("Info_UninstallService"), DisplayName))

        Try

            oServiceController = New ServiceController
            sInstallAssembly = System.String.Format("""{0}\KBModuleService.exe""", AscentExePath)
            If Not System.IO.File.Exists(sInstallAssembly.Replace("""", "")) Then
                MessageBox.Show(System.String.Format(m_oResMgr.GetString("Error_NoInstallationAssembly"),
                                                     sInstallAssembly, DisplayName),
                                OEM, MessageBoxButtons.OK)
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

        Try
            ' Reading Status throws if the service is not registered; that case returns True
            ' without running InstallUtil.
            oServiceController.ServiceName = ServiceName
            If oServiceController.Status = ServiceControllerStatus.Stopped Then
            End If
        Catch ex As Exception
            Return True
        End Try

        Try

            sCommand = sInstallTool & System.String.Format(" /uninstall /logfile /assembly {0}", sInstallAssembly)
            Shell("cmd.exe /c """ & sCommand & """", CMD_AppWinStyle, True)
            ' If Shell throws, this line is skipped and dtStartTime keeps its default value, so
            ' the first timeout check below already exceeds 30 seconds and returns False.
            dtStartTime = Now()

        Catch ex As Exception
            RaiseEvent Info("")
        End Try

        Try

            ' No ServiceControllerStatus value equals -1, so the loop ends only by timeout or
            ' exception. Refresh throws once the service no longer exists, and the catch reports
            ' that as a successful removal. At 500 ms per poll there are about 60 checks before
            ' the 30-second limit.
            Do Until oServiceController.Status = -1
                If ((Now).Subtract(dtStartTime).TotalSeconds > iAllowedSecondsForDeinstall) Then
                    MessageBox.Show(System.String.Format(m_oResMgr.GetString("Error_ServiceCannotBeUninstalled"),
                                                         DisplayName))
                    Return False
                End If
                Thread.Sleep(500)
                oServiceController.Refresh()
            Loop

        Catch ex As Exception
            RaiseEvent Info(DisplayName + " deinstalled.")
        End Try


        Return True


    End Function

    ''' <summary>
    ''' Returns False without acting when Stopped is set; otherwise it uninstalls the KBModule
    ''' service under its localized display name.
    ''' </summary>
    Private Function UninstallKBModuleProcessingServices() As Boolean

        Dim sDisplayName As String
        Dim sServiceName As String

        'Nachfolger Function enthält weitere Validations
        If m_bStopped Then
            RaiseEvent Info("")
            Return False
        End If

        sDisplayName = System.String.Format(m_oResMgr.GetString("AC_KBServiceDisplayName"), OEM)
        sServiceName = cKBMODULESERVICENAME

        If Not InternalUninstallKBModuleProcessingService(sServiceName, sDisplayName) Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' The same steps as the KBModule variant, applied to ServerSchedulerService.exe in ServerPath.
    ''' </summary>
    Private Function InternalUninstallSchedulerService(ByVal ServiceName As String, ByVal DisplayName As String) As Boolean

        Dim sInstallTool As String = GetInstallUtilPath()
        Dim sCommand As String
        Dim sInstallAssembly As String

        Dim oServiceController As ServiceController

        Dim dtStartTime As DateTime
        Dim iAllowedSecondsForDeinstall As Integer = 30

        RaiseEvent Info(System.String.Format(m_oResMgr.GetString("Info_UninstallService"), DisplayName))

        Try

            oServiceController = New ServiceController
            sInstallAssembly = System.String.Format("""{0}\ServerSchedulerService.exe""", ServerPath)
            If Not System.IO.File.Exists(sInstallAssembly.Replace("""", "")) Then
                MessageBox.Show(System.String.Format(m_oResMgr.GetString("Error_NoInstallationAssembly"),
                                                     sInstallAssembly, DisplayName),
                                OEM, MessageBoxButtons.OK)
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

        Try
            oServiceController.ServiceName = ServiceName
            If oServiceController.Status = ServiceControllerStatus.Stopped Then
            End If
        Catch ex As Exception
            Return True
        End Try

        Try

            sCommand = sInstallTool & System.String.Format(" /uninstall /logfile /assembly {0}", sInstallAssembly)
            Shell("cmd.exe /c """ & sCommand & """", CMD_AppWinStyle, True)
            dtStartTime = Now()

        Catch ex As Exception
            RaiseEvent Info("")
        End Try

        Try

            ' As above, the loop exits when refreshing the removed service throws, or after 30
            ' seconds.
            Do Until oServiceController.Status = -1
                If ((Now).Subtract(dtStartTime).TotalSeconds > iAllowedSecondsForDeinstall) Then
                    MessageBox.Show(System.String.Format(m_oResMgr.GetString("Error_ServiceCannotBeUninstalled"),
                                                         DisplayName))
                    Return False
                End If
                Thread.Sleep(500)
                oServiceController.Refresh()
            Loop

        Catch ex As Exception
            RaiseEvent Info(DisplayName + " deinstalled.")
        End Try


        Return True


    End Function

    ''' <summary>
    ''' Returns False without acting when Stopped is set; otherwise it uninstalls the Scheduler
    ''' service.
    ''' </summary>
    Private Function UninstallSchedulerService() As Boolean

        Dim sDisplayName As String
        Dim sServiceName As String

        'Nachfolger Function enthält weitere Validations
        If m_bStopped Then
            RaiseEvent Info("")
            Return False
        End If

        sDisplayName = System.String.Format(m_oResMgr.GetString("EXT_ServiceDisplayName"), OEM)
        sServiceName = cSCHEDULERSERVICENAME


        If Not InternalUninstallSchedulerService(sServiceName, sDisplayName) Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' A service counts as installed when its Status can be read; ServiceController throws for an
    ''' unknown name, which is the only way this returns False.
    ''' </summary>
    Private Function IsServiceInstalled(ByVal ServiceName As String) As Boolean
        Dim bInstalled As Boolean = True
        Dim oServiceController As New ServiceController
        Try
            oServiceController.ServiceName = ServiceName
            ' The empty cases only force the Status read; no state is inspected.
            Select Case oServiceController.Status
                Case ServiceControllerStatus.ContinuePending
                Case ServiceControllerStatus.Paused
                Case ServiceControllerStatus.PausePending
                Case ServiceControllerStatus.Running
                Case ServiceControllerStatus.StartPending
                Case ServiceControllerStatus.Stopped
                Case ServiceControllerStatus.StopPending
            End Select
        Catch ex As Exception
            bInstalled = False
        End Try

        If Not (oServiceController Is Nothing) Then
            oServiceController.Dispose()
            oServiceController = Nothing
        End If


        Return bInstalled
    End Function


#End Region


#Region "Helper"
    ''' <summary>
    ''' Returns the system text for a Win32 error code and throws when the system has no message for
    ''' it.
    ''' </summary>
    Public Function GetErrorMessage(ByVal errorCode As Integer) As String
        Const FORMAT_MESSAGE_ALLOCATE_BUFFER As Integer = &H100
        Const FORMAT_MESSAGE_IGNORE_INSERTS As Integer = &H200
        Const FORMAT_MESSAGE_FROM_SYSTEM As Integer = &H1000

        Dim Message As String = Nothing
        Dim flags As Integer = FORMAT_MESSAGE_ALLOCATE_BUFFER Or
            FORMAT_MESSAGE_FROM_SYSTEM Or
            FORMAT_MESSAGE_IGNORE_INSERTS
        Dim source As IntPtr = IntPtr.Zero
        ' Language 0 lets the system choose the message language.
        Dim MessageLanguageId As Integer = 0
        Dim size As Integer = 255
        Dim Arguments As IntPtr = IntPtr.Zero
        Dim ret As Integer = ServiceUtil.FormatMessage(flags, source, errorCode, MessageLanguageId, Message, size,
            Arguments)

        If ret = 0 Then
            Throw New Exception("Failed to format message for error code " & errorCode.ToString() & ". ")
        End If

        Return Message
    End Function

    ''' <summary>
    ''' Validates the credentials by attempting an interactive logon on the given machine or domain.
    ''' On failure it throws with the localized logon error, the numeric code and the system's
    ''' explanation. On success the token is closed right away, because nothing else uses it.
    ''' </summary>
    Friend Sub CheckAccount(ByVal sUserName As String, ByVal sMachineName As String, ByVal sPassWord As String)
        Dim iErrorCode As Integer
        Dim bIsValid As Boolean
        Dim phToken As New IntPtr(0)

        Dim sError As String
        Const LOGON32_PROVIDER_DEFAULT As Integer = 0
        Const LOGON32_LOGON_INTERACTIVE As Integer = 2
        Dim tokenHandle As IntPtr = IntPtr.Zero

        bIsValid = LogonUser(sUserName, sMachineName, sPassWord, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, _
    tokenHandle)

        If Not bIsValid Then
            ' Read straight after LogonUser so that no other call overwrites the last error.
            iErrorCode = Marshal.GetLastWin32Error()
            sError = System.String.Format(m_oResMgr.GetString("Error_Logon"), iErrorCode)
            sError = sError & ControlChars.NewLine & GetErrorMessage(iErrorCode)
            Throw New Exception(sError)
        End If
        CloseHandle(tokenHandle)

    End Sub
#End Region

End Class
