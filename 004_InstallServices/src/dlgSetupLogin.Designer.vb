Partial Class dlgSetupLogin
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSetupLogin))
        Me.lblLogonAs = New System.Windows.Forms.Label
        Me.txtAccount = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.chkInteract = New System.Windows.Forms.CheckBox
        Me.optLocalSystemAccount = New System.Windows.Forms.RadioButton
        Me.optThisAccount = New System.Windows.Forms.RadioButton
        Me.lblConfirmPassword = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtConfirmPassword = New System.Windows.Forms.TextBox
        Me.btnInstall = New System.Windows.Forms.Button
        Me.gpbLogon = New System.Windows.Forms.GroupBox
        Me.chkAutoStartBatchs = New System.Windows.Forms.CheckBox
        Me.gpbServerScheduler = New System.Windows.Forms.GroupBox
        Me.lblPhyMemoryAvailable = New System.Windows.Forms.Label
        Me.tbPhysicalMemoryAvailable = New System.Windows.Forms.TextBox
        Me.dsbProcessorsUsed = New System.Windows.Forms.NumericUpDown
        Me.lblNumProcAvailable = New System.Windows.Forms.Label
        Me.dsbMaxMemoryUsed = New System.Windows.Forms.NumericUpDown
        Me.lblMaxMemoryUsed = New System.Windows.Forms.Label
        Me.tbNumberProcessorsAvailable = New System.Windows.Forms.TextBox
        Me.lblNumOfProcessors = New System.Windows.Forms.Label
        Me.cboLanguages = New System.Windows.Forms.ComboBox
        Me.lblLanguages = New System.Windows.Forms.Label
        Me.pgbService = New System.Windows.Forms.ProgressBar
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblAction = New System.Windows.Forms.Label
        Me.gpbLogonAC = New System.Windows.Forms.GroupBox
        Me.txtConfirmPasswordAC = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPasswordAC = New System.Windows.Forms.TextBox
        Me.txtUsernameAC = New System.Windows.Forms.TextBox
        Me.lblPasswordAC = New System.Windows.Forms.Label
        Me.lblUsernameAC = New System.Windows.Forms.Label
        Me.gpbKBModule = New System.Windows.Forms.GroupBox
        Me.cboStartupTypeKBModule = New System.Windows.Forms.ComboBox
        Me.lblStartupTypeKBModule = New System.Windows.Forms.Label
        Me.gpbExtraction = New System.Windows.Forms.GroupBox
        Me.btnHelp = New System.Windows.Forms.Button
        Me.gpbLogon.SuspendLayout()
        Me.gpbServerScheduler.SuspendLayout()
        CType(Me.dsbProcessorsUsed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dsbMaxMemoryUsed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpbLogonAC.SuspendLayout()
        Me.gpbKBModule.SuspendLayout()
        Me.gpbExtraction.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblLogonAs
        '
        resources.ApplyResources(Me.lblLogonAs, "lblLogonAs")
        Me.lblLogonAs.Name = "lblLogonAs"
        '
        'txtAccount
        '
        resources.ApplyResources(Me.txtAccount, "txtAccount")
        Me.txtAccount.Name = "txtAccount"
        '
        'lblPassword
        '
        resources.ApplyResources(Me.lblPassword, "lblPassword")
        Me.lblPassword.Name = "lblPassword"
        '
        'chkInteract
        '
        resources.ApplyResources(Me.chkInteract, "chkInteract")
        Me.chkInteract.Name = "chkInteract"
        '
        'optLocalSystemAccount
        '
        resources.ApplyResources(Me.optLocalSystemAccount, "optLocalSystemAccount")
        Me.optLocalSystemAccount.Name = "optLocalSystemAccount"
        '
        'optThisAccount
        '
        resources.ApplyResources(Me.optThisAccount, "optThisAccount")
        Me.optThisAccount.Name = "optThisAccount"
        '
        'lblConfirmPassword
        '
        resources.ApplyResources(Me.lblConfirmPassword, "lblConfirmPassword")
        Me.lblConfirmPassword.Name = "lblConfirmPassword"
        '
        'txtPassword
        '
        resources.ApplyResources(Me.txtPassword, "txtPassword")
        Me.txtPassword.Name = "txtPassword"
        '
        'txtConfirmPassword
        '
        resources.ApplyResources(Me.txtConfirmPassword, "txtConfirmPassword")
        Me.txtConfirmPassword.Name = "txtConfirmPassword"
        '
        'btnInstall
        '
        resources.ApplyResources(Me.btnInstall, "btnInstall")
        Me.btnInstall.Name = "btnInstall"
        '
        'gpbLogon
        '
        resources.ApplyResources(Me.gpbLogon, "gpbLogon")
        Me.gpbLogon.Controls.Add(Me.txtAccount)
        Me.gpbLogon.Controls.Add(Me.lblPassword)
        Me.gpbLogon.Controls.Add(Me.optLocalSystemAccount)
        Me.gpbLogon.Controls.Add(Me.lblLogonAs)
        Me.gpbLogon.Controls.Add(Me.optThisAccount)
        Me.gpbLogon.Controls.Add(Me.lblConfirmPassword)
        Me.gpbLogon.Controls.Add(Me.txtPassword)
        Me.gpbLogon.Controls.Add(Me.txtConfirmPassword)
        Me.gpbLogon.Controls.Add(Me.chkInteract)
        Me.gpbLogon.Name = "gpbLogon"
        Me.gpbLogon.TabStop = False
        '
        'chkAutoStartBatchs
        '
        resources.ApplyResources(Me.chkAutoStartBatchs, "chkAutoStartBatchs")
        Me.chkAutoStartBatchs.Name = "chkAutoStartBatchs"
        Me.chkAutoStartBatchs.UseVisualStyleBackColor = True
        '
        'gpbServerScheduler
        '
        Me.gpbServerScheduler.Controls.Add(Me.chkAutoStartBatchs)
        Me.gpbServerScheduler.Controls.Add(Me.lblPhyMemoryAvailable)
        Me.gpbServerScheduler.Controls.Add(Me.tbPhysicalMemoryAvailable)
        Me.gpbServerScheduler.Controls.Add(Me.dsbProcessorsUsed)
        Me.gpbServerScheduler.Controls.Add(Me.lblNumProcAvailable)
        Me.gpbServerScheduler.Controls.Add(Me.dsbMaxMemoryUsed)
        Me.gpbServerScheduler.Controls.Add(Me.lblMaxMemoryUsed)
        Me.gpbServerScheduler.Controls.Add(Me.tbNumberProcessorsAvailable)
        Me.gpbServerScheduler.Controls.Add(Me.lblNumOfProcessors)
        resources.ApplyResources(Me.gpbServerScheduler, "gpbServerScheduler")
        Me.gpbServerScheduler.Name = "gpbServerScheduler"
        Me.gpbServerScheduler.TabStop = False
        '
        'lblPhyMemoryAvailable
        '
        resources.ApplyResources(Me.lblPhyMemoryAvailable, "lblPhyMemoryAvailable")
        Me.lblPhyMemoryAvailable.Name = "lblPhyMemoryAvailable"
        '
        'tbPhysicalMemoryAvailable
        '
        Me.tbPhysicalMemoryAvailable.HideSelection = False
        resources.ApplyResources(Me.tbPhysicalMemoryAvailable, "tbPhysicalMemoryAvailable")
        Me.tbPhysicalMemoryAvailable.Name = "tbPhysicalMemoryAvailable"
        Me.tbPhysicalMemoryAvailable.ReadOnly = True
        '
        'dsbProcessorsUsed
        '
        resources.ApplyResources(Me.dsbProcessorsUsed, "dsbProcessorsUsed")
        Me.dsbProcessorsUsed.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.dsbProcessorsUsed.Name = "dsbProcessorsUsed"
        Me.dsbProcessorsUsed.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblNumProcAvailable
        '
        resources.ApplyResources(Me.lblNumProcAvailable, "lblNumProcAvailable")
        Me.lblNumProcAvailable.Name = "lblNumProcAvailable"
        '
        'dsbMaxMemoryUsed
        '
        resources.ApplyResources(Me.dsbMaxMemoryUsed, "dsbMaxMemoryUsed")
        Me.dsbMaxMemoryUsed.Maximum = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.dsbMaxMemoryUsed.Name = "dsbMaxMemoryUsed"
        Me.dsbMaxMemoryUsed.Value = New Decimal(New Integer() {200, 0, 0, 0})
        '
        'lblMaxMemoryUsed
        '
        resources.ApplyResources(Me.lblMaxMemoryUsed, "lblMaxMemoryUsed")
        Me.lblMaxMemoryUsed.Name = "lblMaxMemoryUsed"
        '
        'tbNumberProcessorsAvailable
        '
        Me.tbNumberProcessorsAvailable.HideSelection = False
        resources.ApplyResources(Me.tbNumberProcessorsAvailable, "tbNumberProcessorsAvailable")
        Me.tbNumberProcessorsAvailable.Name = "tbNumberProcessorsAvailable"
        Me.tbNumberProcessorsAvailable.ReadOnly = True
        '
        'lblNumOfProcessors
        '
        resources.ApplyResources(Me.lblNumOfProcessors, "lblNumOfProcessors")
        Me.lblNumOfProcessors.Name = "lblNumOfProcessors"
        '
        'cboLanguages
        '
        Me.cboLanguages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboLanguages, "cboLanguages")
        Me.cboLanguages.Name = "cboLanguages"
        '
        'lblLanguages
        '
        resources.ApplyResources(Me.lblLanguages, "lblLanguages")
        Me.lblLanguages.Name = "lblLanguages"
        '
        'pgbService
        '
        resources.ApplyResources(Me.pgbService, "pgbService")
        Me.pgbService.Maximum = 8
        Me.pgbService.Name = "pgbService"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        '
        'lblAction
        '
        resources.ApplyResources(Me.lblAction, "lblAction")
        Me.lblAction.Name = "lblAction"
        '
        'gpbLogonAC
        '
        Me.gpbLogonAC.Controls.Add(Me.txtConfirmPasswordAC)
        Me.gpbLogonAC.Controls.Add(Me.Label1)
        Me.gpbLogonAC.Controls.Add(Me.txtPasswordAC)
        Me.gpbLogonAC.Controls.Add(Me.txtUsernameAC)
        Me.gpbLogonAC.Controls.Add(Me.lblPasswordAC)
        Me.gpbLogonAC.Controls.Add(Me.lblUsernameAC)
        resources.ApplyResources(Me.gpbLogonAC, "gpbLogonAC")
        Me.gpbLogonAC.Name = "gpbLogonAC"
        Me.gpbLogonAC.TabStop = False
        '
        'txtConfirmPasswordAC
        '
        resources.ApplyResources(Me.txtConfirmPasswordAC, "txtConfirmPasswordAC")
        Me.txtConfirmPasswordAC.Name = "txtConfirmPasswordAC"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'txtPasswordAC
        '
        resources.ApplyResources(Me.txtPasswordAC, "txtPasswordAC")
        Me.txtPasswordAC.Name = "txtPasswordAC"
        '
        'txtUsernameAC
        '
        resources.ApplyResources(Me.txtUsernameAC, "txtUsernameAC")
        Me.txtUsernameAC.Name = "txtUsernameAC"
        '
        'lblPasswordAC
        '
        resources.ApplyResources(Me.lblPasswordAC, "lblPasswordAC")
        Me.lblPasswordAC.Name = "lblPasswordAC"
        '
        'lblUsernameAC
        '
        resources.ApplyResources(Me.lblUsernameAC, "lblUsernameAC")
        Me.lblUsernameAC.Name = "lblUsernameAC"
        '
        'gpbKBModule
        '
        Me.gpbKBModule.Controls.Add(Me.cboStartupTypeKBModule)
        Me.gpbKBModule.Controls.Add(Me.lblStartupTypeKBModule)
        resources.ApplyResources(Me.gpbKBModule, "gpbKBModule")
        Me.gpbKBModule.Name = "gpbKBModule"
        Me.gpbKBModule.TabStop = False
        '
        'cboStartupTypeKBModule
        '
        Me.cboStartupTypeKBModule.BackColor = System.Drawing.Color.White
        Me.cboStartupTypeKBModule.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboStartupTypeKBModule, "cboStartupTypeKBModule")
        Me.cboStartupTypeKBModule.Name = "cboStartupTypeKBModule"
        '
        'lblStartupTypeKBModule
        '
        resources.ApplyResources(Me.lblStartupTypeKBModule, "lblStartupTypeKBModule")
        Me.lblStartupTypeKBModule.Name = "lblStartupTypeKBModule"
        '
        'gpbExtraction
        '
        Me.gpbExtraction.Controls.Add(Me.cboLanguages)
        Me.gpbExtraction.Controls.Add(Me.lblLanguages)
        resources.ApplyResources(Me.gpbExtraction, "gpbExtraction")
        Me.gpbExtraction.Name = "gpbExtraction"
        Me.gpbExtraction.TabStop = False
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.Image = My.Resources.Resources.Help_16_256
        Me.btnHelp.Name = "btnHelp"
        '
        'dlgSetupLogin
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.gpbKBModule)
        Me.Controls.Add(Me.gpbExtraction)
        Me.Controls.Add(Me.gpbLogonAC)
        Me.Controls.Add(Me.lblAction)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.gpbServerScheduler)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.pgbService)
        Me.Controls.Add(Me.gpbLogon)
        Me.Controls.Add(Me.btnInstall)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSetupLogin"
        Me.gpbLogon.ResumeLayout(False)
        Me.gpbLogon.PerformLayout()
        Me.gpbServerScheduler.ResumeLayout(False)
        Me.gpbServerScheduler.PerformLayout()
        CType(Me.dsbProcessorsUsed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dsbMaxMemoryUsed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpbLogonAC.ResumeLayout(False)
        Me.gpbLogonAC.PerformLayout()
        Me.gpbKBModule.ResumeLayout(False)
        Me.gpbExtraction.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblLogonAs As System.Windows.Forms.Label
    Friend WithEvents txtAccount As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtConfirmPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnInstall As System.Windows.Forms.Button
    Friend WithEvents optLocalSystemAccount As System.Windows.Forms.RadioButton
    Friend WithEvents optThisAccount As System.Windows.Forms.RadioButton
    Friend WithEvents chkInteract As System.Windows.Forms.CheckBox
    Friend WithEvents lblConfirmPassword As System.Windows.Forms.Label
    Friend WithEvents gpbLogon As System.Windows.Forms.GroupBox
    Friend WithEvents pgbService As System.Windows.Forms.ProgressBar
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblAction As System.Windows.Forms.Label
    Friend WithEvents gpbLogonAC As System.Windows.Forms.GroupBox
    Friend WithEvents txtPasswordAC As System.Windows.Forms.TextBox
    Friend WithEvents txtUsernameAC As System.Windows.Forms.TextBox
    Friend WithEvents lblPasswordAC As System.Windows.Forms.Label
    Friend WithEvents lblUsernameAC As System.Windows.Forms.Label
    Friend WithEvents txtConfirmPasswordAC As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboLanguages As System.Windows.Forms.ComboBox
    Friend WithEvents lblLanguages As System.Windows.Forms.Label
    Friend WithEvents gpbExtraction As System.Windows.Forms.GroupBox
    Friend WithEvents gpbKBModule As System.Windows.Forms.GroupBox
    Friend WithEvents cboStartupTypeKBModule As System.Windows.Forms.ComboBox
    Friend WithEvents lblStartupTypeKBModule As System.Windows.Forms.Label
    Friend WithEvents dsbMaxMemoryUsed As System.Windows.Forms.NumericUpDown
    Friend WithEvents tbPhysicalMemoryAvailable As System.Windows.Forms.TextBox
    Friend WithEvents tbNumberProcessorsAvailable As System.Windows.Forms.TextBox
    Friend WithEvents dsbProcessorsUsed As System.Windows.Forms.NumericUpDown
    Friend WithEvents gpbServerScheduler As System.Windows.Forms.GroupBox
    Friend WithEvents lblPhyMemoryAvailable As System.Windows.Forms.Label
    Friend WithEvents lblNumProcAvailable As System.Windows.Forms.Label
    Friend WithEvents lblMaxMemoryUsed As System.Windows.Forms.Label
    Friend WithEvents lblNumOfProcessors As System.Windows.Forms.Label
    Friend WithEvents chkAutoStartBatchs As System.Windows.Forms.CheckBox

End Class
