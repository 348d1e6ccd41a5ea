Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.TextBoxScanChain = New System.Windows.Forms.TextBox()
        Me.ButtonScan = New System.Windows.Forms.Button()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.GroupBoxScanChain = New System.Windows.Forms.GroupBox()
        Me.GroupBoxTarget = New System.Windows.Forms.GroupBox()
        Me.CheckBoxRebootHalts = New System.Windows.Forms.CheckBox()
        Me.ButtonResetDp = New System.Windows.Forms.Button()
        Me.TextBoxDpStatus = New System.Windows.Forms.TextBox()
        Me.ButtonDpStatus = New System.Windows.Forms.Button()
        Me.GroupBoxAHB = New System.Windows.Forms.GroupBox()
        Me.GroupBoxRead = New System.Windows.Forms.GroupBox()
        Me.ButtonRead = New System.Windows.Forms.Button()
        Me.TextBoxAddr = New System.Windows.Forms.TextBox()
        Me.NumericUpDownBytes = New System.Windows.Forms.NumericUpDown()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBoxData = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBoxApStatus = New System.Windows.Forms.TextBox()
        Me.ButtonApStatus = New System.Windows.Forms.Button()
        Me.TextBoxDhcsr = New System.Windows.Forms.TextBox()
        Me.GroupBoxFlash = New System.Windows.Forms.GroupBox()
        Me.CheckBoxFlashProtectRead = New System.Windows.Forms.CheckBox()
        Me.GroupBoxRange = New System.Windows.Forms.GroupBox()
        Me.ButtonBlankCheck = New System.Windows.Forms.Button()
        Me.ButtonVerify = New System.Windows.Forms.Button()
        Me.NumericUpDownRangeKb = New System.Windows.Forms.NumericUpDown()
        Me.TextBoxRangeStart = New System.Windows.Forms.TextBox()
        Me.CheckBoxRangeAll = New System.Windows.Forms.CheckBox()
        Me.ButtonSaveAs = New System.Windows.Forms.Button()
        Me.ButtonOpenFile = New System.Windows.Forms.Button()
        Me.ButtonErase = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TextBoxFlashSr = New System.Windows.Forms.TextBox()
        Me.ButtonFlashSr = New System.Windows.Forms.Button()
        Me.TextBoxFlashCapacity = New System.Windows.Forms.TextBox()
        Me.ButtonSize = New System.Windows.Forms.Button()
        Me.CheckBoxAutoStart = New System.Windows.Forms.CheckBox()
        Me.ButtonDhcsr = New System.Windows.Forms.Button()
        Me.ButtonHalt = New System.Windows.Forms.Button()
        Me.ButtonGo = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ButtonGetAhbId = New System.Windows.Forms.Button()
        Me.TextBoxAhbApId = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.LabelRebootHalts = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ButtonTRSTn = New System.Windows.Forms.Button()
        Me.ButtonReset = New System.Windows.Forms.Button()
        Me.GroupBoxDongle = New System.Windows.Forms.GroupBox()
        Me.LabelDeviceName = New System.Windows.Forms.Label()
        Me.GroupBoxAmontec = New System.Windows.Forms.GroupBox()
        Me.ButtonOpen = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusLabelGo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabelDllVer = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabelProgress = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.StatusSplitButton1 = New System.Windows.Forms.ToolStripSplitButton()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserGuideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HowItWorksToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AbortStatusMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextMsgReadAborted = New System.Windows.Forms.TextBox()
        Me.TextMsgReadOK = New System.Windows.Forms.TextBox()
        Me.TextMsgNoDll = New System.Windows.Forms.TextBox()
        Me.TextMsgStatusOpen = New System.Windows.Forms.TextBox()
        Me.TextMsgIllegalAddr = New System.Windows.Forms.TextBox()
        Me.TextMsgDiffFile = New System.Windows.Forms.TextBox()
        Me.TextMsgDiffAddr = New System.Windows.Forms.TextBox()
        Me.TextMsgDiffFlashValue = New System.Windows.Forms.TextBox()
        Me.TextMsgDiffFileValue = New System.Windows.Forms.TextBox()
        Me.TextMsgNoDiffs = New System.Windows.Forms.TextBox()
        Me.TextMsgNotBlank = New System.Windows.Forms.TextBox()
        Me.TextMsgNonBlankWord = New System.Windows.Forms.TextBox()
        Me.TextMsgRangeIsBlank = New System.Windows.Forms.TextBox()
        Me.TextBox62 = New System.Windows.Forms.TextBox()
        Me.TextBox63 = New System.Windows.Forms.TextBox()
        Me.TextBox64 = New System.Windows.Forms.TextBox()
        Me.TextMsgVerifyAborted = New System.Windows.Forms.TextBox()
        Me.TextMsgEraseAborted = New System.Windows.Forms.TextBox()
        Me.TextMsgSaveAborted = New System.Windows.Forms.TextBox()
        Me.TextMsgBlankCheckAborted = New System.Windows.Forms.TextBox()
        Me.TextMsgProgrammingAborted = New System.Windows.Forms.TextBox()
        Me.TextMsgCantCompare = New System.Windows.Forms.TextBox()
        Me.TextMsgEraseRange = New System.Windows.Forms.TextBox()
        Me.TextMsgCantProgramBadFile = New System.Windows.Forms.TextBox()
        Me.TextMsgProgramTheFirst = New System.Windows.Forms.TextBox()
        Me.TextMsgProg_bytesToFlash = New System.Windows.Forms.TextBox()
        Me.TextMsgUnableToWrite = New System.Windows.Forms.TextBox()
        Me.TextMsgRangeOutsideFlash = New System.Windows.Forms.TextBox()
        Me.TextMsgBadFlashSize = New System.Windows.Forms.TextBox()
        Me.TextMsgFlashSizeExceeded = New System.Windows.Forms.TextBox()
        Me.TextMsgRangeStraddles = New System.Windows.Forms.TextBox()
        Me.TextMsgReading = New System.Windows.Forms.TextBox()
        Me.TextMsgProgramming = New System.Windows.Forms.TextBox()
        Me.TextMsgProgrammedOK = New System.Windows.Forms.TextBox()
        Me.TextMsgProgramFail = New System.Windows.Forms.TextBox()
        Me.TextMsgStatusClosed = New System.Windows.Forms.TextBox()
        Me.TextMsgStatusHalted = New System.Windows.Forms.TextBox()
        Me.TextMsgStatusRunning = New System.Windows.Forms.TextBox()
        Me.TextMsgOpenFile = New System.Windows.Forms.TextBox()
        Me.TextMsgFlashIsReadProtUnable = New System.Windows.Forms.TextBox()
        Me.TextMsgWarnFirstWordNotErased = New System.Windows.Forms.TextBox()
        Me.TextMsgOnlyDropBinFiles = New System.Windows.Forms.TextBox()
        Me.TextMsgNotASingleFile = New System.Windows.Forms.TextBox()
        Me.TextMsgClickButtons = New System.Windows.Forms.TextBox()
        Me.TextMsgFlashIsReadProt = New System.Windows.Forms.TextBox()
        Me.TextMsgFlashIsReadable = New System.Windows.Forms.TextBox()
        Me.TextBoxRepowerTarget = New System.Windows.Forms.TextBox()
        Me.TextMsgCantOpenPdf = New System.Windows.Forms.TextBox()
        Me.TextMsgBlankCheckFail = New System.Windows.Forms.TextBox()
        Me.TextMsgBlankCheckOK = New System.Windows.Forms.TextBox()
        Me.TextMsgBlankChecking = New System.Windows.Forms.TextBox()
        Me.TextMsgSaveFail = New System.Windows.Forms.TextBox()
        Me.TextMsgSavedOK = New System.Windows.Forms.TextBox()
        Me.TextMsgSaving = New System.Windows.Forms.TextBox()
        Me.TextMsgEraseFail = New System.Windows.Forms.TextBox()
        Me.TextMsgErasedOK = New System.Windows.Forms.TextBox()
        Me.TextMsgErasing = New System.Windows.Forms.TextBox()
        Me.TextMsgVerifyFail = New System.Windows.Forms.TextBox()
        Me.TextMsgVerifiedOK = New System.Windows.Forms.TextBox()
        Me.TextMsgVerifying = New System.Windows.Forms.TextBox()
        Me.TextMsgNoDongle = New System.Windows.Forms.TextBox()
        Me.TextMsgDragToVerify = New System.Windows.Forms.TextBox()
        Me.TextMsgDragToForm = New System.Windows.Forms.TextBox()
        Me.TextMsgClickForHelp = New System.Windows.Forms.TextBox()
        Me.OpenFileDialogVerify = New System.Windows.Forms.OpenFileDialog()
        Me.JTAGDeviceInstallationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBoxScanChain.SuspendLayout()
        Me.GroupBoxTarget.SuspendLayout()
        Me.GroupBoxAHB.SuspendLayout()
        Me.GroupBoxRead.SuspendLayout()
        CType(Me.NumericUpDownBytes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxFlash.SuspendLayout()
        Me.GroupBoxRange.SuspendLayout()
        CType(Me.NumericUpDownRangeKb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxDongle.SuspendLayout()
        Me.GroupBoxAmontec.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBoxScanChain
        '
        resources.ApplyResources(Me.TextBoxScanChain, "TextBoxScanChain")
        Me.TextBoxScanChain.Name = "TextBoxScanChain"
        Me.TextBoxScanChain.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.TextBoxScanChain, resources.GetString("TextBoxScanChain.ToolTip"))
        '
        'ButtonScan
        '
        resources.ApplyResources(Me.ButtonScan, "ButtonScan")
        Me.ButtonScan.Name = "ButtonScan"
        Me.ToolTip1.SetToolTip(Me.ButtonScan, resources.GetString("ButtonScan.ToolTip"))
        Me.ButtonScan.UseVisualStyleBackColor = True
        '
        'ButtonClose
        '
        resources.ApplyResources(Me.ButtonClose, "ButtonClose")
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'GroupBoxScanChain
        '
        Me.GroupBoxScanChain.Controls.Add(Me.GroupBoxTarget)
        Me.GroupBoxScanChain.Controls.Add(Me.TextBoxScanChain)
        Me.GroupBoxScanChain.Controls.Add(Me.ButtonScan)
        Me.GroupBoxScanChain.Controls.Add(Me.Label2)
        Me.GroupBoxScanChain.Controls.Add(Me.Label1)
        Me.GroupBoxScanChain.Controls.Add(Me.Label8)
        resources.ApplyResources(Me.GroupBoxScanChain, "GroupBoxScanChain")
        Me.GroupBoxScanChain.Name = "GroupBoxScanChain"
        Me.GroupBoxScanChain.TabStop = False
        '
        'GroupBoxTarget
        '
        Me.GroupBoxTarget.Controls.Add(Me.CheckBoxRebootHalts)
        Me.GroupBoxTarget.Controls.Add(Me.ButtonResetDp)
        Me.GroupBoxTarget.Controls.Add(Me.TextBoxDpStatus)
        Me.GroupBoxTarget.Controls.Add(Me.ButtonDpStatus)
        Me.GroupBoxTarget.Controls.Add(Me.GroupBoxAHB)
        Me.GroupBoxTarget.Controls.Add(Me.Label7)
        Me.GroupBoxTarget.Controls.Add(Me.ButtonGetAhbId)
        Me.GroupBoxTarget.Controls.Add(Me.TextBoxAhbApId)
        Me.GroupBoxTarget.Controls.Add(Me.Label11)
        Me.GroupBoxTarget.Controls.Add(Me.LabelRebootHalts)
        resources.ApplyResources(Me.GroupBoxTarget, "GroupBoxTarget")
        Me.GroupBoxTarget.Name = "GroupBoxTarget"
        Me.GroupBoxTarget.TabStop = False
        '
        'CheckBoxRebootHalts
        '
        resources.ApplyResources(Me.CheckBoxRebootHalts, "CheckBoxRebootHalts")
        Me.CheckBoxRebootHalts.Name = "CheckBoxRebootHalts"
        Me.ToolTip1.SetToolTip(Me.CheckBoxRebootHalts, resources.GetString("CheckBoxRebootHalts.ToolTip"))
        Me.CheckBoxRebootHalts.UseVisualStyleBackColor = True
        '
        'ButtonResetDp
        '
        resources.ApplyResources(Me.ButtonResetDp, "ButtonResetDp")
        Me.ButtonResetDp.Name = "ButtonResetDp"
        Me.ToolTip1.SetToolTip(Me.ButtonResetDp, resources.GetString("ButtonResetDp.ToolTip"))
        Me.ButtonResetDp.UseVisualStyleBackColor = True
        '
        'TextBoxDpStatus
        '
        Me.TextBoxDpStatus.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.TextBoxDpStatus, "TextBoxDpStatus")
        Me.TextBoxDpStatus.Name = "TextBoxDpStatus"
        Me.TextBoxDpStatus.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.TextBoxDpStatus, resources.GetString("TextBoxDpStatus.ToolTip"))
        '
        'ButtonDpStatus
        '
        resources.ApplyResources(Me.ButtonDpStatus, "ButtonDpStatus")
        Me.ButtonDpStatus.Name = "ButtonDpStatus"
        Me.ToolTip1.SetToolTip(Me.ButtonDpStatus, resources.GetString("ButtonDpStatus.ToolTip"))
        Me.ButtonDpStatus.UseVisualStyleBackColor = True
        '
        'GroupBoxAHB
        '
        Me.GroupBoxAHB.Controls.Add(Me.GroupBoxRead)
        Me.GroupBoxAHB.Controls.Add(Me.TextBoxApStatus)
        Me.GroupBoxAHB.Controls.Add(Me.ButtonApStatus)
        Me.GroupBoxAHB.Controls.Add(Me.TextBoxDhcsr)
        Me.GroupBoxAHB.Controls.Add(Me.GroupBoxFlash)
        Me.GroupBoxAHB.Controls.Add(Me.ButtonDhcsr)
        Me.GroupBoxAHB.Controls.Add(Me.ButtonHalt)
        Me.GroupBoxAHB.Controls.Add(Me.ButtonGo)
        Me.GroupBoxAHB.Controls.Add(Me.Label9)
        resources.ApplyResources(Me.GroupBoxAHB, "GroupBoxAHB")
        Me.GroupBoxAHB.Name = "GroupBoxAHB"
        Me.GroupBoxAHB.TabStop = False
        '
        'GroupBoxRead
        '
        Me.GroupBoxRead.Controls.Add(Me.ButtonRead)
        Me.GroupBoxRead.Controls.Add(Me.TextBoxAddr)
        Me.GroupBoxRead.Controls.Add(Me.NumericUpDownBytes)
        Me.GroupBoxRead.Controls.Add(Me.Label13)
        Me.GroupBoxRead.Controls.Add(Me.TextBoxData)
        Me.GroupBoxRead.Controls.Add(Me.Label14)
        Me.GroupBoxRead.Controls.Add(Me.Label12)
        resources.ApplyResources(Me.GroupBoxRead, "GroupBoxRead")
        Me.GroupBoxRead.Name = "GroupBoxRead"
        Me.GroupBoxRead.TabStop = False
        '
        'ButtonRead
        '
        resources.ApplyResources(Me.ButtonRead, "ButtonRead")
        Me.ButtonRead.Name = "ButtonRead"
        Me.ToolTip1.SetToolTip(Me.ButtonRead, resources.GetString("ButtonRead.ToolTip"))
        Me.ButtonRead.UseVisualStyleBackColor = True
        '
        'TextBoxAddr
        '
        resources.ApplyResources(Me.TextBoxAddr, "TextBoxAddr")
        Me.TextBoxAddr.Name = "TextBoxAddr"
        Me.ToolTip1.SetToolTip(Me.TextBoxAddr, resources.GetString("TextBoxAddr.ToolTip"))
        '
        'NumericUpDownBytes
        '
        Me.NumericUpDownBytes.Increment = New Decimal(New Integer() {1024, 0, 0, 0})
        resources.ApplyResources(Me.NumericUpDownBytes, "NumericUpDownBytes")
        Me.NumericUpDownBytes.Maximum = New Decimal(New Integer() {524288, 0, 0, 0})
        Me.NumericUpDownBytes.Name = "NumericUpDownBytes"
        Me.NumericUpDownBytes.Value = New Decimal(New Integer() {8192, 0, 0, 0})
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'TextBoxData
        '
        resources.ApplyResources(Me.TextBoxData, "TextBoxData")
        Me.TextBoxData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBoxData.Name = "TextBoxData"
        Me.TextBoxData.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.TextBoxData, resources.GetString("TextBoxData.ToolTip"))
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Label14.Name = "Label14"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'TextBoxApStatus
        '
        Me.TextBoxApStatus.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.TextBoxApStatus, "TextBoxApStatus")
        Me.TextBoxApStatus.Name = "TextBoxApStatus"
        Me.TextBoxApStatus.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.TextBoxApStatus, resources.GetString("TextBoxApStatus.ToolTip"))
        '
        'ButtonApStatus
        '
        resources.ApplyResources(Me.ButtonApStatus, "ButtonApStatus")
        Me.ButtonApStatus.Name = "ButtonApStatus"
        Me.ToolTip1.SetToolTip(Me.ButtonApStatus, resources.GetString("ButtonApStatus.ToolTip"))
        Me.ButtonApStatus.UseVisualStyleBackColor = True
        '
        'TextBoxDhcsr
        '
        Me.TextBoxDhcsr.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.TextBoxDhcsr, "TextBoxDhcsr")
        Me.TextBoxDhcsr.Name = "TextBoxDhcsr"
        Me.TextBoxDhcsr.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.TextBoxDhcsr, resources.GetString("TextBoxDhcsr.ToolTip"))
        '
        'GroupBoxFlash
        '
        Me.GroupBoxFlash.Controls.Add(Me.CheckBoxFlashProtectRead)
        Me.GroupBoxFlash.Controls.Add(Me.GroupBoxRange)
        Me.GroupBoxFlash.Controls.Add(Me.TextBoxFlashSr)
        Me.GroupBoxFlash.Controls.Add(Me.ButtonFlashSr)
        Me.GroupBoxFlash.Controls.Add(Me.TextBoxFlashCapacity)
        Me.GroupBoxFlash.Controls.Add(Me.ButtonSize)
        Me.GroupBoxFlash.Controls.Add(Me.CheckBoxAutoStart)
        resources.ApplyResources(Me.GroupBoxFlash, "GroupBoxFlash")
        Me.GroupBoxFlash.Name = "GroupBoxFlash"
        Me.GroupBoxFlash.TabStop = False
        '
        'CheckBoxFlashProtectRead
        '
        resources.ApplyResources(Me.CheckBoxFlashProtectRead, "CheckBoxFlashProtectRead")
        Me.CheckBoxFlashProtectRead.Name = "CheckBoxFlashProtectRead"
        Me.ToolTip1.SetToolTip(Me.CheckBoxFlashProtectRead, resources.GetString("CheckBoxFlashProtectRead.ToolTip"))
        Me.CheckBoxFlashProtectRead.UseVisualStyleBackColor = True
        '
        'GroupBoxRange
        '
        Me.GroupBoxRange.Controls.Add(Me.ButtonBlankCheck)
        Me.GroupBoxRange.Controls.Add(Me.ButtonVerify)
        Me.GroupBoxRange.Controls.Add(Me.NumericUpDownRangeKb)
        Me.GroupBoxRange.Controls.Add(Me.TextBoxRangeStart)
        Me.GroupBoxRange.Controls.Add(Me.CheckBoxRangeAll)
        Me.GroupBoxRange.Controls.Add(Me.ButtonSaveAs)
        Me.GroupBoxRange.Controls.Add(Me.ButtonOpenFile)
        Me.GroupBoxRange.Controls.Add(Me.ButtonErase)
        Me.GroupBoxRange.Controls.Add(Me.Label16)
        Me.GroupBoxRange.Controls.Add(Me.Label17)
        resources.ApplyResources(Me.GroupBoxRange, "GroupBoxRange")
        Me.GroupBoxRange.Name = "GroupBoxRange"
        Me.GroupBoxRange.TabStop = False
        '
        'ButtonBlankCheck
        '
        resources.ApplyResources(Me.ButtonBlankCheck, "ButtonBlankCheck")
        Me.ButtonBlankCheck.Name = "ButtonBlankCheck"
        Me.ToolTip1.SetToolTip(Me.ButtonBlankCheck, resources.GetString("ButtonBlankCheck.ToolTip"))
        Me.ButtonBlankCheck.UseVisualStyleBackColor = True
        '
        'ButtonVerify
        '
        Me.ButtonVerify.AllowDrop = True
        resources.ApplyResources(Me.ButtonVerify, "ButtonVerify")
        Me.ButtonVerify.Name = "ButtonVerify"
        Me.ToolTip1.SetToolTip(Me.ButtonVerify, resources.GetString("ButtonVerify.ToolTip"))
        Me.ButtonVerify.UseVisualStyleBackColor = True
        '
        'NumericUpDownRangeKb
        '
        resources.ApplyResources(Me.NumericUpDownRangeKb, "NumericUpDownRangeKb")
        Me.NumericUpDownRangeKb.Maximum = New Decimal(New Integer() {8192, 0, 0, 0})
        Me.NumericUpDownRangeKb.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownRangeKb.Name = "NumericUpDownRangeKb"
        Me.ToolTip1.SetToolTip(Me.NumericUpDownRangeKb, resources.GetString("NumericUpDownRangeKb.ToolTip"))
        Me.NumericUpDownRangeKb.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'TextBoxRangeStart
        '
        resources.ApplyResources(Me.TextBoxRangeStart, "TextBoxRangeStart")
        Me.TextBoxRangeStart.Name = "TextBoxRangeStart"
        Me.ToolTip1.SetToolTip(Me.TextBoxRangeStart, resources.GetString("TextBoxRangeStart.ToolTip"))
        '
        'CheckBoxRangeAll
        '
        resources.ApplyResources(Me.CheckBoxRangeAll, "CheckBoxRangeAll")
        Me.CheckBoxRangeAll.Name = "CheckBoxRangeAll"
        Me.ToolTip1.SetToolTip(Me.CheckBoxRangeAll, resources.GetString("CheckBoxRangeAll.ToolTip"))
        Me.CheckBoxRangeAll.UseVisualStyleBackColor = True
        '
        'ButtonSaveAs
        '
        resources.ApplyResources(Me.ButtonSaveAs, "ButtonSaveAs")
        Me.ButtonSaveAs.Name = "ButtonSaveAs"
        Me.ToolTip1.SetToolTip(Me.ButtonSaveAs, resources.GetString("ButtonSaveAs.ToolTip"))
        Me.ButtonSaveAs.UseVisualStyleBackColor = True
        '
        'ButtonOpenFile
        '
        resources.ApplyResources(Me.ButtonOpenFile, "ButtonOpenFile")
        Me.ButtonOpenFile.Name = "ButtonOpenFile"
        Me.ToolTip1.SetToolTip(Me.ButtonOpenFile, resources.GetString("ButtonOpenFile.ToolTip"))
        Me.ButtonOpenFile.UseVisualStyleBackColor = True
        '
        'ButtonErase
        '
        resources.ApplyResources(Me.ButtonErase, "ButtonErase")
        Me.ButtonErase.Name = "ButtonErase"
        Me.ToolTip1.SetToolTip(Me.ButtonErase, resources.GetString("ButtonErase.ToolTip"))
        Me.ButtonErase.UseVisualStyleBackColor = True
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Name = "Label16"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'TextBoxFlashSr
        '
        Me.TextBoxFlashSr.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.TextBoxFlashSr, "TextBoxFlashSr")
        Me.TextBoxFlashSr.Name = "TextBoxFlashSr"
        Me.TextBoxFlashSr.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.TextBoxFlashSr, resources.GetString("TextBoxFlashSr.ToolTip"))
        '
        'ButtonFlashSr
        '
        resources.ApplyResources(Me.ButtonFlashSr, "ButtonFlashSr")
        Me.ButtonFlashSr.Name = "ButtonFlashSr"
        Me.ToolTip1.SetToolTip(Me.ButtonFlashSr, resources.GetString("ButtonFlashSr.ToolTip"))
        Me.ButtonFlashSr.UseVisualStyleBackColor = True
        '
        'TextBoxFlashCapacity
        '
        Me.TextBoxFlashCapacity.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.TextBoxFlashCapacity, "TextBoxFlashCapacity")
        Me.TextBoxFlashCapacity.Name = "TextBoxFlashCapacity"
        Me.TextBoxFlashCapacity.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.TextBoxFlashCapacity, resources.GetString("TextBoxFlashCapacity.ToolTip"))
        '
        'ButtonSize
        '
        resources.ApplyResources(Me.ButtonSize, "ButtonSize")
        Me.ButtonSize.Name = "ButtonSize"
        Me.ToolTip1.SetToolTip(Me.ButtonSize, resources.GetString("ButtonSize.ToolTip"))
        Me.ButtonSize.UseVisualStyleBackColor = True
        '
        'CheckBoxAutoStart
        '
        resources.ApplyResources(Me.CheckBoxAutoStart, "CheckBoxAutoStart")
        Me.CheckBoxAutoStart.Name = "CheckBoxAutoStart"
        Me.ToolTip1.SetToolTip(Me.CheckBoxAutoStart, resources.GetString("CheckBoxAutoStart.ToolTip"))
        Me.CheckBoxAutoStart.UseVisualStyleBackColor = True
        '
        'ButtonDhcsr
        '
        resources.ApplyResources(Me.ButtonDhcsr, "ButtonDhcsr")
        Me.ButtonDhcsr.Name = "ButtonDhcsr"
        Me.ToolTip1.SetToolTip(Me.ButtonDhcsr, resources.GetString("ButtonDhcsr.ToolTip"))
        Me.ButtonDhcsr.UseVisualStyleBackColor = True
        '
        'ButtonHalt
        '
        resources.ApplyResources(Me.ButtonHalt, "ButtonHalt")
        Me.ButtonHalt.Name = "ButtonHalt"
        Me.ToolTip1.SetToolTip(Me.ButtonHalt, resources.GetString("ButtonHalt.ToolTip"))
        Me.ButtonHalt.UseVisualStyleBackColor = True
        '
        'ButtonGo
        '
        resources.ApplyResources(Me.ButtonGo, "ButtonGo")
        Me.ButtonGo.Name = "ButtonGo"
        Me.ToolTip1.SetToolTip(Me.ButtonGo, resources.GetString("ButtonGo.ToolTip"))
        Me.ButtonGo.UseVisualStyleBackColor = True
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Label9.Name = "Label9"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Label7.Name = "Label7"
        '
        'ButtonGetAhbId
        '
        resources.ApplyResources(Me.ButtonGetAhbId, "ButtonGetAhbId")
        Me.ButtonGetAhbId.Name = "ButtonGetAhbId"
        Me.ToolTip1.SetToolTip(Me.ButtonGetAhbId, resources.GetString("ButtonGetAhbId.ToolTip"))
        Me.ButtonGetAhbId.UseVisualStyleBackColor = True
        '
        'TextBoxAhbApId
        '
        resources.ApplyResources(Me.TextBoxAhbApId, "TextBoxAhbApId")
        Me.TextBoxAhbApId.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBoxAhbApId.Name = "TextBoxAhbApId"
        Me.TextBoxAhbApId.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.TextBoxAhbApId, resources.GetString("TextBoxAhbApId.ToolTip"))
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Label11.Name = "Label11"
        '
        'LabelRebootHalts
        '
        resources.ApplyResources(Me.LabelRebootHalts, "LabelRebootHalts")
        Me.LabelRebootHalts.Name = "LabelRebootHalts"
        Me.ToolTip1.SetToolTip(Me.LabelRebootHalts, resources.GetString("LabelRebootHalts.ToolTip"))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Label1.Name = "Label1"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Label8.Name = "Label8"
        '
        'ButtonTRSTn
        '
        resources.ApplyResources(Me.ButtonTRSTn, "ButtonTRSTn")
        Me.ButtonTRSTn.Name = "ButtonTRSTn"
        Me.ToolTip1.SetToolTip(Me.ButtonTRSTn, resources.GetString("ButtonTRSTn.ToolTip"))
        Me.ButtonTRSTn.UseVisualStyleBackColor = True
        '
        'ButtonReset
        '
        resources.ApplyResources(Me.ButtonReset, "ButtonReset")
        Me.ButtonReset.Name = "ButtonReset"
        Me.ToolTip1.SetToolTip(Me.ButtonReset, resources.GetString("ButtonReset.ToolTip"))
        Me.ButtonReset.UseVisualStyleBackColor = True
        '
        'GroupBoxDongle
        '
        Me.GroupBoxDongle.Controls.Add(Me.LabelDeviceName)
        Me.GroupBoxDongle.Controls.Add(Me.GroupBoxAmontec)
        Me.GroupBoxDongle.Controls.Add(Me.ButtonClose)
        Me.GroupBoxDongle.Controls.Add(Me.ButtonOpen)
        Me.GroupBoxDongle.Controls.Add(Me.GroupBoxScanChain)
        resources.ApplyResources(Me.GroupBoxDongle, "GroupBoxDongle")
        Me.GroupBoxDongle.Name = "GroupBoxDongle"
        Me.GroupBoxDongle.TabStop = False
        '
        'LabelDeviceName
        '
        resources.ApplyResources(Me.LabelDeviceName, "LabelDeviceName")
        Me.LabelDeviceName.Name = "LabelDeviceName"
        '
        'GroupBoxAmontec
        '
        Me.GroupBoxAmontec.Controls.Add(Me.ButtonReset)
        Me.GroupBoxAmontec.Controls.Add(Me.ButtonTRSTn)
        resources.ApplyResources(Me.GroupBoxAmontec, "GroupBoxAmontec")
        Me.GroupBoxAmontec.Name = "GroupBoxAmontec"
        Me.GroupBoxAmontec.TabStop = False
        '
        'ButtonOpen
        '
        resources.ApplyResources(Me.ButtonOpen, "ButtonOpen")
        Me.ButtonOpen.Name = "ButtonOpen"
        Me.ButtonOpen.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "bin"
        resources.ApplyResources(Me.SaveFileDialog1, "SaveFileDialog1")
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "bin"
        Me.OpenFileDialog1.FileName = "*.bin"
        resources.ApplyResources(Me.OpenFileDialog1, "OpenFileDialog1")
        '
        'StatusStrip1
        '
        resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabelGo, Me.StatusLabelDllVer, Me.StatusLabelProgress, Me.StatusProgressBar1, Me.StatusSplitButton1})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.ShowItemToolTips = True
        Me.StatusStrip1.SizingGrip = False
        '
        'StatusLabelGo
        '
        Me.StatusLabelGo.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusLabelGo.Name = "StatusLabelGo"
        resources.ApplyResources(Me.StatusLabelGo, "StatusLabelGo")
        '
        'StatusLabelDllVer
        '
        Me.StatusLabelDllVer.AutoToolTip = True
        Me.StatusLabelDllVer.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.StatusLabelDllVer.ForeColor = System.Drawing.SystemColors.GrayText
        Me.StatusLabelDllVer.Name = "StatusLabelDllVer"
        resources.ApplyResources(Me.StatusLabelDllVer, "StatusLabelDllVer")
        '
        'StatusLabelProgress
        '
        Me.StatusLabelProgress.Name = "StatusLabelProgress"
        resources.ApplyResources(Me.StatusLabelProgress, "StatusLabelProgress")
        Me.StatusLabelProgress.Spring = True
        '
        'StatusProgressBar1
        '
        Me.StatusProgressBar1.Name = "StatusProgressBar1"
        resources.ApplyResources(Me.StatusProgressBar1, "StatusProgressBar1")
        '
        'StatusSplitButton1
        '
        Me.StatusSplitButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StatusSplitButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem, Me.AbortStatusMenuItem})
        resources.ApplyResources(Me.StatusSplitButton1, "StatusSplitButton1")
        Me.StatusSplitButton1.Name = "StatusSplitButton1"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UserGuideToolStripMenuItem, Me.HowItWorksToolStripMenuItem1, Me.JTAGDeviceInstallationToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        resources.ApplyResources(Me.HelpToolStripMenuItem, "HelpToolStripMenuItem")
        '
        'UserGuideToolStripMenuItem
        '
        Me.UserGuideToolStripMenuItem.Name = "UserGuideToolStripMenuItem"
        resources.ApplyResources(Me.UserGuideToolStripMenuItem, "UserGuideToolStripMenuItem")
        '
        'HowItWorksToolStripMenuItem1
        '
        Me.HowItWorksToolStripMenuItem1.Name = "HowItWorksToolStripMenuItem1"
        resources.ApplyResources(Me.HowItWorksToolStripMenuItem1, "HowItWorksToolStripMenuItem1")
        '
        'AbortStatusMenuItem
        '
        Me.AbortStatusMenuItem.Name = "AbortStatusMenuItem"
        resources.ApplyResources(Me.AbortStatusMenuItem, "AbortStatusMenuItem")
        '
        'CheckBox1
        '
        resources.ApplyResources(Me.CheckBox1, "CheckBox1")
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextMsgReadAborted)
        Me.GroupBox1.Controls.Add(Me.TextMsgReadOK)
        Me.GroupBox1.Controls.Add(Me.TextMsgNoDll)
        Me.GroupBox1.Controls.Add(Me.TextMsgStatusOpen)
        Me.GroupBox1.Controls.Add(Me.TextMsgIllegalAddr)
        Me.GroupBox1.Controls.Add(Me.TextMsgDiffFile)
        Me.GroupBox1.Controls.Add(Me.TextMsgDiffAddr)
        Me.GroupBox1.Controls.Add(Me.TextMsgDiffFlashValue)
        Me.GroupBox1.Controls.Add(Me.TextMsgDiffFileValue)
        Me.GroupBox1.Controls.Add(Me.TextMsgNoDiffs)
        Me.GroupBox1.Controls.Add(Me.TextMsgNotBlank)
        Me.GroupBox1.Controls.Add(Me.TextMsgNonBlankWord)
        Me.GroupBox1.Controls.Add(Me.TextMsgRangeIsBlank)
        Me.GroupBox1.Controls.Add(Me.TextBox62)
        Me.GroupBox1.Controls.Add(Me.TextBox63)
        Me.GroupBox1.Controls.Add(Me.TextBox64)
        Me.GroupBox1.Controls.Add(Me.TextMsgVerifyAborted)
        Me.GroupBox1.Controls.Add(Me.TextMsgEraseAborted)
        Me.GroupBox1.Controls.Add(Me.TextMsgSaveAborted)
        Me.GroupBox1.Controls.Add(Me.TextMsgBlankCheckAborted)
        Me.GroupBox1.Controls.Add(Me.TextMsgProgrammingAborted)
        Me.GroupBox1.Controls.Add(Me.TextMsgCantCompare)
        Me.GroupBox1.Controls.Add(Me.TextMsgEraseRange)
        Me.GroupBox1.Controls.Add(Me.TextMsgCantProgramBadFile)
        Me.GroupBox1.Controls.Add(Me.TextMsgProgramTheFirst)
        Me.GroupBox1.Controls.Add(Me.TextMsgProg_bytesToFlash)
        Me.GroupBox1.Controls.Add(Me.TextMsgUnableToWrite)
        Me.GroupBox1.Controls.Add(Me.TextMsgRangeOutsideFlash)
        Me.GroupBox1.Controls.Add(Me.TextMsgBadFlashSize)
        Me.GroupBox1.Controls.Add(Me.TextMsgFlashSizeExceeded)
        Me.GroupBox1.Controls.Add(Me.TextMsgRangeStraddles)
        Me.GroupBox1.Controls.Add(Me.TextMsgReading)
        Me.GroupBox1.Controls.Add(Me.TextMsgProgramming)
        Me.GroupBox1.Controls.Add(Me.TextMsgProgrammedOK)
        Me.GroupBox1.Controls.Add(Me.TextMsgProgramFail)
        Me.GroupBox1.Controls.Add(Me.TextMsgStatusClosed)
        Me.GroupBox1.Controls.Add(Me.TextMsgStatusHalted)
        Me.GroupBox1.Controls.Add(Me.TextMsgStatusRunning)
        Me.GroupBox1.Controls.Add(Me.TextMsgOpenFile)
        Me.GroupBox1.Controls.Add(Me.TextMsgFlashIsReadProtUnable)
        Me.GroupBox1.Controls.Add(Me.TextMsgWarnFirstWordNotErased)
        Me.GroupBox1.Controls.Add(Me.TextMsgOnlyDropBinFiles)
        Me.GroupBox1.Controls.Add(Me.TextMsgNotASingleFile)
        Me.GroupBox1.Controls.Add(Me.TextMsgClickButtons)
        Me.GroupBox1.Controls.Add(Me.TextMsgFlashIsReadProt)
        Me.GroupBox1.Controls.Add(Me.TextMsgFlashIsReadable)
        Me.GroupBox1.Controls.Add(Me.TextBoxRepowerTarget)
        Me.GroupBox1.Controls.Add(Me.TextMsgCantOpenPdf)
        Me.GroupBox1.Controls.Add(Me.TextMsgBlankCheckFail)
        Me.GroupBox1.Controls.Add(Me.TextMsgBlankCheckOK)
        Me.GroupBox1.Controls.Add(Me.TextMsgBlankChecking)
        Me.GroupBox1.Controls.Add(Me.TextMsgSaveFail)
        Me.GroupBox1.Controls.Add(Me.TextMsgSavedOK)
        Me.GroupBox1.Controls.Add(Me.TextMsgSaving)
        Me.GroupBox1.Controls.Add(Me.TextMsgEraseFail)
        Me.GroupBox1.Controls.Add(Me.TextMsgErasedOK)
        Me.GroupBox1.Controls.Add(Me.TextMsgErasing)
        Me.GroupBox1.Controls.Add(Me.TextMsgVerifyFail)
        Me.GroupBox1.Controls.Add(Me.TextMsgVerifiedOK)
        Me.GroupBox1.Controls.Add(Me.TextMsgVerifying)
        Me.GroupBox1.Controls.Add(Me.TextMsgNoDongle)
        Me.GroupBox1.Controls.Add(Me.TextMsgDragToVerify)
        Me.GroupBox1.Controls.Add(Me.TextMsgDragToForm)
        Me.GroupBox1.Controls.Add(Me.TextMsgClickForHelp)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'TextMsgReadAborted
        '
        resources.ApplyResources(Me.TextMsgReadAborted, "TextMsgReadAborted")
        Me.TextMsgReadAborted.Name = "TextMsgReadAborted"
        Me.TextMsgReadAborted.ReadOnly = True
        '
        'TextMsgReadOK
        '
        resources.ApplyResources(Me.TextMsgReadOK, "TextMsgReadOK")
        Me.TextMsgReadOK.Name = "TextMsgReadOK"
        Me.TextMsgReadOK.ReadOnly = True
        '
        'TextMsgNoDll
        '
        resources.ApplyResources(Me.TextMsgNoDll, "TextMsgNoDll")
        Me.TextMsgNoDll.Name = "TextMsgNoDll"
        Me.TextMsgNoDll.ReadOnly = True
        '
        'TextMsgStatusOpen
        '
        resources.ApplyResources(Me.TextMsgStatusOpen, "TextMsgStatusOpen")
        Me.TextMsgStatusOpen.Name = "TextMsgStatusOpen"
        Me.TextMsgStatusOpen.ReadOnly = True
        '
        'TextMsgIllegalAddr
        '
        resources.ApplyResources(Me.TextMsgIllegalAddr, "TextMsgIllegalAddr")
        Me.TextMsgIllegalAddr.Name = "TextMsgIllegalAddr"
        Me.TextMsgIllegalAddr.ReadOnly = True
        '
        'TextMsgDiffFile
        '
        resources.ApplyResources(Me.TextMsgDiffFile, "TextMsgDiffFile")
        Me.TextMsgDiffFile.Name = "TextMsgDiffFile"
        Me.TextMsgDiffFile.ReadOnly = True
        '
        'TextMsgDiffAddr
        '
        resources.ApplyResources(Me.TextMsgDiffAddr, "TextMsgDiffAddr")
        Me.TextMsgDiffAddr.Name = "TextMsgDiffAddr"
        Me.TextMsgDiffAddr.ReadOnly = True
        '
        'TextMsgDiffFlashValue
        '
        resources.ApplyResources(Me.TextMsgDiffFlashValue, "TextMsgDiffFlashValue")
        Me.TextMsgDiffFlashValue.Name = "TextMsgDiffFlashValue"
        Me.TextMsgDiffFlashValue.ReadOnly = True
        '
        'TextMsgDiffFileValue
        '
        resources.ApplyResources(Me.TextMsgDiffFileValue, "TextMsgDiffFileValue")
        Me.TextMsgDiffFileValue.Name = "TextMsgDiffFileValue"
        Me.TextMsgDiffFileValue.ReadOnly = True
        '
        'TextMsgNoDiffs
        '
        resources.ApplyResources(Me.TextMsgNoDiffs, "TextMsgNoDiffs")
        Me.TextMsgNoDiffs.Name = "TextMsgNoDiffs"
        Me.TextMsgNoDiffs.ReadOnly = True
        '
        'TextMsgNotBlank
        '
        resources.ApplyResources(Me.TextMsgNotBlank, "TextMsgNotBlank")
        Me.TextMsgNotBlank.Name = "TextMsgNotBlank"
        Me.TextMsgNotBlank.ReadOnly = True
        '
        'TextMsgNonBlankWord
        '
        resources.ApplyResources(Me.TextMsgNonBlankWord, "TextMsgNonBlankWord")
        Me.TextMsgNonBlankWord.Name = "TextMsgNonBlankWord"
        Me.TextMsgNonBlankWord.ReadOnly = True
        '
        'TextMsgRangeIsBlank
        '
        resources.ApplyResources(Me.TextMsgRangeIsBlank, "TextMsgRangeIsBlank")
        Me.TextMsgRangeIsBlank.Name = "TextMsgRangeIsBlank"
        Me.TextMsgRangeIsBlank.ReadOnly = True
        '
        'TextBox62
        '
        resources.ApplyResources(Me.TextBox62, "TextBox62")
        Me.TextBox62.Name = "TextBox62"
        Me.TextBox62.ReadOnly = True
        '
        'TextBox63
        '
        resources.ApplyResources(Me.TextBox63, "TextBox63")
        Me.TextBox63.Name = "TextBox63"
        Me.TextBox63.ReadOnly = True
        '
        'TextBox64
        '
        resources.ApplyResources(Me.TextBox64, "TextBox64")
        Me.TextBox64.Name = "TextBox64"
        Me.TextBox64.ReadOnly = True
        '
        'TextMsgVerifyAborted
        '
        resources.ApplyResources(Me.TextMsgVerifyAborted, "TextMsgVerifyAborted")
        Me.TextMsgVerifyAborted.Name = "TextMsgVerifyAborted"
        Me.TextMsgVerifyAborted.ReadOnly = True
        '
        'TextMsgEraseAborted
        '
        resources.ApplyResources(Me.TextMsgEraseAborted, "TextMsgEraseAborted")
        Me.TextMsgEraseAborted.Name = "TextMsgEraseAborted"
        Me.TextMsgEraseAborted.ReadOnly = True
        '
        'TextMsgSaveAborted
        '
        resources.ApplyResources(Me.TextMsgSaveAborted, "TextMsgSaveAborted")
        Me.TextMsgSaveAborted.Name = "TextMsgSaveAborted"
        Me.TextMsgSaveAborted.ReadOnly = True
        '
        'TextMsgBlankCheckAborted
        '
        resources.ApplyResources(Me.TextMsgBlankCheckAborted, "TextMsgBlankCheckAborted")
        Me.TextMsgBlankCheckAborted.Name = "TextMsgBlankCheckAborted"
        Me.TextMsgBlankCheckAborted.ReadOnly = True
        '
        'TextMsgProgrammingAborted
        '
        resources.ApplyResources(Me.TextMsgProgrammingAborted, "TextMsgProgrammingAborted")
        Me.TextMsgProgrammingAborted.Name = "TextMsgProgrammingAborted"
        Me.TextMsgProgrammingAborted.ReadOnly = True
        '
        'TextMsgCantCompare
        '
        resources.ApplyResources(Me.TextMsgCantCompare, "TextMsgCantCompare")
        Me.TextMsgCantCompare.Name = "TextMsgCantCompare"
        Me.TextMsgCantCompare.ReadOnly = True
        '
        'TextMsgEraseRange
        '
        resources.ApplyResources(Me.TextMsgEraseRange, "TextMsgEraseRange")
        Me.TextMsgEraseRange.Name = "TextMsgEraseRange"
        Me.TextMsgEraseRange.ReadOnly = True
        '
        'TextMsgCantProgramBadFile
        '
        resources.ApplyResources(Me.TextMsgCantProgramBadFile, "TextMsgCantProgramBadFile")
        Me.TextMsgCantProgramBadFile.Name = "TextMsgCantProgramBadFile"
        Me.TextMsgCantProgramBadFile.ReadOnly = True
        '
        'TextMsgProgramTheFirst
        '
        resources.ApplyResources(Me.TextMsgProgramTheFirst, "TextMsgProgramTheFirst")
        Me.TextMsgProgramTheFirst.Name = "TextMsgProgramTheFirst"
        Me.TextMsgProgramTheFirst.ReadOnly = True
        '
        'TextMsgProg_bytesToFlash
        '
        resources.ApplyResources(Me.TextMsgProg_bytesToFlash, "TextMsgProg_bytesToFlash")
        Me.TextMsgProg_bytesToFlash.Name = "TextMsgProg_bytesToFlash"
        Me.TextMsgProg_bytesToFlash.ReadOnly = True
        '
        'TextMsgUnableToWrite
        '
        resources.ApplyResources(Me.TextMsgUnableToWrite, "TextMsgUnableToWrite")
        Me.TextMsgUnableToWrite.Name = "TextMsgUnableToWrite"
        Me.TextMsgUnableToWrite.ReadOnly = True
        '
        'TextMsgRangeOutsideFlash
        '
        resources.ApplyResources(Me.TextMsgRangeOutsideFlash, "TextMsgRangeOutsideFlash")
        Me.TextMsgRangeOutsideFlash.Name = "TextMsgRangeOutsideFlash"
        Me.TextMsgRangeOutsideFlash.ReadOnly = True
        '
        'TextMsgBadFlashSize
        '
        resources.ApplyResources(Me.TextMsgBadFlashSize, "TextMsgBadFlashSize")
        Me.TextMsgBadFlashSize.Name = "TextMsgBadFlashSize"
        Me.TextMsgBadFlashSize.ReadOnly = True
        '
        'TextMsgFlashSizeExceeded
        '
        resources.ApplyResources(Me.TextMsgFlashSizeExceeded, "TextMsgFlashSizeExceeded")
        Me.TextMsgFlashSizeExceeded.Name = "TextMsgFlashSizeExceeded"
        Me.TextMsgFlashSizeExceeded.ReadOnly = True
        '
        'TextMsgRangeStraddles
        '
        resources.ApplyResources(Me.TextMsgRangeStraddles, "TextMsgRangeStraddles")
        Me.TextMsgRangeStraddles.Name = "TextMsgRangeStraddles"
        Me.TextMsgRangeStraddles.ReadOnly = True
        '
        'TextMsgReading
        '
        resources.ApplyResources(Me.TextMsgReading, "TextMsgReading")
        Me.TextMsgReading.Name = "TextMsgReading"
        Me.TextMsgReading.ReadOnly = True
        '
        'TextMsgProgramming
        '
        resources.ApplyResources(Me.TextMsgProgramming, "TextMsgProgramming")
        Me.TextMsgProgramming.Name = "TextMsgProgramming"
        Me.TextMsgProgramming.ReadOnly = True
        '
        'TextMsgProgrammedOK
        '
        resources.ApplyResources(Me.TextMsgProgrammedOK, "TextMsgProgrammedOK")
        Me.TextMsgProgrammedOK.Name = "TextMsgProgrammedOK"
        Me.TextMsgProgrammedOK.ReadOnly = True
        '
        'TextMsgProgramFail
        '
        resources.ApplyResources(Me.TextMsgProgramFail, "TextMsgProgramFail")
        Me.TextMsgProgramFail.Name = "TextMsgProgramFail"
        Me.TextMsgProgramFail.ReadOnly = True
        '
        'TextMsgStatusClosed
        '
        resources.ApplyResources(Me.TextMsgStatusClosed, "TextMsgStatusClosed")
        Me.TextMsgStatusClosed.Name = "TextMsgStatusClosed"
        Me.TextMsgStatusClosed.ReadOnly = True
        '
        'TextMsgStatusHalted
        '
        resources.ApplyResources(Me.TextMsgStatusHalted, "TextMsgStatusHalted")
        Me.TextMsgStatusHalted.Name = "TextMsgStatusHalted"
        Me.TextMsgStatusHalted.ReadOnly = True
        '
        'TextMsgStatusRunning
        '
        resources.ApplyResources(Me.TextMsgStatusRunning, "TextMsgStatusRunning")
        Me.TextMsgStatusRunning.Name = "TextMsgStatusRunning"
        Me.TextMsgStatusRunning.ReadOnly = True
        '
        'TextMsgOpenFile
        '
        resources.ApplyResources(Me.TextMsgOpenFile, "TextMsgOpenFile")
        Me.TextMsgOpenFile.Name = "TextMsgOpenFile"
        Me.TextMsgOpenFile.ReadOnly = True
        '
        'TextMsgFlashIsReadProtUnable
        '
        resources.ApplyResources(Me.TextMsgFlashIsReadProtUnable, "TextMsgFlashIsReadProtUnable")
        Me.TextMsgFlashIsReadProtUnable.Name = "TextMsgFlashIsReadProtUnable"
        Me.TextMsgFlashIsReadProtUnable.ReadOnly = True
        '
        'TextMsgWarnFirstWordNotErased
        '
        resources.ApplyResources(Me.TextMsgWarnFirstWordNotErased, "TextMsgWarnFirstWordNotErased")
        Me.TextMsgWarnFirstWordNotErased.Name = "TextMsgWarnFirstWordNotErased"
        Me.TextMsgWarnFirstWordNotErased.ReadOnly = True
        '
        'TextMsgOnlyDropBinFiles
        '
        resources.ApplyResources(Me.TextMsgOnlyDropBinFiles, "TextMsgOnlyDropBinFiles")
        Me.TextMsgOnlyDropBinFiles.Name = "TextMsgOnlyDropBinFiles"
        Me.TextMsgOnlyDropBinFiles.ReadOnly = True
        '
        'TextMsgNotASingleFile
        '
        resources.ApplyResources(Me.TextMsgNotASingleFile, "TextMsgNotASingleFile")
        Me.TextMsgNotASingleFile.Name = "TextMsgNotASingleFile"
        Me.TextMsgNotASingleFile.ReadOnly = True
        '
        'TextMsgClickButtons
        '
        resources.ApplyResources(Me.TextMsgClickButtons, "TextMsgClickButtons")
        Me.TextMsgClickButtons.Name = "TextMsgClickButtons"
        Me.TextMsgClickButtons.ReadOnly = True
        '
        'TextMsgFlashIsReadProt
        '
        resources.ApplyResources(Me.TextMsgFlashIsReadProt, "TextMsgFlashIsReadProt")
        Me.TextMsgFlashIsReadProt.Name = "TextMsgFlashIsReadProt"
        Me.TextMsgFlashIsReadProt.ReadOnly = True
        '
        'TextMsgFlashIsReadable
        '
        resources.ApplyResources(Me.TextMsgFlashIsReadable, "TextMsgFlashIsReadable")
        Me.TextMsgFlashIsReadable.Name = "TextMsgFlashIsReadable"
        Me.TextMsgFlashIsReadable.ReadOnly = True
        '
        'TextBoxRepowerTarget
        '
        resources.ApplyResources(Me.TextBoxRepowerTarget, "TextBoxRepowerTarget")
        Me.TextBoxRepowerTarget.Name = "TextBoxRepowerTarget"
        Me.TextBoxRepowerTarget.ReadOnly = True
        '
        'TextMsgCantOpenPdf
        '
        resources.ApplyResources(Me.TextMsgCantOpenPdf, "TextMsgCantOpenPdf")
        Me.TextMsgCantOpenPdf.Name = "TextMsgCantOpenPdf"
        Me.TextMsgCantOpenPdf.ReadOnly = True
        '
        'TextMsgBlankCheckFail
        '
        resources.ApplyResources(Me.TextMsgBlankCheckFail, "TextMsgBlankCheckFail")
        Me.TextMsgBlankCheckFail.Name = "TextMsgBlankCheckFail"
        Me.TextMsgBlankCheckFail.ReadOnly = True
        '
        'TextMsgBlankCheckOK
        '
        resources.ApplyResources(Me.TextMsgBlankCheckOK, "TextMsgBlankCheckOK")
        Me.TextMsgBlankCheckOK.Name = "TextMsgBlankCheckOK"
        Me.TextMsgBlankCheckOK.ReadOnly = True
        '
        'TextMsgBlankChecking
        '
        resources.ApplyResources(Me.TextMsgBlankChecking, "TextMsgBlankChecking")
        Me.TextMsgBlankChecking.Name = "TextMsgBlankChecking"
        Me.TextMsgBlankChecking.ReadOnly = True
        '
        'TextMsgSaveFail
        '
        resources.ApplyResources(Me.TextMsgSaveFail, "TextMsgSaveFail")
        Me.TextMsgSaveFail.Name = "TextMsgSaveFail"
        Me.TextMsgSaveFail.ReadOnly = True
        '
        'TextMsgSavedOK
        '
        resources.ApplyResources(Me.TextMsgSavedOK, "TextMsgSavedOK")
        Me.TextMsgSavedOK.Name = "TextMsgSavedOK"
        Me.TextMsgSavedOK.ReadOnly = True
        '
        'TextMsgSaving
        '
        resources.ApplyResources(Me.TextMsgSaving, "TextMsgSaving")
        Me.TextMsgSaving.Name = "TextMsgSaving"
        Me.TextMsgSaving.ReadOnly = True
        '
        'TextMsgEraseFail
        '
        resources.ApplyResources(Me.TextMsgEraseFail, "TextMsgEraseFail")
        Me.TextMsgEraseFail.Name = "TextMsgEraseFail"
        Me.TextMsgEraseFail.ReadOnly = True
        '
        'TextMsgErasedOK
        '
        resources.ApplyResources(Me.TextMsgErasedOK, "TextMsgErasedOK")
        Me.TextMsgErasedOK.Name = "TextMsgErasedOK"
        Me.TextMsgErasedOK.ReadOnly = True
        '
        'TextMsgErasing
        '
        resources.ApplyResources(Me.TextMsgErasing, "TextMsgErasing")
        Me.TextMsgErasing.Name = "TextMsgErasing"
        Me.TextMsgErasing.ReadOnly = True
        '
        'TextMsgVerifyFail
        '
        resources.ApplyResources(Me.TextMsgVerifyFail, "TextMsgVerifyFail")
        Me.TextMsgVerifyFail.Name = "TextMsgVerifyFail"
        Me.TextMsgVerifyFail.ReadOnly = True
        '
        'TextMsgVerifiedOK
        '
        resources.ApplyResources(Me.TextMsgVerifiedOK, "TextMsgVerifiedOK")
        Me.TextMsgVerifiedOK.Name = "TextMsgVerifiedOK"
        Me.TextMsgVerifiedOK.ReadOnly = True
        '
        'TextMsgVerifying
        '
        resources.ApplyResources(Me.TextMsgVerifying, "TextMsgVerifying")
        Me.TextMsgVerifying.Name = "TextMsgVerifying"
        Me.TextMsgVerifying.ReadOnly = True
        '
        'TextMsgNoDongle
        '
        resources.ApplyResources(Me.TextMsgNoDongle, "TextMsgNoDongle")
        Me.TextMsgNoDongle.Name = "TextMsgNoDongle"
        Me.TextMsgNoDongle.ReadOnly = True
        '
        'TextMsgDragToVerify
        '
        Me.TextMsgDragToVerify.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.TextMsgDragToVerify, "TextMsgDragToVerify")
        Me.TextMsgDragToVerify.Name = "TextMsgDragToVerify"
        Me.TextMsgDragToVerify.ReadOnly = True
        '
        'TextMsgDragToForm
        '
        resources.ApplyResources(Me.TextMsgDragToForm, "TextMsgDragToForm")
        Me.TextMsgDragToForm.Name = "TextMsgDragToForm"
        Me.TextMsgDragToForm.ReadOnly = True
        '
        'TextMsgClickForHelp
        '
        resources.ApplyResources(Me.TextMsgClickForHelp, "TextMsgClickForHelp")
        Me.TextMsgClickForHelp.Name = "TextMsgClickForHelp"
        Me.TextMsgClickForHelp.ReadOnly = True
        '
        'OpenFileDialogVerify
        '
        Me.OpenFileDialogVerify.FileName = "*.bin"
        resources.ApplyResources(Me.OpenFileDialogVerify, "OpenFileDialogVerify")
        '
        'JTAGDeviceInstallationToolStripMenuItem
        '
        Me.JTAGDeviceInstallationToolStripMenuItem.Name = "JTAGDeviceInstallationToolStripMenuItem"
        resources.ApplyResources(Me.JTAGDeviceInstallationToolStripMenuItem, "JTAGDeviceInstallationToolStripMenuItem")
        '
        'MainForm
        '
        Me.AllowDrop = True
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.GroupBoxDongle)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Name = "MainForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.GroupBoxScanChain.ResumeLayout(False)
        Me.GroupBoxScanChain.PerformLayout()
        Me.GroupBoxTarget.ResumeLayout(False)
        Me.GroupBoxTarget.PerformLayout()
        Me.GroupBoxAHB.ResumeLayout(False)
        Me.GroupBoxAHB.PerformLayout()
        Me.GroupBoxRead.ResumeLayout(False)
        Me.GroupBoxRead.PerformLayout()
        CType(Me.NumericUpDownBytes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxFlash.ResumeLayout(False)
        Me.GroupBoxFlash.PerformLayout()
        Me.GroupBoxRange.ResumeLayout(False)
        Me.GroupBoxRange.PerformLayout()
        CType(Me.NumericUpDownRangeKb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxDongle.ResumeLayout(False)
        Me.GroupBoxDongle.PerformLayout()
        Me.GroupBoxAmontec.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
