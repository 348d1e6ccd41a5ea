''' <summary>
''' JTAG debug-port access to the target: AHB memory reads and writes through the AP, DHCSR halt and
''' resume control, DP/AP status and the AP ID.
''' </summary>
Module Target_interface_module
    ''' <summary>
    ''' ARM "DAP_MEM_CPU" + M3-specific debug interface. Based on "cdiop.c". P250...
    ''' </summary>
    Const AddrDhcsr As UInt32 = &HE000EDF0UI  'Debug Halting Control and Status Reg

    ''' <summary>
    ''' Each value is the AP register offset divided by 4, e.g. x8 = &amp;H8 / 4 = 2.
    ''' </summary>
    Enum eApReg ' AP register numbers used with IR0:1= 01 = APACC.
        ' Code*, RW, Reg-function. * x position is significant (not only the last digit)
        x0 = 0
        x4 = 1
        x8 = 2
        xC = 3  ' Mnemonic to hexed. 0xC = 12 decimal.
    End Enum

    Enum eDpCtrlStatus As UInt32
        'See P2-31.
        RW_StickyError = 1 << 5
    End Enum

    Enum eDhcsr As UInt32  ' P268 Table C1-3.
        ''' <summary>
        ''' DHCSR ignores writes whose upper half lacks this key, so every DHCSR write built below
        ''' ORs it in.
        ''' </summary>
        WRITE_KEY = &HA05F0000UI  'write this || to any value written into Halting control + status Reg.
        'Following bits are only actioned if WRITE_KEY is present. Other bits are Don't Care.
        C_DebugEn = 1 << 0            ' enable halting debug
        C_Halt = 1 << 1            ' halt the core (wfe, wfi, or register write are done)

        ''' <summary>
        ''' Bit 17: 1 &lt;&lt; 17 = &amp;H20000.
        ''' </summary>
        S_IsHalted = &H20000UI  ''read Dhcsr bit 17
        ' Other S_ bits are Read-only, so don't need masked Writes.

    End Enum
    Enum eDemcrRW As UInt32  'Debug Exception & Monitor Control Reg Read/Write
        'Used with a read-modify-write.
        HaltOnCoreReset = 1 << 0  'Enable halting debug trap on a cortex core reset.
    End Enum

    'Reads the (connected) microcontroller's AHB memory block.
    ' CountWords can be greater than 1024; the reads are split at 4Kbyte boundaries.
    'DestWord is the buffer that receives the 32-bit words.
    Public Function AhbReadMemoryWords(ByVal byteAddr As Long, ByVal CountWords As Integer,
                                       ByRef DestWord As UInt32(),
                                       ByRef Abort As Boolean, Optional ByRef bar As ToolStripProgressBar = Nothing) _
                                       As Integer
        AhbReadMemoryWords = 0
        Dim DestWordi As UInt32 = &H0
        Dim EndWordi As UInt32 = &H0
        Dim ReadCountWords As Int64 = CountWords
        Dim WordsRead As UInt16 ' Number actually read

        If Not IsNothing(bar) Then bar.Value = bar.Minimum
        Abort = False
        Do
            ' Returns at most the words up to the next 4K address boundary, so each pass reads one
            ' block. From &H20000FF0 with 100 words left, the first pass reads 4.
            WordsRead = AhbReadMemoryWords4k(byteAddr, ReadCountWords, DestWord, DestWordi) 'up to 4Kbyte boundary.

            ' The DP sticky error bit stays set after a failed access until it is cleared, so it
            ' is checked and cleared after every block.
            If (AhbReadDpStat() And eDpCtrlStatus.RW_StickyError) <> 0 Then
                AhbClearStickyError()
                MsgBox(MainForm.TextMsgIllegalAddr.Text, MsgBoxStyle.OkOnly, "Access range...")
                Return 0  ' beware of abort?
            End If

            DestWordi += WordsRead
            byteAddr += WordsRead * 4
            ReadCountWords -= WordsRead

            ' The bar counts in words, so its Minimum..Maximum must cover CountWords; a
            ' ProgressBar throws when Value goes past Maximum.
            If Not IsNothing(bar) Then bar.Value += WordsRead
            ' Lets the UI run, so a handler can set the variable passed ByRef as Abort; the check
            ' below sees it on this pass.
            Application.DoEvents()
            If Abort Then Exit Do
        Loop While ReadCountWords > 0
        If Not IsNothing(bar) And Not Abort Then bar.Value = bar.Maximum
        Return Nothing ' OK, no bytes returned.
    End Function

    ''' <summary>
    ''' Compares target memory with the file bytes in b, word for word from offset 0. b needs at
    ''' least CountWords * 4 bytes and DestWord at least CountWords elements. Returns
    ''' UInt32.MaxValue on success, 0 after a read error or the first difference.
    ''' </summary>
    Public Function AhbReadVerifyWords(ByVal byteAddr As Long, ByVal CountWords As Integer,
                                  ByRef DestWord As UInt32(),
                                  ByRef Abort As Boolean, ByVal b() As Byte, ByVal file As String,
                                  Optional ByRef bar As ToolStripProgressBar = Nothing) As UInt32
        AhbReadVerifyWords = 0  ' Value not relevant here. Return UInt32.MaxValue if OK.
        Dim WordsRead As UInt16 ' Number actually read
        Dim DestWordi As UInt32 = &H0
        Dim WordI As UInt32 = &H0
        Dim BuffAdd As UInt32 = &H0
        Dim ReadCountWords As Int64 = CountWords
        Dim FileWord As UInt32 = 0

        If Not IsNothing(bar) Then bar.Value = bar.Minimum
        Abort = False
        Do   'chop it into 4Kbyte blocks
            WordsRead = AhbReadMemoryWords4k(byteAddr, ReadCountWords, DestWord, DestWordi)

            If (AhbReadDpStat() And eDpCtrlStatus.RW_StickyError) <> 0 Then
                AhbClearStickyError()
                MsgBox(MainForm.TextMsgIllegalAddr.Text, MsgBoxStyle.OkOnly)
                Return Nothing
            End If

            Application.DoEvents()

            ' On abort, the block just read is left uncompared.
            If Abort Then Exit Do
            For WordI = 0 To WordsRead - 1
                BuffAdd = (DestWordi + WordI) * 4
                ' Little-endian: bytes 78 56 34 12 give &H12345678. The Long arithmetic keeps a
                ' top byte of &HFF from overflowing before the UInt32 assignment.
                FileWord = b(BuffAdd + 0) +
                           b(BuffAdd + 1) * 256L +
                           b(BuffAdd + 2) * 65536L +
                           b(BuffAdd + 3) * 256 * 65536L

                If FileWord <> DestWord(DestWordi + WordI) Then
                    Dim ss As String = ""
                    ss = ss & MainForm.TextMsgDiffFile.Text & file
                    ss = ss & MainForm.TextMsgDiffAddr.Text & Hex(byteAddr + WordI * 4)
                    ss = ss & MainForm.TextMsgDiffFlashValue.Text & padhex32(Hex(DestWord(DestWordi + WordI)))
                    ss = ss & MainForm.TextMsgDiffFileValue.Text & padhex32(Hex(FileWord))
                    MsgBox(ss)
                    Return Nothing 'end with error.
                End If
            Next WordI

            DestWordi += WordsRead  'new DestWord index
            byteAddr += WordsRead * 4
            ReadCountWords -= WordsRead
            If Not IsNothing(bar) Then bar.Value += WordsRead
        Loop While (ReadCountWords > 0)

        If Not IsNothing(bar) And Not Abort Then bar.Value = bar.Maximum
        If Not Abort Then
            MsgBox(MainForm.TextMsgNoDiffs.Text & file)
        End If
        ' Also returned after an abort, without the no-differences message.
        Return UInt32.MaxValue '0xFFFF_FFFF as success flag.
    End Function

    ''' <summary>
    ''' Blank check: every word in the range must read &amp;HFFFFFFFF. Block reading, error and
    ''' abort handling follow AhbReadVerifyWords.
    ''' </summary>
    Public Function AhbReadCheckWords(ByVal byteAddr As Long, ByVal CountWords As Integer,
                                      ByRef DestWord As UInt32(),
                                      ByRef Abort As Boolean, Optional ByRef bar As ToolStripProgressBar = Nothing) _
                                      As UInt32
        AhbReadCheckWords = Nothing ' Value not relevant here. Return UInt32.MaxValue if OK.
        Dim WordsRead As UInt16 ' Number actually read
        Dim DestWordi As UInt32 = &H0
        Dim WordI As UInt32 = &H0
        Dim ReadCountWords As Int64 = CountWords
        Dim ErasedWord As UInt32 = Nothing

        If Not IsNothing(bar) Then bar.Value = bar.Minimum
        Abort = False
        Do   'chop it into 4Kbyte blocks
            WordsRead = AhbReadMemoryWords4k(byteAddr, ReadCountWords, DestWord, DestWordi)

            If (AhbReadDpStat() And eDpCtrlStatus.RW_StickyError) <> 0 Then
                AhbClearStickyError()
                MsgBox(MainForm.TextMsgIllegalAddr.Text)
                Return Nothing
            End If

            Application.DoEvents()

            If Abort Then Exit Do

            For WordI = 0 To WordsRead - 1
                ErasedWord = UInt32.MaxValue  'Read is only OK if flash is/was erased=1.

                If ErasedWord <> DestWord(DestWordi + WordI) Then
                    Dim ss As String = ""
                    ss = ss & MainForm.TextMsgNotBlank.Text & Hex(byteAddr + WordI * 4)
                    ss = ss & MainForm.TextMsgNonBlankWord.Text & padhex32(Hex(DestWord(DestWordi + WordI)))
                    MsgBox(ss)
                    Return Nothing 'end with error.
                End If
            Next WordI

            DestWordi += WordsRead  'new DestWord index
            byteAddr += WordsRead * 4
            ReadCountWords -= WordsRead
            If Not IsNothing(bar) Then bar.Value += WordsRead
        Loop While (ReadCountWords > 0)

        If Not IsNothing(bar) And Not Abort Then bar.Value = bar.Maximum
        If Not Abort Then
            MsgBox(MainForm.TextMsgRangeIsBlank.Text)
        End If
        Return UInt32.MaxValue '0xFFFF_FFFF as success flag.
    End Function

    ''' <summary>
    ''' Reads CountWords words into DestWord from index DestWordi, stopping early at a 4K boundary.
    ''' Returns the number of words stored.
    ''' </summary>
    Private Function AhbReadMemoryWords4k(ByVal byteAddr As Long, ByVal CountWords As Integer,
                                          ByRef DestWord As UInt32(), ByVal DestWordi As UInt32) _
                                          As UInt16 ' returns number actually read.
        If CountWords = 0 Then Return 0  ' read no data.
        Const A_autoincOFF As UInt64 = &HA3000022UL
        Dim i As Integer = 0

        ' SELECT = 0 picks AP 0, register bank 0, where CSW, TAR and DRW are.
        SetIr9(eBScIr5.BYPASS, eDbgIr4.DPACC)
        SetDr36(0, eDpReg.ApSelect, eRnw.W)

        SetIr9(eBScIr5.BYPASS, eDbgIr4.APACC)
        SetDr36(A_autoincOFF, eDpReg.Reserved, eRnw.W) 'CSW: size=10=32-bits

        SetDr36(byteAddr, eDpReg.CtrlStat, eRnw.W)
        ' APACC reads are posted: each scan returns the result of the read before it. This primer
        ' returns nothing useful, and each read in the loop delivers the previous word.
        SetDr36(0, eDpReg.Rdbuff, eRnw.R)  'discard this one, as APACC lags 1 cycle.

        For i = 0 To CountWords - 1 'Less than 4k words.
            SetDr36(0, eDpReg.Rdbuff, eRnw.R)  'read APACC, post-auto increment.
            DestWord(i + DestWordi) = RetDr32()
            If RetDr3Ack() <> eAck.OkFault Then Return i 'No OK Ack: word i is not read.

            byteAddr += 4   'autoincremented so loadup now for next loop.
            ' Exit For skips the loop's own increment, hence i += 1. From &H20000FF0, i = 3 reads
            ' the word at &HFFC, byteAddr reaches &H20001000 and 4 is returned. If the loop runs
            ' out instead, i ends at CountWords.
            If (byteAddr And &HFFF) = 0 Then i += 1 : Exit For  '4K boundary: return no-Err + data.
        Next i
        Return i
    End Function

    Public Function AhbReadMemoryWord(ByVal byteAddr As UInt32, ByRef Data32 As UInt32) As Boolean
        SetIr9(eBScIr5.BYPASS, eDbgIr4.DPACC)
        SetDr36(0, eDpReg.ApSelect, eRnw.W)

        SetIr9(eBScIr5.BYPASS, eDbgIr4.APACC)

        SetDr36(&HA3000022UI, eDpReg.Reserved, eRnw.W) '"CSW": 32-bit Word access to the AHB bus.
        SetDr36(byteAddr, eDpReg.CtrlStat, eRnw.W) 'Load TAR addr register.

        ' The first read only posts the DRW read; the second scan brings back its data.
        SetDr36(0, eDpReg.Rdbuff, eRnw.R)    'Start cycle with empty Rdbuff data.
        SetDr36(0, eDpReg.Rdbuff, eRnw.R)     'APACC-Read returns data.

        Data32 = RetDr32()
        Return Not (RetDr3Ack() = eAck.OkFault)
    End Function

    ''' <summary>
    ''' Data32 is ByRef and is overwritten with the data captured by the last scan, so the caller's
    ''' variable does not keep the written value.
    ''' </summary>
    Public Function AhbWriteMemoryWord(ByVal byteAddr As UInt32, ByRef Data32 As UInt32) As Boolean

        SetIr9(eBScIr5.BYPASS, eDbgIr4.DPACC)
        SetDr36(0, eDpReg.ApSelect, eRnw.W)

        SetIr9(eBScIr5.BYPASS, eDbgIr4.APACC)

        SetDr36(&HA3000022UI, eDpReg.Reserved, eRnw.W) '"CSW": 32-bit Word access to the AHB bus.
        SetDr36(byteAddr, eDpReg.CtrlStat, eRnw.W)
        SetDr36(Data32, eDpReg.Rdbuff, eRnw.W)

        ' Extra scan so that the ack following the write is captured.
        SetDr36(0, eDpReg.Rdbuff, eRnw.R)

        Data32 = RetDr32()

        Return Not (RetDr3Ack() = eAck.OkFault)
    End Function

    Public Function AhbReadDhcsr() As UInt32
        Dim u32Dhcsr As UInt32
        AhbReadMemoryWord(AddrDhcsr, u32Dhcsr)
        Return u32Dhcsr
    End Function

    ''' <summary>
    ''' Keeps the current control bits 0-3 and 5 (mask &amp;H2F) and adds the given ones; upper-half
    ''' status bits are dropped so the key takes their place. Current &amp;H00030001 with 2 added
    ''' writes &amp;HA05F0003. Returns DHCSR as read back.
    ''' </summary>
    Public Function AhbDhcsrOr(ByVal Data8Ctrl_Or As Byte) As UInt32 ' ie. sets a CTRL bit in DHCSR.
        Dim currDhcsr As UInt32 = AhbReadDhcsr()
        'Sets the given bits in the L.S.byte (P268), keeping the current ones.
        Dim Data32 As UInt32 = (eDhcsr.WRITE_KEY Or (currDhcsr And &H2FUL) Or Data8Ctrl_Or)
        AhbWriteMemoryWord(AddrDhcsr, Data32)
        currDhcsr = AhbReadDhcsr()
        Return currDhcsr
    End Function

    Private Function AhbDhcsrAnd(ByVal Data8Ctrl_And As Byte) As UInt32 ' ie. clrs a CTL bit in DHCSR.
        ' NB: AHB should _always_ be read/modify/write, for consistency,
        ' Along with the AhbDhcsrOr() function above.
        Dim currDhcsr As UInt32 = AhbReadDhcsr()
        ' And binds tighter than Or, so the mask applies only to the control bits and WRITE_KEY
        ' stays whole. AhbGo passes &HFD: current &H00030003 writes &HA05F0001.
        Dim Data32 As UInt32 = (eDhcsr.WRITE_KEY Or (currDhcsr And &H2FUL) And Data8Ctrl_And)
        AhbWriteMemoryWord(AddrDhcsr, Data32)
        currDhcsr = AhbReadDhcsr()
        Return currDhcsr
    End Function

    Public Function AhbIshalted() As Boolean
        Return (AhbReadDhcsr() And eDhcsr.S_IsHalted) <> 0
    End Function

    Public Sub AhbHalt()
        ' Freezes the watchdog before halting, so it does not count while the core is halted.
        ' AhbGo leaves it frozen.
        AhbIwdgState(False)
        AhbDhcsrOr(eDhcsr.C_Halt Or eDhcsr.C_DebugEn)
    End Sub

    Public Sub AhbGo()
        AhbDhcsrAnd(&HFF - eDhcsr.C_Halt)
    End Sub

    Public Sub AhbHaltOnResetVector()
        ' The DEMCR vector catch needs C_DebugEn in order to halt the core.
        AhbDhcsrOr(eDhcsr.C_DebugEn)
        'Next, set the reg to Halt on VC_Corereset.
        Dim u32 As UInt32 = eDemcrRW.HaltOnCoreReset
        ' Writes all of DEMCR: bit 0 set, every other bit cleared.
        AhbWriteMemoryWord(&HE000EDFCUI, u32)
    End Sub

    Public Sub AhbGoOnResetVector()
        AhbDhcsrOr(eDhcsr.C_DebugEn)
        Dim u32 As UInt32 = 0
        ' Clears every DEMCR bit, the reset vector catch included; DHCSR debug enable stays set.
        AhbWriteMemoryWord(&HE000EDFCUI, u32)
    End Sub


    ' The IWDG (Independent Watchdog) is started by writing the value 0xCCCC in the Key register (IWDG_KR). The
    ' IWDG then counts down from the reset value of 0x0FFF. It is possible to freeze the IWDG counter when the
    ' microcontroller enters debug mode - refer to Section 29.16.2: Debug support.

    ' The Independent Watchdog peripheral can be optionally frozen in debug mode by setting the DBG_IWDG_STOP
    'bit in the DBGMCU_CR register (see Section 31.16.2).
    Public Sub AhbIwdgState(ByVal enable As Boolean)
        Const DBGMCU_CR_LOC As UInt32 = &HE0042004UI
        Dim u32 As UInt32 = 0
        AhbReadMemoryWord(DBGMCU_CR_LOC, u32) 'Dbgmcu_cr = &hE0042004
        ' Bit 8 of DBGMCU_CR is DBG_IWDG_STOP: cleared here, set in the Else branch.
        If enable Then
            u32 = u32 And (&HFFFFFFFFFFFFFFFFUL - &H100UL) 'iwdg keeps running in debug mode.
        Else
            u32 = u32 Or (1 << 8)
        End If
        AhbWriteMemoryWord(DBGMCU_CR_LOC, u32)
    End Sub

    Public Function AhbReadDpStat() As eDpCtrlStatus
        SetIr9(eBScIr5.BYPASS, eDbgIr4.DPACC)
        SetDr36(0, eDpReg.CtrlStat, eRnw.R)
        ' The CTRL/STAT read is posted; this following scan returns its value.
        SetDr36(0, eDpReg.Rdbuff, eRnw.R)
        ' The low 3 captured bits are the ack, and \ 8 shifts them out. Raw &H102 gives &H20, the
        ' sticky error bit.
        Dim stat As UInt32 = (myVal40(ReadDataBuffer, 0) \ 8) And &HFFFFFFFFL
        If (stat And eDpCtrlStatus.RW_StickyError) <> 0 Then
            Debug.Print("AhbReadDpStat(): Sticky Error")
        Else
            Debug.Print("AhbReadDpStat(): NO Sticky Error")
        End If
        Return CType(stat, eDpCtrlStatus)
    End Function

    Public Sub AhbClearStickyError()
        AhbReadDpStat()
        SetIr9(eBScIr5.BYPASS, eDbgIr4.DPACC)
        ' Bit 5 (&H20) of this value is the RW_StickyError bit.
        SetDr36(&H54000022, eDpReg.CtrlStat, eRnw.W)
        Debug.Print("Cleared any Sticky error")
    End Sub

    Public Function AhbReadApStat() As eApCtrlStatus
        SetIr9(eBScIr5.BYPASS, eDbgIr4.DPACC)
        SetDr36(0, eDpReg.ApSelect, eRnw.W)
        SetIr9(eBScIr5.BYPASS, eDbgIr4.APACC)
        SetDr36(&HA3000022UI, eDpReg.Reserved, eRnw.R)
        SetDr36(0, eDpReg.Rdbuff, eRnw.R)
        ' Same decode as AhbReadDpStat: ack bits shifted out, 32 data bits kept.
        Dim stat As UInt32 = (myVal40(ReadDataBuffer, 0) \ 8) And &HFFFFFFFFL
        Return CType(stat, eApCtrlStatus)
    End Function

    ''' <summary>
    ''' Bit fields of the CSW value that AhbReadApStat returns.
    ''' </summary>
    Enum eApCtrlStatus As UInt32 ' See P3-61:62. AP Control/Status Word register.

        Size8bits = 0  ' Access size
        Size16bits = 1
        Size32bits = 2
        SizeMask = 7

        AddrIncSingle = 1 << 4 '=&h10  Auto-increment TAR address after each data read/write: single
        AddrIncPacked = 2 << 4 '=&h20  Auto-increment TAR address: packed
        AddrIncMask = 3 << 4 '=&h30  Mask address incrementing bits.

        AhbTransfersAllowed = 1 << 6 '= &h40: Debug transfers permitted on AHB bus.
        AhbTransferBusy = 1 << 7 ' Transfer is in progress on AHB bus.

        MasterIsDebugNotCore = 1 << 29 'master for current AHB transfer is a debug unit, not cortex-core.
    End Enum

#Region " Determine TARGET-CPU-ID "
    Public Sub AhbReadIdr(ByRef TargetIdStr As String)
        For i As Integer = 0 To 111
            ' Any byte the scans below do not overwrite stays 153 (&H99).
            ReadDataBuffer(i) = 153
        Next

        SetIr9(eBScIr5.BYPASS, eDbgIr4.DPACC)
        ' &HF0 selects AP register bank &HF; the Rdbuff slot then addresses the IDR at offset
        ' &HFC.
        SetDr36(&HF0, eDpReg.ApSelect, eRnw.W) 'Select the AP ID register bank.

        SetIr9(eBScIr5.BYPASS, eDbgIr4.APACC) 'switch to APACC-DR

        SetDr36(0, eDpReg.Rdbuff, eRnw.R)

        SetDr36(0, eDpReg.Rdbuff, eRnw.R)
        Dim ApidR As UInt32 = RetDr32()

        ' GetApIdName needs the 8-digit string that padhex32 gives.
        Dim ApidStr As String = padhex32(Hex(ApidR))

        TargetIdStr = " " & ApidStr & "  " & GetApIdName(ApidStr)

    End Sub

    ''' <summary>
    ''' Reads single hex digits by position, most significant first: index 0 = bits 31:28, 2 =
    ''' 23:20, 3 = 19:16, 6 = 7:4, 7 = 3:0. Strings shorter than 8 throw. "10770011" gives "Rev1
    ''' ARMid MemClass M3-core AMBA-AHB".
    ''' </summary>
    Public Function GetApIdName(ByVal id As String) As String
        Dim Rev As String = id.Substring(0, 1)
        Dim Id_bit5 As String = id.Substring(2, 1)
        Dim J_group_class As String = id.Substring(3, 1)
        Dim Core_Id As String = id.Substring(6, 1)
        Dim AHB_typeId As String = id.Substring(7, 1)

        Dim idr_r As String = "Rev" & Rev
        Dim idr_idef As String = IIf(Id_bit5 = "7", "ARMid", "?id")  'JEDEC manuf id
        Dim idr_cls As String = IIf(J_group_class = "7", "MemClass", "?Class")
        Dim idr_Core_Id As String = IIf(Core_Id = "1", "M3-core", "?-core")
        Dim idr_btype As String = IIf(AHB_typeId = "1", "AMBA-AHB", "?-AHB")
        Return idr_r & " " & idr_idef & " " & idr_cls & " " & idr_Core_Id & " " & idr_btype
    End Function
#End Region
End Module
