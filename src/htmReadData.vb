' Reads an HTML string held in htm by scanning it character by character, with zero-based indexes
' into it passed in and out of most methods. Text helpers pull out the runs between tags, and can
' pair each run with its enclosing element. Element helpers find an opening "<name", count nested
' openings and closings of that name to reach the matching close, and cut that span with the
' one-based Mid (hence the frequent +1). getFMB then splits the span into opening tag, inner
' content and closing tag. Many searches leave the end index of their latest match in toBI, so a
' caller can start the next search just past it. The two-argument getNextDiv can call
' repairHtmHdiv, which blanks stray tags in htm with spaces without changing its length or any
' index.
Imports System.Text
Public Class htmReadData
    ''' <summary>
    ''' Shared cursor, set by getURL, getBetweenStr, findHdata, findHdatas, toBfindHdata,
    ''' toFfindHdata and several getHDiv/getNextDiv overloads. It usually holds the last index of
    ''' the latest match; when nothing matches it keeps the start index the method stored on entry.
    ''' toFfindHdata sets it to its BI argument even on success.
    ''' </summary>
    Public toBI As Integer
    ''' <summary>
    ''' All index arguments refer to this string; repairHtmHdiv replaces it with a copy of the same
    ''' length.
    ''' </summary>
    Public htm As String
    Sub New(ByVal htm As String)
        Me.htm = htm
    End Sub
    ''' <summary>
    ''' Clears both fields. Afterwards htm is Nothing, so any scanning method throws when it
    ''' measures or indexes it.
    ''' </summary>
    Sub Dispose()
        toBI = Nothing
        htm = Nothing
    End Sub
    '获取纯文本
    Function getViewStrs(ByVal FI As Integer, Optional ByVal BI As Integer = -1, Optional ByVal trimStr As Boolean = True) As String()
        ' Walks FI..Bi2 toggling inTag on "<" and ">", so characters inside tags are dropped and
        ' those between tags accumulate. A run is stored when the next "<" arrives if it is not
        ' blank after myTrim; the last run is stored after the loop. With htm "<p>Hi</p>Yo" and FI
        ' 0, "Hi" is stored at the "<" of "</p>" and "Yo" after the loop. Returns Nothing rather
        ' than an empty array when no run is found; trimStr passes the result through delNullStr.
        Dim i As Integer
        Dim inTag As Boolean
        Dim Bi2 As Integer
        Dim strs() As String
        Dim str As String
        ' -1 is the "to the end of htm" sentinel for BI, here and in the other methods that take a
        ' range.
        If BI = -1 Then
            Bi2 = htm.Length - 1
        Else
            Bi2 = BI
        End If
        strs = New String() {}
        str = ""
        inTag = False
        For i = FI To Bi2
            Select Case htm(i)
                Case "<"
                    inTag = True
                    ' The run is stored untrimmed; only the trailing run is trimmed before it is
                    ' stored.
                    If myTrim(str) <> "" Then strs = strAddToStrs(str, strs)
                    str = ""
                    Continue For
                Case ">"
                    inTag = False
                    Continue For
            End Select
            If inTag = False Then
                str = str & htm(i)
            End If
        Next
        str = myTrim(str)
        If str IsNot Nothing And str <> "" Then strs = strAddToStrs(str, strs)
        If strs.Length > 0 Then
            If trimStr = True Then
                Return delNullStr(strs, True)
            Else
                Return strs
            End If
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Returns each text run between tags as an Hstr. Where the run sits inside an element, the
    ''' Hstr also gets that element's tag name, id and class, and the otherAttr attribute when one
    ''' is named. A first pass collects the runs with start (index of each run's first character)
    ''' and strBIs (index of its last character). A second pass looks at the tags around each run to
    ''' decide whether to ask getHDiv for the enclosing element.
    ''' </summary>
    Function getHstrs(ByVal FI As Integer, Optional ByVal BI As Integer = -1, Optional ByVal otherAttr As String = "") As Hstr()
        Dim i As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim inTag As Boolean
        Dim Bi2 As Integer
        Dim str As String
        Dim strs() As String
        Dim start() As Integer
        Dim strBIs() As Integer
        If BI = -1 Then
            Bi2 = htm.Length - 1
        Else
            Bi2 = BI
        End If
        strs = New String() {}
        start = New Integer() {}
        strBIs = New Integer() {}
        str = ""
        inTag = False
        For i = FI To Bi2
            Select Case htm(i)
                Case "<"
                    inTag = True
                    If myTrim(str) <> "" Then
                        strs = strAddToStrs(str, strs)
                        ' str is reset at every "<" and only gathers characters after a ">", so
                        ' the run is contiguous and i - str.Length is its exact first index.
                        strBIs = intAddToints(i - 1, strBIs)
                        start = intAddToints(i - str.Length, start)
                    End If
                    str = ""
                    Continue For
                Case ">"
                    inTag = False
                    Continue For
            End Select
            If inTag = False Then
                str = str & htm(i)
            End If
        Next
        If myTrim(str) <> "" Then
            strs = strAddToStrs(str, strs)
            ' For the trailing run, both positions are measured from the end of htm.
            strBIs = intAddToints(htm.Length - 1, strBIs)
            start = intAddToints(htm.Length - str.Length, start)
        End If
        If strs.Length > 0 Then
            Dim rltHstr() As Hstr
            rltHstr = New Hstr() {}
            For i = 0 To strs.Length - 1
                ' A first run with no "<" anywhere before it, such as text at the very start of
                ' htm, gets no element data.
                If i = 0 Then
                    For i2 = strBIs(0) To 0 Step -1
                        If htm(i2) = "<" Then
                            GoTo next1
                        End If
                    Next
                    Dim _Hstr As New Hstr
                    _Hstr.str = myTrim(strs(0))
                    rltHstr = HstrAddToHstrs(_Hstr, rltHstr)
                    Continue For
                End If
next1:
                ' Finds the tag right after the run. If it is a closing tag, a backward scan from
                ' just before it finds the nearest earlier tag. If that tag is also a closing tag,
                ' the text lies between elements and only the text is kept; otherwise getHDiv
                ' resolves the element enclosing the run's start.
                For i2 = strBIs(i) + 1 To htm.Length - 1
                    If htm(i2) = "<" Then
                        If htm(i2 + 1) = "/" Then
                            Dim _Hstr As New Hstr
                            Dim _Hdiv As Hdiv
                            _Hstr.str = myTrim(strs(i))
                            For i3 = i2 - 1 To FI Step -1
                                If htm(i3) = "<" Then
                                    If htm(i3 + 1) = "/" Then
                                        rltHstr = HstrAddToHstrs(_Hstr, rltHstr)
                                        GoTo next2
                                    Else
                                        Exit For
                                    End If
                                End If
                            Next
                            ' Example: in <p id="a">Hi</p> the run "Hi" starts at 10 and ends at
                            ' 11. The tag after it is "</p" and the nearest tag before it is "<p",
                            ' so getHDiv resolves the p element and its attributes are copied in.
                            _Hdiv = getHDiv(New Hdata(start(i), strs(i)), "")
                            If _Hdiv IsNot Nothing Then
                                _Hstr.divName = _Hdiv.getDivName
                                _Hstr.idName = _Hdiv.getDivAttr("id")
                                _Hstr.className = _Hdiv.getDivAttr("class")
                                If otherAttr <> "" Then _Hstr.otherAttr = _Hdiv.getDivAttr(otherAttr)
                            End If
                            rltHstr = HstrAddToHstrs(_Hstr, rltHstr)
                            GoTo next2
                        Else
                            ' The run is followed by an opening tag. After a preceding closing tag
                            ' only the text is kept; after a preceding opening tag the enclosing
                            ' element is resolved. A run with no tag before it from FI onward is
                            ' not added.
                            If myTrim(strs(i)) <> "" Then
                                Dim _Hstr As New Hstr
                                Dim _Hdiv As Hdiv
                                _Hstr.str = myTrim(strs(i))
                                For i3 = start(i) - 1 To FI Step -1
                                    If htm(i3) = "<" Then
                                        If htm(i3 + 1) = "/" Then
                                            rltHstr = HstrAddToHstrs(_Hstr, rltHstr)
                                            GoTo next2
                                        Else
                                            _Hdiv = getHDiv(New Hdata(start(i), strs(i)), "")
                                            If _Hdiv IsNot Nothing Then
                                                _Hstr.divName = _Hdiv.getDivName
                                                _Hstr.idName = _Hdiv.getDivAttr("id")
                                                _Hstr.className = _Hdiv.getDivAttr("class")
                                                If otherAttr <> "" Then _Hstr.otherAttr = _Hdiv.getDivAttr(otherAttr)
                                            End If
                                            rltHstr = HstrAddToHstrs(_Hstr, rltHstr)
                                            GoTo next2
                                        End If
                                    End If
                                Next
                            End If
                            GoTo next2
                        End If
                    End If
                Next
                ' No tag follows the run anywhere in htm, so only its text is kept.
                If myTrim(strs(i)) <> "" Then
                    Dim _Hstr As New Hstr
                    _Hstr.str = myTrim(strs(i))
                    rltHstr = HstrAddToHstrs(_Hstr, rltHstr)
                End If
next2:
            Next
            Return rltHstr
        Else
            Return Nothing
        End If
    End Function
    '获取行背景具体Div
    Function getViewStrDivs(ByVal FI As Integer, Optional ByVal BI As Integer = -1) As Hdiv()
        ' Collects text that follows a ">" and ends at the next "<", storing each non-empty run as
        ' an Hdata placed at that ">", then resolves each to its enclosing element through
        ' getHDiv. For "<td>5</td>", the ">" at index 3 opens a run, "5" ends at the "<" at 5, and
        ' the Hdata at 3 leads getHDiv back to the "<td" tag. Text after the last ">" with no
        ' later "<" is not collected. i2 counts stored runs and sizes the result, whose entries
        ' are Nothing wherever getHDiv finds no element.
        Dim i As Integer, i2 As Integer
        Dim _Hdata() As Hdata
        Dim inText As Boolean
        Dim Bi2 As Integer
        Dim str As String
        Dim Bi1 As Integer
        If BI = -1 Then
            Bi2 = htm.Length - 1
        Else
            Bi2 = BI
        End If
        _Hdata = New Hdata() {}
        inText = False
        For i = FI To Bi2
            If htm(i) = ">" Then
                inText = True
                Bi1 = i
            ElseIf htm(i) = "<" And inText = True Then
                ' htmStrToViewStr gives Nothing for an empty run, which = "" also matches.
                str = htmStrToViewStr(myTrim(str))
                If str = "" Then
                    inText = False
                Else
                    _Hdata = HdataAddToHdatas(New Hdata(Bi1, str), _Hdata)
                    str = ""
                    i2 = i2 + 1
                    inText = False
                End If
            Else
                If inText = True Then str = str & htm(i)
            End If
        Next
        If i2 = 0 Then
            Return Nothing
        Else
            Dim _Hdivs(i2 - 1) As Hdiv
            For i = 0 To _Hdivs.Length - 1
                _Hdivs(i) = getHDiv(_Hdata(i), "")
            Next
            Return _Hdivs
        End If
    End Function
    '获取Hdivs  control：Div的类型比如div p table a
    Overloads Function getHdivs(ByVal name As String, ByVal control As String, ByVal FI As Integer, Optional ByVal BI As Integer = -1) As Hdiv()
        ' Collects successive control elements with getNextDiv, resuming one past each returned
        ' element's BI, so elements nested inside an already returned one are not returned
        ' separately. zz_BI only bounds where a search may start; a found element can end beyond
        ' it. Every result carries the same name, and Nothing is returned when none is found.
        Dim zz_FI As Integer = FI
        Dim zz_BI As Integer
        Dim _Hdivs() As Hdiv
        Dim _Hdiv As Hdiv
        If BI = -1 Then
            zz_BI = htm.Length - 1
        Else
            zz_BI = BI
        End If
        _Hdivs = New Hdiv() {}
        Do While Not zz_FI >= zz_BI
            _Hdiv = getNextDiv(zz_FI, name, control)
            If _Hdiv Is Nothing Then Exit Do
            zz_FI = _Hdiv.BI + 1
            _Hdivs = hdivAddToHdivs(_Hdiv, _Hdivs)
        Loop
        If _Hdivs.Length > 0 Then
            Return _Hdivs
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Walks htm from index 0, taking the next element of any tag through the two-argument
    ''' getNextDiv and resuming one past its BI, which yields consecutive elements in order. Stops
    ''' at the first tag that cannot be resolved. Returns an empty array, not Nothing, when there
    ''' are none.
    ''' </summary>
    Function getDownHdivs() As Hdiv()
        Dim c_Hdiv As Hdiv
        Dim FI As Integer = 0
        Dim rltHdivs() As Hdiv = New Hdiv() {}
        Do
            c_Hdiv = getNextDiv(FI, "")
            If c_Hdiv Is Nothing Then Exit Do
            FI = c_Hdiv.BI + 1
            rltHdivs = hdivAddToHdivs(c_Hdiv, rltHdivs)
        Loop
        Return rltHdivs
    End Function
    '获取下一个Div
    Overloads Function getNextDiv(ByVal FI As Integer, ByVal name As String) As Hdiv
        ' Finds the first opening tag at or after FI and reads its name up to ">", space, tab or
        ' CR, then lets getHDiv(name, tag, i) locate the matching close. If that fails the first
        ' time, repairHtmHdiv blanks unmatched tags from i onward, and the GoTo lands on the Loop
        ' line, so the scan from FI runs once more. Overbreak prevents a second repair, so a tag
        ' that is still unresolved then yields Nothing.
        Dim i As Integer, i2 As Integer
        Dim Overbreak As Boolean = False
        Do
            For i = FI To htm.Length - 2
                If htm(i) = "<" And htm(i + 1) <> "/" Then
                    Dim tem As String = ""
                    For i2 = i + 1 To htm.Length - 1
                        If htm(i2) = ">" Or htm(i2) = " " Or htm(i2) = vbTab Or htm(i2) = ControlChars.Cr Then
                            ' A "<" directly followed by a terminator gives an empty name, which
                            ' ends the search with Nothing.
                            If tem = "" Then Return Nothing
                            Dim hdiv As Hdiv = getHDiv(name, tem, i)
                            If hdiv Is Nothing And Overbreak = False Then
                                repairHtmHdiv(i, -1)
                                Overbreak = True
                                GoTo Overbreak
                            End If
                            Return hdiv
                        Else
                            tem = tem & htm(i2)
                        End If
                    Next
                    ' The end of htm was reached with no terminator after the tag name.
                    Return Nothing
                End If
            Next
            ' No opening tag remains from FI onward.
            Exit Do
Overbreak:
        Loop
        Return Nothing
    End Function
    Function makeDownTreeHdiv(ByVal h As Hdiv) As Hdiv
        Dim c_Hdiv As Hdiv = h
    End Function
    '从FI开始查找DIV是否以Control开始，并返回下一个DIv
    Overloads Function getNextDiv(ByVal FI As Integer, ByVal name As String, ByVal control As String) As Hdiv
        ' Finds the first "<"+control at or after FI and ends the element at the first later
        ' "</"+control, without counting nesting. The span runs to two characters past the closing
        ' name, which is its ">" in "</p>". For "<p>x</p>" at 0 with control "p", the close is at
        ' 4 and the length is 4 + 1 + 3 - 0 = 8, the whole text. Errors from getFMB give Nothing;
        ' on success toBI is the element's BI.
        Dim i As Integer, i2 As Integer
        toBI = FI
        Dim bFI As Hdata = toBfindHdata("<" & control, FI)
        If bFI Is Nothing Then
            Return Nothing
        Else
            For i = bFI.BI + 1 To htm.Length - 3
                If htm(i) & htm(i + 1) = "</" Then
                    Dim str As String = ""
                    For i2 = 0 To control.Length - 1
                        str = str & htm(i + i2 + 2)
                    Next
                    If str = control Then
                        str = Mid(htm, bFI.FI + 1, i + control.Length + 3 - bFI.FI)
                        Dim MB() As String
                        Dim hdiv As Hdiv
                        Try
                            MB = getFMB(str)
                        Catch ex As Exception
                            Return Nothing
                        End Try
                        hdiv = New Hdiv(name, bFI.FI, MB(0), MB(1), MB(2))
                        toBI = hdiv.BI
                        Return hdiv
                    End If
                End If
            Next
            Return Nothing
        End If
    End Function
    '获取单一个DIV
    Overloads Function getHDiv(ByVal Hdata As Hdata, ByVal name As String) As Hdiv
        ' Takes the nearest "<" before Hdata.FI; for this one-character search toFfindHdata starts
        ' one character back. It reads the tag name after that "<" up to a space or ">", not past
        ' Hdata.BI, and passes the name to the three-argument overload.
        Dim Lt As Hdata = toFfindHdata("<", Hdata.FI)
        If Lt Is Nothing Then
            Return Nothing
        Else
            Dim i As Integer
            Dim control As String
            For i = Lt.BI + 1 To Hdata.BI
                If htm(i) = " " Or htm(i) = ">" Then
                    Exit For
                End If
                control = control & htm(i)
            Next
            Dim hdiv As Hdiv
            hdiv = getHDiv(Hdata, name, control)
            If hdiv Is Nothing Then
                hdiv = getHDiv(Hdata, name, control)
            End If
            Return hdiv
        End If
    End Function
    '获取单一个DIV
    Overloads Function getHDiv(ByVal Hdata As Hdata, ByVal name As String, ByVal control As String) As Hdiv
        ' Uses Hdata itself as the opening tag when its text is exactly "<"+control; otherwise it
        ' searches backward from Hdata.FI for the nearest "<"+control. Walking forward, each
        ' "<"+control prefix raises Layers and each "</"+control lowers it, and the one met at
        ' Layers 0 is the match. Example: in "<p>a<p>b</p></p>" with control "p", the "<p" at 4 is
        ' cancelled by the "</p" at 8. The "</p" at 12 matches with cBI 15, so the span is all 16
        ' characters.
        If Hdata Is Nothing Then Return Nothing
        Dim i As Integer, i2 As Integer
        Dim str2 As String
        Dim str As String
        Dim cst As String
        str2 = "<" & control
        cst = "</" & control
        Dim nc As Integer
        Dim fHdata As Hdata
        If Hdata.str = str2 Then
            fHdata = Hdata
        Else
            fHdata = toFfindHdata(str2, Hdata.FI)
            If fHdata Is Nothing Then Return Nothing
        End If
        nc = fHdata.FI
        Dim Layers As Integer = 0

        Dim cBI As Integer
        For i = fHdata.BI + 1 To htm.Length - control.Length - 1
            If htm(i) = "<" Then
                If htm(i + 1) = "/" Then
                    str = "</"
                    For i2 = 0 To control.Length - 1
                        str = str & htm(i + i2 + 2)
                    Next
                    If str = cst Then
                        If Layers = 0 Then
                            cBI = i + cst.Length
                            GoTo Overbreak
                        Else
                            Layers = Layers - 1
                        End If
                    End If
                End If
                str = "<"
                For i2 = 0 To control.Length - 1
                    str = str & htm(i + i2 + 1)
                Next
                If str = str2 Then Layers = Layers + 1
            End If
        Next
        Return Nothing
Overbreak:
        ' Mid is one-based, so start nc + 1 is index nc, and length cBI - nc + 1 ends the span at
        ' cBI.
        str = Mid(htm, nc + 1, cBI - nc + 1)
        Dim MB() As String
        MB = getFMB(str)
        Return New Hdiv(name, fHdata.FI, MB(0), MB(1), MB(2))
    End Function
    '获取单一个DIV
    Overloads Function getHDiv(ByVal FI As Integer, ByVal name As String) As Hdiv
        ' Finds the first opening tag at or after FI and reads its name up to space, ">", CR or
        ' tab. It builds an Hdata at that "<" whose text is exactly "<"+name, so the
        ' three-argument overload uses it as the opening tag instead of searching backward.
        ' Returns Nothing when there is no opening tag or the name is empty.
        Dim i As Integer, i2 As Integer
        Dim Divi As Hdata
        Dim str As String
        For i = FI To htm.Length - 2
            If htm(i) = "<" And htm(i + 1) <> "/" Then
                i2 = i + 1
                GoTo Overbreak
            End If
        Next
        Return Nothing
Overbreak:
        str = ""
        For i = i2 To htm.Length - 1
            If htm(i) = " " Or htm(i) = ">" Or htm(i) = ControlChars.Cr Or htm(i) = vbTab Then
                Exit For
            Else
                str = str & htm(i)
            End If
        Next
        If myTrim(str) = "" Then Return Nothing
        Divi = New Hdata(i2 - 1, "<" & str)
        Return getHDiv(Divi, name, str)
    End Function
    '获取单一个DIV
    Overloads Function getHDiv(ByVal name As String, ByVal control As String, Optional ByVal FI As Integer = 0) As Hdiv
        ' Finds "<"+control forward from FI with findHdata, then walks forward keeping a nesting
        ' count. An inner opening counts only when its name is followed by ">", space, CR or tab,
        ' so "<pre" is not a nested "<p". A closing tag is matched on the control.Length
        ' characters after "</". For "<div><div></div></div>", the "<div" at 5 raises Layers and
        ' the "</div" at 10 lowers it. The "</div" at 16 is the match, with cBI 16 + 3 + 1 = 20.
        Dim i As Integer, i2 As Integer
        Dim Divi As Hdata = findHdata("<" & control, FI, -1)
        If Divi Is Nothing Then Return Nothing
        Dim Layers As Integer = 0
        Dim cBI As Integer
        For i = Divi.BI + 1 To htm.Length - 1
            If htm(i) = "<" Then
                If htm(i + 1) = "/" Then
                    Dim str As String = ""
                    For i2 = 0 To control.Length - 1
                        str = str & htm(i + i2 + 2)
                    Next
                    If str = control Then
                        If Layers = 0 Then
                            cBI = i + control.Length + 1
                            GoTo Overbreak
                        Else
                            Layers = Layers - 1
                        End If
                    End If
                Else
                    Dim str As String = ""
                    For i2 = 0 To control.Length - 1
                        str = str & htm(i + i2 + 1)
                    Next
                    If str = control Then
                        Select Case htm(i + control.Length + 1)
                            Case ">", " ", ControlChars.Cr, vbTab
                                Layers = Layers + 1
                        End Select
                    End If
                End If
            End If
        Next
        Return Nothing
Overbreak:
        ' Moves cBI from the last letter of the closing name to the following ">", so a closing
        ' tag with spaces before ">" is included whole. In the example above cBI becomes 21 and
        ' the span is all 22 characters; toBI records that index.
        For i = cBI To htm.Length - 1
            If htm(i) = ">" Then
                cBI = i
                Exit For
            End If
        Next
        toBI = cBI
        Dim str2 As String
        str2 = Mid(htm, Divi.FI + 1, cBI - Divi.FI + 1)
        Dim MB() As String
        MB = getFMB(str2)
        Return New Hdiv(name, Divi.FI, MB(0), MB(1), MB(2))

    End Function
    ''获取DIV
    Overloads Function getHDiv(ByVal findStr As String, ByVal name As String, ByVal control As String, Optional ByVal FI As Integer = 0) As Hdiv
        ' Locates findStr forward from FI, then takes as the opening tag the nearest "<"+control
        ' that starts before it, searching backward, so a caller can pick an element by text
        ' inside or near it. Nesting is counted as in the name/control overload, except that any
        ' "<"+control prefix counts as an opening without checking the character after the name.
        ' The close is extended to its ">" and toBI is set there.
        toBI = FI
        Dim i As Integer, i2 As Integer
        Dim Divi As Hdata = findHdata(findStr, FI, -1)
        If Divi Is Nothing Then Return Nothing
        Divi = toFfindHdata("<" & control, Divi.FI)
        If Divi Is Nothing Then Return Nothing
        Dim Layers As Integer = 0
        Dim cBI As Integer
        For i = Divi.BI + 1 To htm.Length - 1
            If htm(i) = "<" Then
                If htm(i + 1) = "/" Then
                    Dim str As String = ""
                    For i2 = 0 To control.Length - 1
                        str = str & htm(i + i2 + 2)
                    Next
                    If str = control Then
                        If Layers = 0 Then
                            cBI = i + control.Length + 1
                            GoTo Overbreak
                        Else
                            Layers = Layers - 1
                        End If
                    End If
                Else
                    Dim str As String = ""
                    For i2 = 0 To control.Length - 1
                        str = str & htm(i + i2 + 1)
                    Next
                    If str = control Then
                        Layers = Layers + 1
                    End If
                End If
            End If
        Next
        Return Nothing
Overbreak:
        For i = cBI To htm.Length - 1
            If htm(i) = ">" Then
                cBI = i
                Exit For
            End If
        Next
        toBI = cBI
        Dim str2 As String
        str2 = Mid(htm, Divi.FI + 1, cBI - Divi.FI + 1)
        Dim MB() As String
        MB = getFMB(str2)
        Return New Hdiv(name, Divi.FI, MB(0), MB(1), MB(2))
    End Function
    '获取URL
    Function getURL(ByVal fileSuff As String, ByVal FI As Integer, Optional ByVal BI As Integer = -1) As String
        ' Finds the first occurrence of fileSuff between FI and BI. Returns the text from just
        ' after the nearest quote (' or ") before it through the suffix's last character. For
        ' href="a/b.jpg" at index 0 with ".jpg", the quote is at 5 and the suffix ends at 12, so
        ' Mid(htm, 7, 7) gives a/b.jpg. An occurrence with no quote before it back to FI is passed
        ' over and the scan goes on; "" means nothing matched.
        Dim i As Integer, i2 As Integer
        Dim n_Lnk As Integer
        toBI = FI
        If BI = -1 Then
            BI = htm.Length - 1
        End If
        ' The For bound is evaluated once at entry, so reassigning BI on a match does not change
        ' how far the scan runs.
        For i = FI To BI - fileSuff.Length
            If htm(i) = fileSuff(0) Then
                For i2 = 1 To fileSuff.Length - 1
                    ' Overbreak sits just before Next, so jumping there moves on to the next start
                    ' position.
                    If htm(i + i2) <> fileSuff(i2) Then GoTo Overbreak
                Next
                toBI = i + fileSuff.Length - 1
                BI = i + fileSuff.Length - 1
                For n_Lnk = i To FI Step -1
                    If htm(n_Lnk) = "'" Or htm(n_Lnk) = """" Then
                        ' toBI ends on the last character of the returned text.
                        toBI = BI
                        Return Mid(htm, n_Lnk + 2, BI - n_Lnk)
                    End If
                Next
            End If
Overbreak:
        Next
        Return ""
    End Function
    '获取两个符号之间的字符
    Function getBetweenStr(ByVal Fc As Char, ByVal Bc As Char, ByVal FI As Integer, Optional ByVal BI As Integer = -1) As String
        ' Returns the characters strictly between the first Fc at or after FI and the first Bc
        ' after it, both within BI, and sets toBI to the index of Bc. The search for Bc starts
        ' after Fc, so one character can serve as both, as with a pair of quotes. For "a(bc)" with
        ' "(" and ")": Fc is at 1, _F is 2, Bc is at 4, and Mid(htm, 3, 2) gives "bc". Returns
        ' Nothing if either character is missing.
        Dim i As Integer
        Dim _F As Integer
        Dim rltStr As String

        toBI = FI
        If BI = -1 Then
            BI = htm.Length - 1
        End If
        For i = FI To BI
            If htm(i) = Fc Then
                _F = i + 1
                GoTo overbreak
            End If
        Next
        Return Nothing
overbreak:
        For i = _F To BI
            If htm(i) = Bc Then
                rltStr = Mid(htm, _F + 1, i - _F)
                toBI = i
                Return rltStr
            End If
        Next
        Return Nothing
    End Function
    '获取两个符号之间的字符
    Function findStr(ByVal Fchar As Char, ByVal Bchar As Char, ByVal FI As Integer, Optional ByVal BI As Integer = -1) As String
        ' Gives the same text as getBetweenStr, but without touching toBI, and with "" instead of
        ' Nothing when a character is missing.
        Dim i As Integer
        Dim _F As Integer
        Dim _B As Integer
        Dim rltStr As String
        If BI = -1 Then
            BI = htm.Length - 1
        End If
        For i = FI To BI
            If htm(i) = Fchar Then
                _F = i + 1
                GoTo overbreak
            End If
        Next
        Return ""
overbreak:
        For i = _F To BI
            If htm(i) = Bchar Then
                _B = i - 1
                GoTo overbreak2
            End If
        Next
        Return ""
overbreak2:
        rltStr = ""
        ' When Bchar directly follows Fchar, _B is _F - 1 and this loop does not run, so the
        ' result is "".
        For i = _F To _B
            rltStr = rltStr & htm(i)
        Next
        Return rltStr
    End Function
    '寻找Hdiv
    Function findHdivs(ByVal findStr As String, ByVal name As String, ByVal control As String, ByVal FI As Integer, Optional ByVal BI As Integer = -1) As Hdiv()
        ' Resolves every occurrence of findStr between FI and BI to an element through the Hdata
        ' overload. An occurrence whose text is exactly "<"+control is the opening tag; any other
        ' leads back to the nearest "<"+control before it. Each element is named name plus its
        ' position, with Trim removing the leading space Str gives non-negative numbers, so "row"
        ' yields "row0", "row1". Entries are Nothing where no element is found.
        Dim i As Integer
        Dim foundHdatas() As Hdata
        Dim rltHdivs() As Hdiv
        foundHdatas = findHdatas(findStr, FI, BI)
        If foundHdatas Is Nothing Then Return Nothing
        rltHdivs = New Hdiv(foundHdatas.Length - 1) {}
        For i = 0 To rltHdivs.Length - 1
            rltHdivs(i) = getHDiv(foundHdatas(i), name & Trim(Str(i)), control)
        Next
        Return rltHdivs
    End Function
    '获取Hdatas
    Function findHdatas(ByVal str As String, ByVal FI As Integer, Optional ByVal BI As Integer = -1) As Hdata()
        ' Collects non-overlapping occurrences of str whose start lies between FI and FI2. After a
        ' match the scan restarts at i + str.Length through the Nextfor jump back into the Do, so
        ' for "aaaa" and "aa" the matches start at 0 and 2, not 1. Bi2 is the last start where str
        ' still fits, and FI2 is BI clamped to it, so BI limits where a match starts, not where it
        ' ends. toBI gets the last match's BI; Nothing is returned when there is no match.
        toBI = FI
        Dim i, i2, Bi2, FI2 As Integer
        Bi2 = htm.Length - str.Length
        If BI = -1 Then
            FI2 = Bi2
        Else
            FI2 = BI
            If FI2 > Bi2 Then FI2 = Bi2
        End If
        Dim rltHdatas() As Hdata
        rltHdatas = New Hdata() {}
        Do
            For i = FI To FI2
                If str(0) = htm(i) Then
                    For i2 = 1 To str.Length - 1
                        If str(i2) <> htm(i + i2) Then GoTo overbreak
                    Next
                    rltHdatas = HdataAddToHdatas(New Hdata(i, str), rltHdatas)
                    FI = i + str.Length
                    If FI <= FI2 Then GoTo Nextfor Else Exit Do
                End If
overbreak:
            Next
            Exit Do
Nextfor:
        Loop
        If rltHdatas.Length = 0 Then
            Return Nothing
        Else
            toBI = rltHdatas(rltHdatas.Length - 1).BI
            Return rltHdatas
        End If
    End Function
    '获取Hdatas
    Function findHdatas(ByVal strs() As String, ByVal FI As Integer, Optional ByVal BI As Integer = -1) As Hdata()
        ' Searches for each string over the same range, joins the results with mergeHdatas
        ' (strings with no hits contribute nothing) and orders them by FI through sortHdatas. toBI
        ' reflects only the last string's search.
        Dim i As Integer
        Dim foundHdata(strs.Length - 1)() As Hdata
        For i = 0 To foundHdata.Length - 1
            foundHdata(i) = findHdatas(strs(i), FI, BI)
        Next
        Dim rltHdatas() As Hdata
        rltHdatas = mergeHdatas(foundHdata)
        Return sortHdatas(rltHdatas)
    End Function
    ''寻找Hdata
    Function findHdata(ByVal str As String, ByVal FI As Integer, Optional ByVal BI As Integer = -1) As Hdata
        '获取Hdatas
        toBI = FI
        ' Uses the same range rules as findHdatas but returns only the first occurrence, setting
        ' toBI to its BI.
        Dim i, i2, Bi2, FI2 As Integer
        Dim _Hdata As Hdata
        Bi2 = htm.Length - str.Length
        If BI = -1 Then
            FI2 = Bi2
        Else
            FI2 = BI
            If FI2 > Bi2 Then FI2 = Bi2
        End If
        For i = FI To FI2
            If str(0) = htm(i) Then
                For i2 = 1 To str.Length - 1
                    If str(i2) <> htm(i + i2) Then GoTo overbreak
                Next
                _Hdata = New Hdata(i, str)
                toBI = _Hdata.BI
                Return _Hdata
            End If
overbreak:
        Next
        Return Nothing
    End Function
    ''寻找Hdata 向后
    Function toBfindHdata(ByVal str As String, ByVal FI As Integer) As Hdata
        '获取Hdatas
        toBI = FI
        ' Searches forward from FI to the end of htm with no range argument; toBI becomes the
        ' match's BI, or stays FI when nothing matches.
        Dim i, i2 As Integer
        Dim _Hdata As Hdata
        For i = FI To htm.Length - 1
            If str(0) = htm(i) Then
                For i2 = 1 To str.Length - 1
                    If str(i2) <> htm(i + i2) Then GoTo overbreak
                Next
                _Hdata = New Hdata(i, str)
                toBI = _Hdata.BI
                Return _Hdata
            End If
overbreak:
        Next
        Return Nothing
    End Function
    ''寻找Hdata 向前
    Function toFfindHdata(ByVal str As String, ByVal BI As Integer) As Hdata
        '获取Hdatas
        toBI = BI
        ' The first candidate start is BI - str.Length, so a match must begin at least str.Length
        ' characters before BI; for "<" and BI 10 the scan starts at 9. Returns the nearest such
        ' occurrence, and toBI keeps BI.
        Dim i, i2 As Integer
        Dim _Hdata As Hdata
        For i = BI - str.Length To 0 Step -1
            If str(0) = htm(i) Then
                For i2 = 1 To str.Length - 1
                    If str(i2) <> htm(i + i2) Then GoTo overbreak
                Next
                _Hdata = New Hdata(i, str)
                Return _Hdata
            End If
overbreak:
        Next
        Return Nothing
    End Function
    '修补Htm的Hdiv
    Sub repairHtmHdiv(ByVal FI As Integer, Optional ByVal BI As Integer = -1)
        '查找<开头的Hdata
        Dim i As Integer, i2 As Integer
        ' First pass records every tag from FI to Bi2 as an Hdata holding its full text through
        ' ">". Second pass walks back from each closing tag over earlier entries not yet cleared.
        ' An entry whose name equals the closing name is cleared together with the closing tag.
        ' Each differently named entry met before that is moved to _Hdata and cleared. Entries
        ' whose third character is "/" are passed over. Third pass overwrites the _Hdata tags with
        ' spaces.
        Dim nulHdata() As Hdata = New Hdata() {}
        Dim _Hdata() As Hdata
        Dim Bi2 As Integer
        Dim showHdata As Hdata
        Dim showstr As String

        If BI = -1 Then
            Bi2 = htm.Length - 1
        Else
            Bi2 = BI
        End If
        For i = FI To Bi2
            If htm(i) = "<" Then
                If htm(i + 1) = "/" Then
                    ' A closing tag met before any tag has been recorded is skipped, since nothing
                    ' precedes it to pair with.
                    If nulHdata.Length > 0 Then
                        showstr = "</"
                        For i2 = i + 2 To Bi2
                            If htm(i2) = ">" Then
                                showstr = showstr & htm(i2)
                                Exit For
                            End If
                            showstr = showstr & htm(i2)
                        Next
                        showHdata = New Hdata(i, showstr)
                        nulHdata = HdataAddToHdatas(showHdata, nulHdata)
                    Else
                        Continue For
                    End If
                Else
                    showstr = "<"
                    For i2 = i + 1 To Bi2
                        If htm(i2) = ">" Then
                            showstr = showstr & htm(i2)
                            Exit For
                        End If
                        showstr = showstr & htm(i2)
                    Next
                    showHdata = New Hdata(i, showstr)
                    nulHdata = HdataAddToHdatas(showHdata, nulHdata)
                End If
            End If
        Next
        '获取分离数组
        _Hdata = New Hdata() {}
        If nulHdata.Length = 0 Then Exit Sub
        ' Example: "<div><p>x</div>" records "<div>", "<p>" and "</div>". At "</div>" the walk
        ' meets "<p>" (name p, not div) and moves it to _Hdata, then pairs with "<div>". The
        ' result is "<div>   x</div>".
        For i = 0 To nulHdata.Length - 1
            If nulHdata(i).str(1) = "/" Then
                For i2 = i - 1 To 0 Step -1
                    If nulHdata(i2) Is Nothing Then
                    Else
                        '标签不"/"开头
                        If nulHdata(i2).str(2) <> "/" Then
                            If getTDname(nulHdata(i2).str) = getEDname(nulHdata(i).str) Then
                                nulHdata(i) = Nothing
                                nulHdata(i2) = Nothing
                                Exit For
                            Else
                                _Hdata = HdataAddToHdatas(nulHdata(i2), _Hdata)
                                nulHdata(i2) = Nothing
                                Continue For
                            End If
                        End If
                    End If
                Next
            End If
        Next
        If _Hdata.Length = 0 Then Exit Sub
        ' Each blanked tag is replaced by as many spaces as it has characters, so htm keeps its
        ' length and indexes held by callers still point at the same positions.
        Dim _htm() As Char = CType(htm, Char())
        For i = 0 To _Hdata.Length - 1
            For i2 = 0 To _Hdata(i).str.Length - 1
                _htm(_Hdata(i).FI + i2) = " "
            Next
        Next
        htm = New String(_htm)
    End Sub
    ''' <summary>
    ''' Reads a tag name from index 1 (after "&lt;") up to the first space or "&gt;", returning
    ''' Nothing if neither appears. getEDname does the same from index 2 for "&lt;/name&gt;" text.
    ''' </summary>
    Function getTDname(ByVal divStr As String) As String
        Dim i As Integer
        Dim gettem As String = ""
        For i = 1 To divStr.Length - 1
            If divStr(i) = " " Or divStr(i) = ">" Then Return gettem
            gettem = gettem & divStr(i)
        Next
        Return Nothing
    End Function
    Function getEDname(ByVal divStr As String) As String
        Dim i As Integer
        Dim gettem As String = ""
        For i = 2 To divStr.Length - 1
            If divStr(i) = " " Or divStr(i) = ">" Then Return gettem
            gettem = gettem & divStr(i)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Splits an element's text at its first "&gt;" and last "&lt;" into opening tag, inner content
    ''' and closing tag. For "&lt;p&gt;x&lt;/p&gt;", Fi2 is 2 and Bi2 is 4, giving "&lt;p&gt;",
    ''' Mid(str, 4, 1) = "x" and "&lt;/p&gt;". A missing "&gt;" or "&lt;" leaves that index at 0.
    ''' When the last "&lt;" lies before the first "&gt;", the inner length is negative and Mid
    ''' throws; the three-argument getNextDiv catches this.
    ''' </summary>
    Function getFMB(ByVal str As String) As String()
        Dim i As Integer
        Dim Fi2 As Integer
        Dim Bi2 As Integer
        For i = 0 To str.Length - 1
            If str(i) = ">" Then
                Fi2 = i
                Exit For
            End If
        Next
        For i = str.Length - 1 To 0 Step -1
            If str(i) = "<" Then
                Bi2 = i
                Exit For
            End If
        Next
        Dim rltStr() As String = New String(2) {}
        rltStr(0) = Mid(str, 1, Fi2 + 1)
        rltStr(1) = Mid(str, Fi2 + 2, Bi2 - Fi2 - 1)
        rltStr(2) = Mid(str, Bi2 + 1)
        Return rltStr
    End Function

    ''' <summary>
    ''' Returns a new array one slot longer, holding the old entries plus Hdata at the end; the
    ''' input array is not changed and must not be Nothing. Building n entries this way copies O(n²)
    ''' references in total. HstrAddToHstrs and hdivAddToHdivs follow the same pattern.
    ''' </summary>
    Function HdataAddToHdatas(ByVal Hdata As Hdata, ByVal Hdatas() As Hdata) As Hdata()
        Dim newHdatas() As Hdata
        Dim i As Integer
        If Hdatas.Length = 0 Then
            Dim tem(0) As Hdata
            tem(0) = Hdata
            Return tem
        Else
            newHdatas = New Hdata(Hdatas.Length) {}
            For i = 0 To Hdatas.Length - 1
                newHdatas(i) = Hdatas(i)
            Next
            newHdatas(newHdatas.Length - 1) = Hdata
            Return newHdatas
        End If
    End Function
    Function HstrAddToHstrs(ByVal Hstr As Hstr, ByVal Hstrs() As Hstr) As Hstr()
        Dim newHstrs() As Hstr
        Dim i As Integer
        If Hstrs.Length = 0 Then
            Dim tem(0) As Hstr
            tem(0) = Hstr
            Return tem
        Else
            newHstrs = New Hstr(Hstrs.Length) {}
            For i = 0 To Hstrs.Length - 1
                newHstrs(i) = Hstrs(i)
            Next
            newHstrs(newHstrs.Length - 1) = Hstr
            Return newHstrs
        End If
    End Function
    Function hdivAddToHdivs(ByVal Hdiv As Hdiv, ByVal Hdivs() As Hdiv) As Hdiv()
        Dim newHdivs() As Hdiv
        Dim i As Integer
        If Hdivs.Length = 0 Then
            Dim tem(0) As Hdiv
            tem(0) = Hdiv
            Return tem
        Else
            newHdivs = New Hdiv(Hdivs.Length) {}
            For i = 0 To Hdivs.Length - 1
                newHdivs(i) = Hdivs(i)
            Next
            newHdivs(newHdivs.Length - 1) = hdiv
            Return newHdivs
        End If
    End Function
    '合并数组
    Function mergeHdatas(ByVal Hdatas()() As Hdata) As Hdata()
        ' Totals the lengths of the inner arrays that are not Nothing, then copies them in order
        ' into one array. If all are Nothing, the result is an empty array (upper bound -1).
        Dim i, i2, n2 As Integer
        Dim n As Integer
        For i = 0 To Hdatas.Length - 1
            If Hdatas(i) IsNot Nothing Then
                n2 = n2 + Hdatas(i).Length
            End If
        Next
        Dim reHdatas() As Hdata
        reHdatas = New Hdata(n2 - 1) {}
        For i = 0 To Hdatas.Length - 1
            If Hdatas(i) IsNot Nothing Then
                For i2 = 0 To Hdatas(i).Length - 1
                    reHdatas(n) = Hdatas(i)(i2)
                    n = n + 1
                Next
            End If

        Next
        Return reHdatas
    End Function
    ''' <summary>
    ''' Returns a copy without the entry at index; for example {a, b, c} with index 1 gives {a, c}.
    ''' A one-entry array gives an empty one, and index must be within range.
    ''' </summary>
    Function delHdataFromHdatas(ByVal hdatas() As Hdata, ByVal index As Integer) As Hdata()
        If hdatas.Length = 1 Then Return New Hdata() {}
        Dim i As Integer
        Dim _Hdatas() As Hdata
        _Hdatas = New Hdata(hdatas.Length - 2) {}
        If index = 0 Then
            For i = 0 To _Hdatas.Length - 1
                _Hdatas(i) = hdatas(i + 1)
            Next
            Return _Hdatas
        ElseIf index = hdatas.Length - 1 Then
            For i = 0 To _Hdatas.Length - 1
                _Hdatas(i) = hdatas(i)
            Next
            Return _Hdatas
        End If
        For i = 0 To index - 1
            _Hdatas(i) = hdatas(i)
        Next
        For i = index To _Hdatas.Length - 1
            _Hdatas(i) = hdatas(i + 1)
        Next
        Return _Hdatas
    End Function
    ''' <summary>
    ''' Returns a copy of the first Index entries; Index 0 gives an empty array.
    ''' </summary>
    Function delHdataBacks(ByVal hdatas() As Hdata, ByVal Index As Integer) As Hdata()
        Dim i As Integer
        Dim kept() As Hdata
        kept = New Hdata(Index - 1) {}
        For i = 0 To kept.Length - 1
            kept(i) = hdatas(i)
        Next
        Return kept
    End Function
    Function sortHdatas(ByRef Hdatas() As Hdata) As Hdata()
        ' Orders by FI ascending by repeatedly taking the remaining entry with the largest FI and
        ' placing it at the back. For FIs {5, 2, 9}: 9 goes to slot 2, 5 to slot 1 and 2 to slot
        ' 0. Hdatas is ByRef and each chosen entry is set to Nothing, so the caller's array ends
        ' up all Nothing. tem starts at -1, so FI values are expected to be 0 or more.
        Dim rlts() As Hdata = New Hdata(Hdatas.Length - 1) {}
        Dim i, i2 As Integer
        Dim n As Integer
        Dim tem As Integer
        i2 = Hdatas.Length - 1
        If i2 < 0 Then Return rlts
        Do
            tem = -1
            For i = 0 To Hdatas.Length - 1
                If Hdatas(i) IsNot Nothing Then
                    If Hdatas(i).FI > tem Then
                        n = i
                        tem = Hdatas(i).FI
                    End If
                End If
            Next
            rlts(i2) = Hdatas(n)
            Hdatas(n) = Nothing
            If i2 <= 0 Then Exit Do
            i2 = i2 - 1
        Loop
        Return rlts
    End Function
    Sub writeFile(ByVal file As String)
        ' FileMode.Create makes the file or truncates an existing one. The text is encoded with
        ' Encoding.Default, whose code page depends on the platform and runtime.
        Dim FS As New System.IO.FileStream(file, System.IO.FileMode.Create)
        Dim wh() As Byte = Encoding.Default.GetBytes(htm)
        FS.Write(wh, 0, wh.Length)
        FS.Close()
    End Sub
End Class
