''' <summary>
''' Converts between little-endian byte arrays, hex strings and integers, and loads a binary file
''' into a byte buffer padded with &amp;HFF. The hex helpers build on each other: myHex8 pads one
''' byte and myHex32 joins four of them with the highest index first. myVal32 and myVal40 assemble
''' four or five bytes, least significant byte first. LoadFile checks the file size, then reads the
''' file.
''' </summary>
Module Utils_module
    Public Function myHex8(ByVal u8 As Byte) As String
        Dim r As String = "0" & Hex(u8)
        ' Prefixing "0" and keeping the right two characters pads single-digit values, so 10 gives
        ' "0A" and 255 gives "FF".
        myHex8 = Right(r, 2)
    End Function
    Public Function myHex32(ByVal u8() As Byte, ByVal startIndexLSB As Byte) As String
        Dim i As Integer = startIndexLSB
        ' Bytes 78 56 34 12, starting at startIndexLSB, give "12345678".
        myHex32 = myHex8(u8(i + 3)) & myHex8(u8(i + 2)) & myHex8(u8(i + 1)) & myHex8(u8(i + 0))
    End Function
    Public Function myVal32(ByVal u8() As Byte, ByVal startindexLSB As Byte) As Int64
        Dim i As Integer = startindexLSB
        Dim v As Int64 = u8(i + 3)
        v = ((v * 256) + u8(i + 2))
        v = ((v * 256) + u8(i + 1))
        v = ((v * 256) + u8(i + 0))
        Return v
    End Function
    Public Function myVal40(ByVal u8() As Byte, ByVal startindexLSB As Byte) As Int64
        Dim i As Integer = startindexLSB
        ' Starts from the top byte and multiplies by 256 at each step, so bytes 01 00 00 00 00
        ' give 1.
        Dim v As Int64 = u8(i + 4)
        v = ((v * 256) + u8(i + 3))
        v = ((v * 256) + u8(i + 2))
        v = ((v * 256) + u8(i + 1))
        v = ((v * 256) + u8(i + 0))
        Return v
    End Function
    Public Function padhex32(ByVal hexstr As String) As String
        padhex32 = Right(("00000000" & hexstr), 8)
    End Function

    Function unhex(ByVal hex As String) As Int64
        Dim v2 As Int64
        ' Strings of any other length fall through to return 1.
        If hex.Length > 0 And hex.Length <= 8 Then
            v2 = 0
            ' Works from right to left, weighting each digit by 16 to the power of its distance
            ' from the right, so "1F" gives 15 + 1*16 = 31.
            For i = hex.Length - 1 To 0 Step -1
                Dim c As String = hex.Substring(i, 1)
                Dim x As Byte = 0  'Default to 0 for non-hex characters.
                If "abcdef".Contains(c.ToLower) Then x = Asc(c.ToLower) - Asc("a") + &HA
                If "0123456789".Contains(c) Then x = Asc(c) - Asc("0")
                v2 = v2 + x * (16 ^ (hex.Length - 1 - i))
            Next
            Return v2
        End If
        Return 1  'Error!
    End Function

    Public Function LoadFile(ByVal filename As String, ByRef b() As Byte, ByVal Numbytes As UInt32, ByRef bytes As UInt32) _
    As Boolean
        Dim FileI As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(filename)
        bytes = FileI.Length
        ' A file that is empty or larger than 1,048,576 bytes gets a message, and the function
        ' returns Nothing, which is False.
        If bytes = 0 Or 1024 * 1024 < bytes Then
            MsgBox("Aborting file Read: Bad file size:" & bytes.ToString & " bytes (<0 or >1MB). Have you got the right file? " & filename)
            Return Nothing
        End If
        b = My.Computer.FileSystem.ReadAllBytes(filename)
        bytes = b.Length 'Use the total/minimum of the Bytes in the file and the specified buffer size.
        ' A nonzero Numbytes smaller than the file shortens the count. Zero keeps the whole file.
        If Numbytes < bytes And Numbytes > 0 Then bytes = Numbytes 'limit.
        ' ReDim sets the upper bound to bytes + 2, so b holds three extra elements, set to &HFF,
        ' that fill out the last word: a 101-byte file gives b(0..103).
        ReDim Preserve b(bytes + 2)
        b(bytes) = &HFF : b(bytes + 1) = &HFF : b(bytes + 2) = &HFF
        Return True
    End Function
End Module
