''' <summary>
''' The conversion views (BLtextBox), typed into and run as a user does.
''' </summary>
Public Class ConversionTests
    <Fact>
    Sub birdSpeechDecodesBackWithItsKeyAndCopies()
        ' The text has spaces at both ends and a CRLF inside, and the decoded result is compared
        ' with myTrim(text): a round trip keeps the inner spaces and line breaks but not the outer
        ' white space.
        Dim text As String = "  今天 天气很好，我们去公园 散步吧" & vbCrLf & "好吗  "
        Dim bird As String = ""
        ' answering returns the text of every dialog that opened, so the empty list checked at the
        ' end means the whole round trip ran without one.
        Dim shown = answering(Sub()
                                  open(LNG, LRG)
                                  upTextBox.textBox.Text = text
                                  keyTextBox.Text = "钥匙"
                                  click(makeBT)
                                  bird = downTextBox.textBox.Text
                                  Assert.True(copyTextBT.Visible And downTextBox.textBox.Visible)
                                  click(copyTextBT)
                                  Assert.Equal(bird, Clipboard.GetText())
                                  Assert.Equal("复制鸟语到剪贴板已完成。", barText())

                                  ' open calls choose, which closes the running conversion itself,
                                  ' so switching to bird-to-human needs no dialog answer here.
                                  open(LRG, LNG)
                                  upTextBox.textBox.Text = bird
                                  keyTextBox.Text = "钥匙"
                                  click(makeBT)
                                  Assert.Equal(myTrim(text), downTextBox.textBox.Text)
                              End Sub)
        Assert.Empty(shown)
        ' bird was set inside the steps on the loop thread; by the time answering returns, those
        ' steps have run, so the encoded text can be checked for the plain words.
        Assert.DoesNotContain("天气很好", bird)
    End Sub

    <Fact>
    Sub birdSpeechViewSaysWhatIsMissing()
        Dim shown = answering(Sub()
                                  ' The bird text is made with a key, but the view is given none,
                                  ' so the second click gets the key message; the first click, on
                                  ' spaces only, gets the empty-content message, and the two "OK"
                                  ' replies close them in that order.
                                  Dim bird As String = myRHandNY.RtoN("不用钥匙就不能读的话", "钥匙", Nothing)
                                  open(LRG, LNG)
                                  upTextBox.textBox.Text = "  "
                                  click(makeBT)
                                  upTextBox.textBox.Text = bird
                                  click(makeBT)
                                  Assert.False(copyTextBT.Visible)
                              End Sub, "OK", "OK")
        Assert.Equal({"鸟语内容不能为空。", "该文字字符串需要钥匙才能转换。"}, shown)
    End Sub

    <Fact>
    Sub shortTextGivesItsMessageAndNoOutput()
        Dim shown = answering(Sub()
                                  open(LNG, LRG)
                                  ' Trimming drops the space and the line feed, leaving seven
                                  ' characters; the eight-character text in a later test converts,
                                  ' so seven falls below the limit and nothing is output.
                                  upTextBox.textBox.Text = " 一二三四五六七" & vbLf
                                  click(makeBT)
                                  Assert.Equal("", downTextBox.textBox.Text)
                                  Assert.False(copyTextBT.Visible)
                              End Sub, "OK")
        Assert.Equal({"人话内容不能少于8个字。"}, shown)
    End Sub

    <Fact>
    Sub gridTakesTheFillerAndTheBorder()
        Dim shown = answering(Sub()
                                  open(LRG, RZG)
                                  ' reZZZBT draws a new filler character, which must come from
                                  ' mySelectChar.chars.
                                  click(reZZZBT)
                                  Assert.Contains(ZZZtextBox.Text, mySelectChar.chars)
                                  ZZZtextBox.Text = ""
                                  upTextBox.textBox.Text = "ab"
                                  click(makeBT)
                                  ' After "*-" is set, the box holds only "-", so the filler box
                                  ' keeps the last character given.
                                  ZZZtextBox.Text = "*-"
                                  Assert.Equal("-", ZZZtextBox.Text)
                                  borderCB.Checked = False
                                  click(makeBT)
                                  ' Two characters give a row of three, "a-b", with the filler
                                  ' only between them; with the border on, a filler column is
                                  ' added on each side (five wide) and a full filler row above and
                                  ' below.
                                  Assert.Equal("a-b" & vbCrLf, downTextBox.textBox.Text)
                                  borderCB.Checked = True
                                  click(makeBT)
                                  Assert.Equal("-----" & vbCrLf & "-a-b-" & vbCrLf & "-----" & vbCrLf, downTextBox.textBox.Text)
                                  ' A lone CRLF trims to nothing, which gives the second message
                                  ' rather than a grid.
                                  upTextBox.textBox.Text = vbCrLf
                                  click(makeBT)
                              End Sub, "OK", "OK")
        Assert.Equal({"请输入衬托字。", "人话内容不能为空。"}, shown)
    End Sub

    <Fact>
    Sub editingHidesTheOldResultAndClearEmptiesTheInput()
        run(Sub()
                open(LRG, RZG)
                upTextBox.textBox.Text = "ab"
                click(makeBT)
                Assert.True(copyTextBT.Visible And downTextBox.textBox.Visible)
                ' Any change to the input, and later to the key, hides the shown result and the
                ' copy button, so an old result is not left beside new input.
                upTextBox.textBox.Text = "abc"
                Assert.False(copyTextBT.Visible Or downTextBox.textBox.Visible)
                click(clearTextBT)
                Assert.Equal("", upTextBox.textBox.Text)

                open(LNG, LRG)
                upTextBox.textBox.Text = "一二三四五六七八"
                click(makeBT)
                Assert.True(copyTextBT.Visible)
                keyTextBox.Text = "k"
                Assert.False(copyTextBT.Visible Or downTextBox.textBox.Visible)
            End Sub)
    End Sub

    <Fact>
    Sub bannedCharactersNeverAppear()
        ' Each reply is typed into an input box; four dialogs for four replies, with the limit,
        ' invalid and duplicate reasons in shown(1) to shown(3), mean each refusal reopens the box
        ' until the eight distinct characters are accepted.
        Dim shown = answering(Sub() click(banCharBT), "=abcdefghi", "=a,b", "=aba", "=efghijkl")
        Assert.Equal(4, shown.Count)
        Assert.Equal("设置失败！字符最多只能设置8个。", shown(1))
        Assert.Contains("无效", shown(2))
        Assert.Contains("重复", shown(3))
        Assert.Equal("已设置禁止出现字符：efghijkl", barText())
        run(Sub()
                open(LNG, LRG)
                ' The input uses only a to d, so the result can be checked to hold none of e to l
                ' and still decode with no key.
                upTextBox.textBox.Text = "abcdabcdabcd"
                click(makeBT)
                Dim bird As String = downTextBox.textBox.Text
                Assert.NotEqual("", bird)
                Assert.Equal(-1, bird.IndexOfAny("efghijkl".ToCharArray()))
                Assert.Equal("abcdabcdabcd", myRHandNY.NtoR(bird, ""))
            End Sub)
        ' A single space clears the setting, and banChars becomes Nothing.
        Assert.Single(answering(Sub() click(banCharBT), "= "))
        Assert.Null(banChars)
        Assert.Equal("禁止出现字符设置已取消", barText())
    End Sub

    <Fact>
    Sub closingAConversionAsksThenReturnsToThePanel()
        ' The first question is answered Cancel, which leaves the conversion open; the second is
        ' answered OK, which closes it, shows the panel again and sets the mode to null.
        Dim shown = answering(Sub()
                                  open(LNG, LRG)
                                  click(closeProBT)
                                  Assert.True(RandNBar.Visible)
                                  click(closeProBT)
                                  Assert.False(RandNBar.Visible Or workPanel.Visible)
                                  Assert.True(selectLanguagePanel.Visible)
                                  Assert.Equal(proMode.null, myProMode)
                              End Sub, "Cancel", "OK")
        Assert.Equal({"确定要关闭当前的转换吗？", "确定要关闭当前的转换吗？"}, shown)
    End Sub
End Class
