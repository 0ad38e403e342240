''' <summary>
''' Reads the .pp image pack. The file starts with an Integer length and that many characters
''' holding the password, stored reversed with each character code lowered by 13. After that come an
''' Integer picture count and that many bytePic records, whose bytes are turned into Images.
''' getProPassword reads only the password block. readPicFile checks it, then reopens the file,
''' reads past the same block and loads the pictures. Both use file number 3, so each closes it
''' before the other opens it.
''' </summary>
Module openPP
    Public Structure imagePic
        Dim name As String
        Dim key As Byte
        Dim image As Image
        Dim info As String
    End Structure

    Public Structure bytePic
        Dim name As String
        Dim key As Byte
        Dim image As Byte()
        Dim info As String
    End Structure

    Public Function imageToByte(ByVal fromImage As Image) As Byte()
        Dim ms As New IO.MemoryStream
        fromImage.Save(ms, System.Drawing.Imaging.ImageFormat.Bmp)
        Return ms.ToArray
    End Function

    ''' <summary>
    ''' Image.FromStream needs its stream open for the image's lifetime, and this stream is never
    ''' closed.
    ''' </summary>
    Public Function byteToImage(ByVal fromByte As Byte()) As Image
        Dim ms As New IO.MemoryStream(fromByte)
        Return Image.FromStream(ms)
    End Function

    Public Function readPicFile(ByVal fileName As String, ByVal passwd As String) As imagePic()
        If fileName = "" Then Exit Function
        If Dir(fileName) = "" Then Exit Function
        Dim currentProPassword As String
        Dim proInfolength As Integer
        Dim proInfo As String
        Dim picCount As Integer
        Dim picMan() As bytePic
        Dim imagePics() As imagePic
        ' A stored password of "none" reads as "", which skips the check; any other password must
        ' equal passwd exactly.
        currentProPassword = getProPassword(fileName)
        If currentProPassword <> "" Then
            If currentProPassword <> passwd Then
                Return Nothing
            End If
        End If
        FileOpen(3, fileName, OpenMode.Binary, OpenAccess.ReadWrite)
        FileGet(3, proInfolength)
        proInfo = New String(Chr(0), proInfolength)
        FileGet(3, proInfo, , False)
        FileGet(3, picCount)
        ' A picCount of 0 gives empty arrays, so an empty pack returns a zero-length array rather
        ' than Nothing.
        ReDim picMan(picCount - 1)
        ReDim imagePics(picCount - 1)
        Dim i As Integer
        For i = 0 To picCount - 1
            FileGet(3, picMan(i))
            imagePics(i).name = picMan(i).name
            imagePics(i).key = picMan(i).key
            imagePics(i).info = picMan(i).info
            imagePics(i).image = byteToImage(picMan(i).image)
        Next
        FileClose(3)
        Return imagePics
    End Function

    Public Function setPassWord(ByVal proPassword As String) As String
        If proPassword = "" Then Exit Function
        Dim i As Integer
        For i = 1 To proPassword.Length
            ' Mid(s, i, i) starts at character i, and Asc reads only its first character.
            ' Prepending reverses the order: getPassword("ab") gives "on", and setPassWord("on")
            ' gives "ab" back.
            setPassWord = Chr(Asc(Mid(proPassword, i, i)) - 13) & setPassWord
        Next
    End Function

    Public Function getPassword(ByVal passwordData As String) As String
        Dim i As Integer
        For i = 1 To passwordData.Length
            getPassword = Chr(Asc(Mid(passwordData, i, i)) + 13) & getPassword
        Next
    End Function

    Public Function getProPassword(ByVal filename As String) As String
        Dim passwordLength As Integer
        If filename = "" Then Exit Function
        If Dir(filename) = "" Then Exit Function
        FileOpen(3, filename, OpenMode.Binary, OpenAccess.ReadWrite)
        FileGet(3, passwordLength)
        Dim passwordData As String
        passwordData = New String(Chr(0), passwordLength)
        FileGet(3, passwordData, , False)
        FileClose(3)
        If getPassword(passwordData) = "none" Then
            Return ""
        End If
        Return getPassword(passwordData)
    End Function
End Module
