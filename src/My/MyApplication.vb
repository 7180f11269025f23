' At startup, looks for physdiskwrite.exe in the application's own directory. The program ends
' with a critical message box if the file is missing or fails the version check.
Option Strict On

Namespace My
Partial Friend Class MyApplication

    Private Sub MyApplication_Startup(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
        ' With On Error Resume Next, a failing statement is skipped and startup continues with the
        ' next line.
        On Error Resume Next
        goExePhysDiskWrite = New IO.FileInfo(gfSetFilename(gfApplication(enApplication.ExePath), "physdiskwrite.exe", "\"))

        If goExePhysDiskWrite.Exists = False Then
            MsgBox("Bitte Version v0.5.3 von physdiskwrite.exe besorgen und ins Verzeichnis '" & gfApplication(enApplication.ExePath) & "' kopieren!", MsgBoxStyle.Critical, gfApplication(enApplication.Title))
            End
            Exit Sub
        End If

        ' The version check runs only after the file is known to exist, and either failure ends
        ' the application.
        If gfCheckVersionPhysDiskWrite(goExePhysDiskWrite) = False Then
            MsgBox("Bitte Version v0.5.3 von physdiskwrite.exe besorgen!", MsgBoxStyle.Critical, gfApplication(enApplication.Title))
            End
            Exit Sub
        End If
    End Sub
End Class
End Namespace
