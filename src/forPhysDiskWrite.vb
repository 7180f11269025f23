''' <summary>
''' Dialog that writes an image file to a physical disk by running an external command-line tool
''' after the user confirms. The caller sets fsFullFileName and fsSelectedDrive before showing it.
''' The OK handler takes the drive number from the drive name, builds the command line and waits for
''' the tool to finish. The dialog then closes with OK, or with Cancel from the cancel button.
''' </summary>
Public Class forPhysDiskWrite
    '>>> Variablen
    Public fsFullFileName As String = ""
    Public fsSelectedDrive As String = ""
    '<<< Variablen
    Private Sub butOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOk.Click
        ' Errors, including a failing Shell call, are skipped, so the dialog can still close with
        ' OK.
        On Error Resume Next
        Dim sDriveNumber As String = ""
        Dim sRemove2GBFlag As String = ""

        ' The digits at the end of the drive name are passed as the drive number, e.g. "Disk 3"
        ' gives 3 and "Disk 12" gives 12.
        sDriveNumber = Mid(fsSelectedDrive, Len(fsSelectedDrive.TrimEnd("0123456789".ToCharArray())) + 1)

        ' A drive name without trailing digits leaves sDriveNumber empty, so the write stops here.
        If Not IsNumeric(sDriveNumber) Then
            MsgBox("Fehler beim bestimmen der ID! Image wurde nicht geladen", MsgBoxStyle.Exclamation, gfApplication(enApplication.Title))
            Exit Sub
        End If
        If chbRemove2GBWarning.Checked Then
            sRemove2GBFlag = "-u "
        End If

        If MsgBox("WARNUNG:" & vbNewLine & "Möchten Sie die Disk '" & fsSelectedDrive & "' wirklich überschreiben? Wichtig: Dieser Schritt kann NICHT Rückgängig gemacht werden!", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, gfApplication(enApplication.Title)) = MsgBoxResult.Yes Then
            Call gsSetCursor(Cursors.WaitCursor)

            ' physdiskwrite [-u] [-y] -d drive-number = file-name

            Shell(goExePhysDiskWrite.FullName & " " & sRemove2GBFlag & "-d " & sDriveNumber & " " & Chr(34) & fsFullFileName & Chr(34), AppWinStyle.NormalFocus, True)

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub butAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAbbrechen.Click
        On Error Resume Next

        Call gsSetCursor(Cursors.WaitCursor)

        ' The caller tells Cancel from OK by this result.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
