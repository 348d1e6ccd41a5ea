''' <summary>
''' The adapter and target jobs of MainForm, through its own controls, with the stand-in loaded.
''' </summary>
Public Class AdapterTests
    ''' <summary>
    ''' After Open, the device label starts with the adapter's name, and Open stays greyed until
    ''' Close. After Close, the label reads Closed.
    ''' </summary>
    <Fact>
    Sub Open_ShowsTheAdapterAndClose_ClosesIt()
        Gui.WithMainForm(Sub(form)
                             Gui.Click(form.ButtonOpen)
                             Assert.StartsWith("Amontec JTAGkey A", form.LabelDeviceName.Text)
                             Assert.True(form.GroupBoxAmontec.Visible)
                             Assert.False(form.ButtonOpen.Enabled)
                             Assert.Equal("Open", form.StatusLabelGo.Text)
                             Gui.Click(form.ButtonClose)
                             Assert.Equal("Closed", form.LabelDeviceName.Text)
                             Assert.True(form.ButtonOpen.Enabled)
                             Assert.Equal("Closed", form.StatusLabelGo.Text)
                         End Sub)
    End Sub

    <Fact>
    Sub Scan_ListsTheChainAndLightsTheTarget()
        Gui.WithMainForm(Sub(form)
                             Gui.OpenAndScan(form)
                             ' Each chain line is the position, the eight-digit ID code and a
                             ' description, and every line, the last one too, ends with CrLf.
                             Assert.Equal("1 3BA00477  Dbg-TAP(ARM Cortex M3 r1p1 rel0)" & vbCrLf &
                                          "2 16410041  BSc-TAP(STM32F10xxx)MD revBZY" & vbCrLf, form.TextBoxScanChain.Text)
                             Assert.True(form.GroupBoxTarget.Enabled)
                             ' Scan alone leaves the core running, and an unprotected target
                             ' leaves the read-protect box cleared.
                             Assert.Equal("Running", form.StatusLabelGo.Text)
                             Assert.False(form.CheckBoxFlashProtectRead.Checked)
                         End Sub)
    End Sub

    <Fact>
    Sub ResetTarget_RestartsTheCoreAndClosesTheAdapter()
        Gui.WithMainForm(Sub(form)
                             Gui.OpenAndScan(form, halt:=True)
                             ' Reset closes the adapter, so the core's state is seen only after
                             ' opening and scanning again, when it shows running although it was
                             ' halted before.
                             Gui.Click(form.ButtonReset)
                             Assert.Equal("Closed", form.LabelDeviceName.Text)
                             Gui.OpenAndScan(form)
                             Assert.Equal("Running", form.StatusLabelGo.Text)
                         End Sub)
    End Sub

    <Fact>
    Sub ResetJtag_PutsTheTapsBackOnTheirIdCodes()
        Gui.WithMainForm(Sub(form)
                             Gui.OpenAndScan(form, halt:=True)
                             Gui.Click(form.ButtonTRSTn)
                             ' Scan is called on the form directly rather than through its button,
                             ' and the first TAP's ID code is expected back at position 1 after
                             ' the JTAG reset.
                             form.Scan()
                             Assert.StartsWith("1 3BA00477", form.TextBoxScanChain.Text)
                         End Sub)
    End Sub

    <Fact>
    Sub GetId_ShowsTheAccessPortId()
        Gui.WithMainForm(Sub(form)
                             Gui.OpenAndScan(form)
                             Gui.Click(form.ButtonGetAhbId)
                             ' The text begins with a space before the ID code.
                             Assert.Equal(" 14770011  Rev1 ARMid MemClass M3-core AMBA-AHB", form.TextBoxAhbApId.Text)
                         End Sub)
    End Sub

    <Fact>
    Sub HaltAndGo_SwitchTheRunStateAndDhcsr()
        Gui.WithMainForm(Sub(form)
                             Gui.OpenAndScan(form, halt:=True)
                             ' Halting is expected to leave this exact DHCSR value, with Go, Erase
                             ' and Open File all lit.
                             Assert.Equal("00020003", form.TextBoxDhcsr.Text)
                             Assert.True(form.ButtonGo.Enabled And form.ButtonErase.Enabled And form.ButtonOpenFile.Enabled)
                             Assert.Equal("Halted", form.StatusLabelGo.Text)
                             Gui.Click(form.ButtonGo)
                             ' DHCSR is read again through its button after Go; while running,
                             ' Halt is lit and Erase is not.
                             Gui.Click(form.ButtonDhcsr)
                             Assert.Equal("00000001", form.TextBoxDhcsr.Text)
                             Assert.True(form.ButtonHalt.Enabled)
                             Assert.False(form.ButtonErase.Enabled)
                             Assert.Equal("Running", form.StatusLabelGo.Text)
                         End Sub)
    End Sub

    <Fact>
    Sub FlashSrAndSize_ShowTheFlashRegisters()
        Gui.WithMainForm(Sub(form)
                             Gui.OpenAndScan(form)
                             Gui.Click(form.ButtonSize)
                             ' Capacity is shown as decimal kilobytes; 64 is also the size that
                             ' the All box puts in the range size box.
                             Assert.Equal("64", form.TextBoxFlashCapacity.Text)
                             Gui.Click(form.ButtonFlashSr)
                             ' Only the form is fixed: eight upper-case hex digits whose last is
                             ' even, so the lowest bit must be clear while the others may vary.
                             Assert.Matches("^[0-9A-F]{7}[02468ACE]$", form.TextBoxFlashSr.Text)
                         End Sub)
    End Sub

    <Fact>
    Sub Read_ShowsFourWordsALineAndStoresTheRequest()
        Gui.WithMainForm(Sub(form)
                             Gui.OpenAndScan(form)
                             ' A word written straight to target memory at 0x20000010 gives the
                             ' second line a known value.
                             AhbWriteMemoryWord(&H20000010UI, &H11223344UI)
                             ' 22 bytes are shown as whole words, 22 / 4 = 5: four on the first
                             ' line and one on the second. Each word ends with a space, and the
                             ' lines are joined by CrLf with none after the last, so Split gives
                             ' two parts.
                             Dim text As String = Gui.Read(form, "20000000", 22)
                             Dim lines() As String = Split(text, vbCrLf)
                             Assert.Equal(2, lines.Length)
                             Assert.Matches("^20000000:([0-9A-F]{8} ){4}$", lines(0))
                             Assert.Equal("20000010:11223344 ", lines(1))
                             Assert.Equal("Read done.", form.StatusLabelProgress.Text)
                             ' The address and byte count are in the shared settings while the
                             ' window is still open, before any exit.
                             Assert.Equal("20000000", Global.FtcJtagRootNs01.My.MySettings.Default.ReadStart)
                             Assert.Equal(22UI, Global.FtcJtagRootNs01.My.MySettings.Default.ReadBytes)
                         End Sub)
    End Sub

    <Fact>
    Sub Read_OutsideTheMap_SaysSoAndAFailedAccessLeavesAStickyErrorUntilResetDp()
        Gui.WithMainForm(Sub(form)
                             Gui.OpenAndScan(form)
                             Gui.Read(form, "60000000", 16)
                             ' The form refuses the address with one message, and the DP status
                             ' shown next is unchanged. The direct read that follows makes a
                             ' failed access, and the status stays changed until Reset DP.
                             Assert.Equal(New String() {form.TextMsgIllegalAddr.Text}, Gui.Messages.ToArray())
                             Gui.Click(form.ButtonDpStatus)
                             Assert.Equal("FC000000", form.TextBoxDpStatus.Text)
                             AhbReadMemoryWord(&H60000000UI, 0)
                             Gui.Click(form.ButtonDpStatus)
                             Assert.Equal("FC000020", form.TextBoxDpStatus.Text)
                             Gui.Click(form.ButtonResetDp)
                             Gui.Click(form.ButtonDpStatus)
                             Assert.Equal("FC000000", form.TextBoxDpStatus.Text)
                             Gui.Click(form.ButtonApStatus)
                             Assert.Equal("A3000062", form.TextBoxApStatus.Text)
                         End Sub)
    End Sub

    <Fact>
    Sub Abort_StopsALongRead()
        Gui.WithMainForm(Sub(form)
                             Gui.OpenAndScan(form)
                             ' A 1 ms timer stops itself on its first tick, so the abort is raised
                             ' once. It invokes the menu item's OnClick as a click would, while
                             ' the long Read is under way.
                             Dim abort As New Timer With {.Interval = 1}
                             AddHandler abort.Tick, Sub()
                                                        abort.Stop()
                                                        Gui.Invoke(form.AbortStatusMenuItem, "OnClick", EventArgs.Empty)
                                                    End Sub
                             abort.Start()
                             Gui.Read(form, "08000000", 65536)
                             Assert.Equal("Read aborted.", form.StatusLabelProgress.Text)
                             ' The listing still reaches 0x0800FFF0, the last line of the
                             ' 65536-byte request, with zero words there.
                             Assert.EndsWith("0800FFF0:00000000 00000000 00000000 00000000 ", form.TextBoxData.Text)
                         End Sub)
    End Sub

    <Fact>
    Sub RebootHalts_HaltsTheCoreAfterAResetUntilCleared()
        Gui.WithMainForm(Sub(form)
                             Gui.OpenAndScan(form)
                             ' With the box checked, the core comes up halted after Reset and a
                             ' new Open and Scan. The second click clears it, after which a reset
                             ' leaves the core running.
                             Gui.Click(form.CheckBoxRebootHalts)
                             Gui.Click(form.ButtonReset)
                             Gui.OpenAndScan(form)
                             Assert.Equal("Halted", form.StatusLabelGo.Text)
                             Gui.Click(form.CheckBoxRebootHalts)
                             Gui.Click(form.ButtonReset)
                             Gui.OpenAndScan(form)
                             Assert.Equal("Running", form.StatusLabelGo.Text)
                         End Sub)
    End Sub
End Class
