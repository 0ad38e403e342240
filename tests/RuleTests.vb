''' <summary>
''' The rules that the program rests on: the character grid, the filler characters, the byte
''' and text helpers, and the reading of the site's page.
''' </summary>
Public Class RuleTests
    <Fact>
    Sub gridLinesUpRowsAndDropsBlankLines()
        Dim zz As New RHandZZ, errs As New List(Of String)
        AddHandler zz.RtoZerr, Sub(sender, err) errs.Add(err)
        ' Worked example: "a bc" gives "a· ·b·c", four cells with filler between them, the space
        ' counting as a cell; the blank line is dropped, and " d" loses its leading space and is
        ' padded with fillers to the same seven characters.
        Assert.Equal("a· ·b·c" & vbCrLf & "d······" & vbCrLf, zz.RtoZ("a bc" & vbCrLf & vbCrLf & " d" & vbLf, "·"c, Nothing))
        ' A row of 21 characters is over the 20 allowed, so RtoZ returns "" and raises RtoZerr
        ' once.
        Assert.Equal("", zz.RtoZ("d" & vbLf & New String("字"c, 21), "·"c, "#"c))
        Assert.Equal({"每行的文字不能多于20个"}, errs)
        ' Input made only of line breaks and a space gives "", even with a border character.
        Assert.True(zz.RtoZ(vbCrLf & " " & vbLf, "·"c, "#"c) = "")
    End Sub

    <Fact>
    Sub randomFillerIsAlwaysOneOfTheChars()
        Dim sc As New BLselectChar
        ' Many draws give a chance to catch a draw just past either end of the range.
        For i As Integer = 1 To 2000
            Assert.Contains(CStr(sc.getRndChar()), sc.chars)
        Next
    End Sub

    <Fact>
    Sub myTrimStripsWhiteSpaceAtBothEnds()
        ' Tabs, CR and LF are stripped like spaces, at both ends but not inside.
        Assert.Equal("a b", myTrim(vbTab & " " & vbCrLf & "a b" & vbLf & " " & vbCr))
        Assert.Equal("", myTrim(" " & vbTab & vbCrLf))
    End Sub

    <Fact>
    Sub byteListsRoundTripWithEmptyEntries()
        ' The empty middle entry and the 0 and 255 bytes check that entry bounds survive both byte
        ' layouts.
        Dim bytess()() As Byte = {New Byte() {1, 2}, New Byte() {}, New Byte() {0, 255, 3}}
        Assert.Equal(bytess, bytesToBytess(bytessToBytes(bytess)))
        Assert.Equal(bytess, readBytess(writeBytessToBytes(bytess)))
    End Sub

    <Fact>
    Sub pageRunsKeepTheirTagAndAttributes()
        Dim htm As New htmReadData("<div id=""top"" class=""bar"">hello <a href=""http://x/1.htm"">one</a></div>")
        ' With "href" passed, the link's run keeps that attribute in otherAttr; the first run's
        ' text "hello " comes back without its trailing space.
        Dim hs() As Hstr = htm.getHstrs(0, -1, "href")
        Assert.Equal(2, hs.Length)
        Assert.Equal({"hello", "div", "top", "bar"}, {hs(0).str, hs(0).divName, hs(0).idName, hs(0).className})
        Assert.Equal({"one", "a", "http://x/1.htm"}, {hs(1).str, hs(1).divName, hs(1).otherAttr})
        ' A br tag splits the text of one element into two runs.
        Dim br() As Hstr = New htmReadData("<p>a<br>b</p>").getHstrs(0)
        Assert.Equal({"a", "b"}, {br(0).str, br(1).str})
    End Sub

    <Fact>
    Sub elementEndsAtItsOwnClose()
        ' The inner pair is skipped, so str runs to the outer div's own close rather than the
        ' first close tag.
        Dim d As Hdiv = New htmReadData("x<div><div>a</div>b</div>c").getHDiv("d", "div")
        Assert.Equal({"<div>", "<div>a</div>b", "</div>"}, {d.hard, d.str, d.tail})
        Assert.Equal(1, d.FI)
        Dim page As New htmReadData("x <p>a</p>")
        ' Starting the search at 0 or at 2 finds the same p element.
        Assert.Equal("a", page.getHDiv(0, "").str)
        Assert.Equal("a", page.getHDiv(2, "").str)
    End Sub

    <Fact>
    Sub pageSearchesFindNothingOrMoreThanAThousandRuns()
        Dim page As New htmReadData(String.Concat(Enumerable.Repeat("<b>x</b>", 1025)))
        ' Strings that appear nowhere give an empty array, not Nothing.
        Assert.Empty(page.findHdatas({"y", "z"}, 0))
        Assert.Equal(1025, page.getViewStrDivs(0).Length)
    End Sub

    <Fact>
    Sub markupHelpersDropOnlyTheMarkup()
        Dim shown = answering(Sub()
                                  Assert.Equal("a b", removeHtmDivStr("<p>a <b>b</b></p>"))
                                  ' Only &#39; and &#47; are turned into characters; a lone &,
                                  ' "&amp;", "&#65;" and an unfinished "&#x" stay as written, and
                                  ' no dialog opens.
                                  Assert.Equal("it's 1/2 & #3 &amp; &#65; &#x", htmToStrBak("it&#39;s 1&#47;2 & #3 &amp; &#65; &#x"))
                              End Sub)
        Assert.Empty(shown)
    End Sub

    <Fact>
    Sub byteTextAndDateHelpersKeepTheirBounds()
        Assert.Equal("", BytesToStr(strToBytes("")))
        Assert.Equal("", BytesToStr(New Byte() {}))
        ' With a limit of 3, "ab" is kept and the first Chinese character is dropped whole, not
        ' cut in half.
        Assert.Equal("ab", cutStringFromACSIIlength("ab汉字", 3))
        Dim d As Date = New Date(2013, 5, 6, 7, 8, 0)
        Assert.True(compDateBytes(getDateBytes(d), getDateBytes(d)))
    End Sub

    <Fact>
    Sub cancelledFileDialogsGiveNoName()
        Dim name As String = "cancelled.txt", saved As String = "", opened As String = ""
        IO.File.WriteAllText(name, "")
        Dim shown = answering(Sub()
                                  ' Both dialogs are answered Cancel, and each call then gives
                                  ' Nothing instead of a file name.
                                  saved = FileSaveWin(name, "txt", "save")
                                  opened = FileOpenWin(name, "txt", "open")
                              End Sub, "Cancel", "Cancel")
        Assert.Equal(2, shown.Count)
        Assert.Null(saved)
        Assert.Null(opened)
    End Sub

    <Fact>
    Sub hstrBytesKeepAllFiveFields()
        Dim h As New Hstr With {.str = "文字", .divName = "a", .idName = "i", .otherAttr = "http://x/"}
        Dim r As New Hstr(h.toBytes())
        ' className was never set and comes back as Nothing, so the bytes keep an unset field
        ' distinct from the four that were set.
        Assert.Equal({"文字", "a", Nothing, "i", "http://x/"}, {r.str, r.divName, r.className, r.idName, r.otherAttr})
    End Sub
End Class
