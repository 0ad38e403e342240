''' <summary>
''' Converts text to and from a string of CJK characters: RtoN encodes, NtoR decodes, and either can
''' add a key layer. Encoding strips whitespace with getCowChars, picks a random row of offsetBytes,
''' shifts each character's code by that row (escaping unshiftable ones with a fullwidth comma),
''' inserts a check character, permutes fixed-size blocks, and wraps the result in a head character
''' naming the row and an end character naming the check position. putCowChars then puts the
''' whitespace back. Decoding reads the head and end, undoes the permutation, verifies and removes
''' the check character, then unshifts. With a key, the unkeyed result is shifted again by
''' key-derived bytes and wrapped again, with the check character one slot further along checkChars.
''' </summary>
Public Class RHandNY
    Event NtoRerr(ByVal sender As RHandNY, ByVal err As String)
    Event RtoNerr(ByVal sender As RHandNY, ByVal err As String)
    Public shiftChar = ","
    ''' <summary>
    ''' Head characters: the position of the head character is the row index used for shifting,
    ''' permuting and the check character.
    ''' </summary>
    Public hardChars As String
    ''' <summary>
    ''' Check characters: the unkeyed encoder inserts checkChars(row), and the keyed one inserts
    ''' checkChars(row + 1), wrapping to 0.
    ''' </summary>
    Public checkChars As String
    ''' <summary>
    ''' End characters: the position of the end character is the 0-based position of the check
    ''' character inside the body.
    ''' </summary>
    Public endChars As String
    ''' <summary>
    ''' Row k serves both as cycling shift amounts and as a 1-based block permutation when the head
    ''' is hardChars(k). reNtoRorder restores text only if a row holds each of 1..row length exactly
    ''' once.
    ''' </summary>
    Public offsetBytes()() As Byte
    ''' <summary>
    ''' The array is kept by reference. rows are indexed by the random index drawn over hardChars,
    ''' so it needs at least hardChars.Length rows.
    ''' </summary>
    Sub New(ByVal offsetBytes()() As Byte)
        Me.offsetBytes = offsetBytes

        Dim hc, cc, ec As String
        hc = "你好本来想知道看大小"
        hc = hc & "不在同时前后真是多少"
        hc = hc & "白天早上有的去自如未"
        hc = hc & "千百此用无关人等正负"
        hc = hc & "周而付由当没一各以到"
        hc = hc & "方防放几机既记什生声"
        hc = hc & "和合何活或火可开快会"
        hc = hc & "我问万为要因哪三四已"
        hc = hc & "头听退停虽做这注旨过"
        hc = hc & "根刚之至只但单从中文"
        hc = hc & "期奇莫对第今临另别解"
        hc = hc & "再能成将讲说回摆拜排"
        hc = hc & "连河光广外里离下"
        ' All three tables hold 128 chars, and rndOffset and rndIndex cap at 127, so any drawn
        ' index is valid in each. The head char is looked up by findHardIndex, so no char of
        ' hardChars stands twice.
        hardChars = hc

        cc = "周没一美系像想度行右"
        cc = cc & "镕易伯破录钱买卖软件"
        cc = cc & "和所落活或括可开快会"
        cc = cc & "值边便置果玩段司升计"
        cc = cc & "农弄面年脸制达答固听"
        cc = cc & "方防放几机既记什生声"
        cc = cc & "全推病工高火科口莫它"
        cc = cc & "我问万为要因哪三四已"
        cc = cc & "期对求解市净静感质者"
        cc = cc & "根刚之至只但单从中文"
        cc = cc & "千百此用无关人等正负"
        cc = cc & "头店强享篇片瓶吧吗嘛"
        cc = cc & "连河光广外里离上"
        checkChars = cc

        ec = "好看小样道天查西题目"
        ec = ec & "见办谢元路！号出了。"
        ec = ec & "有的未呢？定内决理分"
        ec = ec & "用无人等话完载点性贴"
        ec = ec & "周没一要系像想度行右"
        ec = ec & "法机记生声作动进向你"
        ec = ec & "合何开主程字是时候息"
        ec = ec & "我因意示成后之场次么"
        ec = ec & "头店方享篇片瓶吧吗嘛"
        ec = ec & "至只单文个组排类楚音"
        ec = ec & "期对求解市净静感质者"
        ec = ec & "值边便置果玩段司升计"
        ec = ec & "外里上女起型啊表"
        endChars = ec

    End Sub
    ''' <summary>
    ''' A stripped whitespace character and its position in the text before stripping.
    ''' </summary>
    Class cowChar
        Public i As Char
        Public index As Integer
        Sub New(ByVal cowChar As Char, ByVal index As Integer)
            i = cowChar
            Me.index = index
        End Sub
    End Class
    Public Function RtoN(ByVal R As String, ByVal K As String, ByVal banChars() As Char) As String
        Dim n As String = myTrim(R)
        Dim ccs() As cowChar = getCowChars(n)

        ' A key that is Nothing compares equal to "" in VB, so both choose the unkeyed path.
        If K Is Nothing Or K = "" Then
            Try
                n = makeNoKeyN(n, banChars)
            Catch ex As Exception
                Return ""
            End Try
        Else
            Try
                n = makeKeyN(n, K, banChars)
            Catch ex As Exception
                Return ""
            End Try
        End If

        ' Encoded text is longer than the stripped input, so the recorded whitespace positions fit
        ' in the rebuilt array.
        n = putCowChars(ccs, n)
        If n = "" Then
            RaiseEvent NtoRerr(Me, "转换失败！可能该文字字符串不是鸟语或不完整，或者钥匙错误。。")
            Return ""
        Else
            Return n
        End If

    End Function
    Private Function makeKeyN(ByVal m As String, ByVal K As String, ByVal banChars() As Char) As String
        Dim i, ii As Char, index As Integer, iindex As Integer
        Dim endi As Char, endindex As Integer, offsetBs() As Byte
        Dim s As String
        Try
            ' The inner unkeyed encoding chooses the random row and check position that the outer
            ' layer reuses through its head and end characters.
            s = makeNoKeyN(m, Nothing)
        Catch ex As Exception
            Return ""
        End Try
        i = s(0)
        index = findHardIndex(i)
        endi = s(s.Length - 1)
        endindex = findEndIndex(endi)

        offsetBs = keyToKeyBytes(K)
        ' Shifts the whole inner result, including its head and end, so those are hidden while the
        ' same pair wraps the outside.
        s = getRoffsetStr(s, offsetBs)
        ' The keyed check character sits one slot past the row, wrapping at the end. decoders tell
        ' keyed from unkeyed text by this.
        iindex = index + 1
        If iindex = checkChars.Length Then iindex = 0
        ii = checkChars(iindex)
        ' endindex comes from rndIndex on the shorter m, so it is always within s.
        s = insertChar(s, ii, endindex)

        s = reRtoNorder(s, index)
        Return i & s & endi
    End Function
    Private Function makeNoKeyN(ByVal m As String, ByVal banChars() As Char) As String
        Dim i, ii As Char, index As Integer, iindex As Integer
        Dim endi As Char

        index = rndOffset()
        i = hardChars(index)
        ii = checkChars(index)
        ' iindex lies in 0..min(m.Length - 1, hardChars.Length - 1), so endChars must be no
        ' shorter than hardChars.
        iindex = rndIndex(m)
        endi = endChars(iindex)

        m = getRoffsetStr(m, index)
        ' The insert follows the shift and precedes the permutation. the decoder undoes them in
        ' reverse order.
        m = insertChar(m, ii, iindex)
        m = reRtoNorder(m, index)
        Return i & m & endi

    End Function
    ''' <summary>
    ''' Each decimal digit of Asc(c) becomes digit + 1, and the leading sign slot of Str becomes 1.
    ''' For example, 'A' gives " 65" and then {1, 7, 6}.
    ''' </summary>
    Private Function charToKeyBytes(ByVal c As Char) As Byte()
        Dim s As String, temp() As Byte, a As Integer
        s = Str(Asc(c))
        ReDim temp(s.Length - 1)
        For a = 0 To s.Length - 1
            temp(a) = CByte(Val(s(a)) + 1)
        Next
        Return temp
    End Function
    ''' <summary>
    ''' Reorders each block of keyBs.Length characters so that output position j takes input
    ''' position keyBs(j) - 1. For example, keyBs {3, 1, 2} turns "abc" into "cab".
    ''' </summary>
    Public Function reRtoNorder(ByVal s As String, ByVal offset As Integer) As String
        '可以移回去
        Dim keyBs() As Byte
        Dim i As Integer
        keyBs = offsetBytes(offset)
        Dim ss() As String
        Dim r As String
        ss = SplitStr(s, keyBs.Length)
        Dim j As Integer
        Dim ts As String
        For i = 0 To ss.Length - 1
            ' A trailing block shorter than the row passes through unchanged, which reNtoRorder
            ' mirrors.
            If ss(i).Length < keyBs.Length Then
                r = r & ss(i)
                Continue For
            End If

            ts = ""
            For j = 0 To keyBs.Length - 1
                ts = ts & ss(i)(keyBs(j) - 1)
            Next
            r = r & ts

        Next

        Return r
    End Function
    ''' <summary>
    ''' Shift amounts cycle through the row. b advances once per source character, even when it is
    ''' escaped, so it matches getNoffsetStr.
    ''' </summary>
    Private Function getRoffsetStr(ByVal s As String, ByVal offset As Integer) As String
        Dim keyBs() As Byte, r As String, a, b As Integer
        keyBs = offsetBytes(offset)
        For a = 0 To s.Length - 1
            r = r & OffsetRchar(s(a), keyBs(b))
            b += 1
            If b > keyBs.Length - 1 Then b = 0
        Next
        Return r
    End Function
    ''' <summary>
    ''' Returns the character shifted up by offset (for example, 'a' with 3 gives 'd'), or a
    ''' fullwidth comma followed by the original character when the shifted form cannot be used.
    ''' </summary>
    Private Function OffsetRchar(ByVal c As Char, ByVal offset As Byte) As String
        Dim ii As Integer, i As Char
        Dim index As Integer
        Select Case c
            Case " "c, ControlChars.Lf, ControlChars.Cr, ControlChars.Tab
                Return c
        End Select
        ' Asc and Chr go through the system ANSI code page, so a shifted character may not map
        ' back. the round-trip test below escapes those.
        ii = Asc(c) + offset
        i = Chr(ii)
        Select Case i
            Case " "c, ControlChars.Lf, ControlChars.Cr, ControlChars.Tab
                ' A shifted character that is whitespace or a fullwidth comma would be lost or
                ' misread on decoding, so the original is escaped instead.
                Return "，" & c
            Case "，"c
                Return "，" & c
        End Select
        ' Shifted characters listed in RunPublic.banChars are escaped too.
        If RunPublic.banChars IsNot Nothing Then
            For index = 0 To RunPublic.banChars.Length - 1
                If i = RunPublic.banChars(index) Then Return "，" & c
            Next
        End If
        Dim ci As Char
        index = Asc(i) - offset
        ci = Chr(index)
        If ci <> c Then
            Return "，" & c
        Else
            Return i
        End If
    End Function
    ''' <summary>
    ''' Interleaves the per-character digit bytes and then reverses them. For example, "AB" gives
    ''' {1,7,6} and {1,7,7}, which interleave to {1,1,7,7,6,7} and reverse to {7,6,7,7,1,1}.
    ''' </summary>
    Public Function keyToKeyBytes(ByVal key As String) As Byte()
        Dim kbs(key.Length - 1)() As Byte, i As Integer
        For i = 0 To key.Length - 1
            kbs(i) = charToKeyBytes(key(i))
        Next
        Dim r() As Byte
        r = keyBytessToKeyBytes(kbs)
        r = reverseBytes(r)
        Return r
    End Function
    Public Function reverseBytes(ByVal bs() As Byte) As Byte()
        Dim i, ii As Integer, r(bs.Length - 1) As Byte
        ii = bs.Length - 1
        For i = 0 To r.Length - 1
            r(i) = bs(ii)
            ii -= 1
        Next
        Return r
    End Function
    Public Function keyBytessToKeyBytes(ByVal keyBytess()() As Byte) As Byte()
        Dim i As Integer, length As Integer, maxlength As Integer
        For i = 0 To keyBytess.Length - 1
            If keyBytess(i).Length > maxlength Then maxlength = keyBytess(i).Length
            length += keyBytess(i).Length
        Next
        Dim r(length - 1) As Byte, index As Integer, j As Integer
        ' Runs one pass past the longest array. the length guard makes that pass add nothing.
        For i = 0 To maxlength
            For j = 0 To keyBytess.Length - 1
                If keyBytess(j).Length > i Then
                    r(index) = keyBytess(j)(i)
                    index += 1
                End If
            Next
        Next
        Return r
    End Function
    ''' <summary>
    ''' The same cycling shift as the row overload, but with bytes derived from the key.
    ''' </summary>
    Public Function getRoffsetStr(ByVal s As String, ByVal keyBytes() As Byte) As String
        Dim r As String, a, b As Integer
        For a = 0 To s.Length - 1
            r = r & OffsetRchar(s(a), keyBytes(b))
            b += 1
            If b > keyBytes.Length - 1 Then b = 0
        Next
        Return r
    End Function
    Public Function NtoR(ByVal N As String, ByVal K As String)
        Dim s As String = myTrim(N)
        Dim ccs() As cowChar = getCowChars(s)
        Dim newstr As String = ""
        If K Is Nothing Or K = "" Then
            Try
                newstr = makeNoKeyR(s)
            Catch ex As Exception
                RaiseEvent NtoRerr(Me, "转换失败！可能该文字字符串不是鸟语或不完整，或者钥匙错误。。")
                Return ""
            End Try
        Else
            Try
                newstr = makeKeyR(s, K)
            Catch ex As Exception
                RaiseEvent NtoRerr(Me, "转换失败！可能该文字字符串不是鸟语或不完整，或者钥匙错误。。")
                Return ""
            End Try
        End If

        ' The inner decoder has already raised its own event for an empty result.
        If newstr = "" Then Return ""
        ' Whitespace recorded from the longer encoded text can fall beyond the decoded length.
        ' putCowChars then returns "", which is reported as a failure.
        newstr = putCowChars(ccs, newstr)
        If newstr = "" Then
            RaiseEvent NtoRerr(Me, "转换失败！可能该文字字符串不是鸟语或不完整，或者钥匙错误。。")
            Return ""
        Else
            Return newstr
        End If
    End Function
    Private Function makeKeyR(ByVal m As String, ByVal K As String) As String
        Dim hardI, EndI As Char
        Dim hardindex, checkindex, endindex As Integer
        hardI = m(0)
        EndI = m(m.Length - 1)
        Dim offsets() As Byte, str As String
        hardindex = findHardIndex(hardI)
        If hardindex = -1 Then
            RaiseEvent NtoRerr(Me, "转换失败！可能该文字字符串不是鸟语或不完整，或者钥匙错误。。")
            Return ""
        End If
        ' Mid drops the head and end characters, leaving the body.
        str = Mid(m, 2, m.Length - 2)
        str = reNtoRorder(str, hardindex)
        endindex = findEndIndex(EndI)
        If endindex = -1 Then
            RaiseEvent NtoRerr(Me, "转换失败！可能该文字字符串不是鸟语或不完整，或者钥匙错误。。")
            Return ""
        End If
        Dim a As Char
        ' The check character is at endindex only after the permutation is undone, mirroring
        ' makeKeyN's insert-then-permute.
        a = str(endindex)
        checkindex = findCheckIndex(a)
        If checkindex = -1 Then
            RaiseEvent NtoRerr(Me, "转换失败！可能该文字字符串不是鸟语或不完整，或者钥匙错误。。")
            Return ""
        End If

        ' Steps back one slot to undo the + 1 that makeKeyN applied, wrapping from 0 to the last
        ' index.
        checkindex -= 1
        If checkindex = -1 Then
            checkindex = checkChars.Length - 1
        End If

        If hardindex <> checkindex Then
            RaiseEvent NtoRerr(Me, "该文字字符串不是鸟语或钥匙错误。")
            Return ""
        End If

        str = removeChar(str, endindex)
        offsets = keyToKeyBytes(K)

        ' Removing the key shift yields the inner unkeyed encoding with its own head and end,
        ' which makeNoKeyR then decodes.
        str = getNoffsetStr(str, offsets)
        str = makeNoKeyR(str)
        Return str
    End Function
    Private Function makeNoKeyR(ByVal m As String) As String
        Dim hardI, EndI As Char
        Dim hardindex, checkindex, endindex As Integer
        hardI = m(0)
        EndI = m(m.Length - 1)
        Dim str As String
        hardindex = findHardIndex(hardI)
        If hardindex = -1 Then
            RaiseEvent NtoRerr(Me, "转换失败！可能该文字字符串不是鸟语或不完整，或者钥匙错误。。")
            Return ""
        End If
        str = Mid(m, 2, m.Length - 2)
        str = reNtoRorder(str, hardindex)
        endindex = findEndIndex(EndI)
        If endindex = -1 Then
            RaiseEvent NtoRerr(Me, "转换失败！可能该文字字符串不是鸟语或不完整，或者钥匙错误。。")
            Return ""
        End If
        Dim a As Char
        a = str(endindex)
        checkindex = findCheckIndex(a)
        If checkindex = -1 Then
            RaiseEvent NtoRerr(Me, "转换失败！可能该文字字符串不是鸟语或不完整，或者钥匙错误。。")
            Return ""
        End If

        ' An equal index means unkeyed text. A check one slot ahead means keyed text given without
        ' a key, which gets a distinct message.
        If hardindex = checkindex Then
        Else
            checkindex -= 1
            If checkindex = -1 Then checkindex = checkChars.Length - 1
            If hardindex = checkindex Then
                RaiseEvent NtoRerr(Me, "该文字字符串需要钥匙才能转换。")
                Return ""
            Else
                RaiseEvent NtoRerr(Me, "转换失败！可能该文字字符串不是鸟语或不完整，或者钥匙错误。。")
                Return ""
            End If
        End If
        str = removeChar(str, endindex)
        Return getNoffsetStr(str, hardindex)
    End Function
    Public Function getNoffsetStr(ByVal s As String, ByVal keyBytes() As Byte) As String
        Dim r As String, a, b As Integer
        For a = 0 To s.Length - 1
            ' A fullwidth comma escapes the next character, which is copied unshifted. a comma at
            ' the very end makes s(a) throw, and NtoR catches that.
            If s(a) = "，" Then
                a += 1
                r = r & s(a)
            Else
                r = r & OffsetNchar(s(a), keyBytes(b))
            End If
            b += 1
            If b > keyBytes.Length - 1 Then b = 0
        Next
        Return r
    End Function
    Public Function getNoffsetStr(ByVal s As String, ByVal offset As Integer) As String
        Dim keyBs() As Byte, r As String, a, b As Integer
        keyBs = offsetBytes(offset)
        For a = 0 To s.Length - 1
            If s(a) = "，" Then
                a += 1
                r = r & s(a)
            Else
                r = r & OffsetNchar(s(a), keyBs(b))
            End If
            b += 1
            If b > keyBs.Length - 1 Then b = 0
        Next
        Return r
    End Function
    ''' <summary>
    ''' Inverse of OffsetRchar. for example, 'd' with offset 3 gives 'a'.
    ''' </summary>
    Private Function OffsetNchar(ByVal c As Char, ByVal offset As Integer) As String
        Dim ii As Integer, i As Char
        Select Case c
            Case " "c, ControlChars.Lf, ControlChars.Cr, ControlChars.Tab
                Return c
        End Select
        ii = Asc(c) - offset
        i = Chr(ii)
        Return i
    End Function
    ''' <summary>
    ''' Inverse of reRtoNorder. for example, with keyBs {3, 1, 2}, "cab" returns to "abc".
    ''' </summary>
    Public Function reNtoRorder(ByVal s As String, ByVal offset As Integer)
        Dim keyBs() As Byte
        Dim i As Integer
        keyBs = offsetBytes(offset)
        Dim ss() As String
        Dim r As String
        ss = SplitStr(s, keyBs.Length)
        Dim ai, j As Integer, a As Integer
        Dim ts As String
        ai = 1
        For i = 0 To ss.Length - 1
            If ss(i).Length < keyBs.Length Then
                r = r & ss(i)
                Continue For
            End If

            ts = ""
            For a = 0 To keyBs.Length - 1
                For j = 0 To keyBs.Length - 1
                    ' ai is the next 1-based source position. the scan finds the encoded slot
                    ' whose row value names it.
                    If keyBs(j) = ai Then
                        ts = ts & ss(i)(j)
                        ai += 1
                    End If
                Next
            Next
            r = r & ts
            ai = 1
        Next
        Return r
    End Function
    ''' <summary>
    ''' Returns 0..min(s.Length - 1, hardChars.Length - 1). Assigning Single to Integer rounds to
    ''' the nearest value, so the two endpoints are drawn half as often. For example, a cap of 4 and
    ''' Rnd 0.9 gives 3.6, which becomes 4.
    ''' </summary>
    Public Function rndIndex(ByVal s As String) As Integer
        Dim a As Integer, i As Byte
        If s.Length > hardChars.Length - 1 Then
            i = hardChars.Length - 1
        Else
            i = s.Length - 1
        End If
        a = i * Rnd()
        Return a
    End Function
    ''' <summary>
    ''' Returns 0..hardChars.Length - 1 by the same rounding.
    ''' </summary>
    Public Function rndOffset() As Byte
        Dim i As Integer
        i = (hardChars.Length - 1) * Rnd()
        Return CByte(i)
    End Function
    ''' <summary>
    ''' Linear search returning the first match, or -1. callers treat -1 as text that was not
    ''' encoded.
    ''' </summary>
    Private Function findHardIndex(ByVal c As Char) As Integer
        Dim i As Integer
        For i = 0 To hardChars.Length - 1
            If c = hardChars(i) Then
                Return i
            End If
        Next
        Return -1
    End Function
    Private Function findEndIndex(ByVal c As Char) As Integer
        Dim i As Integer
        For i = 0 To endChars.Length - 1
            If c = endChars(i) Then
                Return i
            End If
        Next
        Return -1
    End Function
    Private Function findCheckIndex(ByVal c As Char) As Integer
        Dim i As Integer
        For i = 0 To checkChars.Length - 1
            If c = checkChars(i) Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' ByRef: rewrites the caller's string without spaces, tabs, CR or LF. For example, "a b"
    ''' becomes "ab", with ' ' recorded at 1.
    ''' </summary>
    Public Function getCowChars(ByRef str As String) As cowChar()
        Dim css() As cowChar
        ReDim css(-1)
        Dim i As Integer
        Dim newstr As String = ""
        Dim cc As cowChar
        For i = 0 To str.Length - 1
            Select Case str(i)
                Case " "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf
                    cc = New cowChar(str(i), i)
                    css = cowCharAddToCowChars(cc, css)
                    Continue For
            End Select
            newstr = newstr & str(i)
        Next
        str = newstr
        Return css
    End Function
    Public Function putCowChars(ByVal cs() As cowChar, ByVal str As String) As String
        ' The array holds the whitespace plus str. whitespace goes to its recorded slots and str
        ' fills the remaining slots in order. For example, ' ' at 1 with "xy" gives "x y".
        Dim newstr(cs.Length + str.Length - 1) As Char, i, j As Integer
        For i = 0 To cs.Length - 1
            ' A recorded position past the end returns "", which callers report as a failure.
            If cs(i).index > newstr.Length - 1 Then
                Return ""
            End If
            newstr(cs(i).index) = cs(i).i
        Next

        For i = 0 To str.Length - 1
            ' Empty Char slots hold Chr(0), which equals Nothing, so this skips the slots already
            ' taken by whitespace.
            Do While newstr(j) <> Nothing
                j += 1
            Loop
            newstr(j) = str(i)
        Next
        Return newstr
    End Function
    ''' <summary>
    ''' Places c at 0-based position index. For example, "abc" with 1 gives "a" &amp; c &amp; "bc".
    ''' </summary>
    Public Function insertChar(ByVal s As String, ByVal c As Char, ByVal index As Integer)
        Dim i As String, j As String
        i = Mid(s, 1, index)
        j = Mid(s, index + 1)
        Return i & c & j
    End Function
    ''' <summary>
    ''' Removes the character at 0-based ci. For example, "abcd" with 1 gives "acd".
    ''' </summary>
    Private Function removeChar(ByVal s As String, ByVal ci As Integer) As String
        If ci = 0 Then Return Mid(s, 2)
        If ci = s.Length - 1 Then Return Mid(s, 1, s.Length - 1)
        Dim i As String, j As String
        i = Mid(s, 1, ci)
        j = Mid(s, ci + 2)
        Return i & j
    End Function

    ''' <summary>
    ''' Returns a new array one element longer with cc last. the input array is not changed.
    ''' </summary>
    Public Function cowCharAddToCowChars(ByVal cc As cowChar, ByVal ccs() As cowChar) As cowChar()
        Dim ccs2() As cowChar, i As Integer
        If ccs.Length = 0 Then
            Dim ccss(0) As cowChar
            ccss(0) = cc
            Return ccss
        End If
        ReDim ccs2(ccs.Length)
        For i = 0 To ccs.Length - 1
            ccs2(i) = ccs(i)
        Next
        ccs2(ccs2.Length - 1) = cc
        Return ccs2
    End Function
End Class
