''' <summary>
''' Exercises forStart's Info and Ende menu items: the info box's texts come from the assembly, and
''' Ende closes the window.
''' </summary>
Public Class ProgramTests
    Inherits StandInMachine

    <Fact>
    Public Sub HilfeInfo_ShowsTheAssemblyInformationAndDescription()
        Using loStart As New forStart
            ' This is queued before the click, since the click returns only once the info box is
            ' closed by its OK button.
            gsClickInTurn(Function(loForm) If(TypeOf loForm Is forInfo, DirectCast(loForm, forInfo).OKButton, Nothing))
            loStart.tmiInfo.PerformClick()

            ' The default instance from My.Forms is the one the menu item showed; Using disposes
            ' it after the checks.
            Using loInfo As forInfo = Global.PhysGUI.My.MyProject.Forms.forInfo
                Assert.Equal("Info PhysGUI", loInfo.Text)
                Assert.Equal("PhysGUI", loInfo.LabelProductName.Text)
                Assert.Equal("Version 1.0.0.0", loInfo.LabelVersion.Text)
                Assert.Equal("Copyright © 2009 by Max Muster <max.muster@mail.example>", loInfo.LabelCopyright.Text)
                Assert.Equal("GUI für physdiskwrite von Hans Beispiel, http://diskwrite.example/" & vbCrLf & vbCrLf &
                             "Fragen und Anregungen zu PhysGUI bitte an: max.muster@mail.example", loInfo.TextBoxDescription.Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DateiEnde_ClosesTheMainWindow()
        Using loStart As New forStart
            loStart.Show()
            loStart.tmiEnde.PerformClick()
            ' Closing a shown form disposes it, so IsDisposed shows the window was closed.
            Assert.True(loStart.IsDisposed)
        End Using
    End Sub

End Class
