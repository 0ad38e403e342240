''' <summary>
''' An option of the choice panel: a mark and a label put into parent at (x, y). In the left column
''' the mark stands on the label's left, in the right column on its right. A click on an option
''' that is not selected selects it and raises selectChange.
''' </summary>
Public Class BLobj
    Inherits Panel
    Event selectChange(ByVal sender As BLobj, ByVal s As Boolean)
    Public isSelect As Boolean
    Dim labelImage, selectLabelImage, markOffImage, markOnImage As Image
    Dim labelBox, markBox As PictureBox
    Public Sub New(ByVal parent As Control, ByVal x As Integer, ByVal y As Integer, ByVal labelImage As Image, ByVal selectLabelImage As Image, ByVal markOffImage As Image, ByVal markOnImage As Image, ByVal left As Boolean)
        Me.labelImage = labelImage
        Me.selectLabelImage = selectLabelImage
        Me.markOffImage = markOffImage
        Me.markOnImage = markOnImage

        markBox = New PictureBox
        markBox.SizeMode = PictureBoxSizeMode.AutoSize
        markBox.Image = markOffImage
        labelBox = New PictureBox
        labelBox.SizeMode = PictureBoxSizeMode.AutoSize
        labelBox.Image = labelImage

        Dim h As Integer = Math.Max(labelImage.Height, markOffImage.Height)
        If left = True Then
            markBox.Location = New Point(0, (h - markOffImage.Height) \ 2)
            labelBox.Location = New Point(markOffImage.Width + 4, (h - labelImage.Height) \ 2)
        Else
            labelBox.Location = New Point(0, (h - labelImage.Height) \ 2)
            markBox.Location = New Point(labelImage.Width + 4, (h - markOffImage.Height) \ 2)
        End If
        AddHandler markBox.Click, AddressOf part_click
        AddHandler labelBox.Click, AddressOf part_click
        Controls.Add(markBox)
        Controls.Add(labelBox)

        BackColor = Color.Transparent
        Size = New Size(labelImage.Width + markOffImage.Width + 4, h)
        Location = New Point(x, y)
        parent.Controls.Add(Me)
    End Sub
    Public Sub setSelect(ByVal s As Boolean, ByVal raise As Boolean)
        isSelect = s
        If s = True Then
            markBox.Image = markOnImage
            labelBox.Image = selectLabelImage
        Else
            markBox.Image = markOffImage
            labelBox.Image = labelImage
        End If
        If raise = True Then RaiseEvent selectChange(Me, s)
    End Sub
    Public Sub setVisible(ByVal v As Boolean)
        Visible = v
    End Sub
    ''' <summary>
    ''' A selected option stays selected, so one valid pair is always chosen.
    ''' </summary>
    Private Sub part_click(ByVal sender As Object, ByVal e As System.EventArgs)
        If isSelect = False Then setSelect(True, True)
    End Sub
End Class
