''' <summary>
''' The window, its buttons and the strip that moves it (UpDownBT, formTopBarCtl).
''' </summary>
Public Class StartTests
    <Fact>
    Sub startShowsTheWindowWithTheChoicePanel()
        run(Sub()
                Assert.Same(formPics(0).image, myMainForm.BackgroundImage)
                Assert.Equal(New Size(600, 480), myMainForm.Size)
                Assert.Equal(32, myMainForm.Icon.Width)
                Assert.Same(myMainForm, minBT.Parent)
                Assert.Same(myMainForm, closeBT.Parent)
                Assert.Equal(New Size(19, 19), closeBT.Size)
                Assert.True(panelAtStart)
                Assert.Equal("请选择转换与被转换的类型。", barAtStart)
            End Sub)
    End Sub

    <Fact>
    Sub dragOnTheTopStripMovesTheWindow()
        run(Sub()
                Dim start As Point = myMainForm.Location
                raise(topBar, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 5, 0))
                raise(topBar, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 40, 25, 0))
                Assert.Equal(New Point(start.X + 30, start.Y + 20), myMainForm.Location)
                raise(topBar, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 90, 90, 0))
                Assert.Equal(New Point(start.X + 30, start.Y + 20), myMainForm.Location)
            End Sub)
    End Sub

    <Fact>
    Sub buttonsShowTheirImagesAndMinimise()
        run(Sub()
                raise(closeBT, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 3, 3, 0))
                Assert.Same(formPics(4).image, closeBT.Image)
                raise(closeBT, "OnMouseLeave", EventArgs.Empty)
                Assert.Same(formPics(3).image, closeBT.Image)
                click(minBT)
                ' With no window manager under Xvfb, Mono reads the state back as Normal, so the state
                ' that the form was given is read from its field.
                Assert.Equal(FormWindowState.Minimized, GetType(Form).GetField("window_state", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(myMainForm))
                myMainForm.WindowState = FormWindowState.Normal
            End Sub)
    End Sub

    ''' <summary>
    ''' Yes runs End, which would end the test run, so only No is given.
    ''' </summary>
    <Fact>
    Sub closeAsksFirst()
        Assert.Equal({"你确定要关闭鸟语？"}, answering(Sub() click(closeBT), "No"))
        run(Sub() Assert.True(myMainForm.Visible))
    End Sub
End Class
