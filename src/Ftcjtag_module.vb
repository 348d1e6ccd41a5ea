' Exposes the FTCJTAG native library to the program through one shared wrapper object, `MyDll`,
' whose methods pick the 32-bit or the 64-bit library on every call. Each wrapper method tests the
' process pointer width with `isWin64`. It then forwards its arguments unchanged to a `Declare` in
' either `FtcJtag32` (library "ftcjtag") or `FtcJtag64` (library "ftcjtag64"), and returns the
' native status code. The wrapper keeps no state of its own: device handles and any queued read
' commands live on the native side. The structure and enums at the end supply the GPIO settings,
' the success code and a TAP state used with these calls.
Option Explicit On
Option Strict On

Module Ftcjtag_module

    ''' <summary>
    ''' Module members are shared, so this single instance is reachable from anywhere in the
    ''' program; it holds no fields, so one instance serves every caller.
    ''' </summary>
    Public MyDll As New FtcJtag_wrapper
    ''' <summary>
    ''' Every public method has the same two-branch form, so adding a native function means adding a
    ''' `Declare` to both private classes below plus one dispatching method here.
    ''' </summary>
    Public Class FtcJtag_wrapper

        '32/64 bit runtime detection
        Function isWin64() As Boolean
            ' `IntPtr.Size` reports the width of the running process, 8 bytes for a 64-bit process
            ' and 4 for a 32-bit one, so a 32-bit build on 64-bit Windows still takes the 32-bit
            ' library; the test is repeated on each call rather than cached.
            If IntPtr.Size >= 8 Then
                Return True
            Else
                Return False
            End If

        End Function

        ' JTAG Initialization functions
        Public Function JTAG_GetDllVersion(ByRef DllVersion As String, ByRef BufferSize As Integer) As Integer
            ' A `Declare` is bound only when first called, so only the library matching the
            ' process width is ever loaded and the other one need not be present.
            If (isWin64()) Then
                Return FtcJtag64.JTAG_GetDllVersion(DllVersion, BufferSize)
            Else
                Return FtcJtag32.JTAG_GetDllVersion(DllVersion, BufferSize)
            End If

        End Function
        ''' <summary>
        ''' The two `FTC_GPIO_T` values go to the native side by reference; the two Boolean flags,
        ''' like every Boolean in these declarations, are marshaled as 4-byte Win32 BOOL values by
        ''' default.
        ''' </summary>
        Public Function JTAG_SetGPIOs(ByVal ftHandle As Integer, ByVal GPIOL_Enable As Boolean, ByRef GPIOL_Dir_State As FTC_GPIO_T, ByVal GPIOH_Enable As Boolean, ByRef GPIOH_Dir_State As FTC_GPIO_T) As Integer
            If (isWin64()) Then
                Return FtcJtag64.JTAG_SetGPIOs(ftHandle, GPIOL_Enable, GPIOL_Dir_State, GPIOH_Enable, GPIOH_Dir_State)
            Else
                Return FtcJtag32.JTAG_SetGPIOs(ftHandle, GPIOL_Enable, GPIOL_Dir_State, GPIOH_Enable, GPIOH_Dir_State)
            End If
        End Function
        ''' <summary>
        ''' StatusCode and ErrorMsg are ByRef here but ByVal in the native declaration, so the
        ''' native function receives copies of them; strings in these `Declare` statements are
        ''' marshaled as ANSI because no character set is given. Callers use this method to turn a
        ''' nonzero return code into text.
        ''' </summary>
        Public Function JTAG_GetErrorCodeString(ByVal Language As String, ByRef StatusCode As Integer, ByRef ErrorMsg As String, ByVal BufferSize As Integer) As Integer
            If (isWin64()) Then
                Return FtcJtag64.JTAG_GetErrorCodeString(Language, StatusCode, ErrorMsg, BufferSize)
            Else
                Return FtcJtag32.JTAG_GetErrorCodeString(Language, StatusCode, ErrorMsg, BufferSize)
            End If

        End Function
        ''' <summary>
        ''' NumDevices is a VB `Long`, which is 64 bits wide.
        ''' </summary>
        Public Function JTAG_GetNumDevices(ByRef NumDevices As Long) As Integer
            If (isWin64()) Then
                Return FtcJtag64.JTAG_GetNumDevices(NumDevices)
            Else
                Return FtcJtag32.JTAG_GetNumDevices(NumDevices)
            End If
        End Function
        ''' <summary>
        ''' The index is ByRef here but ByVal in the native declaration, so the native call cannot
        ''' change the caller's variable.
        ''' </summary>
        Public Function JTAG_GetDeviceNameLocID(ByRef DeviceNameIndex As Integer, ByRef DeviceName As String, ByVal BufferSize As Integer, ByRef lpLocationID As Long) As Integer
            If (isWin64()) Then
                Return FtcJtag64.JTAG_GetDeviceNameLocID(DeviceNameIndex, DeviceName, BufferSize, lpLocationID)

            Else
                Return FtcJtag32.JTAG_GetDeviceNameLocID(DeviceNameIndex, DeviceName, BufferSize, lpLocationID)
            End If

        End Function
        ''' <summary>
        ''' The handle comes back in a `Long`, while Close, InitDevice, Write and the other calls
        ''' take an `Integer` handle. Under `Option Strict On`, callers must narrow it explicitly,
        ''' for example with `CInt`.
        ''' </summary>
        Public Function JTAG_OpenEx(ByVal DeviceName As String, ByVal LocationID As Integer, ByRef SetHandle As Long) As Integer
            If (isWin64()) Then
                Return FtcJtag64.JTAG_OpenEx(DeviceName, LocationID, SetHandle)
            Else
                Return FtcJtag32.JTAG_OpenEx(DeviceName, LocationID, SetHandle)
            End If

        End Function
        Public Function JTAG_Close(ByVal Handle As Integer) As Integer
            If (isWin64()) Then
                Return FtcJtag64.JTAG_Close(Handle)
            Else
                Return FtcJtag32.JTAG_Close(Handle)
            End If
        End Function
        ''' <summary>
        ''' Takes the handle returned by `JTAG_OpenEx` together with a clock divisor.
        ''' </summary>
        Public Function JTAG_InitDevice(ByVal Handle As Integer, ByVal ClockDivisor As Integer) As Integer
            If (isWin64()) Then
                Return FtcJtag64.JTAG_InitDevice(Handle, ClockDivisor)
            Else
                Return FtcJtag32.JTAG_InitDevice(Handle, ClockDivisor)
            End If
        End Function
        ''' <summary>
        ''' Takes no handle, so the frequency for a given divisor can be asked for before any device
        ''' is opened.
        ''' </summary>
        Public Function JTAG_GetClock(ByVal ClockDivisor As Integer, ByRef lpClockHz As Long) As Integer
            If (isWin64()) Then
                Return FtcJtag64.JTAG_GetClock(ClockDivisor, lpClockHz)
            Else
                Return FtcJtag32.JTAG_GetClock(ClockDivisor, lpClockHz)
            End If

        End Function
        ''' <summary>
        ''' Unlike `JTAG_GetClock`, this applies the divisor to an open device; the resulting
        ''' frequency comes back through `lpClockFreqHz`.
        ''' </summary>
        Public Function JTAG_SetClock(ByVal Handle As Integer, ByVal ClockDivisor As Integer, ByRef lpClockFreqHz As Long) As Integer
            If (isWin64()) Then
                Return FtcJtag64.JTAG_SetClock(Handle, ClockDivisor, lpClockFreqHz)
            Else
                Return FtcJtag32.JTAG_SetClock(Handle, ClockDivisor, lpClockFreqHz)
            End If

        End Function
        ' JTAG Write comands  
        Public Function JTAG_Write(ByVal Handle As Integer, ByVal bIrNotDr As Boolean, ByVal NumBitsToW As Integer, ByVal WriteDataBuff() As Byte, ByVal NumBytesToW As Integer, ByVal TapEndState As Integer) As Integer
            ' The write buffer is a byte array of a blittable type, so the native side receives a
            ' pointer to its first element for the length of the call.
            If (isWin64()) Then
                Return FtcJtag64.JTAG_Write(Handle, bIrNotDr, NumBitsToW, WriteDataBuff, NumBytesToW, TapEndState)
            Else
                Return FtcJtag32.JTAG_Write(Handle, bIrNotDr, NumBitsToW, WriteDataBuff, NumBytesToW, TapEndState)
            End If
        End Function
        ''' <summary>
        ''' ReadDataBuff is ByRef here but ByVal in the native declaration. The caller must
        ''' therefore allocate it beforehand, and the data arrives inside that same array rather
        ''' than in a new one; NumBytesGot reports how many bytes were filled.
        ''' </summary>
        Public Function JTAG_WriteRead(ByVal Handle As Integer, ByVal bIrNotdr As Boolean, ByVal NumBitsToRW As Integer, ByVal WriteDataBuff() As Byte, ByVal NumBytesToRW As Integer, ByRef ReadDataBuff() As Byte, ByRef NumBytesGot As Long, ByVal TapEndState As Integer) As Integer
            If (isWin64()) Then
                Return FtcJtag64.JTAG_WriteRead(Handle, bIrNotdr, NumBitsToRW, WriteDataBuff, NumBytesToRW, ReadDataBuff, NumBytesGot, TapEndState)
            Else
                Return FtcJtag32.JTAG_WriteRead(Handle, bIrNotdr, NumBitsToRW, WriteDataBuff, NumBytesToRW, ReadDataBuff, NumBytesGot, TapEndState)
            End If

        End Function
        ' JTAG Read comands  
        Public Function JTAG_ClearCmdSequence() As Integer
            ' Together with `JTAG_AddReadCmd`, this takes no handle, so the command sequence it
            ' affects is held by the native library rather than by this wrapper.
            If (isWin64()) Then
                Return FtcJtag64.JTAG_ClearCmdSequence()
            Else
                Return FtcJtag32.JTAG_ClearCmdSequence()
            End If
        End Function
        ''' <summary>
        ''' Each call adds one read command for the IR or DR register, with a bit count and the TAP
        ''' state to end in; no device is touched until `JTAG_ExecuteCmdSequence` runs.
        ''' </summary>
        Public Function JTAG_AddReadCmd(ByVal bIrNotDr As Boolean, ByVal NumBitsToR As Integer, ByVal TapEndState As Integer) As Integer
            If (isWin64()) Then
                Return FtcJtag64.JTAG_AddReadCmd(bIrNotDr, NumBitsToR, TapEndState)
            Else
                Return FtcJtag32.JTAG_AddReadCmd(bIrNotDr, NumBitsToR, TapEndState)
            End If
        End Function
        ''' <summary>
        ''' Of the three sequence calls, this is the only one given a handle; results land in the
        ''' caller's preallocated buffer, and their byte count is returned in NumBytesGot.
        ''' </summary>
        Public Function JTAG_ExecuteCmdSequence(ByVal Handle As Integer, ByVal ReadCmdSequenceDataBuff() As Byte, ByRef NumBytesGot As Long) As Integer
            If (isWin64()) Then
                Return FtcJtag64.JTAG_ExecuteCmdSequence(Handle, ReadCmdSequenceDataBuff, NumBytesGot)
            Else
                Return FtcJtag32.JTAG_ExecuteCmdSequence(Handle, ReadCmdSequenceDataBuff, NumBytesGot)
            End If
        End Function


        ''' <summary>
        ''' These declarations must stay identical to those in `FtcJtag64` apart from the library
        ''' name, since the wrapper calls both sets with the same arguments.
        ''' </summary>
        Private Class FtcJtag32
            ' JTAG Initialization functions
            Declare Function JTAG_SetGPIOs Lib "ftcjtag" (ByVal ftHandle As Integer, ByVal GPIOL_Enable As Boolean, ByRef GPIOL_Dir_State As FTC_GPIO_T, ByVal GPIOH_Enable As Boolean, ByRef GPIOH_Dir_State As FTC_GPIO_T) As Integer
            Declare Function JTAG_GetErrorCodeString Lib "ftcjtag" (ByVal Language As String, ByVal StatusCode As Integer, ByVal ErrorMsg As String, ByVal BufferSize As Integer) As Integer
            Declare Function JTAG_GetNumDevices Lib "ftcjtag" (ByRef NumDevices As Long) As Integer
            Declare Function JTAG_GetDeviceNameLocID Lib "ftcjtag" (ByVal DeviceNameIndex As Integer, ByVal DeviceName As String, ByVal BufferSize As Integer, ByRef lpLocationID As Long) As Integer
            Declare Function JTAG_OpenEx Lib "ftcjtag" (ByVal DeviceName As String, ByVal LocationID As Integer, ByRef SetHandle As Long) As Integer
            Declare Function JTAG_Close Lib "ftcjtag" (ByVal Handle As Integer) As Integer
            Declare Function JTAG_InitDevice Lib "ftcjtag" (ByVal Handle As Integer, ByVal ClockDivisor As Integer) As Integer
            Declare Function JTAG_GetClock Lib "ftcjtag" (ByVal ClockDivisor As Integer, ByRef lpClockHz As Long) As Integer
            Declare Function JTAG_SetClock Lib "ftcjtag" (ByVal Handle As Integer, ByVal ClockDivisor As Integer, ByRef lpClockFreqHz As Long) As Integer
            ' JTAG Write Commands
            Declare Function JTAG_Write Lib "ftcjtag" (ByVal Handle As Integer, ByVal bIrNotDr As Boolean, ByVal NumBitsToW As Integer, ByVal WriteDataBuff() As Byte, ByVal NumBytesToW As Integer, ByVal TapEndState As Integer) As Integer
            Declare Function JTAG_WriteRead Lib "ftcjtag" (ByVal Handle As Integer, ByVal bIrNotdr As Boolean, ByVal NumBitsToRW As Integer, ByVal WriteDataBuff() As Byte, ByVal NumBytesToW As Integer, ByVal ReadDataBuff() As Byte, ByRef lpNumBytesGot As Long, ByVal TapEndState As Integer) As Integer
            ' JTAG Read comands  
            Declare Function JTAG_ClearCmdSequence Lib "ftcjtag" () As Integer
            Declare Function JTAG_AddReadCmd Lib "ftcjtag" (ByVal bIrNotDr As Boolean, ByVal NumBitsToR As Integer, ByVal TapEndState As Integer) As Integer
            Declare Function JTAG_ExecuteCmdSequence Lib "ftcjtag" (ByVal Handle As Integer, ByVal ReadCmdSequenceDataBuff() As Byte, ByRef lpNumBytesGot As Long) As Integer
            Declare Function JTAG_GetDllVersion Lib "ftcjtag" (ByVal DllVersion As String, ByVal BufferSize As Integer) As Integer
        End Class

        ''' <summary>
        ''' The 64-bit counterpart of `FtcJtag32`; it is chosen whenever `isWin64` returns True.
        ''' </summary>
        Private Class FtcJtag64
            ' JTAG Initialization functions
            Declare Function JTAG_SetGPIOs Lib "ftcjtag64" (ByVal ftHandle As Integer, ByVal GPIOL_Enable As Boolean, ByRef GPIOL_Dir_State As FTC_GPIO_T, ByVal GPIOH_Enable As Boolean, ByRef GPIOH_Dir_State As FTC_GPIO_T) As Integer
            Declare Function JTAG_GetErrorCodeString Lib "ftcjtag64" (ByVal Language As String, ByVal StatusCode As Integer, ByVal ErrorMsg As String, ByVal BufferSize As Integer) As Integer
            Declare Function JTAG_GetNumDevices Lib "ftcjtag64" (ByRef NumDevices As Long) As Integer
            Declare Function JTAG_GetDeviceNameLocID Lib "ftcjtag64" (ByVal DeviceNameIndex As Integer, ByVal DeviceName As String, ByVal BufferSize As Integer, ByRef lpLocationID As Long) As Integer
            Declare Function JTAG_OpenEx Lib "ftcjtag64" (ByVal DeviceName As String, ByVal LocationID As Integer, ByRef SetHandle As Long) As Integer
            Declare Function JTAG_Close Lib "ftcjtag64" (ByVal Handle As Integer) As Integer
            Declare Function JTAG_InitDevice Lib "ftcjtag64" (ByVal Handle As Integer, ByVal ClockDivisor As Integer) As Integer
            Declare Function JTAG_GetClock Lib "ftcjtag64" (ByVal ClockDivisor As Integer, ByRef lpClockHz As Long) As Integer
            Declare Function JTAG_SetClock Lib "ftcjtag64" (ByVal Handle As Integer, ByVal ClockDivisor As Integer, ByRef lpClockFreqHz As Long) As Integer
            ' JTAG Write Commands
            Declare Function JTAG_Write Lib "ftcjtag64" (ByVal Handle As Integer, ByVal bIrNotDr As Boolean, ByVal NumBitsToW As Integer, ByVal WriteDataBuff() As Byte, ByVal NumBytesToW As Integer, ByVal TapEndState As Integer) As Integer
            Declare Function JTAG_WriteRead Lib "ftcjtag64" (ByVal Handle As Integer, ByVal bIrNotdr As Boolean, ByVal NumBitsToRW As Integer, ByVal WriteDataBuff() As Byte, ByVal NumBytesToW As Integer, ByVal ReadDataBuff() As Byte, ByRef lpNumBytesGot As Long, ByVal TapEndState As Integer) As Integer
            ' JTAG Read comands  
            Declare Function JTAG_ClearCmdSequence Lib "ftcjtag64" () As Integer
            Declare Function JTAG_AddReadCmd Lib "ftcjtag64" (ByVal bIrNotDr As Boolean, ByVal NumBitsToR As Integer, ByVal TapEndState As Integer) As Integer
            Declare Function JTAG_ExecuteCmdSequence Lib "ftcjtag64" (ByVal Handle As Integer, ByVal ReadCmdSequenceDataBuff() As Byte, ByRef lpNumBytesGot As Long) As Integer
            Declare Function JTAG_GetDllVersion Lib "ftcjtag64" (ByVal DllVersion As String, ByVal BufferSize As Integer) As Integer
        End Class

    End Class


    ''' <summary>
    ''' Holds the direction and level settings for four pins, with an Out flag and a High flag for
    ''' each, and is passed by reference to `JTAG_SetGPIOs` for both the low and the high pin
    ''' groups. The default sequential layout keeps the field order, which the native side reads in
    ''' that order.
    ''' </summary>
    Public Structure FTC_GPIO_T
        Public set1Out As Boolean
        Public set1High As Boolean
        Public set2Out As Boolean
        Public set2High As Boolean
        Public set3Out As Boolean
        Public set3High As Boolean
        Public set4Out As Boolean
        Public set4High As Boolean
    End Structure

#Region "Function return codes"

    ''' <summary>
    ''' Every wrapper method returns an `Integer` status; compare it with `FTC_SUCCESS`, and pass
    ''' any other value to `JTAG_GetErrorCodeString` for a description.
    ''' </summary>
    Public Enum Function_Return_Codes_Enumeration

        ' DLL function return codes
        FTC_SUCCESS = 0

    End Enum

#End Region

#Region "Tap state machine states"

    ''' <summary>
    ''' Its values are passed as the `Integer` TapEndState argument of `JTAG_Write`,
    ''' `JTAG_WriteRead` and `JTAG_AddReadCmd`.
    ''' </summary>
    Public Enum TAP_state
        ' Tap state machine stable states
        RUN_TEST_IDLE = 2
    End Enum

#End Region

End Module
