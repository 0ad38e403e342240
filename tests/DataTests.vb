''' <summary>
''' The data files that the program reads beside itself.
''' </summary>
Public Class DataTests
    <Fact>
    Sub birdSpeechTableMakesAConverterThatDecodesItsOwnOutput()
        ' The converter is built from the table as in BirdSpeechTests; with no key, the mixed
        ' Chinese and Latin text must come back unchanged.
        Dim ny As New RHandNY(readBytessFile("BirdsLanguage.dll"))
        Dim text As String = "鸟语阅读器把人话变成鸟语 and back"
        Dim n As String = ny.RtoN(text, "", Nothing)
        Assert.NotEqual(text, n)
        Assert.Equal(text, ny.NtoR(n, ""))
    End Sub

    <Fact>
    Sub picturePackageOpensOnlyWithItsPassword()
        Dim pics() As imagePic = readPicFile("BirdsLanguage.pp", "BirdsLanguage")
        Assert.Equal(45, pics.Length)
        Assert.Equal(New Size(561, 182), pics(38).image.Size)
        ' A password that differs only in case gives Nothing, as does a file that does not exist.
        Assert.Null(readPicFile("BirdsLanguage.pp", "birdslanguage"))
        Assert.Null(readPicFile("missing.pp", "BirdsLanguage"))
    End Sub
End Class
