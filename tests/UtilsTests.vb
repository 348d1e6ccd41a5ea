''' <summary>
''' The rules of LoadFile and unhex that the flash jobs rest on.
''' </summary>
Public Class UtilsTests
    <Fact>
    Sub LoadFile_PadsTheLastWordWithErasedBytesAndHonoursTheLimit()
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllBytes(file, New Byte() {1, 2, 3, 4, 5, 6, 7, 8, 9, 10})
        Dim b() As Byte = Nothing
        Dim n As UInteger
        Assert.True(LoadFile(file, b, 0, n))
        Assert.Equal(10UI, n)
        ' With no limit the buffer holds all ten bytes plus three trailing 0xFF bytes, so its
        ' length is n + 3 (13 here).
        Assert.Equal(New Byte() {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, &HFF, &HFF, &HFF}, b)
        ' The same array variable is passed again, and the limit 4 cuts both the count and the
        ' copied data (4 + 3 = 7 bytes).
        Assert.True(LoadFile(file, b, 4, n))
        Assert.Equal(4UI, n)
        Assert.Equal(New Byte() {1, 2, 3, 4, &HFF, &HFF, &HFF}, b)
    End Sub

    <Fact>
    Sub LoadFile_RefusesAnEmptyOrTooLargeFile()
        Dim empty As String = Path.GetTempFileName()
        Dim large As String = Path.GetTempFileName()
        ' An array declared with upper bound 1024 * 1024 holds 1048577 bytes, one past 1 MiB.
        IO.File.WriteAllBytes(large, New Byte(1024 * 1024) {})
        Gui.OnUiThread(Sub()
                           Dim b() As Byte = Nothing
                           Dim n As UInteger
                           Assert.False(LoadFile(empty, b, 0, n))
                           Assert.False(LoadFile(large, b, 0, n))
                       End Sub)
        ' Each refusal adds one message to Gui.Messages, in call order.
        Assert.Equal(2, Gui.Messages.Count)
        Assert.Contains("Bad file size:0 bytes", Gui.Messages(0))
        Assert.Contains("Bad file size:1048577 bytes", Gui.Messages(1))
    End Sub

    <Fact>
    Sub Unhex_ReadsHexAndReturnsOneForEmptyOrLongText()
        Assert.Equal(&H8000000L, unhex("08000000"))
        Assert.Equal(&H1FFL, unhex("1fF"))
        ' A non-hex character still counts as one digit, here read as zero, so "1x" gives 0x10.
        Assert.Equal(&H10L, unhex("1x"))
        Assert.Equal(1L, unhex(""))
        ' Nine digits is too long, so this returns 1, the same as empty text.
        Assert.Equal(1L, unhex("123456789"))
    End Sub
End Class
