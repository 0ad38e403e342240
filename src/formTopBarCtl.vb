''' <summary>
''' A transparent strip put onto a borderless form at rec. While the left mouse button is held on
''' it, the form follows the mouse.
''' </summary>
Public Class formTopBarCtl
    Inherits Panel
    Dim form As Form
    Dim downPoint As Point
    Public Sub New(ByVal form As Form, ByVal rec As Rectangle)
        Me.form = form
        BackColor = Color.Transparent
        Bounds = rec
        form.Controls.Add(Me)
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then downPoint = e.Location
        MyBase.OnMouseDown(e)
    End Sub
    ''' <summary>
    ''' The strip moves with the form, so the mouse's offset from where it was pressed is the
    ''' distance still to travel.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            form.Location = New Point(form.Left + e.X - downPoint.X, form.Top + e.Y - downPoint.Y)
        End If
        MyBase.OnMouseMove(e)
    End Sub
End Class
