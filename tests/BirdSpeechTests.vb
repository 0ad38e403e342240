''' <summary>
''' The rules of RHandNY, on a converter made from the shipped table as loadRunPublic makes it.
''' </summary>
Public Class BirdSpeechTests
    Dim ny As New RHandNY(readBytessFile("BirdsLanguage.dll"))
    Dim errs As New List(Of String)

    Sub New()
        AddHandler ny.NtoRerr, Sub(sender, err) errs.Add(err)
    End Sub

    ''' <summary>
    ''' Seeds Rnd so that the next head drawn is the last entry of the tables, where the check char
    ''' of a keyed text wraps round to the first.
    ''' </summary>
    Sub seedLastHead()
        Dim seed As Integer
        Do
            seed += 1
            Rnd(-1)
            Randomize(seed)
        Loop Until ny.rndOffset() = ny.hardChars.Length - 1
        Rnd(-1)
        Randomize(seed)
    End Sub

    <Fact>
    Sub keyedTextDecodesOnlyWithItsKey()
        Dim text As String = "只有钥匙才能读懂的鸟语"
        seedLastHead()
        Dim bird As String = ny.RtoN(text, "AB", Nothing)
        Assert.Equal(ny.hardChars(ny.hardChars.Length - 1), bird(0))
        Assert.Equal(text, ny.NtoR(bird, "AB"))
        Assert.Empty(errs)
        Assert.Equal("", ny.NtoR(bird, ""))
        Assert.Equal({"该文字字符串需要钥匙才能转换。"}, errs)
        Assert.NotEqual(text, ny.NtoR(bird, "BA"))
        seedLastHead()
        Assert.Equal(text, ny.NtoR(ny.RtoN(text, "", Nothing), ""))
    End Sub

    <Fact>
    Sub textThatIsNotBirdSpeechFails()
        Assert.Equal("", ny.NtoR("这不是鸟语 hello", ""))
        Assert.Equal("", ny.NtoR("这不是鸟语 hello", "AB"))
        Assert.Equal(2, errs.Count)
    End Sub

    <Fact>
    Sub keyBytesInterleaveTheDigitsOfEachCharBackwards()
        Assert.Equal(New Byte() {7, 6, 7, 7, 1, 1}, ny.keyToKeyBytes("AB"))
    End Sub

    <Fact>
    Sub reorderIsUndoneAndLeavesAShortLastBlock()
        Dim n As Integer = ny.offsetBytes(5).Length
        Dim s As String = "abcdefghijk".Substring(0, n + 2)
        Dim r As String = ny.reRtoNorder(s, 5)
        Assert.NotEqual(s, r)
        Assert.Equal(s.Substring(n), r.Substring(n))
        Assert.Equal(s, ny.reNtoRorder(r, 5))
    End Sub
End Class
