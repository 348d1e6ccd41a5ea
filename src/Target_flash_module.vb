Module Target_flash_module
    Private Const Flash As UInteger = &H40022000UI
    Private Const Flash_KEYR As UInteger = Flash + &H4 ' Flash key register
    Private Const Flash_OPTKEYR As UInteger = Flash + &H8 ' Flash option key register
    Public Const Flash_SR As UInteger = Flash + &HC  ' Status register
    Private Const Flash_CR As UInteger = Flash + &H10  ' Control register
    Private Const Flash_AR As UInteger = Flash + &H14  ' Address register
    Private Const Flash_OBR As UInteger = Flash + &H1C  ' Option byte register

    Private Const FlashSizeRegAddr32 As UInt32 = &H1FFFF7E0UI
    Public Function FlashWrite_Capacity() As UInt32
        ' Returns size in bytes.
        Dim capKb As UInt32 = 0
        AhbReadMemoryWord(FlashSizeRegAddr32, capKb)
        ' Only the low 16 bits hold the size in kB. For example, 0x0080 gives 128 kB, or 131072
        ' bytes.
        Return (capKb And &HFFFF) * 1024
    End Function


    Public Function OptWrite_IsReadProtected() As Boolean
        AhbClearStickyError()
        Dim obr32 As UInt32
        AhbReadMemoryWord(Flash_OBR, obr32)
        ' Bit 1 of the option byte register is taken as the read-protection flag.
        Dim ReadPrtOn As Boolean = (obr32 And 2) <> 0
        AhbClearStickyError()
        Return ReadPrtOn
    End Function

    Public Sub FlashWrite_Unlock()
        AhbClearStickyError()
        AhbWriteMemoryWord(Flash_KEYR, &H45670123UI)
        ' The two keys are written in this fixed order, one after the other.
        AhbWriteMemoryWord(Flash_KEYR, &HCDEF89ABUI)
    End Sub

    Public Sub OptWrite_Unlock()
        Debug.Print("Optwrite_UnLOck<")
        AhbClearStickyError()
        AhbWriteMemoryWord(Flash_OPTKEYR, &H45670123UI)
        AhbWriteMemoryWord(Flash_OPTKEYR, &HCDEF89ABUI)
        ' Gives the unlock time to settle before CR is read back to check bit 9.
        Threading.Thread.Sleep(100)
        Dim fcr32 As UInt32 = 0
        AhbReadMemoryWord(Flash_CR, fcr32)
        Debug.Print("OptWrite_Unlock() @end: cr=" & Hex(fcr32) & " should be 0x200+ [OptWrE set]")
        AhbReadDpStat()
        Debug.Print(">Optwrite_Unlock")
    End Sub

    Public Sub FlashWrite_Lock()
        Dim flashCr32 As UInt32 = 0
        AhbReadMemoryWord(Flash_CR, flashCr32)
        ' Read-modify-write keeps the other CR bits while setting the lock bit.
        flashCr32 = flashCr32 Or &H80   'Lock command.
        AhbWriteMemoryWord(Flash_CR, flashCr32)
    End Sub

    ''' <summary>
    ''' Polls at most ms times, about 1 ms apart, and returns the last SR read whether or not BSY
    ''' cleared, so callers must test bit 0 again. With ms = 0 nothing is read and 0 comes back,
    ''' which reads as ready.
    ''' </summary>
    Public Function FlashWrite_WaitReady(Optional ByVal ms As UInt16 = 4) As UInt32
        Dim flashSr32 As UInt32 = 0

        For ms1 As Integer = 1 To ms
            AhbReadMemoryWord(Flash_SR, flashSr32)
            ' Lowest bit, "BSY", is the only thing of interest.
            If (flashSr32 And 1) = 0 Then GoTo Finished
            Threading.Thread.Sleep(1)
        Next ms1
Finished:

        Return flashSr32
    End Function

    Public Sub FlashWrite_Pg(ByVal enable As Boolean)
        ' Enable or disable the "Programming" state.
        Dim cr32 As UInt32 = IIf(enable, 1, 0)
        ' Writes the whole control register, so every other CR bit is cleared, not just PG.
        AhbWriteMemoryWord(Flash_CR, cr32)
    End Sub
    Public Sub OptWrite_Pg(ByVal enable As Boolean)
        ' Enable or disable the "OptionBytes-Programming" state.
        Dim cr32 As UInt32 = IIf(enable, &H10, 0)
        AhbWriteMemoryWord(Flash_CR, cr32)
    End Sub

    Public Function FlashWrite_2HalfWords(ByVal ByteAddr32 As UInt32, ByVal Data32 As UInt32) As Boolean
        ' Byte addr (not the 16-bit res addr).
        For tries As Integer = 1 To 10
            If FlashWrite_2HalfWords_Once(ByteAddr32, Data32) Then Return True
        Next tries
        AhbClearStickyError()
        MsgBox("Unable to write to address 0x" + Hex(ByteAddr32) + _
            ". Aborting write early. (Note: Flash size is " + (FlashWrite_Capacity() \ 1024).ToString + "kB.)")
        Return False
    End Function
    Private Function FlashWrite_2HalfWords_Once(ByVal ByteAddr32 As UInt32, ByVal Data32 As UInt32) As Boolean
        ' Byte addr (not the 16-bit res addr).
        Dim flashSr32 As UInt32
        Dim bErr As Boolean = AhbWriteMemory2HalfWords(ByteAddr32, Data32)
        flashSr32 = FlashWrite_WaitReady()
        ' Success needs an OK acknowledge, BSY cleared within the default 4 polls, and neither
        ' PGERR (bit 2) nor WRPRTERR (bit 4) set.
        Return Not bErr And (flashSr32 And ((1 << 0) Or (1 << 2) Or (1 << 4))) = 0

    End Function
    Public Function FlashWrite_EraseBlock(ByVal ByteAddr32 As UInt32) As Boolean
        For tries As Integer = 1 To 10
            If FlashWrite_EraseBlock_Once(ByteAddr32) Then Return True
            ' A sticky debug-port error stops the retries at once. Without one, up to 10 attempts
            ' are made and False is returned with no message.
            If (AhbReadDpStat() And eDpCtrlStatus.RW_StickyError) <> 0 Then
                AhbClearStickyError()
                Dim introMsg As String = "OOPS! - A sticky error occurred probably because an un-allocated address was accessed, OR the device was disconnected and reconnected without re-opening the port!!" & vbCrLf & vbCrLf
                Dim failMsg As String = "Consequently it appears that the range specified is NOT ALL erasable. Failed at address: 0x" & Hex(ByteAddr32) & "." & vbCr
                Dim erasedMsg As String = vbCr & "Addresses from range start to this address-1 (if any) WILL have been erased OK."
                Dim notErasedMsg As String = vbCr & "Addresses from 0x" & Hex(ByteAddr32) & " to end of range have NOT been erased since inaccessible."
                MsgBox(failMsg & erasedMsg & notErasedMsg, MsgBoxStyle.OkOnly, "Erase Flash range...")
                Return False
            End If
        Next tries
        Return False
    End Function
    Public Function OptWrite_EraseBlock() As Boolean
        For tries As Integer = 1 To 10
            If OptWrite_EraseBlock_Once() Then Return True
            If (AhbReadDpStat() And eDpCtrlStatus.RW_StickyError) <> 0 Then
                AhbClearStickyError()
                Beep()
                Return False
            End If
        Next tries
        Return False
    End Function
    Private Function FlashWrite_EraseBlock_Once(ByVal ByteAddr32 As UInt32) As Boolean
        ' Erases the page at address.

        FlashWrite_Unlock()

        Dim fcr As UInt32 = 0
        Dim addr32 As UInt32
        Dim memWord32 As UInt32
        Dim Pos As Integer

        ' Start by checking no error in the SR.
        Dim flashSr32 As UInt32 = FlashWrite_WaitReady(50)
        ' The flag is cleared by writing a 1 to it. Only bit 2 is written, so no other flag is
        ' touched.
        If (flashSr32 And (1 << 2)) = (1 << 2) Then
            Dim flashSrClearErrors2 As UInt32 = (1 << 2)  ' Zero the sticky flag.
            AhbWriteMemoryWord(Flash_SR, flashSrClearErrors2)
            ' No debug log entry
        End If

        flashSr32 = FlashWrite_WaitReady(50)


        ' Bail out if BSY, bit 2 or bit 4 is still set after the clear.
        If (flashSr32 And ((1 << 0) Or (1 << 2) Or (1 << 4))) <> 0 Then
            Debug.Print("FlashWrite_EraseBlock_Once:Fail1 FLASH_SR=0x" & Hex(flashSr32) & " CR=0x" & Hex(fcr))
            Return False
        End If

        ' Page-erase mode, then the page address, then start. Start must come last.
        fcr = 2  ' Flash erase bit. It's bit-1. (Page erase)
        AhbWriteMemoryWord(Flash_CR, fcr)
        addr32 = ByteAddr32  ' Address of page in "Flash array".
        AhbWriteMemoryWord(Flash_AR, addr32)
        fcr = 66  ' PER with STRT starts the page erase.
        AhbWriteMemoryWord(Flash_CR, fcr)

        flashSr32 = FlashWrite_WaitReady(50)
        If (flashSr32 And ((1 << 0) Or (1 << 2) Or (1 << 4))) <> 0 Then
            Debug.Print("FlashWrite_EraseBlock_Once:Fail2 FLASH_SR=0x" & Hex(flashSr32))
            Return False
        End If

        ' Spot check that the block now reads FF.
        For Pos = 0 To 0
            AhbReadMemoryWord((ByteAddr32 + Pos), memWord32)
            If memWord32 <> &HFFFFFFFFUL Then
                Debug.Print("FlashWrite_EraseBlock_Once:Fail3:" & Hex(ByteAddr32) & "==" & Hex(memWord32) & " NOT FF..")
                Return False
            End If
        Next Pos

        Debug.Print("erase OK " & Hex(ByteAddr32) & "==" & Hex(memWord32))
        Return True
    End Function
    Private Function OptWrite_EraseBlock_Once() As Boolean

        OptWrite_Unlock()

        Dim fcr As UInt32 = 0
        Dim memWord32 As UInt32

        ' Start by checking no error in the SR.
        Dim flashSr32 As UInt32 = FlashWrite_WaitReady(50)
        If (flashSr32 And (1 << 2)) = (1 << 2) Then
            Dim flashSrClearErrors2 As UInt32 = (1 << 2)  ' Zero the sticky flag.
            AhbWriteMemoryWord(Flash_SR, flashSrClearErrors2)
            ' No debug log entry
        End If

        flashSr32 = FlashWrite_WaitReady(50)


        If (flashSr32 And ((1 << 0) Or (1 << 2) Or (1 << 4))) <> 0 Then
            Debug.Print("FlashWrite_EraseBlock_Once:Fail1 FLASH_SR=0x" & Hex(flashSr32) & " CR=0x" & Hex(fcr))
            Return False
        End If

        fcr = &H20  ' Flash erase bit. It's bit-5. (Option bytes page erase)
        AhbWriteMemoryWord(Flash_CR, fcr)
        Threading.Thread.Sleep(100)
        memWord32 = 0
        AhbReadMemoryWord(Flash_CR, memWord32)
        Debug.Print("OEO1: cr=" & Hex(memWord32) & " should be 0x20+ [OptEr set (option to erase)]")
        fcr = &H60  '|= FLASH_CR_STRT
        AhbWriteMemoryWord(Flash_CR, fcr)

        AhbReadMemoryWord(Flash_CR, memWord32)
        Debug.Print("OEO2: cr=" & Hex(memWord32) & " should be 0x60+ [STRT 0x40  and OptEr 0x20 (Erase option)]")
        Threading.Thread.Sleep(100)

        AhbReadMemoryWord(Flash_CR, memWord32)
        Debug.Print("OEO3: cr=" & Hex(memWord32) & " should be 0x20+ [ OptEr (Erase option)]")

        flashSr32 = FlashWrite_WaitReady(50)
        If (flashSr32 And ((1 << 0) Or (1 << 2) Or (1 << 4))) <> 0 Then
            Debug.Print("FlashWrite_EraseBlock_Once:Fail2 FLASH_SR=0x" & Hex(flashSr32))
            Return False
        End If

        ' Check the end-of-operation flag.
        If ((Not flashSr32) And (1 << 5)) <> 0 Then
            Return False
        End If
        Return True
    End Function


    Private Function AhbWriteMemory2HalfWords(ByVal byteAddr32 As UInt32, ByRef Data32 As UInt32) As Boolean
        ' Same as ...1halfWord() except these two invocations.
        Dim readVal As Int64
        Dim bErr As Boolean = False
        SetIr9(eBScIr5.BYPASS, eDbgIr4.DPACC) ' Stable even if not most first.
        SetDr36(0, eDpReg.ApSelect, eRnw.W)
        SetIr9(eBScIr5.BYPASS, eDbgIr4.APACC) ' Stable even if not most first.

        ' With packed increment, the single 32-bit data write below becomes two half-word writes,
        ' at byteAddr32 and byteAddr32+2.
        SetDr36(&HA3000021L, eDpReg.Reserved, eRnw.W) ' Half-word size, packed address increment.
        SetDr36(byteAddr32, eDpReg.CtrlStat, eRnw.W) ' regToWrite=2:TAR
        SetDr36(Data32, eDpReg.Rdbuff, eRnw.W) ' regToWrite=1:Data16 to write.
        SetDr36(0, eDpReg.Rdbuff, eRnw.R) ' regToWrite=3: don't care, used to kick off the write.


        ' The low three bits of the value read back must be the OK ack or the write counts as an error.
        ' Note the sense: this returns True on error, and the caller then counts the write as failed.
        readVal = myVal40(ReadDataBuffer, 0)
        If ((readVal And 7) <> eAck.OkFault) Then bErr = True
        Return bErr
    End Function

    ''' <summary>
    ''' No acknowledge is read back here, so this always returns False.
    ''' </summary>
    Public Function AhbWriteMemory1HalfWord(ByVal byteAddr32 As UInt32, ByRef Data32 As UInt32) As Boolean
        SetIr9(eBScIr5.BYPASS, eDbgIr4.DPACC) ' Stable even if not most first.
        SetDr36(0, eDpReg.ApSelect, eRnw.W)
        SetIr9(eBScIr5.BYPASS, eDbgIr4.APACC) ' Stable even if not most first.

        SetDr36(&HA3000001L, eDpReg.Reserved, eRnw.W) ' Half-word size.
        SetDr36(byteAddr32, eDpReg.CtrlStat, eRnw.W) ' regToWrite=2:TAR
        SetDr36(Data32, eDpReg.Rdbuff, eRnw.W) ' regToWrite=1:Data16 to write.
        Return False
    End Function

    ''' <summary>
    ''' Steps through the range 2 bytes at a time and erases only where the address is a multiple of
    ''' 1024. Example: start 0x08000000, 2 kB gives 1024 steps, erasing at 0x08000000 and
    ''' 0x08000400. An unaligned start skips the block it begins in.
    ''' </summary>
    Public Function FlashWrite_EraseRange(ByVal RangeStartAddr32 As UInt32, ByVal RangeSizeKb As UInt16, ByRef Abort As Boolean, Optional ByVal bar As System.Windows.Forms.ToolStripProgressBar = Nothing) As Boolean
        ' Range can be from a fraction of one erase block to many erase blocks.

        Dim rangeSizeBytes As UInt32 = CType(RangeSizeKb, UInt32) * 1024

        Dim eraseBlockSize As UInt32 = 1024  ' NB Needs a FlashWrite_Unlock() prior to command that might use 100+ms delay!!
        If eraseBlockSize = 0 Then
            MsgBox("Aborting Erase: Unable to establish size of erase-blocks from the target. Re-connect target.")
            Return False
        End If
        Dim eraseBlockDiv As UInt32 = eraseBlockSize - 1
        Dim numAttempts As UInt32 = (rangeSizeBytes + 1) \ 2
        If Not IsNothing(bar) Then
            bar.Minimum = 0
            bar.Maximum = numAttempts - 1
        End If
        Dim currentAddr32 As UInt32

        ' The core is halted before any flash access.
        AhbHalt() ' For writes and SLOW accesses must be disabled.
        FlashWrite_Unlock() ' Even for errasing.
        Dim success As Boolean = True
        Abort = False
        Dim attempt As UInt32
        For attempt = 0 To numAttempts - 1
            currentAddr32 = RangeStartAddr32 + attempt * 2
            If (currentAddr32 And eraseBlockDiv) = 0 Then
                ' We're at the start of an erase block.
                Debug.Print("Erase block at " & Hex(currentAddr32))
                success = FlashWrite_EraseBlock(currentAddr32)
            End If
            If Not IsNothing(bar) Then bar.Value = attempt

            ' Lets the UI run so a handler can set the ByRef Abort between steps.
            System.Windows.Forms.Application.DoEvents()
            If Abort Or Not success Then GoTo CleanUpAndEscape
        Next attempt
CleanUpAndEscape:

        ' Reached on completion, abort or failure alike, so flash is always relocked.
        FlashWrite_Lock()
        Return success
    End Function

    Public Function FlashWrite_File(ByVal filename As String, ByRef Abort As Boolean, Optional ByVal StartByteAddr32 As UInt32 = &H8000000UI, Optional ByVal NumBytes As UInt32 = 0, Optional ByVal bar As System.Windows.Forms.ToolStripProgressBar = Nothing) As Boolean
        ' StartByteAddr32 is byte addr, not word or any other.

        Abort = False
        Dim bytes() As Byte = Nothing
        Dim NumBytesLoaded As UInt32 = 0
        ' A failed load exits before the target is halted or unlocked.
        If Not LoadFile(filename, bytes, NumBytes, NumBytesLoaded) Then Return False
        Dim addr32, byteNum, numWords As UInt32
        Dim word32 As UInt32
        Dim success As Boolean
        AhbHalt() ' For writes and SLOW accesses must be disabled.


        ' Example: 8 bytes gives 2 words. 10 bytes gives 3 words, the last 2 bytes padded with
        ' LoadFile's &HFF.
        numWords = (NumBytesLoaded + 3) \ 4
        success = True
        If Not IsNothing(bar) Then
            bar.Minimum = 0
            bar.Maximum = numWords - 1
        End If
        FlashWrite_Unlock()
        AhbWriteMemoryWord(Flash_SR, (1 << 2) Or (1 << 4))  ' Clears PGERR and WRPRTERR, so each write sees only its own.
        FlashWrite_Pg(True) ' Enter programming state.


        For wordNum32 As UInt32 = 0 To numWords - 1
            byteNum = wordNum32 * 4
            addr32 = StartByteAddr32 + byteNum
            ' Little-endian packing: bytes 11 22 33 44 become 0x44332211.
            word32 = bytes(byteNum + 0) + _
            bytes(byteNum + 1) * &H100UI + _
            bytes(byteNum + 2) * &H10000UI + _
            bytes(byteNum + 3) * &H10000UI * &H100UI
            ' Advances the bar once per 0x100 bytes, on the word at offset 0xFC. This assumes
            ' StartByteAddr32 is word-aligned.
            If (addr32 And &HFF) = &HFC Then
                Debug.Print("Wrote 0x100 more bytes ending " & Hex(addr32))
                If Not IsNothing(bar) Then bar.Value = wordNum32
            End If
            success = FlashWrite_2HalfWords(addr32, word32)
            System.Windows.Forms.Application.DoEvents()
            If Abort Or Not success Then GoTo AbortedWriting
        Next wordNum32
AbortedWriting:
        ' PG is dropped before locking because FlashWrite_Lock reads CR back and ORs in the lock
        ' bit.
        FlashWrite_Pg(False)

        FlashWrite_Lock()
        If success Then Debug.Print("All Write OK")
        Return success
    End Function

End Module
