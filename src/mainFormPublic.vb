' Builds the borderless 600×480 main window from the images in BirdsLanguage.pp. It adds a top bar
' control and minimize and close buttons, then runs the run and language-selection setup before
' showing the window.
Imports System.Drawing
Imports System.Windows.Forms
Module mainFormPublic
    Public myMainForm As Form
    Public formPics() As imagePic
    Public topBar As formTopBarCtl
    Public minBT, closeBT As UpDownBT
    Public Sub loadMainForm()
        ' readPicFile returns Nothing for a missing file or a wrong password, and formPics(0) then
        ' fails. The pack must hold at least five images: 0 for the background, 1–2 for minimize
        ' and 3–4 for close.
        formPics = readPicFile(myPathMan.getExePath() & "BirdsLanguage.pp", "BirdsLanguage")
        myMainForm = New Form()
        With myMainForm
            .Text = softName
            .Size = New Size(600, 480)
            .FormBorderStyle = FormBorderStyle.None
            .BackgroundImage = formPics(0).image
            .StartPosition = FormStartPosition.CenterScreen
            .Icon = New System.Drawing.Icon(myPathMan.getExePath() & "data.dll")
        End With
        topBar = New formTopBarCtl(myMainForm, New Rectangle(50, 0, 500, 20))
        minBT = New UpDownBT(myMainForm, 554, 1, formPics(1).image, formPics(2).image, formPics(1).image)
        AddHandler minBT.click, AddressOf minBT_click
        closeBT = New UpDownBT(myMainForm, 573, 1, formPics(3).image, formPics(4).image, formPics(3).image)
        AddHandler closeBT.click, AddressOf closeBT_click

        loadRunPublic()
        loadSelectLanguagePublic()
        myMainForm.Show()
    End Sub
    Public Sub minBT_click(ByVal sender As Object, ByVal e As System.EventArgs)
        myMainForm.WindowState = FormWindowState.Minimized
    End Sub
    Public Sub closeBT_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim myChoose As MsgBoxResult
        myChoose = MsgBox("你确定要关闭鸟语？", MsgBoxStyle.YesNo)
        ' End stops the program at once without closing events, which also ends the formless
        ' message loop started in Main.
        If myChoose = MsgBoxResult.Yes Then
            End
        End If
    End Sub
End Module
