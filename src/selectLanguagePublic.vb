' Builds a selection panel on the main form with two left-hand option objects, three right-hand
' option objects, an OK button and three caption pictures stacked at one spot. The selection
' handlers keep the right column in step with the left choice: choosing LRG offers RNG and RZG,
' choosing LNG offers only RRG, and one caption picture is shown per choice. On OK the panel
' hides, getProMode turns the selection states into the shared myProMode, and the matching view
' routine runs. loadSelectLanguagePublic must run first, because every handler dereferences these
' module fields.
Imports System.Windows.Forms

Module selectLanguagePublic
    Public selectLanguagePanel As Panel
    Public LRG As BLobj 'Left Radio Button 图片 一般状态
    Public LNG As BLobj
    Public RRG As BLobj
    Public RNG As BLobj
    Public RZG As BLobj
    Public OKBT As UpDownBT '确定按钮
    Public RtoNtxt As PictureBox '右箭头Narmal
    Public NtoRtxt As PictureBox 'Narmal左箭头
    Public RtoZtxt As PictureBox '右箭头php
    ''' <summary>
    ''' Holds the result of the last OK click; stays proMode.null when no known left/right pair is
    ''' selected.
    ''' </summary>
    Public myProMode As proMode = proMode.null

    Public Enum proMode As Byte
        null
        RtoN
        NtoR
        RtoZ
    End Enum

    Public Sub loadSelectLanguagePublic()
        '创建panel
        selectLanguagePanel = New Panel
        With selectLanguagePanel

            ' Leaves a 40-pixel margin on each side: a 800x600 form gives a 720x510 panel at (40,
            ' 40).
            .Size = New Drawing.Size(myMainForm.Width - 80, myMainForm.Height - 90)
            .Location = New Drawing.Point(40, 40)
            .BackColor = Drawing.Color.FromArgb(225, 234, 205)
            AddHandler .VisibleChanged, AddressOf selectLanguagePanel_VisibleChanged:End With

        ' lx and ly place the left column and rx the right column; the second row sits 75 pixels
        ' lower.
        Dim lx, ly, rx As Integer
        lx = 70
        ly = 50
        rx = 314

        ' LRG starts selected, so the starting layout matches what LRG_selectChange sets up: RNG
        ' selected, RRG hidden, RtoNtxt shown.
        LRG = New BLobj(selectLanguagePanel, lx, ly, formPics(7).image, formPics(15).image, formPics(11).image, formPics(12).image, True)
        LRG.name = "LRH"
        LRG.setSelect(True, False)
        AddHandler LRG.selectChange, AddressOf LRG_selectChange

        ' RRG and RNG share the point (rx, 50); only visibility decides which one occupies that
        ' slot.
        RRG = New BLobj(selectLanguagePanel, rx, ly, formPics(7).image, formPics(15).image, formPics(11).image, formPics(12).image, False)
        RRG.name = "RRH"
        RRG.setVisible(False)
        AddHandler RRG.selectChange, AddressOf RRG_selectChange

        RNG = New BLobj(selectLanguagePanel, rx, ly, formPics(5).image, formPics(16).image, formPics(11).image, formPics(12).image, False)
        RNG.name = "RNY"
        RNG.setSelect(True, False)
        AddHandler RNG.selectChange, AddressOf RNG_selectChange

        ly += 75
        LNG = New BLobj(selectLanguagePanel, lx, ly, formPics(5).image, formPics(16).image, formPics(11).image, formPics(12).image, True)
        LNG.name = "LNY"
        AddHandler LNG.selectChange, AddressOf LNG_selectChange

        RZG = New BLobj(selectLanguagePanel, rx, ly, formPics(9).image, formPics(17).image, formPics(11).image, formPics(12).image, False)
        RZG.name = "RZZ"
        AddHandler RZG.selectChange, AddressOf RZG_selectChange


        ' Integer division centres the button: a 720-wide panel and a 120-wide image give (720 -
        ' 120) \ 2 = 300.
        lx = (selectLanguagePanel.Width - formPics(13).image.Width) \ 2
        OKBT = New UpDownBT(selectLanguagePanel, lx, 280, formPics(13).image, formPics(14).image, formPics(13).image)
        AddHandler OKBT.click, AddressOf OKBT_click


        ' All three caption pictures use this lx, which comes from the width of formPics(18)
        ' alone, and all sit at y 340.
        lx = (selectLanguagePanel.Width - formPics(18).image.Width) \ 2

        RtoNtxt = New PictureBox
        With RtoNtxt
            .SizeMode = PictureBoxSizeMode.AutoSize
            .Location = New Drawing.Point(lx, 340)

            .Image = formPics(18).image
        End With
        selectLanguagePanel.Controls.Add(RtoNtxt)


        NtoRtxt = New PictureBox
        With NtoRtxt
            .SizeMode = PictureBoxSizeMode.AutoSize
            .Location = New Drawing.Point(lx, 340)

            .Image = formPics(20).image
            .Visible = False
        End With
        selectLanguagePanel.Controls.Add(NtoRtxt)

        RtoZtxt = New PictureBox
        With RtoZtxt
            .SizeMode = PictureBoxSizeMode.AutoSize
            .Location = New Drawing.Point(lx, 340)

            .Image = formPics(19).image
            .Visible = False
        End With
        selectLanguagePanel.Controls.Add(RtoZtxt)


        ' The panel is added to the form only after all of its children are in place.
        myMainForm.Controls.Add(selectLanguagePanel)
    End Sub

    Public Sub selectLanguagePanel_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim myPanel As Panel = sender

        ' The prompt is set only when the panel is shown, not when it is hidden.
        If (myPanel.Visible = True) Then
            RunPublic.BottomBar.setMsg("请选择转换与被转换的类型。")
        End If

    End Sub


    Public Sub OKBT_click(ByVal sender As Object, ByVal e As EventArgs)
        ' The panel is hidden before the mode is read; for proMode.null no case matches, so
        ' nothing else happens.
        selectLanguagePanel.Visible = False

        myProMode = getProMode()

        Select Case myProMode
            Case proMode.RtoN
                viewRtoNpro()
            Case proMode.NtoR
                viewNtoRpro()
            Case proMode.RtoZ
                viewRtoZpro()
        End Select

    End Sub

    Public Sub LRG_selectChange(ByVal sender As BLobj, ByVal s As Boolean)
        ' Only a change to selected is acted on; the handler deselects LNG itself, so the left
        ' pair stays mutually exclusive.
        If (s = True) Then
            LNG.setSelect(False, False)
            RRG.setSelect(False, False)
            RRG.setVisible(False)
            RNG.setSelect(True, False)
            RNG.setVisible(True)
            RZG.setSelect(False, False)
            RZG.setVisible(True)

            RtoNtxt.Visible = True
            RtoZtxt.Visible = False
            NtoRtxt.Visible = False

        End If
    End Sub
    Public Sub LNG_selectChange(ByVal sender As BLobj, ByVal s As Boolean)
        ' This mirrors LRG_selectChange: only RRG is offered on the right and it is preselected.
        If (s = True) Then
            LRG.setSelect(False, False)
            RRG.setSelect(True, False)
            RRG.setVisible(True)
            RNG.setSelect(False, False)
            RNG.setVisible(False)
            RZG.setSelect(False, False)
            RZG.setVisible(False)
            RtoNtxt.Visible = False
            RtoZtxt.Visible = False
            NtoRtxt.Visible = True
        End If
    End Sub
    Public Sub RRG_selectChange(ByVal sender As BLobj, ByVal s As Boolean)

    End Sub
    Public Sub RNG_selectChange(ByVal sender As BLobj, ByVal s As Boolean)
        ' This runs whatever the value of s, so RNG and RZG behave as one exclusive pair.
        RZG.setSelect(False, False)
        RtoNtxt.Visible = True
        RtoZtxt.Visible = False
        NtoRtxt.Visible = False
    End Sub
    Public Sub RZG_selectChange(ByVal sender As BLobj, ByVal s As Boolean)
        ' This mirrors RNG_selectChange: it clears RNG and shows the RtoZ caption.
        RNG.setSelect(False, False)
        RtoNtxt.Visible = False
        RtoZtxt.Visible = True
        NtoRtxt.Visible = False
    End Sub

    Public Function getProMode() As proMode
        ' LRG is checked first, then RNG before RZG. For example, LRG and RZG selected gives RtoZ;
        ' no matching pair falls through to proMode.null.
        If (LRG.isSelect = True) Then
            If (RNG.isSelect = True) Then
                Return proMode.RtoN
            End If

            If (RZG.isSelect = True) Then
                Return proMode.RtoZ
            End If
        End If
        If (LNG.isSelect = True) Then
            If (RRG.isSelect = True) Then
                Return proMode.NtoR
            End If
        End If
        Return proMode.null
    End Function


End Module
