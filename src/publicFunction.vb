' Shared helpers for a Windows Forms program. They pack integers and arrays into bytes and build
' length-prefixed containers, scramble text reversibly, trim and cut strings by ANSI byte count,
' handle date bytes, make random picks, draw label images, capture the screen and look up files.
' The packing functions are the base layer: intToBytes_3B and intToBytes_4B and their readers give
' big-endian fixed-width numbers, and the RAint functions add a sign byte. bytessToBytes and
' writeBytessToBytes build two different count-and-length containers from these, which Encrypt,
' StrsToBytes and stringsToBytes then use. serverIP and serverLoginPort are the only stored
' fields. The random helpers share the VB Rnd sequence, and dirs and dirFiles continue the VB Dir
' enumeration across calls.
Imports System.IO

Module publicFunction
    ''' <summary>
    ''' Program-wide settings reachable from any form; no function in this module reads or writes
    ''' them.
    ''' </summary>
    Public serverIP As String
    Public serverLoginPort As Integer


    ''' <summary>
    ''' Win32 imports that pass handles as 32-bit Integer; GetScreenBitmap calls CreateDC,
    ''' CreateCompatibleDC, CreateCompatibleBitmap, SelectObject, BitBlt, DeleteDC and DeleteObject
    ''' in that order.
    ''' </summary>
    Public Declare Function LockWindowUpdate Lib "user32" (ByVal hwndLock As Integer) As Integer
    Public Declare Function GetDC Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function SelectObject Lib "gdi32" (ByVal hdc As Integer, ByVal hObject As Integer) As Integer
    Public Declare Function BitBlt Lib "gdi32" (ByVal hDestDC As Integer, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hSrcDC As Integer, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal dwRop As Integer) As Integer
    Public Declare Function CreateCompatibleBitmap Lib "gdi32" (ByVal hdc As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
    Public Declare Function CreateDC Lib "gdi32" Alias "CreateDCA" (ByVal lpDriverName As String, ByVal lpDeviceName As String, ByVal lpOutput As String, ByRef lpInitData As Integer) As Integer
    Public Declare Function CreateCompatibleDC Lib "gdi32" (ByVal hdc As Integer) As Integer
    Public Declare Function DeleteDC Lib "gdi32" (ByVal hdc As Integer) As Integer
    Public Declare Function DeleteObject Lib "gdi32" (ByVal hObject As Integer) As Integer


    ''' <summary>
    ''' MCI command-string call through the ANSI alias; the caller supplies a buffer string and its
    ''' length for the reply text.
    ''' </summary>
    Public Declare Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" (ByVal lpstrCommand As String, ByVal lpstrReturnString As String, ByVal uReturnLength As Integer, ByVal hwndCallback As Integer) As Integer

    ''' <summary>
    ''' Builds an RTF fragment, not a whole document. Backslashes and braces are escaped before
    ''' control words are added so those stay unescaped. Black (0,0,0) adds no colour table; R=255
    ''' wraps the text as {\colortbl;\red255\green0\blue0;}\cf1 text\cf0 . Str puts a space before
    ''' non-negative numbers, hence Trim.
    ''' </summary>
    Public Function txtToRtf(ByVal txt As String, Optional ByVal bold As Boolean = False, Optional ByVal R As Byte = 0, Optional ByVal G As Byte = 0, Optional ByVal B As Byte = 0) As String
        txtToRtf = txt
        ' Backslashes are doubled first; doing it after the brace step would double the
        ' backslashes that step inserts.
        txtToRtf = txtToRtf.Replace("\", "\\")
        txtToRtf = txtToRtf.Replace("{", "\{").Replace("}", "\}")
        ' Only CRLF pairs become \par; a bare LF or CR passes through unchanged.
        txtToRtf = txtToRtf.Replace(vbCrLf, "\par ")
        If bold Then txtToRtf = "\b " & txtToRtf & "\b0"
        If R = 0 And G = 0 And B = 0 Then
        Else
            ' The colour table holds an empty default entry and then one entry, so \cf1 selects
            ' the given colour and \cf0 switches back to the default.
            txtToRtf = "{\colortbl;\red" & Trim(Str(R)) & "\green" & Trim(Str(G)) & "\blue" & Trim(Str(B)) & ";}\cf1 " & txtToRtf & "\cf0 "
        End If
    End Function
    ''' <summary>
    ''' Copies every character outside angle-bracket tags: for "a&lt;b&gt;c&lt;/b&gt;" the tags are
    ''' skipped and "ac" comes back. Input that leaves no characters, the empty string included,
    ''' yields Nothing because the accumulator is never assigned.
    ''' </summary>
    Public Function removeHtmDivStr(ByVal htm As String) As String
        Dim index As Integer
        Dim goRemoveHtmDivStr As String
        Dim AddStr As Boolean = True
        For index = 0 To htm.Length - 1
            If htm(index) = "<" Then AddStr = False
            ' Continue For keeps the closing bracket itself out of the output; a '>' with no '<'
            ' before it is dropped too.
            If htm(index) = ">" Then AddStr = True : Continue For
            If AddStr Then goRemoveHtmDivStr += htm(index)
        Next
        removeHtmDivStr = goRemoveHtmDivStr
    End Function
    ''' <summary>
    ''' Scrambles text into a self-describing byte array: a 3-byte body length, the two key bytes,
    ''' then each character stored twice as signed 4-byte values (code minus key 1, code minus key
    ''' 0), all in reverse order. A zero num argument takes that key from RandomIn60, so repeated
    ''' calls with zeros give different output for the same text. decrypt reverses the steps and
    ''' rejects data whose two copies disagree.
    ''' </summary>
    Public Function Encrypt(ByVal Text As String, Optional ByVal num1 As Byte = 0, Optional ByVal num2 As Byte = 0) As Byte()
        If num1 < 0 Or num1 > 255 Or num2 < 0 Or num2 > 255 Then
            MsgBox("参数num溢出(0~255)")
            Exit Function
        End If

        Dim index As Integer

        Dim EncryptKeys As Byte()
        ReDim EncryptKeys(1)
        ' Both arguments zero gives two keys from RandomIn60; num1 zero with num2 set gives a
        ' random key 0 and num2 as key 1; num1 set is stored as key 0, and key 1 is random when
        ' num2 is zero.
        If num1 = 0 Then
            If num2 = 0 Then EncryptKeys = RandomIn60(2) Else : EncryptKeys(0) = RandomIn60(1)(0) : EncryptKeys(1) = num2
        Else
            EncryptKeys(0) = num1
            If num2 = 0 Then EncryptKeys(1) = RandomIn60(1)(0)
        End If

        ' Two slots per character. For "A" (code 65) with key 0 = 3 and key 1 = 5 the slots are
        ' 65-5=60 and 65-3=62, and after reversal they are stored as 62 then 60.
        Dim intArray(Text.Length * 2 - 1) As Integer
        For index = 0 To Text.Length - 1
            ' Low character codes minus a key can go negative; the sign byte of RAintToBytes_3B
            ' carries that.
            intArray(index * 2) = Asc(Text(index)) - EncryptKeys(1)
            intArray(index * 2 + 1) = Asc(Text(index)) - EncryptKeys(0)
        Next

        Dim reversedIntArray(intArray.Length - 1) As Integer

        For index = intArray.Length - 1 To 0 Step -1
            reversedIntArray(intArray.Length - 1 - index) = intArray(index)
        Next

        Dim EncryptBytes As Byte() = EncryptKeys

        For index = 0 To reversedIntArray.Length - 1
            EncryptBytes = BytesAddBytes(EncryptBytes, RAintToBytes_3B(reversedIntArray(index)))
        Next

        ' The 3-byte prefix counts the two keys plus the values: "A" gives 2 + 2*4 = 10, so the
        ' output is 0,0,10 followed by 10 bytes, 13 in all.
        EncryptBytes = BytesAddBytes(intToBytes_3B(EncryptBytes.Length), EncryptBytes)

        Return EncryptBytes

    End Function
    ''' <summary>
    ''' Undoes Encrypt. It reads the body length, takes both keys from bytes 3 and 4, decodes the
    ''' signed 4-byte values and reverses their order. It then adds the keys back to each pair of
    ''' values. An empty string comes back when the two copies of any character decode to different
    ''' characters, as happens with altered bytes.
    ''' </summary>
    Public Function decrypt(ByVal EncryptBytes As Byte(), Optional ByVal num1 As Byte = 0, Optional ByVal num2 As Byte = 0) As String
        ' When both key arguments are non-zero, the stored key bytes at positions 3 and 4 are
        ' compared with them before any decoding.
        If num1 > 0 And num2 > 0 Then
            If EncryptBytes(3) <> num1 And EncryptBytes(4) <> num2 Then Return ""
        End If

        Dim index, Length As Integer

        Dim bs1 As Byte() = {EncryptBytes(0), EncryptBytes(1), EncryptBytes(2)}
        Length = bytesToInt_3B(bs1)

        Dim EncryptKeys(1) As Byte
        EncryptKeys(0) = EncryptBytes(3)
        EncryptKeys(1) = EncryptBytes(4)

        ' The values run from index 5 to Length + 2 inclusive, which is Length - 2 bytes: for "A"
        ' Length is 10, giving indices 5 to 12, eight bytes and two values.
        Dim textEncryptBytes() As Byte = getBytesPart(EncryptBytes, 5, Length + 2)

        Dim textReversedIntArray(textEncryptBytes.Length / 4 - 1) As Integer
        Dim textIntArray(textEncryptBytes.Length / 4 - 1) As Integer

        For index = 0 To textReversedIntArray.Length - 1
            Dim offset As Integer = index * 4
            textReversedIntArray(index) = bytesToRAint_3B({textEncryptBytes(offset), textEncryptBytes(offset + 1), textEncryptBytes(offset + 2), textEncryptBytes(offset + 3)})
        Next

        For index = textReversedIntArray.Length - 1 To 0 Step -1
            textIntArray(textReversedIntArray.Length - 1 - index) = textReversedIntArray(index)
        Next

        ' Each character was stored twice, so there are half as many characters as values.
        Dim textChar(textIntArray.Length \ 2 - 1) As Char

        For index = 0 To textChar.Length - 1
            textChar(index) = Chr(textIntArray(index * 2) + EncryptKeys(1))
            ' Key 1 and key 0 must recover the same character from the two copies; a mismatch
            ' returns "" instead of a partial string.
            If textChar(index) <> Chr(textIntArray(index * 2 + 1) + EncryptKeys(0)) Then Return ""
        Next
        Return New String(textChar)
    End Function
    ''' <summary>
    ''' Maps 1 to 24 to Chinese numeral strings; any other value returns Nothing.
    ''' </summary>
    Public Function intToChiStr(ByVal int As Integer) As String
        Select Case int
            Case 1 : Return "一"
            Case 2 : Return "二"
            Case 3 : Return "三"
            Case 4 : Return "四"
            Case 5 : Return "五"
            Case 6 : Return "六"
            Case 7 : Return "七"
            Case 8 : Return "八"
            Case 9 : Return "九"
            Case 10 : Return "十"
            Case 11 : Return "十一"
            Case 12 : Return "十二"
            Case 13 : Return "十三"
            Case 14 : Return "十四"
            Case 15 : Return "十五"
            Case 16 : Return "十六"
            Case 17 : Return "十七"
            Case 18 : Return "十八"
            Case 19 : Return "十九"
            Case 20 : Return "二十"
            Case 21 : Return "二十一"
            Case 22 : Return "二十二"
            Case 23 : Return "二十三"
            Case 24 : Return "二十四"
            Case Else : Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Packs eight 0/1 values, most significant first, into a byte by doubling and adding;
    ''' {0,0,0,0,1,1,0,0} gives 12, and only the first eight elements are read.
    ''' </summary>
    Public Function Bin8tobyte(ByVal bin() As Byte) As Byte
        Dim index As Byte
        For index = 0 To 7
            '12  =1,2
            'bin(0)=1 Bin8tobyte=1
            'bin(1)=1 Bin8tobyte=3
            Bin8tobyte = Bin8tobyte * 2 + bin(index)
        Next
    End Function
    ''' <summary>
    ''' Writes the binary digits of b right to left into an 8-slot array. 12 fills slots 7, 6, 5 and
    ''' 4 with 0, 0, 1 and 1, returning {0,0,0,0,1,1,0,0}; Bin8tobyte reverses this.
    ''' </summary>
    Public Function byteToBin8(ByVal b As Byte) As Byte()
        Dim Bin(7) As Byte
        '12 = 2,1,0
        If b = 0 Then Return Bin
        Dim cb As Byte
        Dim index As Byte = 8
        Dim quotient As Integer = b
        Do While quotient > 0
            cb = quotient Mod 2
            quotient = quotient \ 2
            index = index - 1
            Bin(index) = cb
        Loop
        Return Bin
    End Function


    ''' <summary>
    ''' Reads two base-16 digits, high digit first: {1,15} gives 31. byteToSixTeen2 is the inverse,
    ''' turning 255 into {15,15} and 0 into {0,0}.
    ''' </summary>
    Public Function sixTeen2tobyte(ByVal bin() As Byte) As Byte
        Dim index As Byte
        For index = 0 To 1
            sixTeen2tobyte = sixTeen2tobyte * 16 + bin(index)
        Next
    End Function
    Public Function byteToSixTeen2(ByVal b As Byte) As Byte()
        Dim Bin(1) As Byte
        If b = 0 Then Return Bin
        Dim cb As Byte
        Dim index As Byte = 2
        Dim quotient As Integer = b
        Do While quotient > 0
            cb = quotient Mod 16
            quotient = quotient \ 16
            index = index - 1
            Bin(index) = cb
        Loop
        Return Bin
    End Function
    ''' <summary>
    ''' Concatenates the inner arrays in order after summing their lengths; an empty outer array
    ''' yields an empty result.
    ''' </summary>
    Public Function bytessAdds(ByVal bytess As Byte()()) As Byte()
        Dim length As Integer
        Dim i, j As Integer
        For i = 0 To bytess.Length - 1
            length += bytess(i).Length
        Next
        Dim bts(length - 1) As Byte
        Dim c As Integer
        For i = 0 To bytess.Length - 1
            For j = 0 To bytess(i).Length - 1
                bts(c) = bytess(i)(j)
                c += 1
            Next
        Next
        Return bts
    End Function
    ''' <summary>
    ''' Encodes each string as UTF-8 and packs the list with bytessToBytes: {"ab",""} becomes 0,0,2
    ''' then 0,0,2,97,98 then 0,0,0. The &lt;&gt; "" test is also true-false for Nothing under VB
    ''' string comparison, so Nothing is stored like an empty string.
    ''' </summary>
    Public Function StrsToBytes(ByVal strs() As String) As Byte()
        Dim bytess(strs.Length - 1)() As Byte
        Dim index As Integer
        For index = 0 To strs.Length - 1
            If strs(index) <> "" Then bytess(index) = System.Text.Encoding.UTF8.GetBytes(strs(index)) Else bytess(index) = {}
        Next
        Return bytessToBytes(bytess)
    End Function
    ''' <summary>
    ''' Reverse of StrsToBytes: Nothing in gives Nothing, an empty array gives an empty list, and
    ''' zero-length entries come back as "" rather than Nothing.
    ''' </summary>
    Public Function BytesToStrs(ByVal bytes() As Byte) As String()
        If bytes Is Nothing Then Return Nothing
        If bytes.Length = 0 Then Return {}
        Dim bytess As Byte()() = bytesToBytess(bytes)
        Dim index As Integer
        Dim Strs(bytess.Length - 1) As String

        For index = 0 To Strs.Length - 1
            If bytess(index).Length > 0 Then
                Strs(index) = System.Text.Encoding.UTF8.GetString(bytess(index))
            Else : Strs(index) = ""
            End If
        Next
        Return Strs
    End Function
    ''' <summary>
    ''' Container layout: a 3-byte entry count, then for each entry a 3-byte length followed by its
    ''' bytes. Nothing entries and zero-length entries both get length 0, so a reader cannot tell
    ''' them apart. Each entry must be at most 16777215 bytes, the range intToBytes_3B encodes.
    ''' </summary>
    Public Function bytessToBytes(ByVal bytes As Byte()()) As Byte()
        Dim index, index2 As Integer
        Dim bytes2() As Byte
        Dim length, intLength As Integer

        ' A Nothing or empty list returns no bytes at all, not a zero count, and bytesToBytess
        ' reads that back as an empty list.
        If bytes Is Nothing Then Return {}
        If bytes.Length = 0 Then Return {}
        Dim bts(bytes.Length - 1)() As Byte

        For index = 0 To bytes.Length - 1
            If bytes(index) Is Nothing Then
                bts(index) = intToBytes_3B(0)
            Else
                If bytes(index).Length = 0 Then bts(index) = intToBytes_3B(0) Else bts(index) = BytesAddBytes(intToBytes_3B(bytes(index).Length), bytes(index))
            End If
            length += bts(index).Length
        Next

        ReDim bytes2(length - 1)

        If bytes2.Length > 0 Then
            For index = 0 To bts.Length - 1
                For index2 = 0 To bts(index).Length - 1
                    bytes2(intLength) = bts(index)(index2)
                    intLength += 1
                Next
            Next
        End If

        ' The count is put in front only after every entry has been copied into the one buffer.
        Return BytesAddBytes(intToBytes_3B(bytes.Length), bytes2)
    End Function
    ''' <summary>
    ''' Walks the bytessToBytes layout with a running offset i that starts after the 3-byte count
    ''' and moves past each length field and its data. The input must hold as many bytes as the
    ''' lengths claim, or indexing past the end throws.
    ''' </summary>
    Public Function bytesToBytess(ByVal bytes As Byte()) As Byte()()
        If bytes Is Nothing Then Return Nothing
        If bytes.Length = 0 Then Return {}
        Dim index, index2 As Integer

        Dim length(), length2() As Byte

        Dim i As Integer

        Dim textCount As Integer
        textCount = bytesToInt_3B({bytes(0), bytes(1), bytes(2)})
        Dim bytess(textCount - 1)() As Byte
        i = 3

        For index = 0 To textCount - 1
            ReDim length(2)
            length(0) = bytes(i)
            length(1) = bytes(i + 1)
            length(2) = bytes(i + 2)
            Dim length2Int As Integer = bytesToInt_3B(length)
            i += 3
            ' A length of 0 re-dimensions to an empty array, so such entries come back empty
            ' rather than Nothing; each pass gets a fresh array, so the entries do not share
            ' storage.
            ReDim length2(length2Int - 1)
            If length2Int > 0 Then
                For index2 = 0 To length2Int - 1
                    length2(index2) = bytes(i)
                    i += 1
                Next
            End If
            bytess(index) = length2
        Next
        Return bytess
    End Function
    ''' <summary>
    ''' When either side is empty the other array itself is returned, not a copy, so later writes
    ''' through the result reach the caller's array.
    ''' </summary>
    Public Function BytesAddBytes(ByVal bytes1 As Byte(), ByVal bytes2 As Byte()) As Byte()
        If bytes1.Length = 0 Then
            Return bytes2
        Else
            If bytes2.Length = 0 Then
                Return bytes1
            End If
        End If
        Dim bytes(bytes1.Length + bytes2.Length - 1) As Byte
        Array.Copy(bytes1, 0, bytes, 0, bytes1.Length)
        Array.Copy(bytes2, 0, bytes, bytes1.Length, bytes2.Length)

        Return bytes
    End Function
    ''' <summary>
    ''' Both indices are inclusive: startIndex 5 and endIndex 12 give 8 bytes.
    ''' </summary>
    Public Function getBytesPart(ByVal bytes As Byte(), ByVal startIndex As Integer, ByVal endIndex As Integer) As Byte()
        Dim arr(endIndex - startIndex) As Byte
        Dim index As Integer
        For index = startIndex To endIndex
            arr(index - startIndex) = bytes(index)
        Next
        Return arr
    End Function
    ''' <summary>
    ''' Big-endian two bytes: 300 gives {1,44}. Values outside 0 to 65535 match no case, and the
    ''' function returns Nothing.
    ''' </summary>
    Public Function intToBytes_2B(ByVal int As Integer) As Byte()
        Select Case int
            Case 0 To 255
                Dim bytes(1) As Byte
                bytes(0) = 0
                bytes(1) = CByte(int)
                Return bytes
            Case 256 To 65535
                Dim bytes(1) As Byte
                bytes(0) = CByte(int \ 256)
                bytes(1) = CByte(int Mod 256)
                Return bytes
        End Select
    End Function
    Public Function bytesToInt_2B(ByVal bytes() As Byte) As Integer
        Return bytes(0) * 256 + bytes(1)
    End Function
    ''' <summary>
    ''' Big-endian three bytes for 0 to 16777215: 70000 gives {1,17,112}. Other values, negatives
    ''' included, match no case and return Nothing.
    ''' </summary>
    Public Function intToBytes_3B(ByVal int As Integer) As Byte()
        Select Case int
            Case 0 To 255
                Dim bytes(2) As Byte
                bytes(0) = 0
                bytes(1) = 0
                bytes(2) = CByte(int)
                Return bytes
            Case 256 To 65535
                Dim bytes(2) As Byte
                bytes(0) = 0
                bytes(1) = CByte(int \ 256)
                bytes(2) = CByte(int Mod 256)
                Return bytes
            Case 65536 To 16777215
                Dim bytes(2) As Byte
                bytes(0) = CByte(int \ 65536)
                bytes(1) = CByte((int Mod 65536) \ 256)
                bytes(2) = CByte((int Mod 65536) Mod 256)
                Return bytes
        End Select
    End Function
    ''' <summary>
    ''' Inverse of intToBytes_3B; only the first three elements are read.
    ''' </summary>
    Public Function bytesToInt_3B(ByVal bytes() As Byte) As Integer
        Return bytes(0) * 65536 + bytes(1) * 256 + bytes(2)
    End Function
    ''' <summary>
    ''' Big-endian four bytes: 16909060 gives {1,2,3,4}. Negative values match no case and fall
    ''' through to four zero bytes.
    ''' </summary>
    Public Function intToBytes_4B(ByVal int As Integer) As Byte()
        Select Case int
            Case 0 To 255
                Dim bytes(3) As Byte
                bytes(0) = 0
                bytes(1) = 0
                bytes(2) = 0
                bytes(3) = CByte(int)
                Return bytes
            Case 256 To 65535
                Dim bytes(3) As Byte
                bytes(0) = 0
                bytes(1) = 0
                bytes(2) = CByte(int \ 256)
                bytes(3) = CByte(int Mod 256)
                Return bytes
            Case 65536 To 16777215
                Dim bytes(3) As Byte
                bytes(0) = 0
                bytes(1) = CByte(int \ 65536)
                bytes(2) = CByte((int Mod 65536) \ 256)
                bytes(3) = CByte((int Mod 65536) Mod 256)
                Return bytes
            Case 16777216 To 2147483647
                Dim bytes(3) As Byte
                bytes(0) = CByte(int \ 16777216)
                bytes(1) = CByte((int Mod 16777216) \ 65536)
                bytes(2) = CByte((int Mod 65536) \ 256)
                bytes(3) = CByte((int Mod 65536) Mod 256)
                Return bytes
        End Select
        Dim bytesx(3) As Byte
        bytesx(0) = 0
        bytesx(1) = 0
        bytesx(2) = 0
        bytesx(3) = 0
        Return bytesx
    End Function
    ''' <summary>
    ''' The first byte times 16777216 is computed as an Integer, so it must be below 128 to fit;
    ''' intToBytes_4B never writes more than 127 there.
    ''' </summary>
    Public Function bytesToInt_4B(ByVal bytes() As Byte) As Integer
        Return bytes(0) * 16777216 + bytes(1) * 65536 + bytes(2) * 256 + bytes(3)
    End Function
    ''' <summary>
    ''' Signed form: a sign byte (0 for negative, 1 for zero or positive) followed by the 2-byte
    ''' magnitude, so -300 gives {0,1,44} and 300 gives {1,1,44}.
    ''' </summary>
    Public Function RAintToBytes_2B(ByVal int As Integer) As Byte()
        Dim arr As Byte() = {0}
        Dim len As Integer
        If int < 0 Then
            arr(0) = 0
            len = 0 - int
        Else
            arr(0) = 1
            len = int
        End If
        Return BytesAddBytes(arr, intToBytes_2B(len))
    End Function
    ''' <summary>
    ''' Reads the RAintToBytes_2B form; any non-zero sign byte is taken as positive.
    ''' </summary>
    Public Function bytesToRAint_2B(ByVal bytes As Byte()) As Integer
        Dim arr() As Byte
        If bytes(0) = 0 Then
            arr = {bytes(1), bytes(2)}
            Return 0 - bytesToInt_2B(arr)
        Else
            arr = {bytes(1), bytes(2)}
            Return bytesToInt_2B(arr)
        End If
    End Function
    ''' <summary>
    ''' Same sign-byte scheme with a 3-byte magnitude, 4 bytes in all; Encrypt stores each character
    ''' value this way.
    ''' </summary>
    Public Function RAintToBytes_3B(ByVal int As Integer) As Byte()
        Dim arr As Byte() = {0}
        Dim len As Integer
        If int < 0 Then
            arr(0) = 0
            len = 0 - int
        Else
            arr(0) = 1
            len = int
        End If
        Return BytesAddBytes(arr, intToBytes_3B(len))
    End Function
    Public Function bytesToRAint_3B(ByVal bytes As Byte()) As Integer
        Dim arr() As Byte
        If bytes(0) = 0 Then
            arr = {bytes(1), bytes(2), bytes(3)}
            Return 0 - bytesToInt_3B(arr)
        Else
            arr = {bytes(1), bytes(2), bytes(3)}
            Return bytesToInt_3B(arr)
        End If
    End Function
    ''' <summary>
    ''' Sign byte plus intToBytes_4B, 5 bytes in all; Integer.MinValue cannot be negated, so it lies
    ''' outside the accepted range.
    ''' </summary>
    Public Function RAintToBytes_4B(ByVal int As Integer) As Byte()
        Dim arr As Byte() = {0}
        Dim len As Integer
        If int < 0 Then
            arr(0) = 0
            len = 0 - int
        Else
            arr(0) = 1
            len = int
        End If
        Return BytesAddBytes(arr, intToBytes_4B(len))
    End Function
    Public Function bytesToRAint_4B(ByVal bytes As Byte()) As Integer
        Dim arr() As Byte
        If bytes(0) = 0 Then
            arr = {bytes(1), bytes(2), bytes(3), bytes(4)}
            Return 0 - bytesToInt_4B(arr)
        Else
            arr = {bytes(1), bytes(2), bytes(3), bytes(4)}
            Return bytesToInt_4B(arr)
        End If
    End Function
    ''' <summary>
    ''' Fixed 2 bytes per value, so the output is exactly twice as long as the input count; each
    ''' value must be within 0 to 65535.
    ''' </summary>
    Public Function intsToBytes_2B(ByVal ints As Integer()) As Byte()
        If ints Is Nothing Then Return {}
        If ints.Length = 0 Then Return {}
        Dim bytes() As Byte
        ReDim bytes(ints.Length * 2 - 1)
        Dim index, length As Integer
        For index = 0 To ints.Length - 1
            Dim intBs() As Byte = intToBytes_2B(ints(index))
            bytes(length) = intBs(0)
            bytes(length + 1) = intBs(1)
            length += 2
        Next
        Return bytes
    End Function
    ''' <summary>
    ''' Reads 2-byte pairs; an odd trailing byte is ignored because the count uses integer division.
    ''' </summary>
    Public Function bytesToInts_2B(ByVal bytes() As Byte) As Integer()
        If bytes Is Nothing Then Return {}
        If bytes.Length = 0 Then Return {}
        Dim ints(bytes.Length \ 2 - 1) As Integer
        Dim index, length As Integer
        For index = 0 To ints.Length - 1
            ints(index) = bytesToInt_2B({bytes(length), bytes(length + 1)})
            length += 2
        Next
        Return ints
    End Function
    ''' <summary>
    ''' Fixed 3 bytes per signed value; each magnitude must fit in 0 to 65535.
    ''' </summary>
    Public Function RAintsToBytes_2B(ByVal ints As Integer()) As Byte()
        If ints Is Nothing Then Return {}
        If ints.Length = 0 Then Return {}
        Dim bytes() As Byte
        ReDim bytes(ints.Length * 3 - 1)
        Dim index, length As Integer
        For index = 0 To ints.Length - 1
            Dim intBs() As Byte = RAintToBytes_2B(ints(index))
            bytes(length) = intBs(0)
            bytes(length + 1) = intBs(1)
            bytes(length + 2) = intBs(2)
            length += 3
        Next
        Return bytes
    End Function
    ''' <summary>
    ''' Splits the input into 3-byte signed values; leftover bytes short of a full group are
    ''' ignored.
    ''' </summary>
    Public Function bytesToRAInts_2B(ByVal bytes() As Byte) As Integer()
        If bytes Is Nothing Then Return {}
        If bytes.Length = 0 Then Return {}
        Dim ints(bytes.Length \ 3 - 1) As Integer
        Dim index, length As Integer
        For index = 0 To ints.Length - 1
            ints(index) = bytesToRAint_2B({bytes(length), bytes(length + 1), bytes(length + 2)})
            length += 3
        Next
        Return ints
    End Function
    ''' <summary>
    ''' Returns a copy one element shorter, without the element at Index, by copying the parts
    ''' before and after it: {4,5,6} with Index 1 gives {4,6}. Index must lie within the array.
    ''' </summary>
    Public Function DelIntFromInts(ByVal ints As Integer(), ByVal Index As Integer) As Integer()
        Dim newInts(ints.Length - 2) As Integer
        If Index = 0 Then
            Array.Copy(ints, 1, newInts, 0, newInts.Length)
        Else
            If Index = ints.Length - 1 Then
                Array.Copy(ints, newInts, newInts.Length)
            Else
                Array.Copy(ints, 0, newInts, 0, Index)
                Array.Copy(ints, Index + 1, newInts, Index, newInts.Length - Index)
            End If
        End If
        Return newInts
    End Function

    ''' <summary>
    ''' Returns a new array one element longer with int at the end; Nothing or empty input gives a
    ''' one-element array.
    ''' </summary>
    Public Function intAddToints(ByVal int As Integer, ByVal ints As Integer()) As Integer()
        Dim index As Integer
        If ints Is Nothing Then
            Dim intsx(0) As Integer
            intsx(0) = int
            Return intsx
        End If
        If ints.Length = 0 Then
            Dim intsx(0) As Integer
            intsx(0) = int
            Return intsx
        End If

        Dim intsxa(ints.Length) As Integer

        For index = 0 To ints.Length - 1
            intsxa(index) = ints(index)
        Next

        intsxa(intsxa.Length - 1) = int

        Return intsxa
    End Function
    ''' <summary>
    ''' Flattens the nested arrays in order into one array sized by the sum of their lengths.
    ''' </summary>
    Public Function intssToints(ByVal intss()() As Integer) As Integer()
        Dim index, index2 As Integer
        Dim length, intsLength As Integer
        For index = 0 To intss.Length - 1
            length += intss(index).Length
        Next
        Dim ints(length - 1) As Integer
        For index = 0 To intss.Length - 1
            For index2 = 0 To intss(index).Length - 1
                ints(intsLength) = intss(index)(index2)
                intsLength += 1
            Next
        Next
        Return ints
    End Function
    ''' <summary>
    ''' Cuts s into pieces of at most length characters: "abcde" with 2 gives "ab", "cd", "e". A
    ''' string no longer than length comes back as a single piece, the empty string included.
    ''' </summary>
    Public Function SplitStr(ByVal s As String, ByVal length As Integer) As String()
        Dim index As Integer
        If s.Length <= length Then Return {s}

        Dim strs() As String = {}
        Dim count As Integer
        Dim st As String

        count = 0
        st = ""
        For index = 0 To s.Length - 1
            If count < length Then
                st += s(index)
                count += 1
            Else
                ' The piece is full, so it is stored, and the current character starts the next
                ' piece with count 1.
                strs = strAddToStrs(st, strs)
                count = 1
                st = s(index)
            End If
        Next

        If st.Length > 0 Then strs = strAddToStrs(st, strs)

        Return strs
    End Function
    ''' <summary>
    ''' Uses the system ANSI code page. Nothing or "" becomes the single byte 0 rather than an empty
    ''' array, and BytesToStr maps that one-byte array back to "".
    ''' </summary>
    Public Function strToBytes(ByVal str As String) As Byte()
        If str Is Nothing Or str = "" Then
            Dim bytes(0) As Byte
            bytes(0) = 0
            Return bytes
        End If
        Return System.Text.Encoding.Default.GetBytes(str)
    End Function
    ''' <summary>
    ''' A one-byte array holding 0 is read as "" to match strToBytes, so a string that really
    ''' encodes to that single byte also comes back as "".
    ''' </summary>
    Public Function BytesToStr(ByVal bytes() As Byte) As String
        If bytes.Length = 1 AndAlso bytes(0) = 0 Then Return ""
        Return System.Text.Encoding.Default.GetString(bytes)
    End Function
    ''' <summary>
    ''' Applies myTrim first. If the ANSI byte count then exceeds byteLength, it grows a prefix one
    ''' character at a time and keeps the longest prefix that fits. A double-byte character that
    ''' would cross the limit is left out: a limit of 2 on "a" followed by two such characters
    ''' returns "a".
    ''' </summary>
    Public Function maxByteLengthStr(ByVal str As String, ByVal byteLength As Integer) As String
        Dim nstr As String = myTrim(str)

        Dim strLength As Integer = System.Text.Encoding.Default.GetBytes(nstr).Length

        If strLength <= byteLength Then Return nstr

        Dim index, ABlength As Integer

        Dim goStr As String

        ' The full string has more bytes than byteLength and every character takes at least one
        ' byte, so the prefix reaches the limit within byteLength + 1 characters.
        For index = 0 To byteLength
            goStr += nstr(index)
            ABlength = System.Text.Encoding.Default.GetBytes(goStr).Length
            If ABlength = byteLength Then Return goStr
            If ABlength > byteLength Then Return Mid(goStr, 1, goStr.Length - 1)
        Next
    End Function
    ''' <summary>
    ''' Cuts by character count, not bytes: Mid takes the first charLength characters.
    ''' </summary>
    Public Function maxCharLengthStr(ByVal str As String, ByVal charLength As Integer) As String
        If str.Length <= charLength Then Return str
        Return Mid(str, 1, charLength)
    End Function
    ''' <summary>
    ''' Copies strs into a new array one element longer with str at the end, so each call copies
    ''' everything; SplitStr, dirs, dirFiles and getFilesInDir grow their lists this way.
    ''' </summary>
    Public Function strAddToStrs(ByVal str As String, ByVal strs As String()) As String()
        Dim index As Integer
        If strs Is Nothing Then
            Dim getStr(0) As String
            getStr(0) = str
            Return getStr
        End If
        If strs.Length = 0 Then
            Dim getStr(0) As String
            getStr(0) = str
            Return getStr
        End If
        Dim newStrs(strs.Length) As String
        For index = 0 To strs.Length - 1
            newStrs(index) = strs(index)
        Next
        newStrs(newStrs.Length - 1) = str
        Return newStrs
    End Function
    ''' <summary>
    ''' Uses the system ANSI code page and the writeBytessToBytes layout, so this output and
    ''' StrsToBytes output cannot be read by each other's reader.
    ''' </summary>
    Public Function stringsToBytes(ByVal strings As String()) As Byte()
        Dim index As Integer
        Dim bytess(strings.Length - 1)() As Byte
        For index = 0 To bytess.Length - 1
            bytess(index) = System.Text.Encoding.Default.GetBytes(strings(index))
        Next
        Return writeBytessToBytes(bytess)
    End Function
    ''' <summary>
    ''' Reads the writeBytessToBytes layout through readBytess and decodes each entry with the ANSI
    ''' code page.
    ''' </summary>
    Public Function bytesToStrings(ByVal bytes() As Byte) As String()
        Dim index As Integer
        Dim bytess As Byte()() = readBytess(bytes)
        Dim strings(bytess.Length - 1) As String
        For index = 0 To bytess.Length - 1
            strings(index) = System.Text.Encoding.Default.GetString(bytess(index))
        Next
        Return strings
    End Function

    ''' <summary>
    ''' Keeps the characters before the first NUL and trims spaces from that prefix; a string
    ''' without a NUL is simply trimmed, and a leading NUL gives "".
    ''' </summary>
    Public Function TrimString(ByVal s As String) As String
        Dim index As Integer
        Dim getS As String
        For index = 0 To s.Length - 1
            If Asc(s(index)) = 0 Then
                Return Trim(getS)
            Else
                getS += s(index)
            End If
        Next
        Return Trim(getS)
    End Function
    ''' <summary>
    ''' Takes characters while the ANSI byte count stays within ACSIIlength; the first character
    ''' that pushes it over is dropped and the loop stops. text needs at least ACSIIlength
    ''' characters unless the limit is reached earlier.
    ''' </summary>
    Public Function cutStringFromACSIIlength(ByVal text As String, ByVal ACSIIlength As Integer) As String
        '汉字占2个字节
        Dim index As Integer
        Dim goStr As String = ""
        For index = 0 To ACSIIlength - 1
            goStr += text(index)
            If System.Text.Encoding.Default.GetByteCount(goStr) > ACSIIlength Then
                goStr = Mid(goStr, 1, goStr.Length - 1)
                Exit For
            End If
        Next
        Return goStr
    End Function
    ''' <summary>
    ''' Parses comma-separated numbers into bytes, and a disabled box or empty text gives the single
    ''' byte 0. "1,2," gives {1,2,0}, because the trailing comma opens a third slot that nothing
    ''' fills. At most 256 values fit in the working buffer.
    ''' </summary>
    Public Function TextBoxToArray(ByVal textBox As TextBox) As Byte()
        If Not textBox.Enabled Or textBox.Text = "" Then
            Dim emptyArr(0) As Byte
            emptyArr(0) = 0
            Return emptyArr
        End If
        Dim index, intitemD As Integer
        Dim VallItem As String
        Dim arr(255) As Byte
        For index = 0 To textBox.Text.Length - 1
            If textBox.Text(index) = "," Then
                ' Val reads the leading number of the piece and ignores whatever follows it; an
                ' empty piece gives 0.
                arr(intitemD) = Val(VallItem)
                VallItem = ""
                intitemD += 1
            Else
                VallItem += textBox.Text(index)
            End If
        Next
        If VallItem <> "" Then arr(intitemD) = Val(VallItem)
        Dim narr(intitemD) As Byte
        Array.Copy(arr, narr, intitemD + 1)
        Return narr
    End Function
    ''' <summary>
    ''' Inverse of TextBoxToArray: the values in decimal joined with commas, so {1,2,3} gives
    ''' "1,2,3"; Nothing or an empty array gives "".
    ''' </summary>
    Public Function arrayToString(ByVal array As Byte()) As String
        Dim index As Integer

        If array Is Nothing Then Return ""
        If array.Length = 0 Then Return ""

        Dim getArrayStr As String = Trim(Str(array(0)))

        If array.Length = 1 Then Return getArrayStr

        For index = 1 To array.Length - 1
            getArrayStr &= "," & Trim(Str(array(index)))
        Next

        Return getArrayStr
    End Function

    ''' <summary>
    ''' VB Trim removes only spaces, so this also strips tabs, CR and LF from both ends: a tab,
    ''' "ab", then CRLF yields "ab". Input made only of these characters returns "".
    ''' </summary>
    Public Function myTrim(ByVal str As String) As String
        Dim trimstr As String = Trim(str)
        If trimstr.Length = 0 Then Return ""

        Dim index1, strB, strE, index2 As Integer
        Dim char1, char2 As Char

        strB = 0
        strE = trimstr.Length - 1

        ' strB counts the leading blank characters; running off the end of this loop means every
        ' character was blank.
        For index1 = 0 To trimstr.Length - 1
            char1 = trimstr(index1)
            If char1 = " " Or char1 = vbTab Then
            ElseIf char1 = vbCr Then
            ElseIf char1 = vbLf Then
            Else
                GoTo TrimRightStart
            End If
            strB += 1
        Next
        Return ""

TrimRightStart:
        ' strE steps back over trailing blanks and stops at a non-blank character at or after
        ' strB, so the range is never empty.
        For index2 = trimstr.Length - 1 To 0 Step -1
            char2 = trimstr(index2)
            If char2 = " " Or char2 = vbTab Then
            ElseIf char2 = vbCr Then
            ElseIf char2 = vbLf Then
            Else
                GoTo getTrimStr
            End If
            strE -= 1
        Next
getTrimStr:
        ' Mid is 1-based, hence strB + 1; the length covers the inclusive range from strB to strE.
        Return Mid(trimstr, strB + 1, strE - strB + 1)
    End Function

    ''' <summary>
    ''' Splits on LF, trims each line with myTrim, which also drops the CR of a CRLF, and joins the
    ''' lines again with CRLF, adding none after the last line.
    ''' </summary>
    Public Function myTrim2(ByVal str As String) As String
        Dim strs As String() = str.Split(vbLf)
        Dim index As Integer
        Dim strx As String
        For index = 0 To strs.Length - 1
            strs(index) = myTrim(strs(index))
            If index = strs.Length - 1 Then strx += strs(index) Else : strx += strs(index) & vbCrLf
        Next

        Return strx
    End Function
    ''' <summary>
    ''' Trims each line and joins the lines into one line with spaces. strsTostr trims every element
    ''' after the first, so the lines "a" and "b" give "a b".
    ''' </summary>
    Public Function myTrim3(ByVal str As String) As String
        Dim index As Integer
        If str Is Nothing Then Return Nothing
        Dim strs As String() = str.Split(vbLf)
        For index = 0 To strs.Length - 1
            strs(index) = myTrim(strs(index)) & " "
        Next
        Return Trim(strsTostr(strs))
    End Function
    ''' <summary>
    ''' Joins the items with splitStr between them. The first item is kept as it is and later ones
    ''' are trimmed, while a single item is trimmed. Nothing or empty input gives Nothing.
    ''' </summary>
    Public Function strsTostr(ByVal strs As String(), Optional ByVal splitStr As String = "") As String
        If strs Is Nothing Then Return Nothing
        If strs.Length = 0 Then Return Nothing
        If strs.Length = 1 Then Return Trim(strs(0))
        Dim index As Integer
        Dim Str As String = strs(0)
        For index = 1 To strs.Length - 1
            Str &= splitStr & Trim(strs(index))
        Next
        Return Str
    End Function

    ''' <summary>
    ''' Shows a save dialog filtered to one extension, with "txt" giving the filter "TXT
    ''' (*.txt)|*.txt". It returns the chosen path, or Nothing when the user cancels. Without
    ''' FilePath the dialog starts in the current directory.
    ''' </summary>
    Function FileSaveWin(ByRef DefaultFileName As String, ByVal FormatShortName As String, ByVal FormatLongName As String, Optional ByRef FilePath As String = "") As String
        Dim cgSave As New SaveFileDialog
        If FilePath = "" Then
            cgSave.InitialDirectory() = CurDir() '设定初始路径
        Else
            cgSave.InitialDirectory() = FilePath
        End If

        cgSave.FileName() = DefaultFileName '设定初始文件名
        cgSave.Filter() = FormatShortName.ToUpper & " (*." & FormatShortName.ToLower & ")|*." & FormatShortName.ToLower
        cgSave.Title() = FormatLongName
        If cgSave.ShowDialog() <> DialogResult.OK Then Exit Function
        If cgSave.FileName() = Nothing Then Exit Function
        If cgSave.FileName = "" Then Exit Function
        Return cgSave.FileName()
    End Function
    ''' <summary>
    ''' Same dialog setup for opening. After confirmation it returns "" when Dir does not find the
    ''' chosen file, and it returns Nothing on cancel.
    ''' </summary>
    Function FileOpenWin(ByRef DefaultFileName As String, ByVal FormatShortName As String, ByVal FormatLongName As String, Optional ByRef FilePath As String = "") As String
        Dim cgOpen As New OpenFileDialog
        If FilePath = "" Then
            cgOpen.InitialDirectory() = CurDir() '设定初始路径
        Else
            cgOpen.InitialDirectory() = FilePath
        End If

        cgOpen.FileName() = DefaultFileName '设定初始文件名
        cgOpen.Filter() = FormatShortName.ToUpper & " (*." & FormatShortName.ToLower & ")|*." & FormatShortName.ToLower
        cgOpen.Title() = FormatLongName
        If cgOpen.ShowDialog() <> DialogResult.OK Then Exit Function
        If cgOpen.FileName() = Nothing Then Exit Function
        If cgOpen.FileName = "" Then Exit Function
        If Dir(cgOpen.FileName, FileAttribute.Normal) = "" Then Return ""
        Return cgOpen.FileName
    End Function
    ''' <summary>
    ''' Any non-zero byte is True; booleanToByte writes 1 or 0 in return.
    ''' </summary>
    Public Function byteToBoolean(ByVal b As Byte) As Boolean
        If b > 0 Then Return True
        Return False
    End Function
    Public Function booleanToByte(ByVal b As Boolean) As Byte
        If b Then Return 1
        Return 0
    End Function
    ''' <summary>
    ''' Appends b into a new array one element longer; an empty array gives a one-element array, but
    ''' bs must not be Nothing because its Length is read first.
    ''' </summary>
    Public Function booleanAddToBooleans(ByVal b As Boolean, ByVal bs As Boolean()) As Boolean()
        Dim index As Integer
        If bs.Length = 0 Then
            Dim boos(0) As Boolean
            boos(0) = b
            Return boos
        End If
        Dim getBooleans(bs.Length) As Boolean
        For index = 0 To bs.Length - 1
            getBooleans(index) = bs(index)
        Next
        getBooleans(getBooleans.Length - 1) = b
        Return getBooleans
    End Function


    ''' <summary>
    ''' Returns Flength copies of one offset of size moveSize. dir 1 gives negative Y, 2 positive X,
    ''' 3 positive Y and 4 negative X; any other dir leaves every point at 0,0.
    ''' </summary>
    Public Function getMovePoints(ByVal dir As Byte, ByVal Flength As Byte, ByVal moveSize As Byte) As Point()
        Dim index, P1X, P1Y As Integer

        Dim points(Flength - 1) As Point
        Select Case dir
            Case 1
                P1Y = 0 - moveSize
            Case 2
                P1X = moveSize
            Case 3
                P1Y = moveSize
            Case 4
                P1X = 0 - moveSize
        End Select
        For index = 0 To points.Length - 1
            points(index).X = P1X
            points(index).Y = P1Y
        Next
        Return points
    End Function
    ''' <summary>
    ''' Per-step variant: point i moves by moveSizes(i) along the axis chosen by dir, with the same
    ''' signs as the overload above.
    ''' </summary>
    Public Function getMovePoints(ByVal dir As Byte, ByVal moveSizes As Byte()) As Point()
        Dim index As Integer
        Dim points(moveSizes.Length - 1) As Point
        Select Case dir
            Case 1
                For index = 0 To points.Length - 1
                    points(index).Y = 0 - moveSizes(index)
                Next
            Case 2
                For index = 0 To points.Length - 1
                    points(index).X = moveSizes(index)
                Next
            Case 3
                For index = 0 To points.Length - 1
                    points(index).Y = moveSizes(index)
                Next
            Case 4
                For index = 0 To points.Length - 1
                    points(index).X = 0 - moveSizes(index)
                Next
        End Select
        Return points
    End Function
    ''' <summary>
    ''' The first byte is the current second, 0 to 59. Later bytes are 60 * Rnd() rounded by the
    ''' Byte conversion, so 0 to 60. A length below 1 gives an empty array.
    ''' </summary>
    Public Function RandomIn60(ByVal length As Integer) As Byte()
        If length < 1 Then
            Dim vo(-1) As Byte
            Return vo
        End If
        Dim goRandomIn60(length - 1) As Byte
        goRandomIn60(0) = Date.Now.Second
        If goRandomIn60(0) > 60 Then goRandomIn60(0) = 60
        Dim index As Integer
        If length = 1 Then Return goRandomIn60
        For index = 1 To length - 1
            goRandomIn60(index) = 60 * Rnd()
        Next
        Return goRandomIn60
    End Function
    ''' <summary>
    ''' Writes each byte in decimal, padded to two digits but not to three, with no separator:
    ''' {5,200} gives "05200".
    ''' </summary>
    Public Function bytesToByteShowStr(ByVal dataBytes As Byte()) As String
        Dim byteStr As String
        Dim index As Integer
        Dim goStr As String
        For index = 0 To dataBytes.Length - 1
            byteStr = Trim(Str(dataBytes(index)))
            If byteStr.Length = 1 Then byteStr = "0" & byteStr
            goStr &= byteStr
        Next
        Return goStr
    End Function
    ''' <summary>
    ''' Keeps digits, turns each '-' into a space, drops everything else and then trims the ends:
    ''' "12-3x4" gives "12 34".
    ''' </summary>
    Public Function trimDayStr(ByVal dayStr As String) As String
        Dim index As Integer
        Dim gos As String
        For index = 0 To dayStr.Length - 1
            Select Case dayStr(index)
                Case "0"c To "9"c
                    gos &= dayStr(index)
                Case "-"c
                    gos &= " "
            End Select
        Next
        Return Trim(gos)
    End Function
    ''' <summary>
    ''' Ten digits from getDateBytes: two-digit year, month, day, hour and minute, each zero-padded;
    ''' AddMinute shifts the time from now. The other two overloads do the same for the current time
    ''' and for a given Date.
    ''' </summary>
    Public Function getDataTimeStr(ByVal AddMinute As Integer) As String
        Dim bs As Byte() = getDateBytes(AddMinute)
        Dim index As Integer
        Dim gos As String
        For index = 0 To bs.Length - 1
            If bs(index) >= 10 Then
                gos &= Trim(Str(bs(index)))
            Else
                gos &= "0" & Trim(Str(bs(index)))
            End If
        Next
        Return gos
    End Function
    Public Function getDataTimeStr() As String
        Dim bs As Byte() = getDateBytes()
        Dim index As Integer
        Dim gos As String
        For index = 0 To bs.Length - 1
            If bs(index) >= 10 Then
                gos &= Trim(Str(bs(index)))
            Else
                gos &= "0" & Trim(Str(bs(index)))
            End If
        Next
        Return gos
    End Function
    Public Function getDataTimeStr(ByVal d As Date) As String
        Dim bs As Byte() = getDateBytes(d)
        Dim index As Integer
        Dim gos As String
        For index = 0 To bs.Length - 1
            If bs(index) >= 10 Then
                gos &= Trim(Str(bs(index)))
            Else
                gos &= "0" & Trim(Str(bs(index)))
            End If
        Next
        Return gos
    End Function
    ''' <summary>
    ''' Five bytes: year without its first two digits, then month, day, hour and minute. Mid from
    ''' position 3 keeps the last two digits of a four-digit year.
    ''' </summary>
    Public Function getDateBytes(ByVal AddMinute As Integer) As Byte()
        Dim dnow As Date = Date.Now.AddMinutes(AddMinute)
        Dim bs(4) As Byte
        bs(0) = Val(Mid(dnow.Year.ToString, 3))
        bs(1) = dnow.Month
        bs(2) = dnow.Day
        bs(3) = dnow.Hour
        bs(4) = dnow.Minute
        Return bs
    End Function
    Public Function getDateBytes() As Byte()
        Dim dnow As Date = Date.Now
        Dim bs(4) As Byte
        bs(0) = Val(Mid(dnow.Year.ToString, 3))
        bs(1) = dnow.Month
        bs(2) = dnow.Day
        bs(3) = dnow.Hour
        bs(4) = dnow.Minute
        Return bs
    End Function
    Public Function getDateBytes(ByVal d As Date) As Byte()
        Dim bs(4) As Byte
        bs(0) = Val(Mid(d.Year.ToString, 3))
        bs(1) = d.Month
        bs(2) = d.Day
        bs(3) = d.Hour
        bs(4) = d.Minute
        Return bs
    End Function
    ''' <summary>
    ''' Returns True when dateBytes1 is the same minute as dateBytes2 or later. It compares year,
    ''' month, day, hour and minute in that order and decides at the first field that differs.
    ''' Nothing as the first argument gives False, and Nothing as the second gives True.
    ''' </summary>
    Public Function compDateBytes(ByVal dateBytes1 As Byte(), ByVal dateBytes2 As Byte()) As Boolean
        If dateBytes1 Is Nothing Then Return False
        If dateBytes2 Is Nothing Then Return True

        If dateBytes1(0) = dateBytes2(0) Then
        Else
            If dateBytes1(0) > dateBytes2(0) Then Return True Else Return False
        End If

        If dateBytes1(1) = dateBytes2(1) Then
        Else
            If dateBytes1(1) > dateBytes2(1) Then Return True Else Return False
        End If

        If dateBytes1(2) = dateBytes2(2) Then
        Else
            If dateBytes1(2) > dateBytes2(2) Then Return True Else Return False
        End If

        If dateBytes1(3) = dateBytes2(3) Then
        Else
            If dateBytes1(3) > dateBytes2(3) Then Return True Else Return False
        End If

        If dateBytes1(4) = dateBytes2(4) Then
        Else
            If dateBytes1(4) > dateBytes2(4) Then Return True Else Return False
        End If

        ' Reached only when all five fields match, so this returns True.
        If dateBytes1(4) >= dateBytes2(4) Then Return True Else Return False

    End Function

    ''' <summary>
    ''' Formats seconds as HH:MM:SS, each part zero-padded to two digits, so 3725 gives "01:02:05".
    ''' Hours do not wrap at 24, so 90000 gives "25:00:00". With hourAuto set and less than an hour
    ''' the hour part is left off, so 125 gives "02:05".
    ''' </summary>
    Public Function IntToTimeString(ByVal int As Integer, Optional ByVal hourAuto As Boolean = False) As String
        Dim secondInt As Integer
        Dim sstr As String
        secondInt = int Mod 60
        sstr = Trim(Str(secondInt))
        If sstr.Length = 1 Then sstr = "0" & sstr
        Dim minuteInt As Integer
        Dim mstr As String
        ' \ binds tighter than Mod, so this is the whole minutes modulo 60.
        minuteInt = int \ 60 Mod 60
        mstr = Trim(Str(minuteInt))
        If mstr.Length = 1 Then mstr = "0" & mstr
        Dim hourInt As Integer
        Dim hstr As String
        If int >= 3600 Then
            hourInt = int \ 3600
            hstr = Trim(Str(hourInt))
            If hstr.Length = 1 Then hstr = "0" & hstr
        Else : hstr = "00"
        End If
        If hourInt = 0 And hourAuto Then
            Return mstr & ":" & sstr
        Else
            Return hstr & ":" & mstr & ":" & sstr
        End If
    End Function

    ''' <summary>
    ''' Labels DateBytes relative to todayDateBytes, reading year, month and day from the first
    ''' three bytes. Within the same month it returns the Chinese words for today, yesterday or the
    ''' day before. In the first two days of a month it measures the gap with real dates, so the end
    ''' of the previous month still counts as yesterday or the day before. Any other gap gives
    ''' "M.D", with a leading space for single-digit months so " 3.7" lines up with "12.7".
    ''' </summary>
    Public Function getChinaDay(ByVal todayDateBytes As Byte(), ByVal DateBytes As Byte()) As String

        If todayDateBytes(0) = DateBytes(0) And todayDateBytes(1) = DateBytes(1) Then
            If todayDateBytes(2) = DateBytes(2) Then Return "今天"
            If todayDateBytes(2) = DateBytes(2) + 1 Then Return "昨天"
            If todayDateBytes(2) = DateBytes(2) + 2 Then Return "前天"

        End If

        If todayDateBytes(2) < 3 Then
            Dim todayDate As Date = New Date(todayDateBytes(0), todayDateBytes(1), todayDateBytes(2))
            Dim dayDate As Date = New Date(DateBytes(0), DateBytes(1), DateBytes(2))
            Dim d As Integer = DateDiff(DateInterval.Day, dayDate, todayDate)
            If d = 1 Then Return "昨天"
            If d = 2 Then Return "前天"
        End If

        If DateBytes(1) > 9 Then
            Return Trim(Str(DateBytes(1))) & "." & Trim(Str(DateBytes(2)))
        Else : Return " " & Trim(Str(DateBytes(1))) & "." & Trim(Str(DateBytes(2)))
        End If

    End Function
    ''' <summary>
    ''' Replaces the character at a zero-based index: "abc", 1, 'x' gives "axc". Mid is 1-based, so
    ''' Mid(text, 1, index) is everything before the index and Mid(text, index + 2) everything after
    ''' it. A one-character text returns letter whatever the index.
    ''' </summary>
    Public Function ReplaceLetterFromString(ByVal text As String, ByVal index As Integer, ByVal letter As Char) As String
        If text.Length = 1 Then Return letter
        If index = 0 Then
            Return letter & Mid(text, 2)
        Else
            If index = text.Length - 1 Then
                Return Mid(text, 1, text.Length - 1) & letter
            Else
                Return Mid(text, 1, index) & letter & Mid(text, index + 2)
            End If
        End If
    End Function
    ''' <summary>
    ''' Ids 0 to 25 map to 'A' to 'Z', and ids 26 to 51 map to 'a' to 'z' (26 + 71 = 97). Other ids
    ''' fall out of the Select and return the default Char value.
    ''' </summary>
    Public Function letterPicIDtoChar(ByVal PicID As Integer) As Char
        Select Case PicID
            Case 0 To 25 : Return Chr(PicID + 65)
            Case 26 To 51 : Return Chr(PicID + 71)
        End Select
    End Function
    ''' <summary>
    ''' Ids 101 to 126 give 'A' to 'Z' (101 - 36 = 65) and ids 127 to 152 give 'a' to 'z' (127 - 30
    ''' = 97), so across these functions the mode id always equals the picture id plus 101.
    ''' </summary>
    Public Function letterObjIDtoChar(ByVal ObjID As Integer) As Char
        Select Case ObjID
            Case 101 To 126 : Return Chr(ObjID - 36)
            Case 127 To 152 : Return Chr(ObjID - 30)
        End Select
    End Function
    ''' <summary>
    ''' Inverse of letterPicIDtoChar; any character that is not an ASCII letter returns -1.
    ''' </summary>
    Public Function letterToObjPicID(ByVal letter As Char) As Integer
        Dim ret As Integer = Asc(letter)
        Select Case ret
            Case 65 To 90 : Return ret - 65
            Case 97 To 122 : Return ret - 71
        End Select
        Return -1
    End Function
    ''' <summary>
    ''' Inverse of letterObjIDtoChar: 'A' gives 101 and 'a' gives 127, and anything else gives -1.
    ''' </summary>
    Public Function letterToObjModeID(ByVal letter As Char) As Integer
        Dim ret As Integer = Asc(letter)
        Select Case ret
            Case 65 To 90 : Return ret + 36
            Case 97 To 122 : Return ret + 30
        End Select
        Return -1
    End Function
    ''' <summary>
    ''' A Byte is never negative, so only the upper bound decides: 0 to 51 map to 101 to 152.
    ''' </summary>
    Public Function picIDtoObjModeID(ByVal picID As Byte) As Integer
        If picID >= 0 And picID <= 51 Then Return picID + 101
        Return -1
    End Function
    Public Function objModeIDtoPicID(ByVal ObjID As Byte) As Integer
        Select Case ObjID
            Case 101 To 152 : Return ObjID - 101
        End Select
        Return -1
    End Function

    ''' <summary>
    ''' Adds up Location of the control and of each parent. It stops before the top-level control,
    ''' whose own location is not added, giving the position inside the outermost container.
    ''' </summary>
    Public Function getControlMFormPoint(ByVal control As Control) As Point
        Dim tempControl As Control = control
        Dim x, y As Integer
        Do
            If tempControl.Parent Is Nothing Then Return New Point(x, y)
            x += tempControl.Location.X
            y += tempControl.Location.Y
            tempControl = tempControl.Parent
        Loop
    End Function
    ''' <summary>
    ''' Selection sort in compBytes order. Each pass starts from the first untaken array, switches
    ''' to any untaken array that compBytes rates smaller, and marks the winner taken. The result is
    ''' ascending byte by byte, with a prefix placed before its extensions, so {2}, {1,5}, {1}
    ''' become {1}, {1,5}, {2}. Equal arrays keep their input order.
    ''' </summary>
    Public Function OptimizeArray(ByVal arrays As Byte()()) As Byte()()
        Dim index1, index2, minIndex As Integer
        Dim getOptimizeArray(arrays.Length - 1)() As Byte
        Dim getArray() As Byte

        Dim taken(arrays.Length - 1) As Boolean

        For index1 = 0 To arrays.Length - 1
            For index2 = 0 To arrays.Length - 1
                If taken(index2) Then
                Else
                    getArray = arrays(index2)
                    minIndex = index2
                    Exit For
                End If
            Next

            Dim bs() As Byte
            For index2 = 0 To arrays.Length - 1
                If taken(index2) Then
                Else
                    ' bs is the smaller of the current pick and this candidate, or Nothing when
                    ' they are equal. The second compBytes call returns a value only when bs is
                    ' the candidate, so the pick changes only for a strictly smaller array.
                    bs = compBytes(getArray, arrays(index2))
                    If Not bs Is Nothing Then
                        If Not compBytes(getArray, bs) Is Nothing Then
                            getArray = arrays(index2)
                            minIndex = index2
                        End If
                    End If
                End If
            Next

            taken(minIndex) = True
            getOptimizeArray(index1) = arrays(minIndex)
        Next
        Return getOptimizeArray
    End Function
    ''' <summary>
    ''' Returns whichever array is smaller at the first differing byte. If one array is a prefix of
    ''' the other, the shorter one is returned. For equal length and content the result is Nothing,
    ''' since bytes is never set.
    ''' </summary>
    Public Function compBytes(ByVal bytes1 As Byte(), ByVal bytes2 As Byte()) As Byte()
        Dim length As Integer = bytes1.Length
        Dim index As Integer, bytes As Byte()
        If bytes1.Length > bytes2.Length Then
            length = bytes2.Length
            bytes = bytes2
        End If
        If bytes1.Length < bytes2.Length Then
            length = bytes1.Length
            bytes = bytes1
        End If
        For index = 0 To length - 1
            If bytes1(index) > bytes2(index) Then Return bytes2
            If bytes1(index) < bytes2(index) Then Return bytes1
        Next
        Return bytes
    End Function
    ''' <summary>
    ''' Picks putLength distinct positions of bs at random and returns the bytes found there. Each
    ''' position is (bs.Length - 1) * Rnd() rounded to a Byte and is drawn again on a repeat. So
    ''' putLength must not exceed bs.Length, or the retry never ends, and bs.Length must be at most
    ''' 256.
    ''' </summary>
    Public Function PutRndBytes(ByVal bs() As Byte, ByVal putLength As Byte) As Byte()
        Dim removeRepeatIntArray(putLength - 1), getByteArray(putLength - 1) As Byte
        removeRepeatIntArray(0) = (bs.Length - 1) * Rnd()
        If putLength = 1 Then
            Dim bytes(0) As Byte
            bytes(0) = bs(removeRepeatIntArray(0))
            Return bytes
        End If
        Dim j, index As Integer
        Dim GetInt As Byte
        For index = 1 To removeRepeatIntArray.Length - 1
' Jumping back here draws a new position whenever the last draw matches one already picked.
Startcstep:
            GetInt = (bs.Length - 1) * Rnd()
            For j = 0 To index - 1
                If removeRepeatIntArray(j) = GetInt Then
                    GoTo Startcstep
                End If
            Next
            removeRepeatIntArray(index) = GetInt
        Next

        For index = 0 To getByteArray.Length - 1
            getByteArray(index) = bs(removeRepeatIntArray(index))
        Next
        Return getByteArray

    End Function
    ''' <summary>
    ''' Point version of PutRndBytes with the same distinct-position rule; an empty array gives
    ''' Nothing and a one-point array comes back as it is, whatever putLength.
    ''' </summary>
    Public Function PutRndPoints(ByVal points As Point(), ByVal putLength As Byte) As Point()
        If points.Length = 0 Then Return Nothing
        If points.Length = 1 Then Return points
        Dim removeRepeatIntArray(putLength - 1) As Byte, getPointArray(putLength - 1) As Point
        removeRepeatIntArray(0) = (points.Length - 1) * Rnd()
        If putLength = 1 Then
            Dim getPoints(0) As Point
            getPoints(0) = points(removeRepeatIntArray(0))
            Return getPoints
        End If
        Dim j, index As Integer
        Dim GetInt As Byte
        For index = 1 To removeRepeatIntArray.Length - 1
Startcstep:
            GetInt = (points.Length - 1) * Rnd()
            For j = 0 To index - 1
                If removeRepeatIntArray(j) = GetInt Then
                    GoTo Startcstep
                End If
            Next
            removeRepeatIntArray(index) = GetInt
        Next

        For index = 0 To getPointArray.Length - 1
            getPointArray(index) = points(removeRepeatIntArray(index))
        Next
        Return getPointArray

    End Function
    ''' <summary>
    ''' Draws random positions until one is not in notIndexs and returns that point. With a single
    ''' point it returns that point only when notIndexs is empty, and otherwise the empty Point.
    ''' notIndexs must leave at least one position free, or the loop never ends.
    ''' </summary>
    Public Function getRndPoint(ByVal points As Point(), ByVal notIndexs As Byte()) As Point
        If points.Length = 1 Then
            If notIndexs.Length = 0 Then Return points(0) Else : Return Nothing
        End If
        Dim index As Integer
        Dim getInt As Byte
        Do
            getInt = (points.Length - 1) * Rnd()
            For index = 0 To notIndexs.Length - 1
                ' Jumping past Exit Do lets the Do loop draw again.
                If notIndexs(index) = getInt Then GoTo Startcstep
            Next
            Exit Do
Startcstep:

        Loop
        Return points(getInt)
    End Function
    ''' <summary>
    ''' Returns one random point; empty input gives the default Point at 0,0.
    ''' </summary>
    Public Function putRndPoint(ByVal points As Point()) As Point
        If points.Length = 0 Then Return Nothing
        If points.Length = 1 Then Return points(0)
        Dim index As Integer = (points.Length - 1) * Rnd()
        Return points(index)
    End Function
    ''' <summary>
    ''' Removes the first point equal in X and Y to removeP and returns a new, shorter array. When
    ''' nothing matches the same array comes back, and removing the only point gives an empty array.
    ''' </summary>
    Public Function removePoint(ByVal removeP As Point, ByVal points As Point()) As Point()
        If points.Length = 0 Then Return points
        Dim index As Integer
        Dim DelInt As Integer
        For index = 0 To points.Length - 1
            If removeP.X = points(index).X And removeP.Y = points(index).Y Then
                DelInt = index
                GoTo Startcstep
            End If
        Next
        Return points
Startcstep:
        If points.Length = 1 Then Return New Point() {}
        Dim newPoints(points.Length - 2) As Point
        If DelInt = 0 Then
            For index = 1 To points.Length - 1
                newPoints(index - 1) = points(index)
            Next
            Return newPoints
        End If
        If DelInt = points.Length - 1 Then
            For index = 0 To points.Length - 2
                newPoints(index) = points(index)
            Next
            Return newPoints
        End If
        For index = 0 To DelInt - 1
            newPoints(index) = points(index)
        Next
        For index = DelInt + 1 To points.Length - 1
            newPoints(index - 1) = points(index)
        Next
        Return newPoints
    End Function
    ''' <summary>
    ''' Randomize reseeds from the system timer; each value is then max * Rnd() rounded to Integer,
    ''' so it falls within 0 to max inclusive.
    ''' </summary>
    Public Function getRndIns(ByVal max As Integer, ByVal length As Integer) As Integer()
        Randomize()
        Dim vs(length - 1) As Integer
        Dim index As Integer
        For index = 0 To length - 1
            vs(index) = max * Rnd()
        Next
        Return vs
    End Function

    ''' <summary>
    ''' Each Image is converted to Bitmap by an implicit cast, so every element must already be a
    ''' Bitmap; no pixels are copied.
    ''' </summary>
    Public Function imagesToBitmaps(ByVal imgs As Image()) As Bitmap()
        Dim index As Integer
        Dim bms(imgs.Length - 1) As Bitmap
        For index = 0 To imgs.Length - 1
            bms(index) = imgs(index)
        Next
        Return bms
    End Function
    ''' <summary>
    ''' Draws text on a new bitmap sized to the measured text plus padding, with a filled background
    ''' and a solid bar lineOffset rows high along the bottom. textHeight -1 takes the height from
    ''' the measurement. Sizes are rounded from the Single measurement, so a width of 40.6 with left
    ''' and right of 2 gives 45. A size below 1 returns Nothing.
    ''' </summary>
    Public Function getTextBLlabImg(ByVal g As Graphics, ByVal text As String, ByVal font As Font, ByVal lineSB As SolidBrush, ByVal textSB As SolidBrush, ByVal BDSB As SolidBrush, Optional ByVal left As Integer = 0, Optional ByVal top As Integer = 0, Optional ByVal right As Integer = 0, Optional ByVal bottom As Integer = 0, Optional ByVal textHeight As Integer = -1, Optional ByVal lineOffset As Integer = 2) As Image
        'lineOffset为正向下偏移，负向上偏移
        Dim sf As SizeF = g.MeasureString(text, font)
        Dim w As Integer = sf.Width + left + right '水平宽 
        Dim h As Integer '垂直高
        If textHeight = -1 Then h = sf.Height + top + bottom Else : h = textHeight
        If w < 1 Or h < 1 Then Return Nothing
        Dim bmp As New Bitmap(w, h)
        Dim g2 As Graphics = Graphics.FromImage(bmp)
        With g2
            .TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
            .FillRectangle(BDSB, New Rectangle(0, 0, w, h))
            .FillRectangle(lineSB, New Rectangle(0, h - lineOffset, w, lineOffset))
            .DrawString(text, font, textSB, left, top)
            ' Only the bitmap's Graphics is disposed here; the bitmap itself goes to the caller.
            .Dispose()
        End With
        g2 = Nothing

        Return bmp
    End Function
    ''' <summary>
    ''' Frame variant: lineSB fills the whole image and BDSB the area one pixel inside it, leaving a
    ''' 1-pixel lineSB border around the text.
    ''' </summary>
    Public Function get4BtextLabImg(ByVal g As Graphics, ByVal text As String, ByVal font As Font, ByVal lineSB As SolidBrush, ByVal textSB As SolidBrush, ByVal BDSB As SolidBrush, Optional ByVal left As Integer = 0, Optional ByVal top As Integer = 0, Optional ByVal right As Integer = 0, Optional ByVal bottom As Integer = 0, Optional ByVal textHeight As Integer = -1) As Image
        Dim sf As SizeF = g.MeasureString(text, font)
        Dim w As Integer = sf.Width + left + right '水平宽 
        Dim h As Integer '垂直高
        If textHeight = -1 Then h = sf.Height + top + bottom Else : h = textHeight
        If w < 1 Or h < 1 Then Return Nothing
        Dim bmp As New Bitmap(w, h)
        Dim g2 As Graphics = Graphics.FromImage(bmp)
        With g2
            .TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
            .FillRectangle(lineSB, New Rectangle(0, 0, w, h))
            .FillRectangle(BDSB, New Rectangle(1, 1, w - 2, h - 2))
            .DrawString(text, font, textSB, left, top)
            .Dispose()
        End With
        g2 = Nothing
        Return bmp
    End Function
    ''' <summary>
    ''' Plain variant with only a background and the text.
    ''' </summary>
    Public Function getTextLabImg(ByVal g As Graphics, ByVal text As String, ByVal font As Font, ByVal textSB As SolidBrush, ByVal BDSB As SolidBrush, Optional ByVal left As Integer = 0, Optional ByVal top As Integer = 0, Optional ByVal right As Integer = 0, Optional ByVal bottom As Integer = 0, Optional ByVal textHeight As Integer = -1) As Image
        '不做任何修改
        Dim sf As SizeF = g.MeasureString(text, font)
        Dim w As Integer = sf.Width + left + right '水平宽 
        Dim h As Integer '垂直高
        If textHeight = -1 Then h = sf.Height + top + bottom Else : h = textHeight
        If w < 1 Or h < 1 Then Return Nothing
        Dim bmp As New Bitmap(w, h)
        Dim g2 As Graphics = Graphics.FromImage(bmp)
        With g2
            .TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
            .FillRectangle(BDSB, New Rectangle(0, 0, w, h))
            .DrawString(text, font, textSB, left, top)
            .Dispose()
        End With
        g2 = Nothing
        Return bmp
    End Function
    ''' <summary>
    ''' Fills rec, then draws 1-pixel light lines on the top and left edges and shade lines on the
    ''' right and bottom edges. The shade lines are painted last, so they cover the top-right and
    ''' bottom-left corners.
    ''' </summary>
    Public Sub drawRecBox(ByVal g As Graphics, ByVal rec As Rectangle, ByVal BDFB As SolidBrush, ByVal lightFB As SolidBrush, ByVal shadeFB As SolidBrush)
        g.FillRectangle(BDFB, rec.X, rec.Y, rec.Width, rec.Height)
        g.FillRectangle(lightFB, rec.X, rec.Y, rec.Width, 1)
        g.FillRectangle(lightFB, rec.X, rec.Y, 1, rec.Height)
        g.FillRectangle(shadeFB, rec.X + rec.Width - 1, rec.Y, 1, rec.Height)
        g.FillRectangle(shadeFB, rec.X, rec.Y + rec.Height - 1, rec.Width, 1)
    End Sub
    ''' <summary>
    ''' Fills nested rectangles, each one pixel further in on every side than the one before,
    ''' painting later brushes over earlier ones. With three brushes the first two show as 1-pixel
    ''' rings and the third fills the rest.
    ''' </summary>
    Public Sub drawLinesRecBox(ByVal g As Graphics, ByVal rec As Rectangle, ByVal SB As SolidBrush())
        Dim Index As Integer
        For Index = 0 To SB.Length - 1
            g.FillRectangle(SB(Index), New Rectangle(rec.X + Index, rec.Y + Index, rec.Width - Index * 2, rec.Height - Index * 2))
        Next
    End Sub

    ''' <summary>
    ''' Redraws the image onto a new Bitmap of the same width and height, so the copy does not
    ''' depend on the source image.
    ''' </summary>
    Public Function imageCopy(ByVal image As Image) As Image
        Dim bit As New Bitmap(image.Width, image.Height)
        Dim g As Graphics = Graphics.FromImage(bit)
        g.DrawImage(image, 0, 0)
        g.Dispose()
        Return bit
    End Function
    ''' <summary>
    ''' Copies the top-left w by h pixels of the display. It creates a display DC, a memory DC and a
    ''' compatible bitmap selected into the memory DC. It then uses BitBlt to copy from screen to
    ''' memory and converts the result to a managed Bitmap.
    ''' </summary>
    Public Function GetScreenBitmap(ByVal w As Integer, ByVal h As Integer) As Bitmap
        '申明变量 
        Dim CDC As IntPtr
        Dim MDC As IntPtr
        Dim MPT As IntPtr
        MDC = CreateDC("DISPLAY", Nothing, Nothing, Nothing)
        CDC = CreateCompatibleDC(MDC.ToInt32)
        MPT = CreateCompatibleBitmap(MDC.ToInt32, w, h)
        SelectObject(CDC.ToInt32, MPT.ToInt32)

        BitBlt(CDC.ToInt32, 0, 0, w, h, MDC.ToInt32, 0, 0, &HCC0020) '&HCC0020等于13369376（十进制），它的意义是(SC)
        ' FromHbitmap copies the bitmap, so the GDI objects are freed before returning.
        Dim bmp As Bitmap = Image.FromHbitmap(MPT)
        DeleteDC(CDC.ToInt32)
        DeleteObject(MPT.ToInt32)
        DeleteDC(MDC.ToInt32)
        Return bmp
    End Function

    ''' <summary>
    ''' Returns the path up to and including its last backslash, so "dir\sub\file.txt" gives
    ''' "dir\sub\". A path with no backslash returns Nothing.
    ''' </summary>
    Public Function TrimPath(ByVal path As String) As String
        Dim index As Integer
        For index = path.Length - 1 To 0 Step -1
            If path(index) = "\" Then
                TrimPath = Mid(path, 1, index + 1)
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Builds the text after the last backslash by putting characters in front one at a time from
    ''' the end. With suff False it cuts from the first dot using FileNameReSuff. With no backslash
    ''' the loop ends and the function returns Nothing.
    ''' </summary>
    Public Function removePath(ByVal pathFileName As String, Optional ByVal suff As Boolean = True) As String
        Dim index As Integer
        Dim goFileName As String
        For index = pathFileName.Length - 1 To 0 Step -1
            If pathFileName(index) = "\" Then
                If suff Then Return goFileName Else Return FileNameReSuff(goFileName)
                Exit For
            Else
                goFileName = pathFileName(index) & goFileName
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns the text before the first dot, so "a.b.txt" gives "a".
    ''' </summary>
    Public Function FileNameReSuff(ByVal fileName As String) As String
        Dim index As Integer = fileName.IndexOf(".")
        Return Mid(fileName, 1, index)
    End Function
    ''' <summary>
    ''' Container layout written through a MemoryStream: a 3-byte entry count, then for each entry a
    ''' 4-byte length and its bytes, so {{7,8}} gives 0,0,1, 0,0,0,2, 7,8. This differs from
    ''' bytessToBytes, which uses 3-byte lengths.
    ''' </summary>
    Public Function writeBytessToBytes(ByVal bytess()() As Byte) As Byte()
        Dim memory As New IO.MemoryStream()

        Dim index As Integer

        Dim bs() As Byte = intToBytes_3B(bytess.Length)

        memory.Write(bs, 0, bs.Length)

        For index = 0 To bytess.Length - 1

            bs = intToBytes_4B(bytess(index).Length)

            memory.Write(bs, 0, bs.Length)
            memory.Write(bytess(index), 0, bytess(index).Length)
        Next

        ' The stream is rewound before reading so the whole written content is copied out.
        Dim returnBs(memory.Length - 1) As Byte

        memory.Position = 0
        memory.Read(returnBs, 0, memory.Length)

        memory.Close()

        Return returnBs

    End Function
    ''' <summary>
    ''' Same layout as writeBytessToBytes written to the file; FileMode.Create overwrites an
    ''' existing file.
    ''' </summary>
    Public Sub writeBytessFile(ByVal file As String, ByVal bytess()() As Byte)
        Dim fm As New IO.FileStream(file, IO.FileMode.Create)
        Dim index As Integer

        Dim bs() As Byte = intToBytes_3B(bytess.Length)

        fm.Write(bs, 0, bs.Length)

        For index = 0 To bytess.Length - 1
            bs = intToBytes_4B(bytess(index).Length)
            fm.Write(bs, 0, bs.Length)
            fm.Write(bytess(index), 0, bytess(index).Length)
        Next

        fm.Close()
    End Sub
    ''' <summary>
    ''' Reads the writeBytessToBytes layout; zero-length entries come back as empty arrays.
    ''' </summary>
    Public Function readBytess(ByVal rbs As Byte()) As Byte()()
        ' Each entry gets a newly dimensioned array, so the returned entries do not share storage.
        Dim memory As New IO.MemoryStream(rbs)
        Dim index, length As Integer
        Dim bs1(2), bs2(3), bs3() As Byte

        memory.Read(bs1, 0, bs1.Length)

        Dim nbytess(bytesToInt_3B(bs1) - 1)() As Byte

        For index = 0 To nbytess.Length - 1
            memory.Read(bs2, 0, bs2.Length)
            length = bytesToInt_4B(bs2)

            ReDim bs3(length - 1)

            memory.Read(bs3, 0, bs3.Length)

            nbytess(index) = bs3

        Next

        memory.Close()

        Return nbytess

    End Function

    ''' <summary>
    ''' Reads what writeBytessFile writes; FileMode.Open needs the file to exist.
    ''' </summary>
    Public Function readBytessFile(ByVal file As String) As Byte()()
        Dim fm As New IO.FileStream(file, IO.FileMode.Open)
        Dim index, length As Integer
        Dim bs1(2), bs2(3), bs3() As Byte

        fm.Read(bs1, 0, bs1.Length)

        Dim nbytess(bytesToInt_3B(bs1) - 1)() As Byte

        For index = 0 To nbytess.Length - 1
            fm.Read(bs2, 0, bs2.Length)
            length = bytesToInt_4B(bs2)

            ReDim bs3(length - 1)

            fm.Read(bs3, 0, bs3.Length)

            nbytess(index) = bs3

        Next

        fm.Close()

        Return nbytess

    End Function

    ''' <summary>
    ''' Lists the names, not full paths, that VB Dir finds for path &amp; findTxt, and leaves out
    ''' directories. path must end with a separator because each name is appended to it for GetAttr.
    ''' Dir keeps its search state between calls, so another Dir call inside this loop would disturb
    ''' the listing.
    ''' </summary>
    Public Function dirs(ByVal path As String, Optional ByVal findTxt As String = "") As String()
        Dim strb As String
        Dim listArr() As String = {}
        strb = Dir(path & findTxt)
        Do While strb <> ""

            Dim flag As Integer = GetAttr(path & strb)
            If (flag And FileAttribute.Directory) <> FileAttribute.Directory Then
                listArr = strAddToStrs(strb, listArr)
            End If
            strb = Dir()
        Loop
        Return listArr
    End Function
    ''' <summary>
    ''' Replaces slash and backslash with their percent-encoded forms so the text can serve as a
    ''' single file name rather than a path.
    ''' </summary>
    Public Function checkFileName(ByVal file As String) As String
        Dim FileName As String = file.Replace("/", "%2F") '针对文件夹
        FileName = FileName.Replace("\", "%5C")
        Return FileName
    End Function
    ''' <summary>
    ''' The first Dir call starts the search and each Dir() continues it; when nothing matches, the
    ''' result still holds one empty string.
    ''' </summary>
    Public Function dirFiles(ByVal path As String, ByVal fileName As String) As String()
        Dim strs As String() = New String() {Dir(path & fileName)}
        Dim str As String
        Do
            str = Dir()
            If str = "" Then Return strs
            strs = strAddToStrs(str, strs)
        Loop
    End Function

    ''' <summary>
    ''' Returns the text after the last dot, trimmed; a name without a dot gives "".
    ''' </summary>
    Public Function getFileSuff(ByVal fileName As String) As String
        Dim strs As String() = fileName.Split(".")
        If strs.Length > 1 Then Return Trim(strs(strs.Length - 1)) Else : Return ""
    End Function

    ''' <summary>
    ''' Cuts the Str text of d to decimalsLength digits after the point without rounding, so 3.14159
    ''' with 2 gives "3.14". Str always writes '.' as the decimal point, whatever the culture.
    ''' </summary>
    Public Function doubleToStr(ByVal d As Double, ByVal decimalsLength As Integer) As String
        Dim goStr As String = Trim(Str(d))
        Dim strs As String() = goStr.Split(".")
        If strs.Length = 1 Then Return strs(0)
        If strs(1).Length > decimalsLength Then
            Return strs(0) & "." & Mid(strs(1), 1, decimalsLength)
        End If
        Return goStr
    End Function

    ''' <summary>
    ''' Breadth-first listing of every file below path. folderS grows as each folder's subfolders
    ''' are appended, and the While loop goes on until it reaches the end of the grown array. Files
    ''' directly in path come first, then those of each folder in the order the folders were found.
    ''' </summary>
    Function searchDirInFiles(ByVal path As String) As String()   '遍历目录下的所有文件  
        Dim folderS() As String
        Dim fileS() As String
        Dim tmpFolderS() As String
        Dim tmpFileS() As String
        Dim i As Integer
        folderS = Directory.GetDirectories(path)

        fileS = Directory.GetFiles(path)

        i = 0
        While i < folderS.Length
            tmpFolderS = Directory.GetDirectories(folderS(i))
            '以下部分为对文件夹数组的遍历  
            ReDim Preserve folderS(folderS.Length + tmpFolderS.Length - 1)
            Array.Copy(tmpFolderS, 0, folderS, folderS.Length - tmpFolderS.Length, tmpFolderS.Length)
            tmpFileS = Directory.GetFiles(folderS(i))
            '以下部分为对文件数组的遍历  
            ReDim Preserve fileS(fileS.Length + tmpFileS.Length - 1)
            Array.Copy(tmpFileS, 0, fileS, fileS.Length - tmpFileS.Length, tmpFileS.Length)
            i += 1
        End While
        searchDirInFiles = fileS
    End Function
    ''' <summary>
    ''' Filters the recursive listing by extension with an exact string comparison against
    ''' getFileSuff, so suff is given without a leading dot.
    ''' </summary>
    Public Function getFilesInDir(ByVal path As String, ByVal suff As String) As String()
        Dim strs As String() = searchDirInFiles(path)
        Dim index As Integer
        Dim goStrs() As String = {}
        For index = 0 To strs.Length - 1
            If getFileSuff(strs(index)) = suff Then goStrs = strAddToStrs(strs(index), goStrs)
        Next
        Return goStrs
    End Function

    ''' <summary>
    ''' The image must be a Bitmap for the cast to succeed; GetHicon makes a new icon handle, which
    ''' Icon.FromHandle wraps.
    ''' </summary>
    Public Function imageToIcon(ByVal image As Image) As Icon
        Dim bit As Bitmap = CType(image, Bitmap)
        Dim ico As Icon = Icon.FromHandle(bit.GetHicon())
        Return ico
    End Function

End Module
