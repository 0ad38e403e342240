' Program start: seeds Rnd, builds and shows the main form, then runs a message loop tied to no
' form, so closing a window does not end it.
Imports System.Drawing
Module main
    Public softName As String = "鸟语阅读器"
    Public vol As String = "2013.8.18"
    Public myFont12 As Font = New Font("宋体", 12)
    Public myFont14 As Font = New Font("宋体", 14)
    Public myPathMan As pathMan = New pathMan(TrimPath(Application.ExecutablePath))
    Public htmAddr As String = "http://www.birdsreader.example/BirdsLanguage/"
    <STAThread()>
    Sub Main()
        Randomize()   '此函数初始化随机数生成器
        loadMainForm()
        Application.Run()
    End Sub
End Module
