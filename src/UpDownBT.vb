''' <summary>
''' An image button put into parent at (x, y) and sized to its image. It shows upImage, downImage
''' while the left mouse button is held on it, and overImage while the mouse is over it. Callers
''' use the PictureBox's own Click and Visible.
''' </summary>
Public Class UpDownBT
    Inherits PictureBox
    Dim upImage, downImage, overImage As Image
    Public Sub New(ByVal parent As Control, ByVal x As Integer, ByVal y As Integer, ByVal upImage As Image, ByVal downImage As Image, ByVal overImage As Image)
        Me.upImage = upImage
        Me.downImage = downImage
        Me.overImage = overImage
        ' Transparent, so the parent's background shows around the image.
        BackColor = Color.Transparent
        SizeMode = PictureBoxSizeMode.AutoSize
        Location = New Point(x, y)
        Image = upImage
        parent.Controls.Add(Me)
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then Image = downImage
        MyBase.OnMouseDown(e)
    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        Image = overImage
        MyBase.OnMouseUp(e)
    End Sub
    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        Image = overImage
        MyBase.OnMouseEnter(e)
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        Image = upImage
        MyBase.OnMouseLeave(e)
    End Sub
End Class
