' Event handlers of the main window that drive a JTAG dongle through MyDll and the Ahb, FlashWrite
' and OptWrite helpers. They inspect, halt, read, erase, program, verify and protect a target's
' memory. Connect opens a dongle and Scan fills TextBoxScanChain; Delta runs on every Timer1 tick
' and derives button and group states from Opened, the device label, the scan text and ButtonGo.
' Long file operations are not run from their dialogs: FileOk or a file drop only sets Operation,
' and the next Delta calls DoOperation, whose routine first resets Operation to Idle so it runs
' once. Each operation disables GroupBoxDongle, shows progress on StatusProgressBar1 and can be
' stopped through AbortBar.
Option Explicit On

Imports System.IO
Imports System.Text

Partial Public Class MainForm
    Inherits Form


    Private Sub MainForm_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged

    End Sub

    ''' <summary>
    ''' Runs before the window is shown: it queries the dll version, builds the title, restores
    ''' saved settings, and only then starts Timer1, whose ticks run Delta.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Report the version number of the underlying FtcJtag dll.
        Dim BufferText As String = New String("*"c, 10)
        ' The version call is the first use of the dll; if the dll cannot be loaded, a message is
        ' shown and End stops the whole program, since nothing else works without it.
        Try
            With MyDll
                ' BufferText is preset to ten asterisks and passed with size 10; the version text
                ' is later cut where the first remaining asterisk begins.
                ftStatus = .JTAG_GetDllVersion(BufferText, 10)
            End With
        Catch ex As DllNotFoundException
            MsgBox(TextMsgNoDll.Text)
            End
        End Try


        Dim DeploymentText As String = ""
        Try
            ' My.Application.Deployment throws InvalidDeploymentException when the program was not
            ' installed through ClickOnce, so a fixed version text is used then.
            DeploymentText = "Version " + My.Application.Deployment.CurrentVersion.ToString()
        Catch ex As System.Deployment.Application.InvalidDeploymentException
            DeploymentText = "1.0.0.11"
        End Try

        Me.Text = "JWorker " & DeploymentText
        ' The dll name shown follows MyDll.isWin64; the version text taken from the buffer is
        ' appended on the next line.
        StatusLabelDllVer.Text = CStr(IIf(MyDll.isWin64, "FtcJtag64.dll v", "FtcJtag.dll v"))
        StatusLabelDllVer.Text += BufferText.Substring(0, BufferText.IndexOf("*") - 1)

        '        Restore saved settings
        TextBoxAddr.Text = My.Settings.ReadStart
        ' Assigning a NumericUpDown value outside the control's Minimum..Maximum throws, so the
        ' saved values must stay within the designer's limits.
        NumericUpDownBytes.Value = My.Settings.ReadBytes
        TextBoxRangeStart.Text = My.Settings.RangeStart
        NumericUpDownRangeKb.Value = My.Settings.RangeKb
        CheckBoxAutoStart.Checked = My.Settings.AutoStart

        ' From here Delta runs on every tick, keeping controls in step and launching any pending
        ' operation.
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows a five-second help balloon near the lower right corner, then, if AutoStart is checked,
    ''' runs the buttons' steps in order: open, scan, read the AP id, halt if running, read the
    ''' flash size.
    ''' </summary>
    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' presents a popup tool tip that offers instructions for Help
        Dim t As New ToolTip
        t.IsBalloon = True
        t.Show(TextMsgClickForHelp.Text, Me, New Point(Me.Width - 37, Me.Height - 64), 5000)

        If CheckBoxAutoStart.Checked Then
            Opened = Connect()
            ' Delta runs after each step because the next test reads states it sets:
            ' GroupBoxTarget.Enabled comes from the scan text, and ButtonHalt.Enabled from
            ' UpdateRunningStatus, which runs when the target group becomes enabled.
            Delta()
            If Opened Then
                Scan()
                Delta()
                If GroupBoxTarget.Enabled Then
                    ' The click handlers are called directly with Nothing for sender and e; none
                    ' of them reads those arguments.
                    ButtonAhbReadId_Click(Nothing, Nothing)
                    Delta()
                    If ButtonHalt.Enabled Then
                        ButtonHalt_Click(Nothing, Nothing)
                    End If
                    ButtonSize_Click(Nothing, Nothing)
                    Delta()
                    AhbClearStickyError()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prints the UI and system cultures to the debug output, then makes the UI culture equal to
    ''' the system culture so resources are looked up for the latter.
    ''' </summary>
    Private Sub TestTranslation()
        Dim t As Threading.Thread = System.Threading.Thread.CurrentThread
        Debug.Print("with Threading.Thread.CurrentThread;")
        With t.CurrentUICulture
            Debug.Print(".CurrentUICulture " & .EnglishName & "    (initial resource source)")
            Debug.Print(".CurrentUICulture " + .DisplayName)
        End With
        With t.CurrentCulture
            Debug.Print(".CurrentCulture " & .EnglishName & "    (system culture [and final resource source])")
            Debug.Print(".CurrentCulture " + .DisplayName)
        End With
        t.CurrentUICulture = t.CurrentCulture
    End Sub

    ' This function Connects to the first dongle
    Private Function Connect() As Boolean
        ' Returns True only when exactly one device is present and opening, initialising and
        ' setting its clock all succeed; with two devices the second one is opened but the result
        ' stays False.
        Dim NumDevices As Long = 0
        Connect = False
        ' DeviceName is 100 null characters so the dll has room to write the name; the same 100 is
        ' passed as its size.
        Dim DeviceName As String = StrDup(100, ChrW(0))
        Dim LocIdVal As Long = 0
        Dim ClockFrequency As Long = 0

        ftStatus = MyDll.JTAG_GetNumDevices(NumDevices)
        ' With no device or a failed count, the no-dongle message is shown and nothing is opened.
        If (ftStatus = FTC_SUCCESS) And (NumDevices > 0) Then
            ' Only one or two dongles are handled, and the device at index NumDevices - 1 is the
            ' one opened.
            If (NumDevices <= 2) Then
                ftStatus = MyDll.JTAG_GetDeviceNameLocID(CInt(NumDevices - 1), DeviceName, 100, LocIdVal)
                If ftStatus = FTC_SUCCESS Then
                    ftStatus = MyDll.JTAG_OpenEx(DeviceName, CInt(LocIdVal), ftHandle)
                    LabelDeviceName.Text = DeviceName
                End If
            End If
            ' ftHandle must be non-zero as well, since with more than two devices no open is
            ' attempted and ftStatus still reports the successful count.
            If ((ftHandle <> 0) And (ftStatus = FTC_SUCCESS)) Then
                ftStatus = MyDll.JTAG_InitDevice(CInt(ftHandle), 0)
                If ftStatus = FTC_SUCCESS Then
                    ' The clock read with argument 0 is written back to the device with the same
                    ' argument.
                    ftStatus = MyDll.JTAG_GetClock(0, ClockFrequency)
                End If
                If ftStatus = FTC_SUCCESS Then
                    If ftStatus = FTC_SUCCESS Then
                        ftStatus = MyDll.JTAG_SetClock(CInt(ftHandle), 0, ClockFrequency)
                    End If
                    If ftStatus = FTC_SUCCESS Then
                        If NumDevices = 1 Then
                            Connect = True
                        End If
                    End If
                End If
            End If
        Else
            MsgBox(TextMsgNoDongle.Text, , TextMsgStatusOpen.Text)
        End If

        ReportErrors(ftStatus)
    End Function

    '   Reports all devices on the scan chain.
    Sub Scan()
        ' Queues a single read ending in RUN_TEST_IDLE, executes it, and lists the returned buffer
        ' as 4-byte words, one numbered line per word, stopping at the first zero word.
        Dim v32 As UInteger
        Dim i As Integer

        ftStatus = MyDll.JTAG_ClearCmdSequence()
        ftStatus = MyDll.JTAG_AddReadCmd(False, 64, TAP_state.RUN_TEST_IDLE)

        If ftStatus = FTC_SUCCESS Then
            ftStatus = MyDll.JTAG_ExecuteCmdSequence(ftHandle, ReadCmdSequenceDataBuffer, NumBytesReturned)
            ' Only 4 to 32 bytes in whole words are accepted; for example 8 bytes gives i = 0 and
            ' 1, read at offsets 0 and 4. Any other count leaves the previous list in the text
            ' box.
            If NumBytesReturned >= 4 And 0 = (NumBytesReturned And 3) And NumBytesReturned <= 32 Then
                TextBoxScanChain.Text = ""
                For i = 0 To CInt(NumBytesReturned \ 4 - 1)
                    v32 = myVal32(ReadCmdSequenceDataBuffer, CByte(i * 4))
                    If v32 = 0 Then
                        Exit For
                    End If
                    ' The line format matters: Delta checks that the text starts with "1 " and
                    ' looks at characters 7 to 9 to decide whether the target group is usable.
                    TextBoxScanChain.Text += (CStr(i + 1) & " " & myHex32(ReadCmdSequenceDataBuffer, CByte(i * 4)) & "  " & GetName(v32) & vbCrLf)
                Next
            End If
        End If
        Call ReportErrors(ftStatus)

        '       Do a quick housekeeping.
        Target_interface_module.AhbClearStickyError()
        ' Delta must run before the protection check below, since it recomputes
        ' GroupBoxTarget.Enabled from the new scan text.
        Delta()

        '       while we are at it, lets investigate the state of protection 
        If GroupBoxTarget.Enabled Then
            ' Setting Checked in code raises CheckedChanged, which updates the status text, but
            ' not Click, so the target's protection is not rewritten here.
            CheckBoxFlashProtectRead.Checked = OptWrite_IsReadProtected()
            ' A read-protected chip leaves the range group and the size button disabled.
            GroupBoxRange.Enabled = Not CheckBoxFlashProtectRead.Checked
            ButtonSize.Enabled = Not CheckBoxFlashProtectRead.Checked

            If Not CheckBoxFlashProtectRead.Checked Then
                Dim t As New ToolTip
                t.IsBalloon = True
                ' let's give different instructions for Read and Verify button help.
                If ButtonOpenFile.Enabled Then
                    t.Show(TextMsgDragToForm.Text, Me, New Point(CInt(Me.Width * 0.91), CInt(Me.Height * 0.77)), 11000)
                Else
                    t.Show(TextMsgDragToVerify.Text, Me, New Point(CInt(Me.Width * 0.87), CInt(Me.Height * 0.82)), 11000)
                End If

            End If
        End If

    End Sub

    '    wrapper for FtcJtag dll and Amontec Dongle Hardware. Disconnects from first dongle to Close the FtcJtag Driver
    Private Sub Disconnect()
        ' The handle is zeroed after closing, so a second Disconnect or Connect's handle test sees
        ' no open device.
        If (ftHandle <> 0) Then
            ftStatus = MyDll.JTAG_Close(CInt(ftHandle))
            ftHandle = 0
        End If
        ' Clearing the scan text makes the next Delta disable the target group and re-enable Scan.
        TextBoxScanChain.Text = ""
        LabelDeviceName.Text = TextMsgStatusClosed.Text
        Opened = False
    End Sub

    ''' <summary>
    ''' Closes the dongle, then stores the read and range fields; AutoStart is stored as soon as it
    ''' changes.
    ''' </summary>
    Private Sub MainForm_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Call Disconnect()
        My.Settings.ReadStart = TextBoxAddr.Text
        My.Settings.ReadBytes = CUInt(NumericUpDownBytes.Value)
        My.Settings.RangeStart = TextBoxRangeStart.Text
        My.Settings.RangeKb = CUInt(NumericUpDownRangeKb.Value)
    End Sub

    Private Sub ButtonScan_Click(sender As Object, e As EventArgs) Handles ButtonScan.Click
        If Opened Then
            Scan()
        End If
    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Disconnect()
    End Sub

    Private Sub ButtonReset_Click(sender As Object, e As EventArgs) Handles ButtonReset.Click
        ' The reset is only sent with an open handle, and the connection is dropped afterwards, so
        ' the user has to open and scan again.
        If (ftHandle <> 0) Then
            Call SRSTn()
            Disconnect()
        End If
    End Sub

    Private Sub ButtonTRSTn_Click(sender As Object, e As EventArgs) Handles ButtonTRSTn.Click
        Call TRSTn()
    End Sub

    Private Sub ButtonOpen_Click(sender As Object, e As EventArgs) Handles ButtonOpen.Click
        Opened = Connect()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Every tick re-derives control states and may start a pending flash operation through
        ' DoOperation.
        Delta()
    End Sub

    Private Sub ButtonAhbReadId_Click(sender As Object, e As EventArgs) Handles ButtonGetAhbId.Click
        Call AhbReadIdr(TextBoxAhbApId.Text)
    End Sub

    '       For inter-button state changes.
    Private Sub Delta()
        ' Derives states only from Opened, the device label, the scan text and ButtonGo, so it can
        ' be called as often as needed; the last step runs any pending operation.
        ButtonOpen.Enabled = Not Opened
        ButtonClose.Enabled = Opened
        GroupBoxScanChain.Enabled = Opened
        ' The extra group appears only when the device name contains the given text.
        GroupBoxAmontec.Visible = LabelDeviceName.Text.Contains("Amontec JTAGkey A")

        ' AndAlso makes the length test guard Substring(7, 3), which needs at least 10 characters;
        ' the inner And evaluates both sides, which is harmless once the length holds.
        GroupBoxTarget.Enabled = (TextBoxScanChain.Text.Length > 10 AndAlso _
                                   (TextBoxScanChain.Text.StartsWith("1 ") And _
                                      TextBoxScanChain.Text.Substring(7, 3).Contains("477")))
        ' Scanning is offered only while the list is empty, and the reboot-halt box only when open
        ' and scanned.
        ButtonScan.Enabled = (TextBoxScanChain.Text = "")
        CheckBoxRebootHalts.Enabled = Opened And (Not ButtonScan.Enabled)

        ' Nested IIf picks the first matching case: closed, open but not scanned, then halted or
        ' running if the AHB group is enabled, else the old text is kept. For example, Opened with
        ' an empty list gives the open text.
        StatusLabelGo.Text = CStr( _
        IIf(ButtonOpen.Enabled, TextMsgStatusClosed.Text, _
        IIf(ButtonScan.Enabled, TextMsgStatusOpen.Text, _
        IIf(GroupBoxAHB.Enabled, _
          IIf(ButtonGo.Enabled, TextMsgStatusHalted.Text, TextMsgStatusRunning.Text), StatusLabelGo.Text))))

        ' Erasing and programming are offered only while ButtonGo is enabled, that is, while
        ' UpdateRunningStatus found the core halted.
        ButtonErase.Enabled = ButtonGo.Enabled
        ButtonOpenFile.Enabled = ButtonGo.Enabled

        DoOperation()


    End Sub

    ' Host & Target Interface
    Private Sub ButtonRead_Click(sender As Object, e As EventArgs) Handles ButtonRead.Click
        StatusLabelProgress.Text = TextMsgReading.Text
        StatusProgressBar1.Value = 0
        ' Refresh repaints the status strip now, because the read below runs on the UI thread and
        ' nothing repaints until it returns.
        StatusStrip1.Refresh()

        ' Disabling the dongle group blocks other dongle commands during the read; it is
        ' re-enabled before the text is shown.
        GroupBoxDongle.Enabled = False
        TextBoxData.Text = ""
        ' Fixed buffer of 262145 words; AhbReadMemoryWords fills v from index 0.
        Dim v(262144) As UInteger
        Dim j As Integer
        Dim StartAddr As Long = unhex(TextBoxAddr.Text)
        My.Settings.ReadStart = TextBoxAddr.Text
        StatusProgressBar1.Value = 0

        ' Remainder bytes are dropped: 10 bytes reads 2 words.
        Dim NumWords As UInteger = CUInt(CLng(NumericUpDownBytes.Value) \ 4)
        My.Settings.ReadBytes = CUInt(NumericUpDownBytes.Value)

        StatusProgressBar1.Maximum = CInt(NumWords)
        Me.Cursor = Cursors.WaitCursor
        ' AbortBar lets the abort menu item stop the read; the list below is still built for all
        ' NumWords entries, and the status then reports the abort.
        AhbReadMemoryWords(StartAddr, CInt(NumWords), v, AbortBar, StatusProgressBar1)
        Me.Cursor = Cursors.Default
        Dim DataText As New StringBuilder("")
        For j = 0 To CInt(NumWords - 1)
            ' Four words per line, each line prefixed by its address. For example, StartAddr =
            ' &H08000000 and j = 4 gives 08000010.
            If (j Mod 4) = 0 Then
                If j <> 0 Then
                    DataText.Append(vbCrLf)
                End If
                DataText.Append(padhex32(Hex(StartAddr + (j * 4))) + ":")
            End If
            DataText.Append(padhex32(Hex(v(j))) + " ")
        Next
        GroupBoxDongle.Enabled = True
        TextBoxData.Text = DataText.ToString
        StatusLabelProgress.Text = CStr(IIf(AbortBar, TextMsgReadAborted.Text, TextMsgReadOK.Text))
    End Sub

    ' Host & Target Halt Interface
    Private Sub ButtonHalt_Click(sender As Object, e As EventArgs) Handles ButtonHalt.Click
        AhbHalt()
        UpdateRunningStatus()
    End Sub

    Private Sub ButtonGo_Click(sender As Object, e As EventArgs) Handles ButtonGo.Click
        Call AhbGo()
        UpdateRunningStatus()
    End Sub
    ''' <summary>
    ''' Reads the halt state once, sets Go and Halt as opposites, shows DHCSR as hex, then runs
    ''' Delta so the status text and the erase and program buttons follow.
    ''' </summary>
    Private Sub UpdateRunningStatus()
        ButtonGo.Enabled = AhbIshalted()
        ButtonHalt.Enabled = Not ButtonGo.Enabled
        TextBoxDhcsr.Text = padhex32(Hex(AhbReadDhcsr()))
        Delta()
    End Sub

    Private Sub CheckBoxRebootHalts_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxRebootHalts.CheckedChanged
        ' Takes effect at the next system reset: the core then halts on its reset vector, or runs.
        If CheckBoxRebootHalts.Checked Then
            AhbHaltOnResetVector()
        Else
            AhbGoOnResetVector()
        End If
    End Sub

    Private Sub ButtonSize_Click(sender As Object, e As EventArgs) Handles ButtonSize.Click
        ' Capacity is in bytes; integer division shows whole KB, so 131072 gives 128.
        TextBoxFlashCapacity.Text = (FlashWrite_Capacity() \ 1024).ToString
    End Sub

    ' Host & Target Reset Interface
    Private Sub GroupBoxTarget_EnabledChanged(sender As Object, e As EventArgs) Handles GroupBoxTarget.EnabledChanged
        ' Runs when Delta enables the group; UpdateRunningStatus calls Delta again, which sets the
        ' same value and so raises no further event.
        If GroupBoxTarget.Enabled Then
            Call UpdateRunningStatus()
        End If
    End Sub

    Private Sub ButtonDhcsr_Click(sender As Object, e As EventArgs) Handles ButtonDhcsr.Click
        Call UpdateRunningStatus()
    End Sub

    '       eventually finalize the Save or Verify operations
    Private Sub ButtonSaveAs_Click(sender As Object, e As EventArgs) Handles ButtonSaveAs.Click
        ' ShowDialog returns after FileOk has set Operation; the save itself starts on a later
        ' timer tick.
        SaveFileDialog1.ShowDialog()
    End Sub

    '       put up the window so the user can choose a filename (and perhaps overwrite one)
    Private Sub SaveFileDialog1_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        '       marks the operation active so it can be performed in the timer.
        Operation = operations.SaveFlash
    End Sub

    '       once filename is chosen, SaveFlash(filename)
    '           reads flash range from the target and saves it to a file on the PC.
    Private Sub SaveFlash(ByVal filename As String)
        ' before starting another operation, most code idles the operation.
        Operation = operations.Idle
        '       startpoint from textbox, readlength from nupdown.....
        Dim sp As Long = unhex(TextBoxRangeStart.Text)
        ' Words to read from the KB range, so 64 KB gives 16384 words; zero, or more than 2097152
        ' words (8 MB), is refused.
        Dim NumWords As UInteger = CUInt(CLng(NumericUpDownRangeKb.Value * 1024) \ 4)
        If (0UI = NumWords) Or (NumWords > 2097152) Then
            MsgBox(TextMsgBadFlashSize.Text)
            Exit Sub

        ElseIf NumWords > (FlashWrite_Capacity() \ 4) Then
            '    allow ppl to read more data than the flash has.
            ' it might be ram or some accessible peripheral...
            If MsgBoxResult.Cancel = MsgBox(TextMsgFlashSizeExceeded.Text, MsgBoxStyle.OkCancel) Then
                Exit Sub
            End If
        Else
            '   try to catch cases of address/Size combos reaching outside of flash.
            Dim r As Long = (sp + (NumWords * 4))
            ' Without a prompt, the range must fit within the capacity counted from 0 or from
            ' &H8000000. With a 65536-byte flash, start &H8000000 and 64 KB gives r = &H8010000,
            ' which is accepted; start &H8008000 with 64 KB is not.
            If Not (((0 <= sp) And (r <= (FlashWrite_Capacity()))) Or ((&H8000000 <= sp) And (r <= (&H8000000 + FlashWrite_Capacity())))) Then

                If MsgBoxResult.Cancel = MsgBox(TextMsgRangeOutsideFlash.Text, MsgBoxStyle.OkCancel) Then
                    Exit Sub
                End If
            End If
        End If


        Me.Refresh()
        GroupBoxDongle.Enabled = False
        ' NumWords + 1 elements; only the first NumWords are written to the file.
        Dim Fl(CInt(NumWords)) As UInteger
        StatusProgressBar1.Maximum = CInt(NumWords)
        StatusLabelProgress.Text = TextMsgSaving.Text
        StatusProgressBar1.Value = 0
        StatusStrip1.Refresh()

        Me.Cursor = Cursors.WaitCursor
        AhbReadMemoryWords(sp, CInt(NumWords), Fl, AbortBar, StatusProgressBar1)
        Me.Cursor = Cursors.Default

        '       Here is the meat.. actually save the data.
        Dim Saved As Boolean = True
        If Not AbortBar Then
            ' Each word is stored low byte first: &H12345678 becomes 78 56 34 12, so the file
            ' holds NumWords * 4 bytes.
            Dim buf(CInt(((NumWords * 4) - 1))) As Byte
            Dim jl As Integer
            For jl = 0 To CInt((NumWords) - 1)
                buf(jl * 4 + 0) = CByte(Fl(jl) And &HFFUI)
                buf(jl * 4 + 1) = CByte((Fl(jl) \ 256) And &HFFUI)
                buf(jl * 4 + 2) = CByte((Fl(jl) \ 65536) And &HFFUI)
                buf(jl * 4 + 3) = CByte((Fl(jl) \ 16777216) And &HFFUI)
            Next
            Try
                ' False replaces any existing file rather than appending to it.
                My.Computer.FileSystem.WriteAllBytes(filename, buf, False)
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                MsgBox(TextMsgUnableToWrite.Text + filename)
                Saved = False
            End Try
        End If

        GroupBoxDongle.Enabled = True
        ' Abort takes precedence; Saved stays True after an abort but is not used then.
        StatusLabelProgress.Text = CStr(IIf(AbortBar, TextMsgSaveAborted.Text, IIf(Saved, TextMsgSavedOK.Text, TextMsgSaveFail.Text)))
    End Sub

    '       once filename is chosen, VerifyFlash(filename)
    '           compares the file with the flash range on the target, as many words as WriteFlash programs.
    Private Sub VerifyFlash(ByVal filename As String)
        ' Operation is reset before anything can return, so the verify runs only once per request.
        Operation = operations.Idle
        Dim b() As Byte = Nothing
        Dim NumBytes As UInteger
        ' No more of the file than the range holds, counted in words as FlashWrite_File counts them.
        If Not LoadFile(filename, b, CUInt(NumericUpDownRangeKb.Value * 1024), NumBytes) Then Exit Sub
        ' Rounded up to whole words, so 10 bytes gives 3 words.
        Dim NumWords As UInteger = (NumBytes + 3UI) \ 4UI
        Dim Fl(CInt(NumWords)) As UInteger

        Me.Refresh()
        StatusProgressBar1.Maximum = CInt(NumWords)
        StatusLabelProgress.Text = TextMsgVerifying.Text
        StatusProgressBar1.Value = 0
        StatusStrip1.Refresh()
        GroupBoxDongle.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        ' The file bytes and name are passed along; Same is True only when the returned value
        ' equals UInt32.MaxValue.
        Dim Same As Boolean = (UInt32.MaxValue = AhbReadVerifyWords(unhex(TextBoxRangeStart.Text), CInt(NumWords), Fl, AbortBar, b, filename, StatusProgressBar1))
        Me.Cursor = Cursors.Default
        GroupBoxDongle.Enabled = True
        StatusLabelProgress.Text = CStr(IIf(AbortBar, TextMsgVerifyAborted.Text, IIf(Same, TextMsgVerifiedOK.Text, TextMsgVerifyFail.Text)))
    End Sub

    ''' <summary>
    ''' Called from Delta on each tick; each chosen routine sets Operation back to Idle itself, so
    ''' each request runs once, using the filename left in its dialog.
    ''' </summary>
    Private Sub DoOperation()
        Select Case Operation
            Case operations.WriteFlash
                WriteFlash(OpenFileDialog1.FileName)
            Case operations.SaveFlash
                SaveFlash(SaveFileDialog1.FileName)
            Case operations.VerifyFlash
                VerifyFlash(OpenFileDialogVerify.FileName)
            Case Else
        End Select
    End Sub

    Private Sub ButtonProgramFile_Click(sender As Object, e As EventArgs) Handles ButtonOpenFile.Click
        ' strong warn and confirm to erase first if needed.

        Dim FirstWord As UInteger = 0
        ' Any first word other than &HFFFFFFFF at the range start needs confirmation before the
        ' file can be chosen.
        AhbReadMemoryWord(CUInt(unhex(TextBoxRangeStart.Text)), FirstWord)
        If &HFFFFFFFFUI <> FirstWord Then
            If MsgBoxResult.Cancel = MsgBox(TextMsgWarnFirstWordNotErased.Text, MsgBoxStyle.OkCancel) Then

                Exit Sub
            End If
        End If

        OpenFileDialog1.ShowDialog()
    End Sub


    '       the timer handler gets control after the file is opened.
    Private Sub OpenFileDialog1_FileOk(sender As Object, e As ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk

        Operation = operations.WriteFlash
    End Sub

    ''' <summary>
    ''' Programs at most the range size from the file: a 200000-byte file with a 128 KB range
    ''' programs 131072 bytes.
    ''' </summary>
    Private Sub WriteFlash(ByVal filename As String)
        ' before starting a new operation it is convenient (when not assuming some other order) to idle the 'operation' setting.
        Operation = operations.Idle
        Dim DiskFileLengthBytes As UInteger
        Dim DiskFile As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(filename)
        DiskFileLengthBytes = CUInt(DiskFile.Length)
        ' for now, let's not write over any other part of the flash... 
        Dim RangeProgramByteCapacity As UInteger = CType(NumericUpDownRangeKb.Value * 1024, UInteger)
        Dim Msg1 As String
        Dim Msg2 As String
        If RangeProgramByteCapacity < DiskFileLengthBytes Then
            DiskFileLengthBytes = RangeProgramByteCapacity
        End If
        ' After clamping, an empty file or one over 1048576 bytes (2 * 512 KB) is refused, naming
        ' the file.
        If 0UI = DiskFileLengthBytes Or DiskFileLengthBytes > (2UI * 512 * 1024) Then
            MsgBox(TextMsgCantProgramBadFile.Text + DiskFile.Name)
            Exit Sub
        End If

        ' The confirmation shows the clamped byte count, not the file size.
        Msg1 = TextMsgProgramTheFirst.Text + DiskFileLengthBytes.ToString()
        Msg2 = TextMsgProg_bytesToFlash.Text

        If MsgBoxResult.Cancel = MsgBox(Msg1 + vbCrLf + vbCrLf + Msg2, MsgBoxStyle.OkCancel) Then
            Exit Sub
        End If

        Me.Refresh()
        StatusLabelProgress.Text = TextMsgProgramming.Text
        StatusProgressBar1.Value = 0
        StatusStrip1.Refresh()
        GroupBoxDongle.Enabled = False
        Me.Cursor = Cursors.WaitCursor

        ' FlashWrite_File receives the clamped length and the range start, so VerifyFlash, which
        ' clamps to the same range, compares the same words.
        Dim Written As Boolean = FlashWrite_File(filename, AbortBar, CUInt(unhex(TextBoxRangeStart.Text)), DiskFileLengthBytes, StatusProgressBar1)

        Me.Cursor = Cursors.Default
        GroupBoxDongle.Enabled = True
        StatusLabelProgress.Text = CStr(IIf(AbortBar, TextMsgProgrammingAborted.Text, IIf(Written, TextMsgProgrammedOK.Text, TextMsgProgramFail.Text)))
    End Sub

    Private Sub ButtonErase_Click(sender As Object, e As EventArgs) Handles ButtonErase.Click
        ' Start and size come from the range fields; the confirmation below is asked before
        ' anything is erased.
        Dim RangeAddressStart As UInteger = CUInt(unhex(TextBoxRangeStart.Text))
        ' CUShort below limits it to 65535.
        Dim RangeKb As UInteger = CUInt(NumericUpDownRangeKb.Value)

        If (MsgBox(TextMsgEraseRange.Text, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel) Then
            Exit Sub
        End If

        Me.Refresh()
        StatusLabelProgress.Text = TextMsgErasing.Text
        StatusProgressBar1.Value = 0
        StatusStrip1.Refresh()
        GroupBoxDongle.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Dim Erased As Boolean = FlashWrite_EraseRange(RangeAddressStart, CUShort(RangeKb), AbortBar, StatusProgressBar1)
        Me.Cursor = Cursors.Default
        GroupBoxDongle.Enabled = True
        StatusLabelProgress.Text = CStr(IIf(AbortBar, TextMsgEraseAborted.Text, IIf(Erased, TextMsgErasedOK.Text, TextMsgEraseFail.Text)))
    End Sub

    Private Sub ButtonBlankCheck_Click(sender As Object, e As EventArgs) Handles ButtonBlankCheck.Click
        Dim RangeAddressStart As UInteger = CUInt(unhex(TextBoxRangeStart.Text))
        ' Checks NumWords words from the range start, so 16 KB gives 4096; Fl gets one spare
        ' element.
        Dim NumWords As Integer = CInt(NumericUpDownRangeKb.Value * 1024 \ 4)
        Dim Fl(NumWords) As UInteger

        Me.Refresh()
        StatusLabelProgress.Text = TextMsgBlankChecking.Text
        StatusProgressBar1.Maximum = NumWords
        StatusProgressBar1.Value = 0
        StatusStrip1.Refresh()
        GroupBoxDongle.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        ' Blank is True only when the check returns UInt32.MaxValue.
        Dim Blank As Boolean = (UInt32.MaxValue = AhbReadCheckWords(RangeAddressStart, NumWords, Fl, AbortBar, StatusProgressBar1))
        Me.Cursor = Cursors.Default
        GroupBoxDongle.Enabled = True
        StatusLabelProgress.Text = CStr(IIf(AbortBar, TextMsgBlankCheckAborted.Text, IIf(Blank, TextMsgBlankCheckOK.Text, TextMsgBlankCheckFail.Text)))
    End Sub

    Private Sub CheckBoxRangeAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxRangeAll.CheckedChanged
        If CheckBoxRangeAll.Checked Then
            ' Selects the whole flash from &H8000000, with the KB count from the read capacity;
            ' unchecking keeps the values but lets them be edited.
            TextBoxRangeStart.Text = "08000000"
            NumericUpDownRangeKb.Value = FlashWrite_Capacity() \ 1024
        End If
        ' sender is the check box; the fields stay locked while the whole flash is selected.
        TextBoxRangeStart.Enabled = Not sender.checked
        NumericUpDownRangeKb.Enabled = Not sender.checked
    End Sub

    Private Sub AbortStatusMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AbortStatusMenuItem.Click
        ' Only sets the flag; the running read, erase, program or verify routine receives AbortBar
        ' and stops on it.
        AbortBar = True
    End Sub

    Private Sub ButtonFlashSr_Click(sender As System.Object, e As System.EventArgs) Handles ButtonFlashSr.Click
        Dim flag32 As UInteger = 0
        AhbReadMemoryWord(Flash_SR, flag32)
        TextBoxFlashSr.Text = padhex32(Hex(flag32))
    End Sub

    Private Sub ButtonResetDp_Click(sender As Object, e As EventArgs) Handles ButtonResetDp.Click
        AhbClearStickyError()
    End Sub

    Private Sub ButtonDpStatus_Click(sender As Object, e As EventArgs) Handles ButtonDpStatus.Click
        TextBoxDpStatus.Text = padhex32(Hex(AhbReadDpStat()))
    End Sub

    Private Sub ButtonApStatus_Click(sender As Object, e As EventArgs) Handles ButtonApStatus.Click
        TextBoxApStatus.Text = padhex32(Hex(AhbReadApStat()))
    End Sub

    Private Sub HelpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpToolStripMenuItem.Click
    End Sub

    Private Sub ButtonVerify_Click(sender As Object, e As EventArgs) Handles ButtonVerify.Click
        OpenFileDialogVerify.ShowDialog()
        ' the chosen filename is read from the FileName property, and the verify starts on return
    End Sub

    Private Sub OpenFileDialogVerify_FileOk(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialogVerify.FileOk
        Operation = operations.VerifyFlash
    End Sub

    '       a .bin file dragged onto the window is programmed, one dragged onto Verify is verified.
    Private Sub MainForm_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter, ButtonVerify.DragEnter
        ' Only file drops are accepted, with Copy as the effect shown.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub MainForm_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop, ButtonVerify.DragDrop
        Dim Files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        ' Exactly one .bin file is accepted; the extension test ignores case.
        If Files.Length <> 1 Then
            MsgBox(TextMsgNotASingleFile.Text)
        ElseIf Not Files(0).ToLower.EndsWith(".bin") Then
            MsgBox(TextMsgOnlyDropBinFiles.Text)
        ElseIf sender Is ButtonVerify Then
            OpenFileDialogVerify.FileName = Files(0)
            Operation = operations.VerifyFlash
        ElseIf ButtonOpenFile.Enabled Then
            OpenFileDialog1.FileName = Files(0)
            Operation = operations.WriteFlash
        End If
    End Sub

    Private Sub CheckBoxFlashProtectRead_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxFlashProtectRead.CheckedChanged
        ' Runs for user clicks and for code assignments such as Scan's.
        StatusLabelProgress.Text = CStr(IIf(CheckBoxFlashProtectRead.Checked, TextMsgFlashIsReadProt.Text, TextMsgFlashIsReadable.Text))
    End Sub

    '       the user's own change: sets the target's read protection to what the box now shows.
    Private Sub CheckBoxFlashProtectRead_Click(sender As Object, e As EventArgs) Handles CheckBoxFlashProtectRead.Click
        ' Click fires after the box has toggled, so Checked already holds the state the user asked
        ' for.
        Me.Cursor = Cursors.WaitCursor
        FlashWrite_Unlock()
        ' Erased option bytes (RDP = FF) protect the flash; RDP = A5 unprotects it, and erasing the
        ' option bytes of a protected chip erases the whole flash.
        Dim Done As Boolean = OptWrite_EraseBlock()
        ' Only when unprotecting is the half-word at &H1FFFF800 programmed, framed by OptWrite_Pg
        ' on and off.
        If Done And Not CheckBoxFlashProtectRead.Checked Then
            OptWrite_Pg(True)
            AhbWriteMemory1HalfWord(&H1FFFF800UI, &HA5UI)
            OptWrite_Pg(False)
        End If
        ' The flash is locked again whether or not the erase succeeded.
        FlashWrite_Lock()
        Me.Cursor = Cursors.Default
        If Done Then
            MsgBox(TextBoxRepowerTarget.Text)
        Else
            MsgBox(TextMsgFlashIsReadProtUnable.Text)
            ' On failure the box is flipped back; this raises CheckedChanged only, not Click, so
            ' no second attempt starts.
            CheckBoxFlashProtectRead.Checked = Not CheckBoxFlashProtectRead.Checked
        End If
    End Sub

    Private Sub CheckBoxAutoStart_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxAutoStart.CheckedChanged
        My.Settings.AutoStart = CheckBoxAutoStart.Checked
    End Sub

    '       each Help item opens its PDF document, from the program's folder, in the system's viewer.
    Private Sub HelpDocument_Click(sender As Object, e As EventArgs) Handles UserGuideToolStripMenuItem.Click, HowItWorksToolStripMenuItem1.Click, JTAGDeviceInstallationToolStripMenuItem.Click
        ' Any sender other than the first two menu items gets the installation document.
        Dim Document As String = CStr(IIf(sender Is UserGuideToolStripMenuItem, "UserGuide.pdf", IIf(sender Is HowItWorksToolStripMenuItem1, "HowItWorks.pdf", "JtagDeviceInstallation.pdf")))
        Dim FullName As String = Path.Combine(My.Application.Info.DirectoryPath, Document)
        ' Any exception from the start is swallowed and falls through to the message, the same as
        ' a missing file; only a successful start leaves through Exit Sub.
        Try
            If File.Exists(FullName) Then
                ' Mono's shell execute opens no document, so on Unix the desktop's opener is asked.
                If Environment.OSVersion.Platform = PlatformID.Unix Then
                    Process.Start("xdg-open", """" & FullName & """")
                Else
                    Process.Start(FullName)
                End If
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        MsgBox(TextMsgCantOpenPdf.Text & Document)
    End Sub

End Class
