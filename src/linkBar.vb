''' <summary>
''' The bottom strip of the window, put onto parent at (x, y): a message on the left and the site's
''' links on the right. A click on link i opens webAddrs(i).
''' </summary>
Public Class linkBar
    Inherits Panel
    Dim msgLabel As Label
    Public Sub New(ByVal parent As Control, ByVal width As Integer, ByVal height As Integer, ByVal x As Integer, ByVal y As Integer)
        Size = New Size(width, height)
        Location = New Point(x, y)
        BackColor = Color.Transparent
        msgLabel = New Label
        msgLabel.AutoSize = True
        msgLabel.Font = myFont12
        Controls.Add(msgLabel)
        parent.Controls.Add(Me)
        ' getPop hands its links over with Invoke before the form is shown, so the handle is made
        ' now.
        CreateHandle()
    End Sub
    Public Sub setMsg(ByVal msg As String)
        msgLabel.Text = msg
    End Sub
    ''' <summary>
    ''' Lays the link texts out from the right end; the tag of each is its index in webAddrs.
    ''' </summary>
    Public Sub setLinks(ByVal texts() As String)
        Dim i As Integer, right As Integer = Width
        For i = texts.Length - 1 To 0 Step -1
            Dim lnk As New LinkLabel
            lnk.AutoSize = True
            lnk.Font = myFont12
            lnk.Text = texts(i)
            lnk.Tag = i
            AddHandler lnk.LinkClicked, AddressOf link_click
            Controls.Add(lnk)
            right -= lnk.PreferredWidth
            lnk.Location = New Point(right, 0)
        Next
    End Sub
    Private Sub link_click(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
        System.Diagnostics.Process.Start(webAddrs(sender.Tag))
    End Sub
End Class
