''' <summary>
''' A text box in a frame, put into parent at (0, top): as wide as parent less max pixels and as
''' high as the first image. show() shows the first image and the text, show(False) the second
''' image without the text.
''' </summary>
Public Class BLtextBox
    Public textBox As TextBox
    Dim frame As Panel
    Dim image, emptyImage As Image
    Public Sub New(ByVal parent As Control, ByVal image As Image, ByVal emptyImage As Image, ByVal max As Integer, ByVal top As Integer)
        Me.image = image
        Me.emptyImage = emptyImage
        frame = New Panel
        With frame
            .Location = New Point(0, top)
            .Size = New Size(parent.Width - max, image.Height)
            .BackgroundImage = image
        End With
        textBox = New TextBox
        With textBox
            .Font = myFont14
            .Multiline = True
            .WordWrap = True
            .ScrollBars = ScrollBars.Vertical
            .BorderStyle = BorderStyle.None
            .Location = New Point(6, 6)
            .Size = New Size(frame.Width - 12, frame.Height - 12)
        End With
        frame.Controls.Add(textBox)
        parent.Controls.Add(frame)
    End Sub
    Public Sub show(Optional ByVal showText As Boolean = True)
        If showText = True Then
            frame.BackgroundImage = image
        Else
            frame.BackgroundImage = emptyImage
        End If
        textBox.Visible = showText
        frame.Visible = True
    End Sub
    Public Sub hide()
        frame.Visible = False
    End Sub
End Class
