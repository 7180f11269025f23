Public Class PhysDiskWriteTests
    Inherits StandInMachine

    ''' <summary>
    ''' 4096 bytes cycle through 0 to 250, so a shifted or shortened copy fails the comparison.
    ''' </summary>
    Private ReadOnly moImage As Byte() = Enumerable.Range(0, 4096).Select(Function(llByte) CByte(llByte Mod 251)).ToArray()
    Private ReadOnly msImage As String = IO.Path.Combine(msFolder, "test.img")

    ''' <summary>
    ''' These finders give Nothing for every other form, so the timer waits until the dialog is
    ''' shown.
    ''' </summary>
    Private Shared ReadOnly moOk As Func(Of Form, Button) = Function(loForm) If(TypeOf loForm Is forPhysDiskWrite, DirectCast(loForm, forPhysDiskWrite).butOk, Nothing)
    Private Shared ReadOnly moAbbrechen As Func(Of Form, Button) = Function(loForm) If(TypeOf loForm Is forPhysDiskWrite, DirectCast(loForm, forPhysDiskWrite).butAbbrechen, Nothing)

    ''' <summary>Types the image's path into Mono's file dialog and picks its Open button.</summary>
    Private Function gfOpenImage(loForm As Form) As Button
        Dim loOpen As Button = gfMessageBoxButton("Open")(loForm)
        ' The path goes into the editable combo box only once the Open button is found; the click
        ' follows after this tick returns.
        If loOpen IsNot Nothing Then loForm.Controls.OfType(Of ComboBox)().First(Function(loBox) loBox.DropDownStyle = ComboBoxStyle.DropDown).Text = msImage
        Return loOpen
    End Function

    Public Sub New()
        goExePhysDiskWrite = New IO.FileInfo(gfSetFilename(gfApplication(enApplication.ExePath), "physdiskwrite.exe", "\"))
        IO.File.WriteAllBytes(msImage, moImage)
    End Sub

    ''' <summary>Opens the dialog as forStart hands it on, for the image and the given drive.</summary>
    Private Function gfShowDialog(lsDrive As String, lbRemove2GB As Boolean) As DialogResult
        Using loDialog As New forPhysDiskWrite
            loDialog.fsFullFileName = msImage
            loDialog.fsSelectedDrive = lsDrive
            loDialog.chbRemove2GBWarning.Checked = lbRemove2GB
            Return loDialog.ShowDialog()
        End Using
    End Function

    ''' <summary>Opens the dialog, clicks Ok and answers the confirmation with Yes, as a user would.</summary>
    Private Function gfWriteConfirmed(lsDrive As String, lbRemove2GB As Boolean) As DialogResult
        ' The finders are queued first because ShowDialog blocks until the dialog closes.
        gsClickInTurn(moOk, gfMessageBoxButton("Yes"))
        Return gfShowDialog(lsDrive, lbRemove2GB)
    End Function

    Private Function gfDiskFile(lsDrive As String) As String
        Return IO.Path.Combine(msFolder, "PHYSICALDRIVE" & lsDrive & ".disk")
    End Function

    ''' <summary>A tool that runs the given shell commands.</summary>
    Private Function gfTool(lsCommands As String) As IO.FileInfo
        Dim lsTool As String = IO.Path.Combine(msFolder, "tool-" & Guid.NewGuid().ToString("N"))
        IO.File.WriteAllText(lsTool, "#!/bin/sh" & vbLf & lsCommands & vbLf)
        ' The script runs only with its execute bit set. A fresh name for each tool keeps the
        ' scripts of one test apart.
        Process.Start("chmod", "+x " & lsTool).WaitForExit()
        Return New IO.FileInfo(lsTool)
    End Function

    <Fact>
    Public Sub CheckVersion_AcceptsTheToolBesideTheProgramAndRejectsAnotherVersion()
        Assert.True(gfCheckVersionPhysDiskWrite(goExePhysDiskWrite))
        Assert.False(gfCheckVersionPhysDiskWrite(gfTool("echo 'tool v0.5.2 ok'")))
        ' Lines after the version line do not keep the check from accepting it.
        Assert.True(gfCheckVersionPhysDiskWrite(gfTool("echo 'tool v0.5.3'; echo 'usage: tool -d N file'")))

        ' More output than a pipe holds.
        Dim loLongOutput As Task(Of Boolean) = Task.Run(Function() gfCheckVersionPhysDiskWrite(gfTool("echo 'tool v0.5.3 ok'; seq 100000")))
        Assert.True(loLongOutput.Wait(30000) AndAlso loLongOutput.Result)
    End Sub

    <Fact>
    Public Sub OkAndYes_WritesTheImageToTheDisk()
        Assert.Equal(DialogResult.OK, gfWriteConfirmed("\\.\PHYSICALDRIVE1", False))
        Assert.Equal(moImage, IO.File.ReadAllBytes(gfDiskFile("1")))

        ' Drive 10 shows that the whole number is passed on; with only its first digit, the write
        ' would go to PHYSICALDRIVE1.disk.
        gsDescribeDisks(csDisks & vbLf & "disk|\\.\PHYSICALDRIVE10|Tenth Disk|Removable Media|USB|1000000")
        Assert.Equal(DialogResult.OK, gfWriteConfirmed("\\.\PHYSICALDRIVE10", False))
        Assert.Equal(moImage, IO.File.ReadAllBytes(gfDiskFile("10")))
    End Sub

    <Fact>
    Public Sub ImageLadenOeffnen_WritesToTheSelectedDiskAndWithNoneSelectedToNone()
        ' A selection holds only once the list's window exists, and showing it reads the drives.
        Using loStart As New forStart
            loStart.Show()
            Application.DoEvents()
            Dim loOeffnen As ToolStripItem = DirectCast(loStart.livDrives.ContextMenuStrip.Items(0), ToolStripMenuItem).DropDownItems("öffnen")

            ' Item 0 is PHYSICALDRIVE1, the first disk of the description. After Yes, one more
            ' message box waits for OK.
            loStart.livDrives.Items(0).Selected = True
            gsClickInTurn(AddressOf gfOpenImage, moOk, gfMessageBoxButton("Yes"), gfMessageBoxButton("OK"))
            loOeffnen.PerformClick()
            Assert.Equal(moImage, IO.File.ReadAllBytes(gfDiskFile("1")))

            ' The file is removed so the check below sees only what the run without a selection
            ' writes.
            IO.File.Delete(gfDiskFile("1"))
            loStart.livDrives.SelectedItems.Clear()
            gsClickInTurn(AddressOf gfOpenImage, moOk, gfMessageBoxButton("OK"), moAbbrechen)
            loOeffnen.PerformClick()
            Assert.Empty(IO.Directory.GetFiles(msFolder, "*.disk"))
        End Using
    End Sub

    <Fact>
    Public Sub DiskOver2GB_IsWrittenOnlyWithTheOption()
        Assert.Equal(DialogResult.OK, gfWriteConfirmed("\\.\PHYSICALDRIVE0", False))
        Assert.False(IO.File.Exists(gfDiskFile("0")))

        Assert.Equal(DialogResult.OK, gfWriteConfirmed("\\.\PHYSICALDRIVE0", True))
        Assert.Equal(moImage, IO.File.ReadAllBytes(gfDiskFile("0")))
    End Sub

    <Fact>
    Public Sub DeviceIdWithoutDigit_WritesNothing()
        ' Without a digit after PHYSICALDRIVE, a message box waits for OK and Abbrechen then
        ' leaves the dialog with Cancel.
        gsClickInTurn(moOk, gfMessageBoxButton("OK"), moAbbrechen)
        Assert.Equal(DialogResult.Cancel, gfShowDialog("\\.\PHYSICALDRIVEX", False))
        Assert.Empty(IO.Directory.GetFiles(msFolder, "*.disk"))
    End Sub

End Class
