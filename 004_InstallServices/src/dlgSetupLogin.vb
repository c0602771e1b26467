' Runs a Windows Forms dialog that sets up and installs the server's Windows services. On load it
' fills its controls from values under the server's HKLM registry key and writes defaults for any
' that are missing. On Install it compares the form with the stored values, saves the form back,
' encrypts and stores the passwords, and passes the account, interaction and startup settings to
' ServiceUtil. ServiceUtil reports progress through its Info event and reports each service
' through ServiceInstalled; a failure there sets its Stopped flag, which drives the retry loop in
' the Install handler. The shared field ServerReg is reassigned by the registry methods that use
' it, so each of those methods opens the key itself before use.
Imports System.ServiceProcess
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Resources
Imports Microsoft.Win32
Imports System.Security.Principal
Imports System.Security.AccessControl
Imports System.Runtime.InteropServices
Imports Galtarix.Shared.modMain
Imports Galtarix.Shared.modEncryption
Imports Galtarix.Shared.modHelp
Imports Galtarix.OEM

''' <summary>
''' Holds the dialog state between loading and Install. The controls are the working copy, and the
''' registry is written only when Install is clicked, apart from defaults written during loading.
''' </summary>
Public Class dlgSetupLogin
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Key passed to Encrypt and Decrypt for both stored passwords. The init routines and the
    ''' Install path must use the same constant, or values written by one cannot be read back by the
    ''' other.
    ''' </summary>
    Const SecKey As String = "<encryption-key>"

    ''' <summary>
    ''' Topic number handed to ShowHelp, together with the help file that InternalShowHelp locates.
    ''' </summary>
    Const HELPID As Integer = 4

    ''' <summary>
    ''' Lower bound in megabytes for the memory limit. InitMaxMemory lowers it to the installed
    ''' amount when the machine has less, and the memory ValueChanged handler clamps to it.
    ''' </summary>
    Dim MinMemoryRequired As Decimal = 200
    ''' <summary>
    ''' Captions, combo entries and messages come from this resource set. GetStartupTypeKBModule
    ''' compares combo text against the same strings, so the two must stay in step.
    ''' </summary>
    Private m_oResMgr As System.Resources.ResourceManager = New System.Resources.ResourceManager("InstallServices.dlgSetupLogin_lng", GetType(dlgSetupLogin).Module.Assembly)

    ''' <summary>
    ''' Set by ServiceInstalled when a service's status cannot be read. The display name is shown in
    ''' the failure messages of the Install loop.
    ''' </summary>
    Private m_sErrorService As String
    Private m_sErrorServiceDisplayName As String

    ''' <summary>
    ''' Marker strings stored in ServicesLogonOption. InitLogonServicesGroupBox and
    ''' CheckForChangesRequireringReinstalling compare the stored value against them exactly, so
    ''' renaming either one stops existing stored values from being recognized.
    ''' </summary>
    Const m_LocalSystemAdmin As String = "LocalSystemAdmin"
    Const m_OtherAccount As String = "OtherAccount"

    ''' <summary>
    ''' Declared WithEvents so that the Info and ServiceInstalled handlers below receive its events.
    ''' It is created on load, and again in Install if it is Nothing.
    ''' </summary>
    Private WithEvents m_oServiceUtil As ServiceUtil

    ''' <summary>
    ''' True on OS version 5.1 or later; only then is a chosen account checked before installation.
    ''' </summary>
    Private m_bPlatFormIsXP As Boolean

    ''' <summary>
    ''' LanguageId of the chosen service language. An empty value matches the default entry at index
    ''' 0 of m_InstalledLanguages.
    ''' </summary>
    Private m_ServiceLanguage As String = ""

    ''' <summary>
    ''' Runs parallel to the items of cboLanguages: entry i is shown as item i, so SelectedIndex can
    ''' index this list directly.
    ''' </summary>
    Private m_InstalledLanguages As ArrayList

    ''' <summary>
    ''' Last accepted limits. The ValueChanged handlers keep them in step with the spin controls,
    ''' and SaveConfigurationInRegisters writes them.
    ''' </summary>
    Private m_MaxUsedCores As Integer = 0
    Private m_MaxUsedMemory As Integer = 0

    ''' <summary>
    ''' These stay False until the Init routines have set values and ranges, so the ValueChanged
    ''' handlers ignore the changes made during loading.
    ''' </summary>
    Private m_MaxUsedCoresisInit As Boolean = False
    Private m_MaxUsedMemoryisInit As Boolean = False

    ''' <summary>
    ''' Shared accumulator: AddPerformanceCounter appends to it, and a category Create call passes
    ''' the whole collection.
    ''' </summary>
    Private m_vCounterCreationDataCollection As New CounterCreationDataCollection

    REM Scheduler Server counters
    Private ServerReg As RegistryKey

    ''' <summary>
    ''' These counter names are the identifiers the category is created with, so changing one
    ''' creates a differently named counter.
    ''' </summary>
    Dim sCategoryScheduler As String = "Server Scheduler"
    Dim RunTime As String = "Server runtime in hours"
    Dim BatchCount As String = "Batch count"
    Dim BatchCountHour As String = "Batches/hour"
    Dim SessionCount As String = "Session count"
    Dim SessionCountAvg As String = "Average session count"
    Dim PartitionCount As String = "Partition count"
    Dim PartitionCountAvg As String = "Average partition count"
    Dim DocumentCount As String = "Document count"
    Dim DocumentCountHour As String = "Documents/hour"
    Dim PageCount As String = "Page count"
    Dim PageCountHour As String = "Pages/hour"
    Dim ExtractionProcessesCount As String = "ExtractionProcess count"
    Dim RestartExtractionProcessCount As String = "ExtractionProcess restart count"
    Dim RestartExtractionProcessError As String = "ExtractionProcess error restart count"
    Dim ActiveExtractionProcessCount As String = "Currently running ExtractionProcess count"
    Dim MailroomProcessesCount As String = "MailroomProcess count"
    Dim RestartMailroomProcessCount As String = "MailroomProcess restart count"
    Dim RestartMailroomProcessError As String = "MailroomProcess error restart count"
    Dim RecognitionProcessesCount As String = "RecognitionProcess count"
    Dim UtilizationofExtractionProcess As String = "ExtractionProcess utilization (%)"

    ''' <summary>
    ''' The licensing category name is built from the OEM product name when the form is constructed.
    ''' </summary>
    Dim sCategoryLicensing As String = m_IOEM_Modules.ProductName + " Volume Licenses"
    Dim sFiveFieldsExtraction As String = "5-Fields Extraction"
    Dim sFiveFieldDescription As String = "Allows to extract up to five fields with the standard locators, classifiers and OCR."
    Dim sUnlimitedFieldsExtraction As String = "Unlimited Fields Extraction"
    Dim sUnlimitedFieldldDescription As String = "Allows to extract unlimited fields with the standard locators, classifiers and OCR."
    Dim sTableExtraction As String = "Table Extraction"
    Dim sTableDescription As String = "Allows to extract with the Table Locator."
    Dim sProfessional As String = "Professional"
    Dim sProfessionalDescription As String = "Allows to use the Trainable Document Separation feature."
    Dim sAdditionalOCREngines As String = "Additional OCR Engines"
    Dim sAdditionalOCRDescription As String = "Allows to use Kadmos as OCR Engine."
    Dim sCheckRecognition As String = "Check Recognition"
    Dim sCheckRecognitionDescription As String = "Allows to use A2IA Check Reader."
    Dim sCursiveFieldRecognition As String = "Cursive Field Recognition"
    Dim sCursiveFieldDescription As String = "Allows to use A2IA Field Reader."
    Dim sCursivePageRecognition As String = "Cursive Page Recognition"
    Dim sCursivePageDescription As String = "Allows to use A2IA Document Reader as OCR Engine."
    Dim sArabicOCR As String = "Arabic OCR"
    Dim sArabicOCRDescription As String = "Allows to use Verus as OCR Engine."
    Dim sInvoiceAddonPack As String = "Invoice Add-on Pack"
    Dim sInvoiceAddonDescription As String = "Allows to extract with the Vendor Locator, Invoice Evaluator and Table Locator."
    Dim sInvoiceLineItemMatching As String = "Invoice Line Item Matching"
    Dim sInvoiceLimLocDescription As String = "Allows to extract with the Line Item Matching Locator."

    ''' <summary>
    ''' Native kernel32 call that fills a Systeminfo structure passed by reference.
    ''' </summary>
    Private Declare Sub GetSystemInfo Lib "kernel32" (ByRef lpSystemInfo As Systeminfo)

    ''' <summary>
    ''' Creates ServiceUtil first so its events are wired, then fills each group from the registry.
    ''' Each Init routine opens the server key itself. Most of them rethrow after showing a message,
    ''' so a registry failure aborts the rest of loading.
    ''' </summary>
    Private Sub dlgSetupLogin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        m_oServiceUtil = New ServiceUtil

        ' Example: version 5.0 gives False, while 5.1 and 5.2 give True. Version 6.0 also gives
        ' True through the Major > 5 test, even though its Minor is 0.
        If System.Environment.OSVersion.Version.Major >= 5 Then
            If System.Environment.OSVersion.Version.Minor >= 1 Or System.Environment.OSVersion.Version.Major > 5 Then
                m_bPlatFormIsXP = True
            Else
                m_bPlatFormIsXP = False
            End If
        Else
            m_bPlatFormIsXP = False
        End If

        ' Captions combine product names with localized formats; the group header format takes the
        ' capture application title as its placeholder.
        Me.Text = m_IOEM_PB.ProductName + " - " + m_oResMgr.GetString("MainFormCaption")
        Me.gpbLogonAC.Text = String.Format(m_oResMgr.GetString("GroupHeader_LogonCapture"), m_sCaptureAppTitle)
        Call InitLogonAC_TextBoxes()
        Call InitLogonServicesGroupBox()
        Call InitStartupTypeComboKBModule()
        Call InitLanguageCombo()
        Call InitMaxProcessors()
        Call InitMaxMemory()
        Call InitAutoStartBatch()


        ' Keeps the dialog in front of other windows while it is shown.
        TopMost = True
        Me.BringToFront()
        Me.Show()

    End Sub

    ''' <summary>
    ''' Enables controls according to the logon choice: the interaction box only for the local
    ''' system account, and the account and password fields only for a named account.
    ''' </summary>
    Private Sub UpdateAccounts()
        chkInteract.Enabled = optLocalSystemAccount.Checked
        txtAccount.Enabled = optThisAccount.Checked
        lblPassword.Enabled = optThisAccount.Checked
        lblConfirmPassword.Enabled = optThisAccount.Checked
        txtPassword.Enabled = optThisAccount.Checked
        txtConfirmPassword.Enabled = optThisAccount.Checked
    End Sub

    Private Sub InternalShowHelp()
        ' The help file is looked up in the folder of the running assembly, not in the working
        ' directory.
        Dim oFileInfo As New IO.FileInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
        ShowHelp(0, HELPID, OEM, oFileInfo.DirectoryName + "\" + "MailroomSvr.chm")
    End Sub

    ''' <summary>
    ''' Encrypt rewrites sEncryptedData in place, so the value written to PasswordAC is the
    ''' encrypted form. CreateSubKey makes the key if it is missing.
    ''' </summary>
    Private Sub ProcessPassword_AC()
        Dim sEncryptedData As String
        sEncryptedData = txtPasswordAC.Text
        Encrypt(sEncryptedData, SecKey, , m_oResMgr.GetString("EncryptionFailed"))

        ServerReg = Registry.LocalMachine.CreateSubKey("SOFTWARE\Galtarix\Transformation\4.0\Server")
        ServerReg.SetValue("PasswordAC", sEncryptedData)
    End Sub

    ''' <summary>
    ''' Same as ProcessPassword_AC, but for the service account password, which is stored under
    ''' Password. It is called only after the two service password boxes match.
    ''' </summary>
    Private Sub ProcessPassword_Services()
        Dim sEncryptedData As String
        sEncryptedData = txtPassword.Text
        Encrypt(sEncryptedData, SecKey, , m_oResMgr.GetString("EncryptionFailed"))

        ServerReg = Registry.LocalMachine.CreateSubKey("SOFTWARE\Galtarix\Transformation\4.0\Server")
        ServerReg.SetValue("Password", sEncryptedData)

    End Sub

    ''' <summary>
    ''' Maps the visible combo text back to a start mode by comparing it with the same resource
    ''' strings used to fill the combo. Automatic, Manual and Deactivated map to the three
    ''' ServiceStartMode values in that order.
    ''' </summary>
    Private Function GetStartupTypeKBModule() As ServiceStartMode

Select Case cboStartupTypeKBModule.Text
    Case Is = m_oResMgr.GetString("ServiceStartupType_Automatic")
        Return ServiceStartMode.Automatic
    Case Is = m_oResMgr.GetString("ServiceStartupType_Manual")
        Return ServiceStartMode.Manual
    Case Is = m_oResMgr.GetString("ServiceStartupType_Deactivated")
        Return ServiceStartMode.Disabled
    Case Else

End Select

End Function

''' <summary>
''' Creates only the licensing category; the scheduler counters have their own routine.
''' </summary>
Public Sub CreatePerformanceCounter()
    CreateLicensingPerformanceCounter(sCategoryLicensing)
End Sub


   ''' <summary>
   ''' Adds the scheduler counters and creates the category only when it does not exist yet. When it
   ''' already exists, nothing is added. Any failure, including missing rights to create categories,
   ''' is swallowed.
   ''' </summary>
   Private Sub CreateServerPerformanceCounter(ByVal categoryName As String)


    Try

        '// Only create the new category if it does not exist
        If Not (PerformanceCounterCategory.Exists(categoryName)) Then

          ' All counters are 32-bit item counts, including the per-hour and percentage ones. The
          ' writing side therefore sets raw values, and the performance system computes no rates
          ' from them.
          AddPerformanceCounter(RunTime, "Total runtime of the server in hours.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(BatchCount, "Indicates the total number of processed batches.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(BatchCountHour, "Indicates the average number of batches that are processed per hour.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(SessionCount, "Indicates the current number of sessions.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(SessionCountAvg, "Indicates the average number of concurrent sessions.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(PartitionCount, "Indicates the current number of partitions.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(PartitionCountAvg, "Indicates the average number of concurrently used partitions.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(DocumentCount, "Indicates the total number of processed documents.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(DocumentCountHour, "Indicates the average number of documents that are processed per hour.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(PageCount, "Indicates the total number of processed pages.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(PageCountHour, "Indicates the average number of pages that are processed per hour.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(ExtractionProcessesCount, "Indicates the number of extraction processes.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(RestartExtractionProcessCount, "Indicates the number of automatic restarts of the extraction process.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(RestartExtractionProcessError, "Indicates the number of automatic restarts of the extraction process with error.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(ActiveExtractionProcessCount, "Indicates the number of currently running extraction processes.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(MailroomProcessesCount, "Indicates the number of mailroom processes.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(RestartMailroomProcessCount, "Indicates the number of automatic restarts of the mailroom process.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(RestartMailroomProcessError, "Indicates the number of automatic restarts of the mailroom process with error.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(RecognitionProcessesCount, "Indicates the number of recognition processes.", PerformanceCounterType.NumberOfItems32)

          AddPerformanceCounter(UtilizationofExtractionProcess, "Specifies the utilization of the extraction process (in percent).", PerformanceCounterType.NumberOfItems32)


            ' Create registers the category with every entry collected so far in
            ' m_vCounterCreationDataCollection, not only with the ones added above.
            Try
                ' Create the category and pass the collection to it.
                PerformanceCounterCategory.Create(categoryName, "Server Scheduler", PerformanceCounterCategoryType.SingleInstance, m_vCounterCreationDataCollection)

            Catch ex As Exception
            End Try

        End If

    Catch ex As Exception
    End Try

End Sub


''' <summary>
''' Same pattern for the licensing category: counters are added and the category is created only
''' when it does not exist yet, and errors are swallowed.
''' </summary>
Private Sub CreateLicensingPerformanceCounter(ByVal categoryName As String)

    Try

        '// Only create the new category if it does not exist
        If Not (PerformanceCounterCategory.Exists(sCategoryLicensing)) Then

            AddPerformanceCounter(sFiveFieldsExtraction, sFiveFieldDescription, PerformanceCounterType.NumberOfItems32)

            AddPerformanceCounter(sUnlimitedFieldsExtraction, sUnlimitedFieldldDescription, PerformanceCounterType.NumberOfItems32)

            AddPerformanceCounter(sTableExtraction, sTableDescription, PerformanceCounterType.NumberOfItems32)

            AddPerformanceCounter(sProfessional, sProfessionalDescription, PerformanceCounterType.NumberOfItems32)

            AddPerformanceCounter(sAdditionalOCREngines, sAdditionalOCRDescription, PerformanceCounterType.NumberOfItems32)

            AddPerformanceCounter(sCheckRecognition, sCheckRecognitionDescription, PerformanceCounterType.NumberOfItems32)

            AddPerformanceCounter(sCursiveFieldRecognition, sCursiveFieldDescription, PerformanceCounterType.NumberOfItems32)

            AddPerformanceCounter(sCursivePageRecognition, sCursivePageDescription, PerformanceCounterType.NumberOfItems32)

            AddPerformanceCounter(sArabicOCR, sArabicOCRDescription, PerformanceCounterType.NumberOfItems32)

            AddPerformanceCounter(sInvoiceAddonPack, sInvoiceAddonDescription, PerformanceCounterType.NumberOfItems32)

            AddPerformanceCounter(sInvoiceLineItemMatching, sInvoiceLimLocDescription, PerformanceCounterType.NumberOfItems32)

            ' The category help text is built from the OEM product name.
            Try
                ' Create the category and pass the collection to it.
                PerformanceCounterCategory.Create(categoryName, "Licensing for " + m_IOEM_Modules.ProductName, PerformanceCounterCategoryType.SingleInstance, m_vCounterCreationDataCollection)

            Catch ex As Exception
            End Try

        End If

    Catch ex As Exception
    End Try

End Sub

''' <summary>
''' Wraps one CounterCreationData and appends it to the shared collection. Nothing is registered
''' until a category Create call.
''' </summary>
Private Sub AddPerformanceCounter(ByVal counterName As String, ByVal counterDiscription As String, ByVal counterType As PerformanceCounterType)

    Try

        Dim ccdcBatchCount As New CounterCreationData(counterName, counterDiscription, counterType)
        m_vCounterCreationDataCollection.Add(ccdcBatchCount)

    Catch ex As Exception
    End Try

End Sub

''' <summary>
''' Deletes both the scheduler and the licensing category. Each deletion has its own guard inside
''' the private overload, so a failure on one does not stop the other.
''' </summary>
Public Sub RemovePerformanceCounter()

    Try
        RemovePerformanceCounter(sCategoryScheduler)
        RemovePerformanceCounter(sCategoryLicensing)
    Catch ex As Exception

    End Try

End Sub

    ''' <summary>
    ''' Exists is checked first so that a missing category is not an error; Delete removes the
    ''' category together with all its counters.
    ''' </summary>
    Private Sub RemovePerformanceCounter(ByVal categoryName As String)

        Try
            If (PerformanceCounterCategory.Exists(categoryName)) Then
                PerformanceCounterCategory.Delete(categoryName)
            End If
        Catch ex As Exception
        End Try

    End Sub


''' <summary>
''' Rebuilds the language list. The localized default entry comes first with an empty id, followed
''' by one entry per value under the Languages key: the value name is the id and the value data is
''' the display name. Example: a value de with data German gives LanguageItem(German, de). A missing
''' key or a read error leaves only the default entry.
''' </summary>
Private Sub InitLanguageArray()

    m_InstalledLanguages = New ArrayList()

    Dim sDefaultDisplayName As String = m_oResMgr.GetString("DefaultLanguage")
    Dim oItem As LanguageItem = New LanguageItem(sDefaultDisplayName, "")

    m_InstalledLanguages.Add(oItem)

    Dim sItem As String
    Dim sDisplayName As String
    Dim iCount As Integer
    Dim i As Integer

    Try
        ServerReg = Registry.LocalMachine.OpenSubKey("SOFTWARE\Galtarix\Transformation\4.0\Languages")
        If Not (ServerReg Is Nothing) Then
            Dim arrNames() As String = ServerReg.GetValueNames()

            iCount = arrNames.GetLength(0)

            For i = 0 To iCount - 1

                sItem = arrNames(i)
                ' GetValue returns Object, and the implicit conversion turns a number into its
                ' text. Len treats Nothing as 0, so missing or empty data falls back to the value
                ' name.
                sDisplayName = ServerReg.GetValue(sItem)

                If Len(sDisplayName) = 0 Then
                    sDisplayName = sItem
                End If

                oItem = New LanguageItem(sDisplayName, sItem)
                m_InstalledLanguages.Add(oItem)

            Next


        End If

    Catch ex As Exception

    End Try

End Sub

''' <summary>
''' Fills cboLanguages from InitLanguageArray and selects the stored ServiceLanguage. If nothing is
''' stored, the selected entry's id is written back so later reads find a value.
''' </summary>
Public Sub InitLanguageCombo()

    Dim intArrayIndex As Integer = -1
    Dim strDisplayName As String = ""
    Dim strLanguageId As String = ""
    Dim bServiceLanguageCanBeFound As Boolean = False

    InitLanguageArray()

    cboLanguages.Items.Clear()

    REM Read Server Language from Registry or Write it to the Registry

    Try

        ' OpenSubKey returns Nothing when the key is absent. The following GetValue then throws,
        ' which lands in the catch and aborts loading after the message.
        ServerReg = Registry.LocalMachine.OpenSubKey("SOFTWARE\Galtarix\Transformation\4.0\Server", RegistryKeyPermissionCheck.ReadWriteSubTree)

        If Not ServerReg.GetValue("ServiceLanguage") Is Nothing And CStr(ServerReg.GetValue("ServiceLanguage")) <> "" Then

            m_ServiceLanguage = CType(ServerReg.GetValue("ServiceLanguage"), String)
            bServiceLanguageCanBeFound = True

        Else

            m_ServiceLanguage = ""
        End If

    Catch ex As Exception

        MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistryLanguage"), MsgBoxStyle.Exclamation)
        Throw
    End Try

    REM we always add DefaultLanguage item
    For i As Integer = 0 To (m_InstalledLanguages.Count - 1)

        strDisplayName = CType(m_InstalledLanguages.Item(i), LanguageItem).DisplayName
        strLanguageId = CType(m_InstalledLanguages.Item(i), LanguageItem).LanguageId

        ' A skipped entry would shift the combo indices against m_InstalledLanguages, which both
        ' the write-back below and SaveConfigurationInRegisters index by SelectedIndex.
        If Not strDisplayName Is Nothing And Not strLanguageId Is Nothing Then

            If strDisplayName <> "" Then
                cboLanguages.Items.Add(strDisplayName)
            Else
                cboLanguages.Items.Add(strLanguageId)
            End If



            ' Example: a stored ServiceLanguage of de selects the item whose id is de. An id that
            ' is no longer installed leaves intArrayIndex at -1, which then falls back to the
            ' default entry.
            If strLanguageId = m_ServiceLanguage Then
                intArrayIndex = i
            End If

        End If

    Next

    If intArrayIndex = -1 Then
        intArrayIndex = 0
    End If

    AutoDropDownWidth(cboLanguages)
    cboLanguages.SelectedIndex = intArrayIndex

    REM Only if Galtarix Server Language cannot be found write Galtarix Server Language to the Registry

    Try

        If bServiceLanguageCanBeFound = False Then

            ' Runs only when nothing was stored. In that case m_ServiceLanguage is empty and
            ' matches the default entry's empty id, so the empty id is what gets written.
            strLanguageId = CType(m_InstalledLanguages.Item(cboLanguages.SelectedIndex), LanguageItem).LanguageId
            m_ServiceLanguage = strLanguageId
            ServerReg.SetValue("ServiceLanguage", m_ServiceLanguage)

        End If

    Catch ex As Exception

        MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistryLanguage"), MsgBoxStyle.Exclamation)
        Throw

    End Try

End Sub

''' <summary>
''' Checks chkAutoStartBatchs only when AutoStartBatchProcessing is 1. A missing value is created as
''' 0, and any other value leaves the box unchecked.
''' </summary>
Public Sub InitAutoStartBatch()

    Dim iBatchKey As Integer = 0


    Try

        ServerReg = Registry.LocalMachine.OpenSubKey("SOFTWARE\Galtarix\Transformation\4.0\Server", RegistryKeyPermissionCheck.ReadWriteSubTree)

        If Not ServerReg.GetValue("AutoStartBatchProcessing") Is Nothing And CStr(ServerReg.GetValue("AutoStartBatchProcessing")) <> "" Then

            ' Implicit conversion: a stored string that is not numeric throws here and aborts
            ' loading after the message.
            iBatchKey = ServerReg.GetValue("AutoStartBatchProcessing")

        Else

            ServerReg.SetValue("AutoStartBatchProcessing", 0)

        End If

    Catch ex As Exception

        MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistryAutoBatchStart"), MsgBoxStyle.Exclamation)
        Throw

    End Try

    If iBatchKey = 1 Then
        chkAutoStartBatchs.Checked = True
    Else
        chkAutoStartBatchs.Checked = False
    End If


End Sub

''' <summary>
''' Reads MaxUsedCores into the spin control, defaulting to the machine's processor count and
''' storing it. The range 1 to ProcessorCount is applied only after the value is set.
''' </summary>
Public Sub InitMaxProcessors()
    REM Read max amount of used Processor System from Registry or Write it to the Registry
    Try
        ServerReg = Registry.LocalMachine.OpenSubKey("SOFTWARE\Galtarix\Transformation\4.0\Server", RegistryKeyPermissionCheck.ReadWriteSubTree)

        If Not ServerReg.GetValue("MaxUsedCores") Is Nothing And CStr(ServerReg.GetValue("MaxUsedCores")) <> "" Then

                dsbProcessorsUsed.Value = CType(ServerReg.GetValue("MaxUsedCores"), Decimal)

        Else
                ' Example: on an 8-core machine with no stored value, the control shows 8 and
                ' MaxUsedCores is written as the string 8.
                dsbProcessorsUsed.Value = Environment.ProcessorCount
                ServerReg.SetValue("MaxUsedCores", dsbProcessorsUsed.Value.ToString)
        End If
    Catch ex As Exception
        MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistryMaxCPU"), MsgBoxStyle.Exclamation)
        Throw
    End Try

    ' If Maximum or Minimum cannot be applied, the catch forces the value to 1 but still shows the
    ' real processor count.
    Try
        dsbProcessorsUsed.Maximum = Environment.ProcessorCount
        dsbProcessorsUsed.Minimum = 1
        dsbProcessorsUsed.Increment = 1
        tbNumberProcessorsAvailable.Text = Environment.ProcessorCount.ToString
    Catch ex As Exception
        dsbProcessorsUsed.Value = 1
        tbNumberProcessorsAvailable.Text = Environment.ProcessorCount.ToString
    End Try

   ' The init flag is raised only now, so the ValueChanged events fired by the assignments above
   ' skip the clamping code.
   m_MaxUsedCores = Convert.ToInt32(dsbProcessorsUsed.Value)
   m_MaxUsedCoresisInit = True
End Sub

''' <summary>
''' Works in megabytes. Physical memory sets the warning, the default and the range, while the
''' ValueChanged handler allows up to physical plus virtual memory.
''' </summary>
Public Sub InitMaxMemory()
    REM Read max amount of used Memory of your System from Registry or Write it to the Registry
    Dim MyCompInfo As Microsoft.VisualBasic.Devices.ComputerInfo
    Dim iAvailableMemory As Decimal
    Dim iAvailableVirtualMemory As Decimal
    Try
        MyCompInfo = New Microsoft.VisualBasic.Devices.ComputerInfo
        ' Dividing bytes by 1048576 gives megabytes. Example: 8589934592 bytes rounds to 8192.
        iAvailableMemory = Decimal.Round(MyCompInfo.TotalPhysicalMemory / 1048576)
        iAvailableVirtualMemory = Decimal.Round(MyCompInfo.TotalVirtualMemory / 1048576)


    ' On a machine below the minimum, the user is warned and the minimum drops to the installed
    ' amount, so the lower bound never exceeds the memory that exists.
    If iAvailableMemory < MinMemoryRequired Then
        MessageBox.Show(String.Format(m_oResMgr.GetString("Msg_NotEnoughMemory"), MinMemoryRequired), OEM, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            MinMemoryRequired = iAvailableMemory
    End If
Catch ex As Exception
    MsgBox(m_oResMgr.GetString("Msg_ErrorCanNotAcessMemory"), MsgBoxStyle.Exclamation)
        Throw
    End Try

   Try
    ServerReg = Registry.LocalMachine.OpenSubKey("SOFTWARE\Galtarix\Transformation\4.0\Server", RegistryKeyPermissionCheck.ReadWriteSubTree)

    If Not ServerReg.GetValue("MaxUsedMemory") Is Nothing And CStr(ServerReg.GetValue("MaxUsedMemory")) <> "" Then

        dsbMaxMemoryUsed.Value = CType(ServerReg.GetValue("MaxUsedMemory"), Decimal)

    Else
        ' The default is 80 percent of physical memory, but at least the minimum. Example: 8192 MB
        ' gives 6553.6, while 200 MB gives 160, which is raised to 200.
        dsbMaxMemoryUsed.Value = Math.Max(iAvailableMemory * 80 / 100, MinMemoryRequired)
            ServerReg.SetValue("MaxUsedMemory", dsbMaxMemoryUsed.Value.ToString)
    End If
Catch ex As Exception
    MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistryMaxMemory"), MsgBoxStyle.Exclamation)
    Throw
End Try

    Try
        ' The maximum is twice the physical memory. Example: 8192 MB allows up to 16384. If
        ' applying the range fails, the value is reset to the minimum.
        dsbMaxMemoryUsed.Maximum = 2 * iAvailableMemory
        dsbMaxMemoryUsed.Minimum = MinMemoryRequired
        dsbMaxMemoryUsed.Increment = 1
        tbPhysicalMemoryAvailable.Text = iAvailableMemory.ToString
    Catch ex As Exception
        dsbMaxMemoryUsed.Value = MinMemoryRequired
        tbPhysicalMemoryAvailable.Text = iAvailableMemory.ToString
    End Try

    ' Convert.ToInt32 rounds the decimal half to even. Example: 6553.6 becomes 6554.
    m_MaxUsedMemory = Convert.ToInt32(dsbMaxMemoryUsed.Value)
    m_MaxUsedMemoryisInit = True

End Sub
    ''' <summary>
    ''' Fills the startup type combo with Automatic, Manual and Deactivated at indices 0, 1 and 2,
    ''' and selects the stored InitStateKBModule as an index. A missing or unreadable value selects
    ''' Manual.
    ''' </summary>
    Public Sub InitStartupTypeComboKBModule()
        REM No KB-Services necessary up to now
        REM Read KB-Services Startup Type from Registry or Write it to the Registry

        Dim bRegisterCanBeFound As Boolean = False

        Dim iInitKBModule As Integer

        cboStartupTypeKBModule.Items.Clear()

        REM add all three items to mix combo box
        cboStartupTypeKBModule.Items.Add(m_oResMgr.GetString("ServiceStartupType_Automatic"))
        cboStartupTypeKBModule.Items.Add(m_oResMgr.GetString("ServiceStartupType_Manual"))
        cboStartupTypeKBModule.Items.Add(m_oResMgr.GetString("ServiceStartupType_Deactivated"))

        AutoDropDownWidth(cboStartupTypeKBModule)

        Try

            ServerReg = Registry.LocalMachine.OpenSubKey("SOFTWARE\Galtarix\Transformation\4.0\Server", RegistryKeyPermissionCheck.ReadWriteSubTree)

            If Not ServerReg.GetValue("InitStateKBModule") Is Nothing And CStr(ServerReg.GetValue("InitStateKBModule")) <> "" Then

                Try

                    ' The value is read as text and converted. A numeric value such as 2 selects
                    ' index 2, while text such as a stored item caption fails the conversion and
                    ' counts as not found.
                    iInitKBModule = CInt(CType(ServerReg.GetValue("InitStateKBModule"), String))
                    bRegisterCanBeFound = True
                Catch ex As Exception

                    bRegisterCanBeFound = False
                End Try
            End If

        Catch ex As Exception

            MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistryKBModuleServer"), MsgBoxStyle.Exclamation)
            Throw

        End Try


        If bRegisterCanBeFound Then

            Try
                ' An index outside 0 to 2 throws on assignment, and the catch falls back to
                ' Manual.
                cboStartupTypeKBModule.SelectedIndex = iInitKBModule
            Catch ex As Exception
                cboStartupTypeKBModule.SelectedIndex = 1
            End Try
        Else

            cboStartupTypeKBModule.SelectedIndex = 1

            Try
                ' When nothing usable is stored, the caption of the selected item is written here,
                ' not its index. SaveConfigurationInRegisters later replaces it with the numeric
                ' index.
                ServerReg.SetValue("InitStateKBModule", cboStartupTypeKBModule.SelectedItem.ToString)
            Catch ex As Exception
                MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistryKBModuleServer"), MsgBoxStyle.Exclamation)
                Throw
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Fills the capture login boxes from Username and PasswordAC. PasswordAC is decrypted in place
    ''' and put into both password boxes so they match. Any error, including a missing key, is
    ''' swallowed and leaves the boxes as they were.
    ''' </summary>
    Public Sub InitLogonAC_TextBoxes()

        REM Read Logon info from server registry

        Dim decryptedData As String

        Try
            ServerReg = Registry.LocalMachine.OpenSubKey("SOFTWARE\Galtarix\Transformation\4.0\Server", RegistryKeyPermissionCheck.ReadWriteSubTree)

            If Not ServerReg.GetValue("Username") Is Nothing And CStr(ServerReg.GetValue("Username")) <> "" Then
                txtUsernameAC.Text = ServerReg.GetValue("Username")
            End If
            If Not ServerReg.GetValue("PasswordAC") Is Nothing And CStr(ServerReg.GetValue("PasswordAC")) <> "" Then
                decryptedData = ServerReg.GetValue("PasswordAC")
                Decrypt(decryptedData, SecKey, m_oResMgr.GetString("DecryptionFailed"))
                txtPasswordAC.Text = decryptedData
                txtConfirmPasswordAC.Text = decryptedData
            End If

        Catch s As Exception

        End Try


    End Sub

''' <summary>
''' Restores the service logon choice. LocalSystemAdmin selects the local system account and
''' restores the interaction flag. OtherAccount restores the account name and the decrypted
''' password. Anything else, including nothing stored, selects local system with interaction on.
''' </summary>
Public Sub InitLogonServicesGroupBox()

        REM Read Logon info from server registry

        Dim LogonAsSavedAs As String = ""

        Dim AccountName As String
        Dim AccountPwd As String

Try
    ServerReg = Registry.LocalMachine.OpenSubKey("SOFTWARE\Galtarix\Transformation\4.0\Server", RegistryKeyPermissionCheck.ReadWriteSubTree)

    If Not ServerReg.GetValue("ServicesLogonOption") Is Nothing And CStr(ServerReg.GetValue("ServicesLogonOption")) <> "" Then
        LogonAsSavedAs = ServerReg.GetValue("ServicesLogonOption")
    End If

    If (LogonAsSavedAs.Length > 0) And (LogonAsSavedAs.Equals(m_LocalSystemAdmin)) Then
        'select LocalSystemAdmin
        If Not ServerReg.GetValue("ServicesInteractionOption") Is Nothing And CStr(ServerReg.GetValue("ServicesInteractionOption")) <> "" Then
            ' Any stored value other than 0 counts as checked.
            If (CInt(ServerReg.GetValue("ServicesInteractionOption")) = 0) Then
                chkInteract.Checked = False
            Else
                chkInteract.Checked = True
            End If
        End If
        optLocalSystemAccount.Checked = True
        optThisAccount.Checked = False

    ElseIf (LogonAsSavedAs.Length > 0) And (LogonAsSavedAs.Equals(m_OtherAccount)) Then
        'select OtherAccount
        If Not ServerReg.GetValue("Account") Is Nothing And CStr(ServerReg.GetValue("Account")) <> "" Then
            AccountName = ServerReg.GetValue("Account")
            txtAccount.Text = AccountName
        End If
        If Not ServerReg.GetValue("Password") Is Nothing And CStr(ServerReg.GetValue("Password")) <> "" Then
            AccountPwd = ServerReg.GetValue("Password")
            Decrypt(AccountPwd, SecKey, m_oResMgr.GetString("DecryptionFailed"))
            txtPassword.Text = AccountPwd
            txtConfirmPassword.Text = AccountPwd
        End If
        optLocalSystemAccount.Checked = False
        optThisAccount.Checked = True

        ' A named account never keeps the interaction option.
        chkInteract.Checked = False
    Else
        optLocalSystemAccount.Checked = True
        chkInteract.Checked = True
        ' Calls UpdateAccounts directly, so the enabled state is correct even if no CheckedChanged
        ' event fires.
        Call UpdateAccounts()

    End If
Catch ex As Exception

End Try

    End Sub

    ''' <summary>
    ''' Writes the form's settings under the server key. Each value has its own try block so the
    ''' message names the setting that failed. Every catch rethrows, so the values after a failure
    ''' are not written and Install stops. Passwords are not written here.
    ''' </summary>
    Public Sub SaveConfigurationInRegisters()

        Dim strDisplayName As String = ""
        Dim strLanguageId As String = ""
        Dim strImportStoragePath As String = ""

        REM WRITE CONFIGURATION TO REGISTRY

        REM Server CONFIGURATION
        Try
            ' CreateSubKey opens the key for writing when it already exists, so the other values
            ' under it are kept.
            ServerReg = Registry.LocalMachine.CreateSubKey("SOFTWARE\Galtarix\Transformation\4.0\Server", RegistryKeyPermissionCheck.ReadWriteSubTree)

        Catch ex As Exception

            MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistry"), MsgBoxStyle.Exclamation)
            Throw
        End Try

        Try
            If optLocalSystemAccount.Checked Then
                ServerReg.SetValue("ServicesLogonOption", m_LocalSystemAdmin)
            ElseIf optThisAccount.Checked Then
                ServerReg.SetValue("ServicesLogonOption", m_OtherAccount)
            Else
                ' With neither option checked, an empty marker is stored; the next load and the
                ' reinstall check treat it as nothing stored.
                ServerReg.SetValue("ServicesLogonOption", "")
            End If

        Catch ex As Exception

            MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistryAccountServices"), MsgBoxStyle.Exclamation)
            Throw

        End Try
        Try

            ' Relies on cboLanguages and m_InstalledLanguages sharing indices; a SelectedIndex of
            ' -1 throws and aborts the save.
            strLanguageId = CType(m_InstalledLanguages.Item(cboLanguages.SelectedIndex), LanguageItem).LanguageId
            m_ServiceLanguage = strLanguageId
            ServerReg.SetValue("ServiceLanguage", m_ServiceLanguage.ToString)

        Catch ex As Exception

            MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistryLanguage"), MsgBoxStyle.Exclamation)
            Throw

        End Try

        Try
            If chkInteract.Checked = True Then
                ServerReg.SetValue("ServicesInteractionOption", 1)
            Else
                ServerReg.SetValue("ServicesInteractionOption", 0)
            End If
        Catch ex As Exception
            MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistryInteractServices"), MsgBoxStyle.Exclamation)
            Throw

        End Try

        Try
            ' The account name is saved from the box whichever logon option is chosen.
            ServerReg.SetValue("Account", txtAccount.Text)
        Catch ex As Exception
            MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistryAccount"), MsgBoxStyle.Exclamation)
            Throw
        End Try

        Try
            ServerReg.SetValue("Username", txtUsernameAC.Text)
        Catch ex As Exception
            MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistryUserName"), MsgBoxStyle.Exclamation)
            Throw
        End Try

        Try
            ' Stored as the numeric combo index, which CheckForChangesRequireringReinstalling
            ' parses on the next Install.
            ServerReg.SetValue("InitStateKBModule", cboStartupTypeKBModule.SelectedIndex)
        Catch ex As Exception
            MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistryKBModuleServer"), MsgBoxStyle.Exclamation)
            Throw
        End Try
        Try
            If chkAutoStartBatchs.Checked = True Then
                ServerReg.SetValue("AutoStartBatchProcessing", 1)
            Else
                ServerReg.SetValue("AutoStartBatchProcessing", 0)
            End If
        Catch ex As Exception

            MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistryAutoBatchStart"), MsgBoxStyle.Exclamation)
            Throw

        End Try

        Try
            ' Saves the fields rather than the controls, so the values are those last accepted by
            ' the ValueChanged handlers or set at init.
            ServerReg.SetValue("MaxUsedCores", m_MaxUsedCores.ToString)
        Catch ex As Exception
            MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistryMaxCPU"), MsgBoxStyle.Exclamation)
            Throw
        End Try

        Try
            ServerReg.SetValue("MaxUsedMemory", m_MaxUsedMemory.ToString)
        Catch ex As Exception
            MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistryMaxMemory"), MsgBoxStyle.Exclamation)
            Throw
        End Try

        '(IR 73019)
        Try
            ' Write all other server values here because we parse the setup log for the install string
            Dim logfilePath As String = Path.Combine(m_LogfilePath, "Logs")
            Dim extractionProcessPath As String

            ' ServerPath is read from the same key with an empty default. When it is absent,
            ' ExtractionProcessPath is just the file name.
            ServerReg.SetValue("BatchProcessingExePath", m_TransformationPath)
            extractionProcessPath = Path.Combine(ServerReg.GetValue("ServerPath", ""), "ExtractionProcess.exe")
            ServerReg.SetValue("ExtractionProcessPath", extractionProcessPath)
            ServerReg.SetValue("LogfilePath", logfilePath)
            ' LogLevel is written as 3 on every save, replacing any earlier level.
            ServerReg.SetValue("LogLevel", 3)
        Catch ex As Exception
            MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistryRW"), MsgBoxStyle.Exclamation)
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' Both option handlers refresh the enabled states. Each one fires for the option being
    ''' unchecked as well as for the one being checked.
    ''' </summary>
    Private Sub optLocalSystemAccount_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLocalSystemAccount.CheckedChanged
        Call UpdateAccounts()
    End Sub
    Private Sub optThisAccount_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optThisAccount.CheckedChanged
        Call UpdateAccounts()
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the Help button.
    ''' </summary>
    Private Sub dlgSetupLogin_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            Call InternalShowHelp()
        End If
    End Sub

    ''' <summary>
    ''' Closes without saving; registry defaults written during loading stay in place.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        InternalShowHelp()
    End Sub


    ''' <summary>
    ''' Immutable pair of display text and registry id. ToString returns the display text, so the
    ''' item shows correctly wherever a list displays objects.
    ''' </summary>
    Public Class LanguageItem

        Private m_DisplayName As String
        Private m_LanguageId As String

        Public Sub New(ByVal DisplayName As String, ByVal LanguageId As String)
            m_DisplayName = DisplayName
            m_LanguageId = LanguageId
        End Sub

        Public ReadOnly Property DisplayName() As String
            Get
                Return m_DisplayName
            End Get
        End Property

        Public ReadOnly Property LanguageId() As String
            Get
                Return m_LanguageId
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return m_DisplayName
        End Function

    End Class

    ''' <summary>
    ''' Layout for the GetSystemInfo declaration; the fields are laid out in declaration order,
    ''' which must follow the native structure.
    ''' </summary>
    Private Structure Systeminfo
        Public dwOEMID As Integer
        Public dwPagesize As Integer
        Public lpMinimumApplicationAddress As Integer
        Public lpMaximumApplicationAddress As Integer
        Public dwActiveProcessorMask As Integer
        Public dwNumberOfProcessors As Integer
        Public dwProcessorType As Integer
        Public dwAllocationGranularity As Integer
        Public dwReserved As Integer
    End Structure

    ''' <summary>
    ''' Runs the whole install: reinstall check, save, password checks and storage, an optional
    ''' account check, service installation with retries, then the event log source, and finally
    ''' closes the form. The reinstall check must read the registry before
    ''' SaveConfigurationInRegisters overwrites it.
    ''' </summary>
    Public Sub btnInstall_Click(ByVal sender As System.Object, ByVal oEvent As System.EventArgs) Handles btnInstall.Click

        Dim sAccount As String
        Dim sDomain As String = Nothing
        Dim sLogonAs As ServiceAccount
        Dim sMachineName As String = Nothing

        If m_oServiceUtil Is Nothing Then
            m_oServiceUtil = New ServiceUtil
        End If

        ' Disabled to prevent a second click; each early exit below enables it again.
        btnInstall.Enabled = False

        ' A silent install always turns on automatic batch start before saving.
        If SilentMode = True Then
            chkAutoStartBatchs.Checked = True
        End If

        Call CheckForChangesRequireringReinstalling()

        REM WRITE CONFIGURATION TO REGISTRY
        Call SaveConfigurationInRegisters()

        ' This check runs after the save, so a mismatch leaves the other settings stored and
        ' PasswordAC unchanged.
        If (txtPasswordAC.Text <> txtConfirmPasswordAC.Text) Then
            MessageBox.Show(String.Format(m_oResMgr.GetString("Msg_PasswordsNotIdenticalAC"), m_sCaptureAppTitle), OEM, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            btnInstall.Enabled = True
            Exit Sub
        End If
        ProcessPassword_AC()

        If optThisAccount.Checked = True Then

            If (txtPassword.Text <> txtConfirmPassword.Text) Then
                MessageBox.Show(m_oResMgr.GetString("Msg_PasswordsNotIdentical"), OEM, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                btnInstall.Enabled = True
                Exit Sub
            End If
            ProcessPassword_Services()

            sAccount = txtAccount.Text
            ' Example: CORP\svc gives sMachineName CORP and sDomain svc, while svc alone gives the
            ' local machine name and svc.
            If sAccount.IndexOf("\") > -1 Then
                sMachineName = sAccount.Substring(0, sAccount.IndexOf("\"))
                sDomain = sAccount.Substring(sAccount.IndexOf("\") + 1)
            Else
                sMachineName = System.Environment.MachineName
                sDomain = sAccount
            End If
            ' The account check runs only on XP or later. On failure, Yes returns to the dialog,
            ' and No switches to the local system account and continues.
            If m_bPlatFormIsXP Then
                Try
                    Cursor.Current = Cursors.WaitCursor
                    lblAction.Text = m_oResMgr.GetString("Action_CheckAccount")
                    m_oServiceUtil.CheckAccount(sDomain, sMachineName, txtPassword.Text)
                    lblAction.Text = ""
                    Cursor.Current = Cursors.Default
                Catch oError As Exception
                    Cursor.Current = Cursors.Default
                    lblAction.Text = ""
                    If (MessageBox.Show(oError.Message + vbCrLf + vbCrLf + m_oResMgr.GetString("Msg_Error_AccountNotValidated"), OEM, MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes) Then
                        btnInstall.Enabled = True
                        Exit Sub
                    Else
                        optLocalSystemAccount.Checked = True
                    End If
                End Try
            End If
        End If

        ' The logon mode follows the option as it stands now, which the fallback above may have
        ' changed.
        If optLocalSystemAccount.Checked = True Then
            sLogonAs = ServiceAccount.LocalSystem
        Else
            sLogonAs = ServiceAccount.User
        End If
        Try
            pgbService.Visible = True
            ' The scheduler start mode is always Automatic; only the KB module's mode comes from
            ' the combo.
            m_oServiceUtil.InstallServices(sDomain, sMachineName, txtPassword.Text, sLogonAs, chkInteract.Checked, ServiceStartMode.Automatic, Me.GetStartupTypeKBModule)


            ' ServiceInstalled sets Stopped when a service's status cannot be read. For a named
            ' account, Yes aborts and No retries as local system. Under local system, the loop
            ' shows a message and ends, so at most one fallback retry happens before the handler
            ' goes on to the event log step.
            While m_oServiceUtil.Stopped
                If sLogonAs = ServiceAccount.User Then
                    If MessageBox.Show(String.Format(m_oResMgr.GetString("Msg_Error_ServiceNotInstalled"), m_sErrorServiceDisplayName), OEM, MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                        btnInstall.Enabled = True
                        pgbService.Visible = False
                        lblAction.Text = ""
                        Exit Sub
                    Else
                        optLocalSystemAccount.Checked = True
                        sLogonAs = ServiceAccount.LocalSystem
                    End If
                Else
                    MessageBox.Show(String.Format(m_oResMgr.GetString("Msg_Error_RegistrationFailedForUnknownError"), m_sErrorServiceDisplayName), OEM, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit While
                End If
                pgbService.Visible = True
                m_oServiceUtil.InstallServices(sDomain, sMachineName, txtPassword.Text, sLogonAs, chkInteract.Checked, ServiceStartMode.Automatic, Me.GetStartupTypeKBModule)
            End While

        Catch oEx As Exception
            ' The dialog stays open for another try; a silent install shows no message and ends
            ' with exit code 1.
            If SilentMode = False Then
                MessageBox.Show(oEx.Message, OEM, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                Environment.ExitCode = 1
            End If
            btnInstall.Enabled = True
            pgbService.Visible = False
            lblAction.Text = ""
            Exit Sub
        End Try


        Dim sSource As String
        Dim sLogDestination As String

        REM Create an EventLog source
        ' An event log source is a name, registered with EventLog, that you use to write entries to a log.
        ' Event log sources are displayed in Event Viewer in the Source column.
        sLogDestination = "Galtarix Server Scheduler"

        ' The source Server Scheduler is registered in its own log; SourceExists and
        ' CreateEventSource need administrative rights.
        If Not System.Diagnostics.EventLog.SourceExists("Server Scheduler") Then
            sSource = "Server Scheduler"
            System.Diagnostics.EventLog.CreateEventSource(sSource, sLogDestination)
        End If

        pgbService.Visible = False
        lblAction.Text = ""

        Me.Close()

    End Sub

#Region "ServiceUtil EventHandler"
    ''' <summary>
    ''' Each Info message updates the status text and advances the bar, wrapping to 1 at the
    ''' maximum. Example with Maximum 10: 9 goes to 10, and 10 goes to 1. Refresh repaints at once,
    ''' because the click handler that started the install does not return to the message loop until
    ''' it finishes.
    ''' </summary>
    Private Sub m_oServiceUtil_Info(ByVal sMessage As String) Handles m_oServiceUtil.Info
        lblAction.Text = sMessage
        lblAction.Refresh()
        If pgbService.Value = pgbService.Maximum Then
            pgbService.Value = 1
        ElseIf pgbService.Value < pgbService.Maximum Then
            pgbService.Value += 1
        End If
        pgbService.Refresh()
    End Sub

    ''' <summary>
    ''' Checks each installed service by name. Reading Status throws when the service cannot be
    ''' queried, and that exception records the failing service and sets Stopped for the loop in
    ''' btnInstall_Click. A stopped status by itself changes nothing.
    ''' </summary>
    Private Sub m_oServiceUtil_ServiceInstalled(ByVal sServiceName As String, ByVal sDisplayName As String) Handles m_oServiceUtil.ServiceInstalled

        Dim oServiceController As New ServiceController

        Try
            oServiceController.ServiceName = sServiceName

            If oServiceController.Status = ServiceControllerStatus.Stopped Then          ' Added for IR 66847

            End If

        Catch oEx As Exception

            m_sErrorService = sServiceName
            m_sErrorServiceDisplayName = sDisplayName
            m_oServiceUtil.Stopped = True
            pgbService.Visible = False
        Finally
            ' Dispose runs on both paths and releases the controller.
            oServiceController.Dispose()
        End Try
    End Sub
#End Region

#Region "Pre-Installation checks"
    ''' <summary>
    ''' Compares the stored registry values with the form before they are saved, and decides whether
    ''' the scheduler and KB services must be reinstalled. A change of logon mode, interaction,
    ''' account or password flags both services, while a change of the KB startup type flags only
    ''' the KB service. A missing stored value flags the services it affects.
    ''' </summary>
    Private Sub CheckForChangesRequireringReinstalling()
        Dim bReinstallationKBServerRequired As Boolean = False
        Dim bReinstallationSchedulerServerRequired As Boolean = False
        Dim sKBModuleStartupType As String
        Dim sSchedulerLogonOption As String
        Dim sSchedulerInteractionOption As String
        Dim sSchedulerAccount As String
        Dim sSchedulerPassword As String
        Dim sSchedulerPasswordEnc As String

        sSchedulerLogonOption = ReadRegisterServer("ServicesLogonOption")
        If sSchedulerLogonOption.Length > 0 Then

            ' Example: a stored LocalSystemAdmin with the named account option checked flags both
            ' services; a stored value matching neither marker flags nothing.
            If (sSchedulerLogonOption = m_LocalSystemAdmin And optThisAccount.Checked) Or _
               (sSchedulerLogonOption = m_OtherAccount And optLocalSystemAccount.Checked) Then

                bReinstallationSchedulerServerRequired = True
                bReinstallationKBServerRequired = True
            End If

        Else

            REM in case ServicesLogonOption in register is empty service has to be installed anyway
            bReinstallationSchedulerServerRequired = True
            bReinstallationKBServerRequired = True
        End If

        sSchedulerInteractionOption = ReadRegisterServer("ServicesInteractionOption")
        If sSchedulerInteractionOption.Length > 0 Then

            ' Only 0 and 1 are compared; any other stored value flags nothing here.
            If (sSchedulerInteractionOption = "0" And chkInteract.Checked = True) Or _
               (sSchedulerInteractionOption = "1" And chkInteract.Checked = False) Then

                bReinstallationSchedulerServerRequired = True
                bReinstallationKBServerRequired = True
            End If

        Else

            REM in case ServicesInteractionOption in register is empty service has to be installed anyway
            bReinstallationSchedulerServerRequired = True
            bReinstallationKBServerRequired = True
        End If

        If optThisAccount.Checked Then
            sSchedulerAccount = ReadRegisterServer("Account")

            If sSchedulerAccount.Length > 0 Then

                If Not (sSchedulerAccount = txtAccount.Text) Then

                    bReinstallationSchedulerServerRequired = True
                    bReinstallationKBServerRequired = True
                End If
            Else

                REM in case Account in register is empty service has to be installed anyway
                bReinstallationSchedulerServerRequired = True
                bReinstallationKBServerRequired = True
            End If

            ' Encrypted text is compared with encrypted text, so an identical password is
            ' recognized only when Encrypt produces the same output each time.
            sSchedulerPasswordEnc = txtPassword.Text
            Encrypt(sSchedulerPasswordEnc, SecKey, , m_oResMgr.GetString("EncryptionFailed"))

            sSchedulerPassword = ReadRegisterServer("Password")

            If sSchedulerPassword.Length > 0 Then

                If Not (sSchedulerPassword = sSchedulerPasswordEnc) Then

                    bReinstallationSchedulerServerRequired = True
                    bReinstallationKBServerRequired = True
                End If
            Else

                REM in case Password in register is empty service has to be installed anyway
                bReinstallationSchedulerServerRequired = True
                bReinstallationKBServerRequired = True
            End If
        End If

        sKBModuleStartupType = ReadRegisterServer("InitStateKBModule")

        If sKBModuleStartupType.Length > 0 Then

            Dim ServiceStartupTypeServer As ServiceStartMode

            Try

                ' Example: a stored 1 with Automatic selected (index 0) flags the KB service.
                ' Stored text that is not a number makes Parse throw, which also flags it.
                ServiceStartupTypeServer = Integer.Parse(sKBModuleStartupType)

                If ServiceStartupTypeServer <> cboStartupTypeKBModule.SelectedIndex Then
                    bReinstallationKBServerRequired = True
                End If
            Catch ex As Exception

                bReinstallationKBServerRequired = True
            End Try
        Else

            REM in case InitStateKBModule in register is empty service has to be installed anyway
            bReinstallationKBServerRequired = True
        End If
        ' A click that stopped before installing has already saved its settings, so a reinstall
        ' that it found is kept for the next click.
        m_oServiceUtil.bReinstallationKBServerRequired = m_oServiceUtil.bReinstallationKBServerRequired Or bReinstallationKBServerRequired
        m_oServiceUtil.bReinstallationSchedulerServerRequired = m_oServiceUtil.bReinstallationSchedulerServerRequired Or bReinstallationSchedulerServerRequired

    End Sub
#End Region

#Region "Read from Register"
    ''' <summary>
    ''' Reads one value from the server key as text, and returns an empty string when the key or the
    ''' value is missing or empty. Errors show a message but are not rethrown, so callers treat them
    ''' as a missing value. Uses a local ServerReg and closes it, leaving the shared field
    ''' untouched.
    ''' </summary>
    Friend Function ReadRegisterServer(ByVal Registy As String) As String
        Dim ServerReg As RegistryKey
        Dim sRegisterEntry As String = ""

        Try
            ServerReg = Registry.LocalMachine.OpenSubKey("SOFTWARE\Galtarix\Transformation\4.0\Server", RegistryKeyPermissionCheck.ReadWriteSubTree)

            If Not ServerReg.GetValue(Registy) Is Nothing And CStr(ServerReg.GetValue(Registy)) <> "" Then
                sRegisterEntry = ServerReg.GetValue(Registy)
            End If
            ServerReg.Close()

        Catch ex As Exception

            MsgBox(m_oResMgr.GetString("Msg_ErrorServerRegistry"), MsgBoxStyle.Exclamation)

        End Try

        Return sRegisterEntry

    End Function

#End Region

    ''' <summary>
    ''' After initialization, clamps the processor count to the range 1 to ProcessorCount. Assigning
    ''' Value inside the handler raises ValueChanged again; that second run finds the value in range
    ''' and only stores it.
    ''' </summary>
    Private Sub dsbProcessorsUsed_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dsbProcessorsUsed.ValueChanged
        Try
            If m_MaxUsedCoresisInit Then

                If dsbProcessorsUsed.Value < 1 Then
                    dsbProcessorsUsed.Value = 1
                End If

                If dsbProcessorsUsed.Value > Environment.ProcessorCount Then
                dsbProcessorsUsed.Value = Environment.ProcessorCount
                End If

                m_MaxUsedCores = Convert.ToInt32(dsbProcessorsUsed.Value)

            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clamps the memory limit between the minimum and physical plus virtual memory, both
    ''' recomputed from ComputerInfo on each change. Example: 8192 MB physical and 8192 MB virtual
    ''' cap the value at 16384.
    ''' </summary>
    Private Sub dsbMaxMemoryUsed_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dsbMaxMemoryUsed.ValueChanged
    Try
        If m_MaxUsedMemoryisInit Then
            Dim MyCompInfo As Microsoft.VisualBasic.Devices.ComputerInfo
            Dim iAvailableMemory, iAvailableVirtualMemory As Decimal
            MyCompInfo = New Microsoft.VisualBasic.Devices.ComputerInfo
            iAvailableMemory = Decimal.Round(MyCompInfo.TotalPhysicalMemory / 1048576)
            iAvailableVirtualMemory = Decimal.Round(MyCompInfo.TotalVirtualMemory / 1048576)

            If dsbMaxMemoryUsed.Value < MinMemoryRequired Then
                dsbMaxMemoryUsed.Value = MinMemoryRequired
            End If

            If dsbMaxMemoryUsed.Value > iAvailableMemory + iAvailableVirtualMemory Then
                dsbMaxMemoryUsed.Value = iAvailableMemory + iAvailableVirtualMemory
            End If
            m_MaxUsedMemory = Convert.ToInt32(dsbMaxMemoryUsed.Value)
        End If
    Catch ex As Exception

    End Try

    End Sub


End Class
