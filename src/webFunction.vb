' Web and text helpers. One shared WebClient fetches pages as text or bytes and gives "" or
' Nothing when a request fails. getPop uses it to fill webAddrs and the bottom bar from the site's
' pop.htm. The other helpers turn HTML fragments into display text by replacing character
' references with characters and <br /> with line feeds. They also manage string arrays, removing
' one item or dropping entries that are blank after that conversion. Page text and URL escapes are
' read in Encoding.Default, the system code page.
Imports System.Web

Module webFunction
    ''' <summary>
    ''' Every call here shares this WebClient, and WebClient does not allow overlapping requests on
    ''' one instance.
    ''' </summary>
    Public wc As Net.WebClient = New Net.WebClient()
    Public HU As HttpUtility = New HttpUtility()
    Public webAddrs As String()

    ''' <summary>
    ''' Percent escapes become raw bytes, which are read in the system code page. strToURL encodes
    ''' with the same page, so the two functions reverse each other.
    ''' </summary>
    Public Function URLtoStr(ByVal u As String) As String
        Dim a As Byte() = HttpUtility.UrlDecodeToBytes(u)
        Return System.Text.Encoding.Default.GetString(a)
    End Function

    Public Function strToURL(ByVal s As String) As String
        Dim a As Byte() = System.Text.Encoding.Default.GetBytes(s)
        Return HttpUtility.UrlEncode(a)
    End Function

    ''' <summary>
    ''' Only opening the request is guarded, so an error while reading the body propagates.
    ''' StreamReader still follows a byte order mark over Encoding.Default.
    ''' </summary>
    Public Function readWeb(ByVal URL As String) As String
        Dim data As String
        Dim s As IO.Stream
        Dim sr As IO.StreamReader
        Try
            s = wc.OpenRead(URL)
        Catch ex As Exception
            Return ""
        End Try
        sr = New System.IO.StreamReader(s, System.Text.Encoding.Default)
        data = sr.ReadToEnd()
        s.Close()

        Return data
    End Function

    ''' <summary>
    ''' The body of readWeb_T: every link of the site's pop.htm goes into webAddrs, its text to the
    ''' bottom bar. A page that can't be read, or has no link, leaves both as they are.
    ''' </summary>
    Public Sub getPop()
        Dim htm As String = readWeb(htmAddr & "pop.htm")
        If htm = "" Then Exit Sub
        Dim hstrs() As Hstr = New htmReadData(htm).getHstrs(0, -1, "href")
        If hstrs Is Nothing Then Exit Sub
        Dim addrs(), texts() As String
        For Each h As Hstr In hstrs
            ' A Nothing otherAttr fails the <> "" test, so only links with an address are kept.
            ' Each address and its text are added in the same step, which keeps webAddrs and the
            ' bar's links paired by index.
            If h.divName = "a" And h.otherAttr <> "" Then
                addrs = strAddToStrs(h.otherAttr, addrs)
                texts = strAddToStrs(h.str, texts)
            End If
        Next
        If addrs Is Nothing Then Exit Sub
        webAddrs = addrs
        ' Runs off the UI thread, so the bar is filled on its own thread.
        BottomBar.Invoke(New MethodInvoker(Sub() BottomBar.setLinks(texts)))
    End Sub

    Public Function readWebBytes(ByVal URL As String) As Byte()
        Dim a As Byte()
        Try
            a = wc.DownloadData(URL)
        Catch ex As Exception
            Return Nothing
        End Try
        Return a
    End Function

    ''' <summary>
    ''' Checks only the first character and accepts ASCII A–Z and a–z; an empty string raises an
    ''' exception at str(0).
    ''' </summary>
    Public Function checkEngStr(ByVal str As String) As Boolean
        Select Case Asc(str(0))
            Case 65 To 90, 97 To 122
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Returns a copy one item shorter. In the middle case the first loop also writes strs(index),
    ''' which the second loop overwrites. For example, {a,b,c,d} at index 1 gives a,b, then c,d from
    ''' position 1, so {a,c,d}. A one-item array gives an empty array.
    ''' </summary>
    Public Function delStrInStrs(ByVal strs As String(), ByVal index As Integer) As String()
        Dim returnstr(strs.Length - 2) As String
        Dim i As Integer
        If index = 0 Then
            For i = 0 To returnstr.Length - 1
                returnstr(i) = strs(i + 1)
            Next
            Return returnstr
        End If
        If index = strs.Length - 1 Then
            For i = 0 To returnstr.Length - 1
                returnstr(i) = strs(i)
            Next
            Return returnstr
        End If
        For i = 0 To index
            returnstr(i) = strs(i)
        Next
        For i = index To returnstr.Length - 1
            returnstr(i) = strs(i + 1)
        Next
        Return returnstr
    End Function
    Public Function htmToStr(ByVal htm As String) As String
        ' Entities are decoded before the replace, so an encoded "&lt;br /&gt;" also becomes a
        ' line feed.
        Dim str As String = HttpUtility.HtmlDecode(htm)
        str = str.Replace("<br />", vbLf)
        Return str
    End Function

    ''' <summary>
    ''' Only &amp;#39; and &amp;#47; are turned into ' and /, and &lt;br /&gt; into a line feed;
    ''' Nothing and "" come back as they are.
    ''' </summary>
    Public Function htmToStrBak(ByVal htm As String) As String
        If htm Is Nothing Then Return Nothing
        If htm = "" Then Return ""
        Dim str As String = htm
        str = str.Replace("<br />", vbLf)
        ' Splitting on "&#" puts each numeric reference at the head of a piece, as "39;...". Any
        ' other piece gets its "&#" back below.
        Dim s() As String = str.Split(New String() {"&#"}, StringSplitOptions.None)
        If s.Length = 1 Then
            Return str
        End If

        Dim i As Integer
        Dim tempstr As String
        For i = 1 To s.Length - 1
            If s(i) = "" Then
                s(i) = "&#"
                Continue For
            End If
            If s(i).Length < 3 Then
                s(i) = "&#" & s(i)
                Continue For
            End If
            ' Example: "it&#39;s" splits into "it" and "39;s", the second piece becomes "'s", and
            ' the join gives "it's". "&#8217;" keeps its reference because "821" matches neither
            ' code.
            tempstr = s(i)(0) & s(i)(1) & s(i)(2)
            If tempstr = "39;" Then
                s(i) = "'" & Mid(s(i), 4)
            ElseIf tempstr = "47;" Then
                s(i) = "/" & Mid(s(i), 4)
            Else
                s(i) = "&#" & s(i)
            End If
        Next

        Return String.Join("", s)
    End Function
    ''' <summary>
    ''' Replaces a fixed set of named entities with characters and any other name with "?". A name
    ''' with no ';' within 8 characters leaves the '&amp;' and what follows as plain text, so "a
    ''' &amp; b" stays "a &amp; b". An empty input returns Nothing, because returnStr is never
    ''' assigned.
    ''' </summary>
    Public Function htmStrToViewStr(ByVal htmStr As String) As String
        If htmStr Is Nothing Then Return Nothing
        Dim i As Integer, rcstr As String
        Dim returnStr As String
        For i = 0 To htmStr.Length - 1
            If htmStr(i) = "&" Then
                rcstr = ""
                ' The ';' must fall within the next 8 characters, so only names of up to 7 letters
                ' are recognised.
                For j As Integer = i + 1 To i + 8
                    If j > htmStr.Length - 1 Then
                        Exit For
                    End If
                    If htmStr(j) = ";" Then
                        GoTo OK
                    Else
                        rcstr = rcstr & htmStr(j)
                    End If
                Next
                returnStr = returnStr & "&"
                Continue For
OK:
                ' "&;" drops the '&' and keeps the ';', which the next pass copies.
                If rcstr = "" Then
                    Continue For
                End If
                Select Case rcstr
                    Case "nbsp", "ensp", "emsp"  'nbsp为国际空格，emsp为中文空格
                        returnStr = returnStr & " "
                    Case "lt"
                        returnStr = returnStr & "<"
                    Case "gt"
                        returnStr = returnStr & ">"
                    Case "quot"
                        returnStr = returnStr & Chr(34)
                    Case "amp"
                        returnStr = returnStr & "&"
                    Case "ordm"
                        returnStr = returnStr & "o"
                    Case "acute"
                        returnStr = returnStr & "′"
                    Case "times"
                        returnStr = returnStr & "×"
                    Case "divide"
                        returnStr = returnStr & "÷"
                    Case "yen"
                        returnStr = returnStr & "￥"
                    Case "brvbar"
                        returnStr = returnStr & "|"
                    Case "plusmn"
                        returnStr = returnStr & "±"
                    Case "permil"
                        returnStr = returnStr & "‰"
                    Case "ldquo"
                        returnStr = returnStr & Chr(34)
                    Case "rdquo"
                        returnStr = returnStr & Chr(34)
                    Case "rsquo"
                        returnStr = returnStr & "’"
                    Case "lsquo"
                        returnStr = returnStr & "‘"
                    Case "le"
                        returnStr = returnStr & "≤"
                    Case "ndash"
                        returnStr = returnStr & "–"
                    Case "mdash"
                        returnStr = returnStr & "—"
                    Case "ge"
                        returnStr = returnStr & "≥"
                    Case "rarr"
                        returnStr = returnStr & "→"
                    Case Else
                        returnStr = returnStr & "?"
                End Select
                ' This skips the name and the ';'. For "&lt;", i moves 3 to the ';' and Next steps
                ' past it.
                i = i + rcstr.Length + 1
            Else
                returnStr = returnStr & htmStr(i)
            End If
        Next
        Return returnStr
    End Function

    ''' <summary>
    ''' An entry is blank if it is empty after entity replacement and myTrim. trimStr keeps the
    ''' cleaned text instead of the original. With no entries left the result is an empty array, not
    ''' Nothing.
    ''' </summary>
    Public Function delNullStr(ByVal strs As String(), Optional ByVal trimStr As Boolean = False) As String()
        Dim str2(strs.Length - 1) As String
        Dim i As Integer, mycount As Integer
        Dim mytemp As String
        For i = 0 To strs.Length - 1
            mytemp = myTrim(htmStrToViewStr(strs(i)))
            If mytemp = "" Then
                Continue For
            End If
            If Not trimStr Then
                str2(mycount) = strs(i)
            Else
                str2(mycount) = mytemp
            End If
            mycount = mycount + 1
        Next
        Dim strback(mycount - 1) As String
        If mycount > 0 Then
            For i = 0 To strback.Length - 1
                strback(i) = str2(i)
            Next
        End If
        Return strback
    End Function

    ''' <summary>
    ''' Lines are split on line feeds only, trimmed one by one with myTrim and rejoined by
    ''' strsTostr. Text without a line feed gets only the outer myTrim.
    ''' </summary>
    Public Function htmViewStrTrim(ByVal str As String) As String
        Dim str2, strback As String
        str2 = myTrim(str)
        Dim strs() As String
        Dim i As Integer
        strs = str2.Split(New Char() {ControlChars.Lf})
        If strs.Length > 1 Then
            For i = 0 To strs.Length - 1
                strs(i) = myTrim(strs(i))
            Next
            strback = strsTostr(strs, "")
        Else
            strback = str2
        End If
        Return strback
    End Function
End Module
