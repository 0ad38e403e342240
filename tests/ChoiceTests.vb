''' <summary>
''' The options of the choice panel (BLobj) and the view that OK opens.
''' </summary>
Public Class ChoiceTests
    <Fact>
    Sub humanToBirdIsChosenAtStart()
        ' modeAtStart was read by UI.run straight after loadMainForm, before any test could change
        ' the panel, so it holds the mode that was chosen when the program started.
        Assert.Equal(proMode.RtoN, modeAtStart)
        run(Sub()
                choose(LNG, LRG)
                ' choose first closes any open conversion and shows the panel, so this holds
                ' whatever an earlier test left open.
                Assert.True(RNG.isSelect And RtoNtxt.Visible)
                click(OKBT)
                Assert.Equal(proMode.RtoN, myProMode)
                Assert.False(selectLanguagePanel.Visible)
                Assert.True(RandNBar.Visible And workPanel.Visible And banCharBT.Visible)
                Assert.False(helpBT.Visible)
            End Sub)
    End Sub

    <Fact>
    Sub birdOnTheLeftLeavesOnlyHumanOnTheRight()
        run(Sub()
                choose(LRG, LNG)
                Assert.True(RRG.isSelect And RRG.Visible And NtoRtxt.Visible)
                ' BLobj never clears its own mark, so LRG losing its selection here shows that
                ' choosing one option clears the clashing ones.
                Assert.False(RNG.Visible Or RZG.Visible Or LRG.isSelect Or RtoNtxt.Visible)
                click(OKBT)
                Assert.Equal(proMode.NtoR, myProMode)
                Assert.True(helpBT.Visible)
                Assert.False(banCharBT.Visible)
            End Sub)
    End Sub

    <Fact>
    Sub gridOnTheRightDeselectsBird()
        run(Sub()
                choose(LRG, RZG)
                Assert.False(RNG.isSelect Or RtoNtxt.Visible)
                Assert.True(RtoZtxt.Visible)
                click(OKBT)
                Assert.Equal(proMode.RtoZ, myProMode)
                Assert.Equal(1, ZZZtextBox.Text.Length)
                Assert.True(borderCB.Checked And ZZZtextBox.Visible)
            End Sub)
    End Sub

    <Fact>
    Sub clickOnASelectedOptionChangesNothing()
        run(Sub()
                ' The second LRG click lands on an option that is already selected, so part_click
                ' ignores it; RZG.Controls(1) is its label box, added after the mark, and clicking
                ' it changes nothing either.
                choose(LRG, RZG, LRG)
                click(RZG.Controls(1))
                Assert.True(LRG.isSelect And RZG.isSelect)
                Assert.Equal(proMode.RtoZ, getProMode())
            End Sub)
    End Sub
End Class
