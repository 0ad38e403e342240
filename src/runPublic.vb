' Builds and drives a text-conversion screen with three modes (RtoN, NtoR, RtoZ), using
' module-level controls shared by every routine here. loadRunPublic must run first: it creates the
' top bar and work panel hidden, loads a data file into RHandNY, and starts a background thread.
' The view* routines then reconfigure the shared bar and text boxes for one mode. makeBT_click
' branches on myProMode and calls the matching run* routine. That routine validates the input,
' calls an engine wrapper, and on success shows the result in downTextBox and reveals the copy
' button. closePro hides everything and resets the mode.
Imports System.Threading

Module RunPublic

    ''' <summary>
    ''' The top bar holding the mode, key and action controls; it stays hidden until a view* routine
    ''' shows it.
    ''' </summary>
    Public RandNBar As Panel
    Public LeftIcon As PictureBox
    Public makeBT As UpDownBT
    Public rightIcon As PictureBox
    Public keyTextBox As TextBox
    Public helpBT As UpDownBT
    Public banCharBT As UpDownBT
    Public closeProBT As UpDownBT
    Public ZZZtextBox As TextBox
    Public borderCB As CheckBox
    Public reZZZBT As UpDownBT

    Public workPanel As Panel
    Public upTextBox As BLtextBox
    Public downTextBox As BLtextBox
    Public BottomBar As linkBar
    Public clearTextBT As UpDownBT
    Public copyTextBT As UpDownBT

    ''' <summary>
    ''' Conversion engines created in loadRunPublic; the RtoN, NtoR and RtoZ wrappers delegate to
    ''' them, and their error events are routed to message boxes.
    ''' </summary>
    Public myRHandNY As RHandNY
    Public myRHandZZ As RHandZZ
    Public mySelectChar As BLselectChar

    Public readWeb_T As Thread

    ''' <summary>
    ''' Nothing means no characters are banned; otherwise it holds up to 8 distinct characters
    ''' accepted by banCharBT_click, and every RtoN call passes it to the engine.
    ''' </summary>
    Public banChars() As Char

    ''' <summary>
    ''' Every other routine dereferences these fields, so this must run once before any view*
    ''' routine or handler can fire.
    ''' </summary>
    Public Sub loadRunPublic()
        RandNBar = New Panel
        With RandNBar
            .Size = New System.Drawing.Size(503, 38)
            .Location = New System.Drawing.Point(49, 28)
            .BackgroundImage = formPics(21).image
            .Visible = False

        End With
        LeftIcon = New PictureBox
        With LeftIcon
            .SizeMode = PictureBoxSizeMode.AutoSize
            .Image = formPics(24).image
            .Location = New Point(15, 5)
        End With
        RandNBar.Controls.Add(LeftIcon)

        makeBT = New UpDownBT(RandNBar, 56, 9, formPics(28).image, formPics(29).image, formPics(28).image)
        AddHandler makeBT.click, AddressOf makeBT_click

        rightIcon = New PictureBox
        With rightIcon
            .SizeMode = PictureBoxSizeMode.AutoSize
            .Image = formPics(23).image
            .Location = New Point(94, 5)
        End With
        RandNBar.Controls.Add(rightIcon)

        keyTextBox = New TextBox
        With keyTextBox
            .Font = myFont14
            .Size = New System.Drawing.Size(236, 23)
            .Location = New System.Drawing.Point(197, 7)
            .BorderStyle = BorderStyle.FixedSingle
            .ImeMode = ImeMode.On
            ' The key box shares the input box's TextChanged handler, so editing the key also
            ' hides any shown result.
            AddHandler .TextChanged, AddressOf upTextBox_TextChanged
        End With
        RandNBar.Controls.Add(keyTextBox)

        ZZZtextBox = New TextBox
        With ZZZtextBox
            .Font = myFont14
            .Size = New System.Drawing.Size(41, 23)
            .Location = New System.Drawing.Point(214, 7)
            .BorderStyle = BorderStyle.FixedSingle
            .ImeMode = ImeMode.On
            ' ZZZtextBox, reZZZBT and borderCB start hidden; only viewRtoZpro shows them.
            .Visible = False
            AddHandler .TextChanged, AddressOf ZZZtextBox_TextChanged
        End With
        RandNBar.Controls.Add(ZZZtextBox)

        reZZZBT = New UpDownBT(RandNBar, 267, 8, formPics(36).image, formPics(37).image, formPics(36).image)
        AddHandler reZZZBT.click, AddressOf reZZZBT_click
        reZZZBT.Visible = False

        borderCB = New CheckBox
        With borderCB
            .Size = New System.Drawing.Size(14, 14)
            .Location = New System.Drawing.Point(330, 12)
            .Text = ""
            .Checked = True
            .Visible = False
        End With
        RandNBar.Controls.Add(borderCB)

        helpBT = New UpDownBT(RandNBar, 440, 8, formPics(32).image, formPics(33).image, formPics(32).image)
        AddHandler helpBT.click, AddressOf helpBT_click

        ' banCharBT sits at the same position as helpBT; each view shows at most one of the two,
        ' so they never overlap visibly.
        banCharBT = New UpDownBT(RandNBar, 440, 8, formPics(43).image, formPics(44).image, formPics(43).image)
        AddHandler banCharBT.click, AddressOf banCharBT_click

        closeProBT = New UpDownBT(RandNBar, 480, 1, formPics(30).image, formPics(31).image, formPics(30).image)
        AddHandler closeProBT.click, AddressOf closeProBT_click

        workPanel = New Panel
        With workPanel
            .Size = New System.Drawing.Size(594, 369)
            .Location = New System.Drawing.Point(3, 74)
            .BackColor = System.Drawing.Color.FromArgb(225, 234, 205)
            .Visible = False
        End With

        Dim max As Integer = 33

        upTextBox = New BLtextBox(workPanel, formPics(38).image, formPics(39).image, max, 0)
        AddHandler upTextBox.textBox.TextChanged, AddressOf upTextBox_TextChanged
        upTextBox.hide()

        clearTextBT = New UpDownBT(workPanel, 560, 138, formPics(41).image, formPics(42).image, formPics(41).image)
        AddHandler clearTextBT.click, AddressOf clearTextBT_click

        downTextBox = New BLtextBox(workPanel, formPics(38).image, formPics(39).image, max, 187)
        With downTextBox
            ' Output is read-only. In WinForms a read-only TextBox gets a grey background by
            ' default, so the colour is reset to white.
            .textBox.ReadOnly = True
            .textBox.BackColor = System.Drawing.Color.White
            .hide()
        End With

        copyTextBT = New UpDownBT(workPanel, 560, 325, formPics(34).image, formPics(35).image, formPics(34).image)
        AddHandler copyTextBT.click, AddressOf copyTextBT_click

        myMainForm.Controls.Add(RandNBar)
        myMainForm.Controls.Add(workPanel)

        'Bottom Bar
        BottomBar = New linkBar(myMainForm, myMainForm.Width - 16, 18, 8, myMainForm.Height - 21)

        '-----------------------
        Dim bys()() As Byte
        ' If the data file cannot be read, or reading returns Nothing, End terminates the whole
        ' program, because RHandNY cannot be built without these bytes.
        Try
            bys = readBytessFile(myPathMan.getExePath() + "BirdsLanguage.dll")
        Catch ex As Exception
            End
        End Try
        If bys Is Nothing = True Then End

        myRHandNY = New RHandNY(bys)
        AddHandler myRHandNY.NtoRerr, AddressOf myRHandNY_NtoRerr
        AddHandler myRHandNY.RtoNerr, AddressOf myRHandNY_RtoNerr

        myRHandZZ = New RHandZZ
        AddHandler myRHandZZ.RtoZerr, AddressOf myRHandZZ_RtoZerr

        mySelectChar = New BLselectChar

        ' The thread is started last, after every control and engine exists.
        readWeb_T = New Threading.Thread(New ThreadStart(AddressOf getPop))
        readWeb_T.Start()

    End Sub

    ''' <summary>
    ''' Keeps only the last character typed; for example "ab" becomes "b". Assigning Text raises
    ''' this event again, but the length is then 1, so it stops there.
    ''' </summary>
    Public Sub ZZZtextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tb As TextBox = CType(sender, TextBox)
        If tb.Text.Length > 1 Then tb.Text = tb.Text(tb.Text.Length - 1)
    End Sub

    ''' <summary>
    ''' Handles both upTextBox and keyTextBox. Any edit hides the previous result and the copy
    ''' button and restores the mode's normal right icon, so a stale result cannot be copied.
    ''' </summary>
    Public Sub upTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        downTextBox.show(False)

        copyTextBT.Visible = False

        Select Case myProMode
            Case proMode.RtoN
                rightIcon.Image = formPics(23).image
            Case proMode.NtoR
                rightIcon.Image = formPics(25).image
            Case proMode.RtoZ
                rightIcon.Image = formPics(27).image
        End Select
    End Sub

    ''' <summary>
    ''' Setting the mode to Null makes the Select Case blocks in makeBT_click, copyTextBT_click and
    ''' upTextBox_TextChanged match nothing.
    ''' </summary>
    Public Sub closePro()
        RandNBar.Visible = False
        workPanel.Visible = False

        myProMode = proMode.Null
    End Sub

#Region "人话转鸟话"


    Public Sub myRHandNY_RtoNerr(ByVal sender As RHandNY, ByVal err As String)
        MsgBox(err)
    End Sub

    ''' <summary>
    ''' Shows banCharBT and hides helpBT, because banned characters only affect this direction.
    ''' </summary>
    Public Sub viewRtoNpro()
        RandNBar.BackgroundImage = formPics(21).image
        LeftIcon.Image = formPics(24).image
        rightIcon.Image = formPics(23).image

        helpBT.Visible = False
        banCharBT.Visible = True

        keyTextBox.Text = ""
        keyTextBox.Visible = True
        ZZZtextBox.Visible = False
        borderCB.Visible = False
        reZZZBT.Visible = False
        RandNBar.Visible = True


        upTextBox.textBox.Text = ""
        upTextBox.show()

        downTextBox.textBox.Text = ""
        downTextBox.show(False)


        copyTextBT.Visible = False

        workPanel.Visible = True

    End Sub


    ''' <summary>
    ''' Converts the text and then converts the result back with the same key, and shows the output
    ''' only if this round trip reproduces the trimmed input.
    ''' </summary>
    Public Sub runRtoN(ByVal R As String, ByVal K As String)

        Dim RT As String = myTrim(R)

        ' The length check uses the trimmed text, so "  abcdefg  " (7 characters after trimming)
        ' is rejected.
        If RT.Length < 8 Then
            MsgBox("人话内容不能少于8个字。")
            Exit Sub
        End If

        Dim N As String = RtoN(R, K)
        ' An empty result is treated as failure, and nothing further is shown here.
        If N = "" Then Exit Sub

        Dim RR As String = NtoR(N, K)
        If RR = "" Then Exit Sub

        ' The original untrimmed R was converted, but the round trip is compared with the trimmed
        ' RT; any difference aborts with a message instead of showing the output.
        If RR <> RT Then
            MsgBox("未知错误，转换失败，如果尝试多次失败,建议通过电子邮箱提交错误文字给我们用于完善软件，谢谢。")
            Exit Sub
        End If

        '**********成功***********

        downTextBox.textBox.Text = N
        downTextBox.show()
        copyTextBT.Visible = True
        rightIcon.Image = formPics(22).image
    End Sub

    ''' <summary>
    ''' banChars may be Nothing here, meaning no restriction was set.
    ''' </summary>
    Public Function RtoN(ByVal R As String, ByVal K As String) As String
        Return myRHandNY.RtoN(R, K, banChars)
    End Function

#End Region

#Region "鸟话转人话"

    Public Sub myRHandNY_NtoRerr(ByVal sender As RHandNY, ByVal err As String)
        MsgBox(err)
    End Sub

    Public Sub viewNtoRpro()

        RandNBar.BackgroundImage = formPics(21).image
        LeftIcon.Image = formPics(22).image
        rightIcon.Image = formPics(25).image

        keyTextBox.Text = ""
        keyTextBox.Visible = True

        helpBT.Visible = True
        banCharBT.Visible = False

        ZZZtextBox.Visible = False
        borderCB.Visible = False
        reZZZBT.Visible = False

        RandNBar.Visible = True

        upTextBox.textBox.Text = ""
        upTextBox.show()

        downTextBox.textBox.Text = ""
        downTextBox.show(False)

        copyTextBT.Visible = False

        workPanel.Visible = True

    End Sub

    ''' <summary>
    ''' Unlike runRtoN, there is no round-trip check, and the untrimmed N is passed; the trim only
    ''' guards against blank input.
    ''' </summary>
    Public Sub runNtoR(ByVal N As String, ByVal K As String)

        Dim RR As String = myTrim(N)
        If RR = "" Then
            MsgBox("鸟语内容不能为空。")
            Exit Sub
        End If

        Dim R As String = NtoR(N, K)
        If R = "" Then Exit Sub


        '**********成功***********

        downTextBox.textBox.Text = R
        downTextBox.show()
        copyTextBT.Visible = True
        rightIcon.Image = formPics(24).image

    End Sub

    Public Function NtoR(ByVal N As String, ByVal K As String) As String
        Return myRHandNY.NtoR(N, K)
    End Function

#End Region

#Region "人话转字阵"

    ''' <summary>
    ''' Hides the key box because this mode takes a single fill character instead of a key; a random
    ''' character is preloaded into ZZZtextBox.
    ''' </summary>
    Public Sub viewRtoZpro()
        RandNBar.BackgroundImage = formPics(40).image
        LeftIcon.Image = formPics(24).image
        rightIcon.Image = formPics(27).image

        keyTextBox.Visible = False

        ZZZtextBox.Text = mySelectChar.getRndChar
        ZZZtextBox.Visible = True
        borderCB.Visible = True
        reZZZBT.Visible = True
        RandNBar.Visible = True

        upTextBox.textBox.Text = ""
        upTextBox.show()

        downTextBox.textBox.Text = ""
        downTextBox.show(False)


        copyTextBT.Visible = False

        workPanel.Visible = True

    End Sub



    ''' <summary>
    ''' Unlike runRtoN, the trimmed text RR is what gets converted.
    ''' </summary>
    Public Sub runRtoZ(ByVal R As String, ByVal ZZZ As Char, ByVal bc As Char)

        Dim RR As String = myTrim(R)
        If RR = "" Then
            MsgBox("人话内容不能为空。")
            Exit Sub
        End If

        Dim Z As String = RtoZ(RR, ZZZ, bc)
        If Z = "" Then Exit Sub

        '**********成功***********

        downTextBox.textBox.Text = Z
        downTextBox.show()
        copyTextBT.Visible = True

        rightIcon.Image = formPics(26).image
    End Sub

    Public Function RtoZ(ByVal R As String, ByVal ZZZ As Char, ByVal bc As Char) As String
        Return myRHandZZ.RtoZ(R, ZZZ, bc)
    End Function


#End Region

    Public Sub myRHandZZ_RtoZerr(ByVal sender As RHandZZ, ByVal err As String)
        MsgBox(err)
    End Sub

    ''' <summary>
    ''' Replaces the fill character with a new random one from mySelectChar.
    ''' </summary>
    Public Sub reZZZBT_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ZZZtextBox.Text = mySelectChar.getRndChar
    End Sub

    Public Sub clearTextBT_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        upTextBox.textBox.Text = ""
    End Sub

    ''' <summary>
    ''' Passing True to SetDataObject keeps the text on the clipboard after the program exits; the
    ''' status message names the kind of text copied for the current mode.
    ''' </summary>
    Public Sub copyTextBT_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim T As String = downTextBox.textBox.Text
        Dim da As DataObject = New DataObject(DataFormats.UnicodeText, T)

        Clipboard.SetDataObject(da, True)

        Select Case myProMode
            Case proMode.RtoN
                BottomBar.setMsg("复制鸟语到剪贴板已完成。")
            Case proMode.NtoR
                BottomBar.setMsg("复制人话到剪贴板已完成。")
            Case proMode.RtoZ
                BottomBar.setMsg("复制字阵到剪贴板已完成。")
        End Select

    End Sub

    ''' <summary>
    ''' Reads the shared text boxes and branches on myProMode; when the mode is Null nothing
    ''' happens.
    ''' </summary>
    Public Sub makeBT_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Select Case myProMode
            Case proMode.RtoN
                runRtoN(upTextBox.textBox.Text, keyTextBox.Text)
            Case proMode.NtoR
                runNtoR(upTextBox.textBox.Text, keyTextBox.Text)
            Case proMode.RtoZ
                Dim ZZZ_S As String = ZZZtextBox.Text

                ' ZZZtextBox_TextChanged limits the box to at most one character, so only the
                ' empty case needs checking.
                If ZZZ_S.Length = 0 Then
                    MsgBox("请输入衬托字。")
                    Exit Sub
                End If

                ' When the border box is unchecked, bc keeps the default Char value; when checked,
                ' the border uses the same character as the fill.
                Dim bc As Char
                If borderCB.Checked = True Then
                    bc = ZZZ_S(0)
                End If

                runRtoZ(upTextBox.textBox.Text, ZZZ_S(0), bc)
        End Select
    End Sub

    Public Sub helpBT_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        System.Diagnostics.Process.Start(htmAddr)
    End Sub

    ''' <summary>
    ''' Loops on InputBox until the input is accepted, cleared or abandoned. Each rejected entry
    ''' re-prompts with the bad text prefilled, and GoTo Jump restarts validation on the new text.
    ''' </summary>
    Public Sub banCharBT_click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Const tip As String = "禁止出现的字符最多可设置8个，设置后这些字符将不会出现在转换的文字里，字符""，"" 与空格除外。不使用禁现字符请输入一个空格字符。"
        Const dlgTitle As String = "禁止出现字符"

        Dim input As String

        ' Prefills the dialog with the current ban list when one exists.
        If banChars Is Nothing = True Then
            input = InputBox(tip, dlgTitle)
        Else
            input = InputBox(tip, dlgTitle, New String(banChars))
        End If


        Dim i, j As Integer
        While True
            ' An empty string, which InputBox also returns on Cancel, leaves banChars unchanged.
            If input.Length = 0 Then Exit While

            ' A single space clears the list; the status message appears only if a list was
            ' actually set.
            If input.Length = 1 And input(0) = " " Then
                If banChars Is Nothing = False Then
                    banChars = Nothing
                    BottomBar.setMsg("禁止出现字符设置已取消")
                End If

                Exit While
            End If

            ' Over 8 characters is rejected, for example a 9-character entry, and the user is
            ' prompted again with it.
            If input.Length > 8 Then
                input = InputBox("设置失败！字符最多只能设置8个。", dlgTitle, input)
                Continue While
            End If

            '检查非法和重复
            For i = 0 To input.Length - 1
                Dim c As Char = input(i)
                ' Spaces and both the full-width and ASCII commas are refused as ban characters.
                If c = " " OrElse c = "，" OrElse c = "," Then
                    input = InputBox("设置失败！字符""" + input(i) + """无效，请不要使用该字符。", dlgTitle, input)
                    GoTo Jump

                End If

                For j = 0 To input.Length - 1
                    ' Compares every pair, which is cheap for at most 8 characters. For example,
                    ' in "abca" the character at index 0 matches the one at index 3, so it is
                    ' rejected as a duplicate.
                    If input(i) = input(j) And i <> j Then
                        Dim ch As Char = input(i)
                        input = InputBox("设置失败！字符""" + ch + """重复，请不要使用重复字符。", dlgTitle, input)
                        GoTo Jump

                    End If
                Next
            Next


            '输入检测通过

            banChars = input

            BottomBar.setMsg("已设置禁止出现字符：" + New String(banChars))

            Exit While

Jump:
        End While
    End Sub


    ''' <summary>
    ''' Asks for confirmation and does nothing on Cancel. Otherwise it closes the current mode and
    ''' returns to the selection panel.
    ''' </summary>
    Public Sub closeProBT_click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim MsgR As MsgBoxResult = MsgBox("确定要关闭当前的转换吗？", MsgBoxStyle.OkCancel)
        If MsgR = MsgBoxResult.Cancel Then Exit Sub

        closePro()
        selectLanguagePanel.Show()

    End Sub


End Module
