''' <summary>
''' Joins the stored base path with "pro" or "temp", creates that folder when Dir finds no such
''' directory, and returns the path with a trailing backslash.
''' </summary>
Class pathMan
    Dim exePath As String
    Public Sub New(ByVal exePath As String)
        Me.exePath = exePath
    End Sub
    Public Function getExePath() As String
        Return Me.exePath
    End Function

    Public Function getProPath() As String
        ' No separator is added here, so exePath must end with one: "C:\app\" gives "C:\app\pro\".
        Dim proPath As String = Me.exePath + "pro"
        If (Dir(proPath, FileAttribute.Directory) = "") Then
            MkDir(proPath)
        End If
        Return proPath + "\"
    End Function

    Public Function getTmpPath() As String
        Dim proPath As String = Me.exePath + "temp"
        If (Dir(proPath, FileAttribute.Directory) = "") Then
            MkDir(proPath)
        End If
        Return proPath + "\"
    End Function
End Class
