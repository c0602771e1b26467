Imports System.Reflection
Imports Galtarix.Shared
Imports Microsoft.Win32
Imports InstallServices

''' <summary>
''' Runs the setup program on a freshly seeded installation: in its own process where it takes
''' arguments, in this process (its Main, its dialog) where a user answers it.
''' </summary>
Public Class SetupTests
    Implements IDisposable

    ''' <summary>
    ''' HKLM key where setup keeps the server settings. The constructor deletes its whole tree, so
    ''' each test starts from only the values seeded here. Store and Stored both work on this key.
    ''' </summary>
    Private Const ServerKey As String = "SOFTWARE\Galtarix\Transformation\4.0\Server"
    ''' <summary>
    ''' Each test instance gets its own temp folder, named by a fresh GUID in "N" format (32 hex
    ''' digits, no dashes), so runs never share files. Dispose deletes the folder and everything
    ''' under it.
    ''' </summary>
    Private ReadOnly m_sRoot As String = Path.Combine(Path.GetTempPath(), "setup-tests-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Recorded as ServerPath; paths the tests expect, such as ExtractionProcessPath, are built
    ''' from it.
    ''' </summary>
    Private ReadOnly m_sServerPath As String = Path.Combine(m_sRoot, "Server")

    Public Sub New()
        ' False means no error is raised when the key does not exist yet, as on the first run on a
        ' machine.
        Registry.LocalMachine.DeleteSubKeyTree(ServerKey, False)
        Directory.CreateDirectory(m_sServerPath)
        File.WriteAllText(Path.Combine(m_sServerPath, "ServerSchedulerService.exe"), "")
        File.WriteAllText(Path.Combine(m_sRoot, "KBModuleService.exe"), "")
        ' ProductName must be present for Main to get past its first check;
        ' MissingProductNameOrServerPathStopsWithItsMessage removes it to see the stop.
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Galtarix\Transformation").SetValue("ProductName", "Galtarix Transformation")
        Store("ServerPath", m_sServerPath)
        ' With does not dispose the key, so it is closed explicitly. The tests expect the AC
        ' password message to be formatted with this AppTitle.
        With Registry.LocalMachine.CreateSubKey("SOFTWARE\Galtarix\CaptureStandIn")
            .SetValue("ExePath", m_sRoot)
            .SetValue("AppTitle", "Galtarix Capture")
            .Close()
        End With
    End Sub

    ''' <summary>
    ''' Only the folder is removed; registry values stay until the next test's constructor wipes
    ''' ServerKey and rewrites the other keys.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_sRoot, True)
    End Sub

    ''' <summary>
    ''' CreateSubKey opens the key writable, creating it when missing. An Integer is written as a
    ''' DWORD and a String as a string value, and Stored gives them back as those boxed types, so
    ''' Assert.Equal(1, ...) matches.
    ''' </summary>
    Private Shared Sub Store(sName As String, oValue As Object)
        Using oKey As RegistryKey = Registry.LocalMachine.CreateSubKey(ServerKey)
            oKey.SetValue(sName, oValue)
        End Using
    End Sub

    ''' <summary>
    ''' GetValue returns Nothing for a missing value, which the Assert.Null checks rely on.
    ''' </summary>
    Private Shared Function Stored(sName As String) As Object
        Using oKey As RegistryKey = Registry.LocalMachine.OpenSubKey(ServerKey)
            Return oKey.GetValue(sName)
        End Using
    End Function

    ''' <summary>
    ''' Encrypt replaces sText through ByRef, so the variable now holds the Base64 cipher text. It
    ''' uses the same key text as StoredPassword, so seeded values decrypt there.
    ''' </summary>
    Private Shared Function Encrypted(sText As String) As String
        Encrypt(sText, "<encryption-key>")
        Return sText
    End Function

    ''' <summary>
    ''' Decrypt leaves the text unchanged on failure and only appends to sError. Asserting an empty
    ''' sError keeps a plain or wrongly keyed value from passing as the decrypted one.
    ''' </summary>
    Private Shared Function StoredPassword(sName As String) As String
        Dim sText As String = CStr(Stored(sName))
        Dim sError As String = ""
        Decrypt(sText, "<encryption-key>", sError)
        Assert.Equal("", sError)
        Return sText
    End Function

    Private Shared Function RunSetup(sArguments As String) As Integer
        ' The assembly path is quoted so a path with spaces stays one argument; mono is started
        ' directly, not through the shell.
        Dim oStart As New ProcessStartInfo("mono", """" & GetType(dlgSetupLogin).Assembly.Location & """ " & sArguments) With {.UseShellExecute = False}
        Using oProcess As Process = Process.Start(oStart)
            ' Waits at most 120000 ms (two minutes) and fails the test instead of hanging when
            ' setup does not exit.
            Assert.True(oProcess.WaitForExit(120000))
            Return oProcess.ExitCode
        End Using
    End Function

    ''' <summary>
    ''' Runs Main with this process's arguments, which name no mode: the setup dialog.
    ''' </summary>
    Private Shared Function RunMain(eAnswer As DialogResult, ParamArray aSteps() As Action(Of Form)) As List(Of String)
        ' Each step is handed a form in turn. Answer is the reply given to the question shown
        ' during install. Messages is read after Main returns and before the driver is disposed.
        Using oDriver As New FormDriver(aSteps) With {.Answer = eAnswer}
            modMain.Main()
            Return oDriver.Messages
        End Using
    End Function

    Private Shared Function Text(sResources As String, sName As String) As String
        ' Reads the program's own resource strings in the current UI culture, so assertions hold
        ' whatever the language.
        Return New Resources.ResourceManager("InstallServices." & sResources, GetType(dlgSetupLogin).Assembly).GetString(sName)
    End Function

    <Fact>
    Public Sub SilentInstallWritesTheServerSettings()
        Store("Username", "scan")
        Store("PasswordAC", Encrypted("pw"))
        ' The service registration itself fails here (no service manager), and says so.
        Assert.Equal(1, RunSetup("/Install /Silent"))
        Assert.Equal("LocalSystemAdmin", Stored("ServicesLogonOption"))
        Assert.Equal(1, Stored("ServicesInteractionOption"))
        Assert.Equal("", Stored("Account"))
        Assert.Equal("scan", Stored("Username"))
        Assert.NotEqual("pw", Stored("PasswordAC"))
        ' Together with the previous line, this shows the password is kept encrypted and still
        ' decrypts to the seeded "pw".
        Assert.Equal("pw", StoredPassword("PasswordAC"))
        Assert.Equal("", Stored("ServiceLanguage"))
        Assert.Equal(1, Stored("InitStateKBModule"))
        ' Stored as text: on a machine with 8 processors the value is "8".
        Assert.Equal(Environment.ProcessorCount.ToString(), Stored("MaxUsedCores"))
        Assert.InRange(CInt(Stored("MaxUsedMemory")), 200, Integer.MaxValue)
        Assert.Equal(1, Stored("AutoStartBatchProcessing"))
        Assert.EndsWith("\Transformation\MailroomProcess.exe", CStr(Stored("BatchProcessingExePath")))
        Assert.Equal(Path.Combine(m_sServerPath, "ExtractionProcess.exe"), Stored("ExtractionProcessPath"))
        ' For example CommonApplicationData\Galtarix\Transformation\Logs.
        Assert.Equal(Path.Combine(LocalPath(), "Logs"), Stored("LogfilePath"))
        Assert.Equal(3, Stored("LogLevel"))
    End Sub

    <Fact>
    Public Sub DialogShowsTheStoredValuesAndInstallSavesTheEdits()
        Store("Username", "scan")
        Store("PasswordAC", Encrypted("pw"))
        ' Filled inside the step, which runs while Main is still showing the dialog; read after
        ' RunMain returns.
        Dim aShown() As Object = Nothing
        Dim aMessages As List(Of String) = RunMain(DialogResult.No,
            Sub(oForm)
                Dim oDialog As dlgSetupLogin = DirectCast(oForm, dlgSetupLogin)
                ' Captured before any edit, so it shows what the dialog loaded from the registry,
                ' the password decrypted.
                aShown = {oDialog.txtUsernameAC.Text, oDialog.txtPasswordAC.Text, oDialog.optLocalSystemAccount.Checked, oDialog.cboStartupTypeKBModule.Text, oDialog.btnCancel.Visible,
                          oDialog.txtPasswordAC.PasswordChar, oDialog.txtConfirmPasswordAC.PasswordChar, oDialog.txtPassword.PasswordChar, oDialog.txtConfirmPassword.PasswordChar}
                oDialog.txtUsernameAC.Text = "clerk"
                oDialog.txtPasswordAC.Text = "new"
                oDialog.txtConfirmPasswordAC.Text = "new"
                oDialog.optThisAccount.Checked = True
                oDialog.txtAccount.Text = "HOST\svc"
                oDialog.txtPassword.Text = "svcpw"
                oDialog.txtConfirmPassword.Text = "svcpw"
                ' Index 0 is expected to be stored as InitStateKBModule 0 (see the last
                ' assertion).
                oDialog.cboStartupTypeKBModule.SelectedIndex = 0
                oDialog.btnInstall.PerformClick()
            End Sub,
            Sub(oForm) DirectCast(oForm, dlgSetupLogin).btnCancel.PerformClick())
        Assert.Equal(New Object() {"scan", "pw", True, "Manual", True, "*"c, "*"c, "*"c, "*"c}, aShown)
        ' The account check needs the Windows logon API; No goes on with Local System, whose
        ' install fails here too and is shown.
        Assert.Equal(2, aMessages.Count)
        ' EndsWith because the message may carry text before the resource string.
        Assert.EndsWith(Text("dlgSetupLogin_lng", "Msg_Error_AccountNotValidated"), aMessages(0))
        ' The edits are saved although the account check and the install both failed.
        Assert.Equal("clerk", Stored("Username"))
        Assert.Equal("new", StoredPassword("PasswordAC"))
        Assert.Equal("OtherAccount", Stored("ServicesLogonOption"))
        Assert.Equal("HOST\svc", Stored("Account"))
        Assert.Equal("svcpw", StoredPassword("Password"))
        Assert.Equal(0, Stored("InitStateKBModule"))
    End Sub

    <Fact>
    Public Sub DifferingPasswordsAreRefusedAndNotStored()
        Store("PasswordAC", Encrypted("pw"))
        ' The first click is refused with the AC message; the dialog stays open, so the second
        ' step corrects it and makes the account passwords differ.
        Dim aMessages As List(Of String) = RunMain(DialogResult.OK,
            Sub(oForm)
                Dim oDialog As dlgSetupLogin = DirectCast(oForm, dlgSetupLogin)
                oDialog.txtPasswordAC.Text = "a"
                oDialog.txtConfirmPasswordAC.Text = "b"
                oDialog.btnInstall.PerformClick()
            End Sub,
            Sub(oForm)
                Dim oDialog As dlgSetupLogin = DirectCast(oForm, dlgSetupLogin)
                oDialog.txtConfirmPasswordAC.Text = "a"
                oDialog.optThisAccount.Checked = True
                oDialog.txtPassword.Text = "x"
                oDialog.txtConfirmPassword.Text = "y"
                oDialog.btnInstall.PerformClick()
            End Sub,
            Sub(oForm) DirectCast(oForm, dlgSetupLogin).btnCancel.PerformClick())
        Assert.Equal({String.Format(Text("dlgSetupLogin_lng", "Msg_PasswordsNotIdenticalAC"), "Galtarix Capture"), Text("dlgSetupLogin_lng", "Msg_PasswordsNotIdentical")}, aMessages)
        ' The second click saved the corrected AC password even though it was refused for the
        ' account passwords, which were never stored.
        Assert.Equal("a", StoredPassword("PasswordAC"))
        Assert.Null(Stored("Password"))
    End Sub

    <Fact>
    Public Sub UninstallRemovesTheSevenSettingsValuesAndKeepsTheLogin()
        ' Installs first so the seven values exist; its exit code is not checked, since service
        ' registration fails here.
        RunSetup("/Install /Silent")
        Store("Username", "scan")
        Assert.Equal(0, RunSetup("/Uninstall"))
        For Each sName As String In {"AutoStartBatchProcessing", "BatchProcessingExePath", "ExtractionProcessPath", "MaxUsedCores", "LogfilePath", "MaxUsedMemory", "LogLevel"}
            Assert.Null(Stored(sName))
        Next
        ' Login values and ServerPath survive uninstall; Username was rewritten after the install.
        For Each sName As String In {"Username", "PasswordAC", "Account", "ServicesLogonOption", "ServerPath"}
            Assert.NotNull(Stored(sName))
        Next
    End Sub

    <Fact>
    Public Sub MissingProductNameOrServerPathStopsWithItsMessage()
        ' CreateSubKey opens the key writable; OpenSubKey would open it read-only.
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Galtarix\Transformation").DeleteValue("ProductName")
        ' No steps are given: Main stops with only this message and never shows the dialog.
        Assert.Equal({Text("modMain_lng", "ProductNameNotFound")}, RunMain(DialogResult.OK))
        ' Restored so the second run gets past the product name check and stops at ServerPath
        ' instead.
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Galtarix\Transformation").SetValue("ProductName", "Galtarix Transformation")
        Registry.LocalMachine.CreateSubKey(ServerKey).DeleteValue("ServerPath")
        Assert.Equal({Text("modMain_lng", "ServerPathNotFound")}, RunMain(DialogResult.OK))
        ' Stopping early writes none of the settings.
        Assert.Null(Stored("MaxUsedCores"))
    End Sub

    ''' <summary>
    ''' The reinstall flags that Install hands to ServiceUtil, after one edit of the stored settings.
    ''' </summary>
    Private Function ReinstallFlags(oEdit As Action(Of dlgSetupLogin)) As Boolean()
        ' A known service configuration that each edit is compared against: another account,
        ' interaction off, module start state 1.
        Store("ServicesLogonOption", "OtherAccount")
        Store("ServicesInteractionOption", 0)
        Store("Account", "svc")
        Store("Password", Encrypted("pw"))
        Store("InitStateKBModule", 1)
        ' Set here because this test builds the dialog directly instead of through Main; OEMInfo
        ' needs m_sRoot to exist and ProductName to be recorded.
        m_IOEM_PB = New Galtarix.OEM.OEMInfo().InitProjectBuilderResources(m_sRoot)
        m_IOEM_Modules = New Galtarix.OEM.OEMInfo().InitServerResources(m_sRoot)
        Using oDialog As New dlgSetupLogin
            ' Show runs the load handlers, so the controls hold the stored values before the edit.
            oDialog.Show()
            oEdit(oDialog)
            ' The private check is called by reflection with no arguments, just as Install would
            ' run it.
            GetType(dlgSetupLogin).GetMethod("CheckForChangesRequireringReinstalling", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oDialog, Nothing)
            Return ReinstallFlagsOf(oDialog)
        End Using
    End Function

    Private Shared Function ReinstallFlagsOf(oDialog As dlgSetupLogin) As Boolean()
        ' Reads the dialog's private ServiceUtil instance; the result order is scheduler server
        ' first, then the KB module.
        Dim oUtil As ServiceUtil = CType(GetType(dlgSetupLogin).GetField("_m_oServiceUtil", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oDialog), ServiceUtil)
        Return {oUtil.bReinstallationSchedulerServerRequired, oUtil.bReinstallationKBServerRequired}
    End Function

    <Fact>
    Public Sub ChangesToTheLogonReinstallBothServicesAndTheStartTypeOnlyTheModule()
        ' Refresh changes no value, so no reinstall is needed.
        Assert.Equal({False, False}, ReinstallFlags(Sub(d) d.Refresh()))
        Assert.Equal({True, True}, ReinstallFlags(Sub(d) d.optLocalSystemAccount.Checked = True))
        Assert.Equal({True, True}, ReinstallFlags(Sub(d) d.txtAccount.Text = "other"))
        Assert.Equal({True, True}, ReinstallFlags(Sub(d) d.txtPassword.Text = "changed"))
        ' Only the start type of the KB module changed, so only that service is flagged.
        Assert.Equal({False, True}, ReinstallFlags(Sub(d) d.cboStartupTypeKBModule.SelectedIndex = 0))
    End Sub

    <Fact>
    Public Sub AChangeSavedByARefusedClickStillReinstallsAndAFailedInstallKeepsTheDialog()
        Store("ServicesLogonOption", "LocalSystemAdmin")
        Store("ServicesInteractionOption", 0)
        Dim aFlags() As Boolean = Nothing
        Dim aMessages As List(Of String) = RunMain(DialogResult.OK,
            Sub(oForm)
                Dim oDialog As dlgSetupLogin = DirectCast(oForm, dlgSetupLogin)
                ' Turning on interaction is the change under test; the mismatched confirm makes
                ' the click refused.
                oDialog.chkInteract.Checked = True
                oDialog.txtConfirmPasswordAC.Text = "b"
                oDialog.btnInstall.PerformClick()
            End Sub,
            Sub(oForm)
                Dim oDialog As dlgSetupLogin = DirectCast(oForm, dlgSetupLogin)
                ' PasswordAC is not seeded, so clearing the confirm makes both fields empty and
                ' the click proceeds to install.
                oDialog.txtConfirmPasswordAC.Text = ""
                oDialog.btnInstall.PerformClick()
            End Sub,
            Sub(oForm)
                ' Read while the dialog is still open after the failed install, which kept it
                ' shown.
                aFlags = ReinstallFlagsOf(DirectCast(oForm, dlgSetupLogin))
                DirectCast(oForm, dlgSetupLogin).btnCancel.PerformClick()
            End Sub)
        ' The second message is the install's own error: no service manager here.
        Assert.Equal(2, aMessages.Count)
        Assert.Equal(String.Format(Text("dlgSetupLogin_lng", "Msg_PasswordsNotIdenticalAC"), "Galtarix Capture"), aMessages(0))
        ' Both are flagged, although the interaction change was saved by the refused first click.
        Assert.Equal({True, True}, aFlags)
    End Sub

End Class
