''' <summary>
''' Lays text out as a character grid. strToStrsByCow splits the input into non-blank lines, and
''' RtoZ rejects any line over 20 characters by raising RtoZerr and returning an empty string.
''' Otherwise it writes each line's characters into every other column of a row filled with
''' centreChar. addCharBorder can then frame the grid, and the rows are joined with CR LF.
''' </summary>
Public Class RHandZZ
    Event RtoZerr(ByVal sender As RHandZZ, ByVal err As String)
    Public cowMaxCharLength = 10
    Public Function RtoZ(ByVal R As String, ByVal centreChar As Char, ByVal borderChar As Char) As String
        Dim i As Integer, Longest As Integer, j As Integer
        Dim index As Integer, outStr As String, r2 As String, imax As Integer
        Dim ss() As String, ccs()() As Char
        ss = strToStrsByCow(R)

        For i = 0 To ss.Length - 1
            If ss(i).Length > Longest Then Longest = ss(i).Length
            ' The event fires for the first over-long line, and no partial output is built.
            If ss(i).Length > 20 Then
                RaiseEvent RtoZerr(Me, "每行的文字不能多于20个")
                Return ""
            End If
        Next

        ReDim ccs(ss.Length - 1)
        ' Letters go in even columns, with centreChar between and after them; with Longest 3, imax
        ' is 5 and "ab" becomes a, c, b, c, c, where c is centreChar.
        imax = Longest * 2 - 1
        For i = 0 To ss.Length - 1
            ccs(i) = makeStrByChar(centreChar, imax)
            index = 0
            For j = 0 To ss(i).Length - 1
                ccs(i)(index) = ss(i)(j)
                index += 2
            Next
        Next

        ' Nothing as a Char is U+0000, which skips the border, as do no rows.
        If borderChar <> Nothing And ccs.Length > 0 Then ccs = addCharBorder(ccs, borderChar)
        For i = 0 To ccs.Length - 1
            r2 = New String(ccs(i))
            outStr = outStr & r2 & vbCr & vbLf
        Next

        Return outStr
    End Function
    ''' <summary>
    ''' All rows share one length, so css(0) sets the width.
    ''' </summary>
    Private Function addCharBorder(ByVal css()() As Char, ByVal borderChar As Char) As Char()()
        Dim ccs(css.Length - 1 + 2)() As Char, length As Integer, borderedRow() As Char, a As Integer

        ' A 5-wide grid gets 7-wide border rows, one above and one below it.
        length = css(0).Length + 2
        ccs(0) = makeStrByChar(borderChar, length)
        ccs(ccs.Length - 1) = makeStrByChar(borderChar, length)

        For i As Integer = 0 To css.Length - 1
            ReDim borderedRow(length - 1)
            borderedRow(0) = borderChar
            borderedRow(borderedRow.Length - 1) = borderChar
            For a = 0 To css(i).Length - 1
                ' Each character shifts one column right to clear the left border cell.
                borderedRow(a + 1) = css(i)(a)
            Next
            ccs(i + 1) = borderedRow
        Next

        Return ccs
    End Function
    Private Function makeStrByChar(ByVal c As Char, ByVal length As Integer) As Char()
        Dim r As String, i As Integer
        For i = 0 To length - 1
            r = r & c
        Next
        Return r.ToCharArray
    End Function
    Private Function strToStrsByCow(ByVal str As String) As String()
        Dim ss2() As String, i As Integer
        ' Splitting on CR and LF separately leaves empty pieces inside CR LF pairs; the length
        ' check drops them with blank lines.
        ss2 = str.Split(New Char() {ControlChars.Lf, ControlChars.Cr})
        Dim ss() As String, r As String
        ReDim ss(-1)
        For i = 0 To ss2.Length - 1
            r = myTrim(ss2(i))
            ' Only pieces that myTrim leaves non-empty are passed to strAddToStrs.
            If r.Length > 0 Then ss = strAddToStrs(r, ss)
        Next
        Return ss
    End Function

End Class
