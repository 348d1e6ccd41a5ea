''' <summary>
''' Read protection through MainForm's own box: each test leaves the target unprotected.
''' </summary>
Public Class ReadProtectionTests
    ''' <summary>Clicks the box, resets the target and opens and scans again.</summary>
    Private Shared Sub ChangeAndReset(form As MainForm)
        ' Each click shows one box asking for the target to be repowered. The change is seen only
        ' after Reset, which closes the adapter, and a new Open and Scan.
        Gui.Click(form.CheckBoxFlashProtectRead)
        Assert.Equal(form.TextBoxRepowerTarget.Text, Gui.Messages.Last())
        Gui.Click(form.ButtonReset)
        Gui.OpenAndScan(form)
    End Sub

    <Fact>
    Sub Protect_MakesTheFlashUnreadableAfterAReset()
        Gui.WithMainForm(Sub(form)
                             Gui.OpenAndScan(form)
                             ChangeAndReset(form)
                             Assert.True(form.CheckBoxFlashProtectRead.Checked)
                             ' Once protected and reset, the box shows checked, the range group is
                             ' locked and the status shows the read-protected text.
                             Assert.False(form.GroupBoxRange.Enabled)
                             Assert.Equal(form.TextMsgFlashIsReadProt.Text, form.StatusLabelProgress.Text)
                             Gui.Messages.Clear()
                             Gui.Read(form, "08000000", 16)
                             ' A read at the flash start is then refused like an address outside
                             ' the map.
                             Assert.Equal(New String() {form.TextMsgIllegalAddr.Text}, Gui.Messages.ToArray())
                             ' Removes the protection again before the window closes.
                             ChangeAndReset(form)
                         End Sub)
    End Sub

    <Fact>
    Sub Unprotect_ErasesTheFlashAndMakesItReadable()
        Dim file As String = Gui.BinFile(64, 5)
        Gui.WithMainForm(Sub(form)
                             Gui.OpenAndScan(form, halt:=True)
                             form.TextBoxRangeStart.Text = "08000000"
                             form.NumericUpDownRangeKb.Value = 1
                             Gui.Click(form.ButtonErase)
                             ' 64 bytes are programmed first, so the blank check at the end shows
                             ' that removing the protection erased them.
                             Gui.ChooseFile(form.OpenFileDialog1, file)
                             ChangeAndReset(form)
                             ChangeAndReset(form)
                             Assert.False(form.CheckBoxFlashProtectRead.Checked)
                             Assert.True(form.GroupBoxRange.Enabled)
                             Gui.Click(form.ButtonBlankCheck)
                             Assert.Equal("Range is blank.", form.StatusLabelProgress.Text)
                         End Sub)
    End Sub
End Class
