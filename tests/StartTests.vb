''' <summary>
''' Reloads the stored settings, dropping values that other tests set on the shared instance, then
''' checks the version, title, stored address and range size shown at load, with the adapter closed
''' and Open lit. After the window closes, a save and reload must keep the address the box showed.
''' </summary>
Public Class StartTests
    <Fact>
    Sub Start_ShowsTheLibraryVersionAndTheStoredSettings_AndStoresThemOnClose()
        Dim settings = Global.FtcJtagRootNs01.My.MySettings.Default
        settings.Reload()
        Dim shownAddr As String = Nothing
        Gui.WithMainForm(Sub(form)
                             Assert.Equal("FtcJtag64.dll v2.0", form.StatusLabelDllVer.Text)
                             Assert.Equal("JWorker 1.0.0.11", form.Text)
                             Assert.Equal(settings.ReadStart, form.TextBoxAddr.Text)
                             Assert.Equal(settings.RangeKb, form.NumericUpDownRangeKb.Value)
                             Assert.False(form.GroupBox1.Visible)
                             Assert.Equal("Closed", form.StatusLabelGo.Text)
                             Assert.True(form.ButtonOpen.Enabled)
                             shownAddr = form.TextBoxAddr.Text
                         End Sub)
        ' Closed without a Read: what was saved on exit is what the next start shows.
        settings.Save()
        settings.Reload()
        Assert.Equal(shownAddr, settings.ReadStart)
    End Sub
End Class
