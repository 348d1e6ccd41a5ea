''' <summary>
''' The flash range jobs of MainForm, with files that the tests make; the file dialogs are stood
''' for by their FileName and FileOk, and the window's timer starts the operation.
''' </summary>
Public Class FlashRangeTests
    ''' <summary>Opens, scans and halts, sets the range, and erases it (OK to the question).</summary>
    Private Shared Sub Prepare(form As MainForm, Optional start As String = "08000000", Optional kb As Integer = 2)
        ' Erase is not lit while the core runs, so Prepare halts first. The erase question gets OK
        ' because no answer is queued, and Messages is cleared so each test counts only its own
        ' boxes.
        Gui.OpenAndScan(form, halt:=True)
        form.TextBoxRangeStart.Text = start
        form.NumericUpDownRangeKb.Value = kb
        Gui.Click(form.ButtonErase)
        Assert.Equal("Erased.", form.StatusLabelProgress.Text)
        Gui.Messages.Clear()
    End Sub

    Private Shared Sub Program(form As MainForm, file As String)
        ' Raising FileOk on OpenFileDialog1 starts programming as an OK in the dialog would; the
        ' status is checked after the pumping that ChooseFile does.
        Gui.ChooseFile(form.OpenFileDialog1, file)
        Assert.Equal("Programmed.", form.StatusLabelProgress.Text)
    End Sub

    <Fact>
    Sub Program_WritesTheFileAtTheRangeStart()
        ' 1031 bytes with seed 1: byte i holds (1 + i) And &HFF, so 01, 02, 03 and so on.
        Dim file As String = Gui.BinFile(1031, 1)
        Gui.WithMainForm(Sub(form)
                             Prepare(form)
                             Program(form, file)
                             ' All 1031 bytes fit the 2048-byte range. The count, a blank line and
                             ' the programming text come as one message.
                             Assert.Equal("Bytes of the file that fit the range: 1031" & vbCrLf & vbCrLf & form.TextMsgProg_bytesToFlash.Text, Gui.Messages.Single())
                             Dim text As String = Gui.Read(form, "08000400", 16)
                             ' Offset 0x400 holds the bytes (1 + 1024) And &HFF = 01 up to 07. As
                             ' little-endian words that is 04030201, then 05, 06, 07 with one FF,
                             ' FF070605, so the odd tail is programmed and the byte after it stays
                             ' erased.
                             Assert.Equal("08000400:04030201 FF070605 FFFFFFFF FFFFFFFF ", text)
                         End Sub)
    End Sub

    <Fact>
    Sub Save_WritesTheRangeAsTheFlashHoldsIt()
        Dim file As String = Gui.BinFile(1030, 7)
        Dim saved As String = Path.GetTempFileName()
        Gui.WithMainForm(Sub(form)
                             Prepare(form)
                             Program(form, file)
                             ' Save writes the whole 2048-byte range: the 1030 file bytes, then
                             ' the erased rest as FF, as compared after the window closes.
                             Gui.ChooseFile(form.SaveFileDialog1, saved)
                             Assert.Equal("Saved.", form.StatusLabelProgress.Text)
                             Gui.Messages.Clear()
                             ' A folder path cannot be written as a file; the message is the
                             ' unable-to-write text followed by that path.
                             Gui.ChooseFile(form.SaveFileDialog1, Path.GetDirectoryName(saved))
                             Assert.Equal(form.TextMsgUnableToWrite.Text & Path.GetDirectoryName(saved), Gui.Messages.Single())
                         End Sub)
        Dim expected As New List(Of Byte)(IO.File.ReadAllBytes(file))
        expected.AddRange(Enumerable.Repeat(CByte(&HFF), 2048 - 1030))
        Assert.Equal(expected.ToArray(), IO.File.ReadAllBytes(saved))
    End Sub

    <Fact>
    Sub Save_OfARangeOutsideTheFlash_AsksFirst()
        Dim saved As String = Path.GetTempFileName()
        Gui.WithMainForm(Sub(form)
                             Gui.OpenAndScan(form)
                             ' 0x0800FC00 + 2 KB = 0x08010400, past 0x08010000, the end of the 64
                             ' KB flash that starts at 0x08000000.
                             form.TextBoxRangeStart.Text = "0800FC00"
                             form.NumericUpDownRangeKb.Value = 2
                             ' Cancel to the question leaves the file untouched, so the temp file
                             ' stays at 0 bytes.
                             Gui.Answers.Enqueue("Cancel")
                             Gui.ChooseFile(form.SaveFileDialog1, saved)
                             Assert.Equal(New String() {form.TextMsgRangeOutsideFlash.Text}, Gui.Messages.ToArray())
                         End Sub)
        Assert.Equal(0, New FileInfo(saved).Length)
    End Sub

    <Fact>
    Sub BlankCheckAndErase_FindTheFirstProgrammedWordThenABlankRange()
        ' Eight bytes, 10 to 17, so the first word reads 13121110.
        Dim file As String = Gui.BinFile(8, &H10)
        Gui.WithMainForm(Sub(form)
                             Prepare(form)
                             Program(form, file)
                             Gui.Messages.Clear()
                             Gui.Click(form.ButtonBlankCheck)
                             Assert.Equal("Blank check failed.", form.StatusLabelProgress.Text)
                             ' The message gives the address of the first non-blank word, in hex
                             ' without leading zeros, and then that word's value.
                             Assert.Equal(form.TextMsgNotBlank.Text & "8000000" & form.TextMsgNonBlankWord.Text & "13121110", Gui.Messages.Single())
                             Gui.Click(form.ButtonErase)
                             Gui.Click(form.ButtonBlankCheck)
                             Assert.Equal("Range is blank.", form.StatusLabelProgress.Text)
                             ' A 1 KB block at 0x08009000 is erased and programmed, so the larger
                             ' range below holds data only past its start.
                             form.TextBoxRangeStart.Text = "08009000"
                             form.NumericUpDownRangeKb.Value = 1
                             Gui.Click(form.ButtonErase)
                             Program(form, file)
                             form.TextBoxRangeStart.Text = "08008000"
                             ' 8 KB from 0x08008000 ends at 0x0800A000, so the first non-blank
                             ' word found is at 0x08009000.
                             form.NumericUpDownRangeKb.Value = 8
                             Gui.Messages.Clear()
                             Gui.Click(form.ButtonBlankCheck)
                             Assert.Equal(form.TextMsgNotBlank.Text & "8009000" & form.TextMsgNonBlankWord.Text & "13121110", Gui.Messages.Single())
                             ' A range starting at 0x08020000 lies beyond the 64 KB flash, and its
                             ' erase ends as failed.
                             form.TextBoxRangeStart.Text = "08020000"
                             form.NumericUpDownRangeKb.Value = 1
                             Gui.Click(form.ButtonErase)
                             Assert.Equal("Erase failed.", form.StatusLabelProgress.Text)
                         End Sub)
    End Sub

    <Fact>
    Sub Verify_ReportsNoDifferencesForTheProgrammedFileAndTheFirstOneForAnother()
        Dim file As String = Gui.BinFile(1030, 3)
        ' Two equal files with seed 3; byte 1025 of the second is then zeroed.
        Dim other As String = Gui.BinFile(1030, 3)
        Dim b() As Byte = IO.File.ReadAllBytes(other)
        b(1025) = 0
        IO.File.WriteAllBytes(other, b)
        Dim late As String = Path.GetTempFileName()
        ' 4104 FF bytes with one zero at 4100 = 0x1004, a word-aligned offset since 4100 / 4 =
        ' 1025.
        b = Enumerable.Repeat(CByte(&HFF), 4104).ToArray()
        b(4100) = 0
        IO.File.WriteAllBytes(late, b)
        Gui.WithMainForm(Sub(form)
                             Prepare(form)
                             Program(form, file)
                             Gui.Messages.Clear()
                             Gui.ChooseFile(form.OpenFileDialogVerify, file)
                             Assert.Equal("Verified: no differences.", form.StatusLabelProgress.Text)
                             Assert.Equal(form.TextMsgNoDiffs.Text & file, Gui.Messages.Single())
                             Gui.Messages.Clear()
                             Gui.ChooseFile(form.OpenFileDialogVerify, other)
                             Assert.Equal("Verify failed.", form.StatusLabelProgress.Text)
                             ' Offset 1024 holds (3 + 1024) And &HFF = 03, 04, 05, 06, so flash
                             ' reads 06050403 while the changed file gives 06050003, at 0x08000000
                             ' + 0x400 = 8000400.
                             Assert.Equal(form.TextMsgDiffFile.Text & other & form.TextMsgDiffAddr.Text & "8000400" &
                                          form.TextMsgDiffFlashValue.Text & "06050403" & form.TextMsgDiffFileValue.Text & "06050003", Gui.Messages.Single())
                             form.TextBoxRangeStart.Text = "0800C000"
                             form.NumericUpDownRangeKb.Value = 5
                             Gui.Messages.Clear()
                             Gui.ChooseFile(form.OpenFileDialogVerify, late)
                             ' 5 KB from 0x0800C000 covers the whole 4104-byte file. The first
                             ' difference is reported at 0x0800C000 + 0x1004 = 800D004, and the
                             ' flash value is left unchecked.
                             Assert.Contains(form.TextMsgDiffAddr.Text & "800D004" & form.TextMsgDiffFlashValue.Text, Gui.Messages.Single())
                         End Sub)
    End Sub

    <Fact>
    Sub ProgrammingOverData_WarnsFirstAndVerifyCatchesIt()
        ' 16 bytes 00 to 0F, then 16 bytes 40 to 4F to write over them.
        Dim first As String = Gui.BinFile(16, 0)
        Dim second As String = Gui.BinFile(16, &H40)
        Gui.WithMainForm(Sub(form)
                             Prepare(form)
                             Program(form, first)
                             Gui.Messages.Clear()
                             Gui.Answers.Enqueue("Cancel")
                             Gui.Click(form.ButtonOpenFile)
                             ' With data at the range start, the button warns first. After Cancel
                             ' only the warning has been shown, so the dialog is raised directly
                             ' to program over the data.
                             Assert.Equal(New String() {form.TextMsgWarnFirstWordNotErased.Text}, Gui.Messages.ToArray())
                             Gui.Messages.Clear()
                             Gui.ChooseFile(form.OpenFileDialog1, second)
                             Assert.Equal("Programming failed.", form.StatusLabelProgress.Text)
                             ' The failure is checked in the last box shown, which starts with the
                             ' address 0x8000000.
                             Assert.StartsWith("Unable to write to address 0x8000000.", Gui.Messages.Last())
                             Gui.Messages.Clear()
                             Gui.ChooseFile(form.OpenFileDialogVerify, second)
                             Assert.Equal("Verify failed.", form.StatusLabelProgress.Text)
                             Assert.Contains(form.TextMsgDiffAddr.Text & "8000000", Gui.Messages.Single())
                         End Sub)
    End Sub

    <Fact>
    Sub All_SetsTheWholeFlashAndLocksTheFields()
        Gui.WithMainForm(Sub(form)
                             Gui.OpenAndScan(form)
                             form.TextBoxRangeStart.Text = "08000400"
                             Gui.Click(form.CheckBoxRangeAll)
                             ' All sets the whole flash, from 0x08000000 with 64 KB, over the
                             ' start typed before, and locks both fields until it is cleared.
                             Assert.Equal("08000000", form.TextBoxRangeStart.Text)
                             Assert.Equal(64D, form.NumericUpDownRangeKb.Value)
                             Assert.False(form.TextBoxRangeStart.Enabled Or form.NumericUpDownRangeKb.Enabled)
                             Gui.Click(form.CheckBoxRangeAll)
                             Assert.True(form.TextBoxRangeStart.Enabled And form.NumericUpDownRangeKb.Enabled)
                         End Sub)
    End Sub

    <Fact>
    Sub Drop_ProgramsOnTheWindowVerifiesOnVerifyAndRefusesOthers()
        Dim file As String = Gui.BinFile(600, 9)
        ' Drops the files as a FileDrop DataObject by calling OnDragDrop on the target, then pumps
        ' 700 ms as ChooseFile does. A drop on the window programs; a drop on the Verify button
        ' verifies.
        Dim drop = Sub(target As Control, files() As String)
                       Dim data As New DataObject(DataFormats.FileDrop, files)
                       Gui.Invoke(target, "OnDragDrop", New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
                       Gui.Pump(700)
                   End Sub
        Gui.WithMainForm(Sub(form)
                             Prepare(form)
                             drop(form, {file})
                             Assert.Equal("Programmed.", form.StatusLabelProgress.Text)
                             drop(form.ButtonVerify, {file})
                             Assert.Equal("Verified: no differences.", form.StatusLabelProgress.Text)
                             Gui.Messages.Clear()
                             drop(form, {file, file})
                             drop(form.ButtonVerify, {Path.ChangeExtension(file, ".txt")})
                             ' Two files and a non-.bin name are each refused with their own
                             ' message, in that order, and the status from the last verify stays.
                             Assert.Equal(New String() {form.TextMsgNotASingleFile.Text, form.TextMsgOnlyDropBinFiles.Text}, Gui.Messages.ToArray())
                             Assert.Equal("Verified: no differences.", form.StatusLabelProgress.Text)
                         End Sub)
    End Sub
End Class
