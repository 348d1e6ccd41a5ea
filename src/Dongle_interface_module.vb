Option Explicit On

Module Dongle_interface_module

	Public ftStatus As Integer
		Public ftHandle As Long

		' Used in multiple places when performing writes or reads to/from JTAG device
		Const WRITE_DATA_BUFFER_SIZE As Integer = 256
	Public WriteDataBuffer(WRITE_DATA_BUFFER_SIZE - 1) As Byte
	Const READ_DATA_BUFFER_SIZE As Integer = 256
	Public ReadDataBuffer(READ_DATA_BUFFER_SIZE - 1) As Byte
	Const READ_CMDS_DATA_BUFFER_SIZE As Integer = 512
	Public ReadCmdSequenceDataBuffer(READ_CMDS_DATA_BUFFER_SIZE - 1) As Byte

	Public NumBytesReturned As Long

		' Used for error reporting
		Const MAX_NUM_ERROR_MESSAGE_CHARS As Integer = 100

		Public Const FTC_SUCCESS As Integer = 0
		Public Const FTC_TRUE As Boolean = True
		Public Const FTC_FALSE As Boolean = False
		Public Const FTC_DIRECTION_OUT As Boolean = True
		Public Const FTC_LEVEL_HIGH As Boolean = True
		Public Const FTC_LEVEL_LOW As Boolean = False

	Private GPIOL As FTC_GPIO_T
	Private GPIOH As FTC_GPIO_T
	''' <summary>
	''' Every pin becomes an output driven high, so the reset routines change only the pins they
	''' pull low.
	''' </summary>
	Private Sub InitGpios()
			GPIOL.set1Out = FTC_DIRECTION_OUT
			GPIOL.set2Out = FTC_DIRECTION_OUT
			GPIOL.set3Out = FTC_DIRECTION_OUT
			GPIOL.set4Out = FTC_DIRECTION_OUT
			GPIOL.set1High = FTC_LEVEL_HIGH
			GPIOL.set2High = FTC_LEVEL_HIGH
			GPIOL.set3High = FTC_LEVEL_HIGH
			GPIOL.set4High = FTC_LEVEL_HIGH
			GPIOH.set1Out = FTC_DIRECTION_OUT
			GPIOH.set2Out = FTC_DIRECTION_OUT
			GPIOH.set3Out = FTC_DIRECTION_OUT
			GPIOH.set4Out = FTC_DIRECTION_OUT
			GPIOH.set1High = FTC_LEVEL_HIGH
			GPIOH.set2High = FTC_LEVEL_HIGH
			GPIOH.set3High = FTC_LEVEL_HIGH
			GPIOH.set4High = FTC_LEVEL_HIGH
			ftStatus = MyDll.JTAG_SetGPIOs(ftHandle, FTC_TRUE, GPIOL, FTC_TRUE, GPIOH)
		End Sub


		Public Sub ReportErrors(ByVal ftStatus As Integer)
			' The string is pre-filled to the length passed below, so the call has room to write
			' the message.
			Dim StatusString As String = New String(Chr(0), MAX_NUM_ERROR_MESSAGE_CHARS) ' must be String object

			If ftStatus <> FTC_SUCCESS Then
				' This assigns the parameter, not the module-level ftStatus.
				ftStatus = MyDll.JTAG_GetErrorCodeString("EN", ftStatus, StatusString, MAX_NUM_ERROR_MESSAGE_CHARS)
				'StatusString contains message if call to JTAG_GetErrorCodeString returned FTC_SUCCESS
				MsgBox(StatusString)
			End If
		End Sub

		Public Sub SRSTn()
		If ftHandle <> 0 Then
			InitGpios()
			' InitGpios has already written all-high, so this gives a clean 200 ms low pulse on
			' GPIOL pin 3.
			GPIOL.set3High = FTC_LEVEL_LOW
			ftStatus = MyDll.JTAG_SetGPIOs(ftHandle, FTC_TRUE, GPIOL, FTC_TRUE, GPIOH)
            System.Threading.Thread.Sleep(200)
            GPIOL.set3High = FTC_LEVEL_HIGH
			ftStatus = MyDll.JTAG_SetGPIOs(ftHandle, FTC_TRUE, GPIOL, FTC_TRUE, GPIOH)

		End If
		End Sub

		Public Sub TRSTn()

		If ftHandle <> 0 Then
			InitGpios()
			' Pins 1 and 3 of GPIOH are pulled low together and released together after 200 ms.
			GPIOH.set3High = FTC_LEVEL_LOW
			GPIOH.set1High = FTC_LEVEL_LOW
			MyDll.JTAG_SetGPIOs(ftHandle, FTC_TRUE, GPIOL, FTC_TRUE, GPIOH)
            System.Threading.Thread.Sleep(200)
            GPIOH.set1High = FTC_LEVEL_HIGH
				GPIOH.set3High = FTC_LEVEL_HIGH
				MyDll.JTAG_SetGPIOs(ftHandle, FTC_TRUE, GPIOL, FTC_TRUE, GPIOH)
		End If

		End Sub

		Public Enum eBScIr5			 'BSc design.4 bits defined
			BYPASS = 31
		End Enum
    Public Enum eDbgIr4      'code in Dbg design .4 bits defined
        ABORT = 8
        DPACC = 10
        APACC = 11
        IDCODE = 14
        BYPASS = 15
    End Enum
    Enum eCmd
        IR = -1
        DR = 0
    End Enum

    Public Sub SetIr9(ByVal BScIr5 As eBScIr5, ByVal DbgIr4 As eDbgIr4)

        'Called to set the 9 bit IR
        Dim Tmp As Integer
        Tmp = 0

        ' The boundary-scan TAP's 5-bit IR sits above the debug TAP's 4-bit IR, giving 9 bits. For
        ' example, BYPASS (31) * 16 + IDCODE (14) = 510 = &H1FE, sent as bytes &HFE, &H01.
        Tmp = Tmp + (BScIr5 * 16)
        Tmp = Tmp + DbgIr4

        WriteDataBuffer(0) = Tmp And &HFF
        Tmp = Tmp \ 256
        WriteDataBuffer(1) = Tmp And &HFF

        'write 9 bits in ir
        ftStatus = MyDll.JTAG_Write(ftHandle, FTC_TRUE, 9, WriteDataBuffer, 2, TAP_state.RUN_TEST_IDLE)
    End Sub
    Enum eDpReg     '2 bits
        CtrlStat = 1   'under Dp
        Reserved = 0   'under Dp
        ApSelect = 2   'under Dp
        Rdbuff = 3
    End Enum
    Enum eRnw  '1 bit
        W = 0
        R = 1
    End Enum
    Public Sub SetDr36(ByVal Data32 As Long, ByVal DpReg2 As eDpReg, ByVal Rnw1 As eRnw)
        'Called to set the 36 bit SCAN32-Chain.
        Dim Tmp As Long

        Tmp = 0
        ' Layout is data in bits 35..3, register address in bits 2..1, read/write in bit 0. For
        ' example, Data32 = 1, CtrlStat, R gives 8 + 2 + 1 = 11, so byte 0 is &H0B. Long holds the
        ' 35-bit product without overflow.
        Tmp = Tmp + (Data32 * 8)
        Tmp = Tmp + (DpReg2 * 2)
        Tmp = Tmp + Rnw1


        WriteDataBuffer(0) = Tmp And &HFF
        Tmp = Tmp \ 256
        WriteDataBuffer(1) = Tmp And &HFF
        Tmp = Tmp \ 256
        WriteDataBuffer(2) = Tmp And &HFF
        Tmp = Tmp \ 256
        WriteDataBuffer(3) = Tmp And &HFF
        Tmp = Tmp \ 256
        ' Only the low nibble of this fifth byte carries scan bits; 36 bits need five bytes.
        WriteDataBuffer(4) = Tmp And &HFF
        'write 36 bits in dr
        ftStatus = MyDll.JTAG_WriteRead(ftHandle, FTC_FALSE, 36, WriteDataBuffer, 5, ReadDataBuffer, NumBytesReturned, TAP_state.RUN_TEST_IDLE)

    End Sub
    Function RetDr32() As UInteger
        Dim Tmp As Long
        Tmp = myVal40(ReadDataBuffer, 0)
        ' Dividing by 8 drops the three ack bits that RetDr3Ack reads from the same buffer.
        Return (Tmp \ 8) And &HFFFFFFFFUI
    End Function
    Public Enum eAck As Byte       'these are the possible ack answers in CMSIS Request.
        Wait = 1    ' Ack response from the DAP on the current JTAG command
        OkFault = 2    ' Ack response from the DAP on the current JTAG command

    End Enum
    Function RetDr3Ack() As eAck   'Called to get the answer after the above.Ack means this is the answer.
        ' The ack occupies the lowest three bits of the first byte returned by the last SetDr36.
        Return ReadDataBuffer(0) And &H7
    End Function
    Public Function GetName(ByVal id As UInteger) As String
        'purpose: To fill the combobox.
        Dim Ret As String
        Ret = "<unknown to this application>"
        ' The checks do not stop at a match, but the IDs differ, so at most one applies.
        If id = &H0 Then Ret = "Nothing"
        If id = &H3BA00477 Then Ret = "Dbg-TAP(ARM Cortex M3 r1p1 rel0)"       'AT91SAM
        If id = &H6412041 Then Ret = "BSc-TAP(STM32F10xxx)LD revA"            ' LD devices
        If id = &H6410041 Then Ret = "BSc-TAP(STM32F10xxx)MD revA"            ' MD devices
        If id = &H16410041 Then Ret = "BSc-TAP(STM32F10xxx)MD revBZY"            ' MD devices
        If id = &H6414041 Then Ret = "BSc-TAP(STM32F10xxx)HD revAZY"             ' HD devices
        If id = &H6430041 Then Ret = "BSc-TAP(STM32F10xxx)XL revA"           ' XL devices
        If id = &H6418041 Then Ret = "BSc-TAP(STM32F10xxx)CL revA,Z"          ' CL devices
        If id = &H3F0F0F0F Then Ret = "STD-TAP(STR71x) Unsupported here."       'Some ST chips
        Return Ret
    End Function

End Module
