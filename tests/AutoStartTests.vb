''' <summary>
''' Setting AutoStart on the shared settings before the window is made lets its load open the
''' adapter, scan, read the access port ID, halt and show the flash size with no clicks.
''' </summary>
Public Class AutoStartTests
    <Fact>
    Sub AutoStart_OpensScansReadsTheIdHaltsAndShowsTheSize()
        Dim settings = Global.FtcJtagRootNs01.My.MySettings.Default
        settings.AutoStart = True
        Gui.WithMainForm(Sub(form)
                             Assert.True(form.CheckBoxAutoStart.Checked)
                             Assert.StartsWith("Amontec JTAGkey A", form.LabelDeviceName.Text)
                             Assert.StartsWith("1 3BA00477", form.TextBoxScanChain.Text)
                             Assert.StartsWith(" 14770011", form.TextBoxAhbApId.Text)
                             Assert.Equal("Halted", form.StatusLabelGo.Text)
                             Assert.Equal("64", form.TextBoxFlashCapacity.Text)
                             Gui.Click(form.CheckBoxAutoStart)
                         End Sub)
        ' Clearing the box during the run writes False back to the same shared instance.
        Assert.False(settings.AutoStart)
    End Sub
End Class
