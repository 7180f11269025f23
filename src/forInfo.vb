Imports System.Reflection
Imports System.Windows.Forms

Public NotInheritable Class forInfo

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        On Error Resume Next
        Me.Close()
    End Sub

    Private Sub forInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If any assignment below fails, it is skipped and the rest of the dialog is still filled.
        On Error Resume Next
        Dim sTitle As String = ""
        Dim sInfoText As String = ""
        If My.Application.Info.Title <> "" Then
            sTitle = My.Application.Info.Title
        Else
            sTitle = IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("Info {0}", sTitle)
        Me.LabelProductName.Text = My.Application.Info.ProductName
        Me.LabelVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        ' The description is a credits line, a blank line and a contact line, joined with
        ' newlines.
        sInfoText = ""
        sInfoText &= "GUI für physdiskwrite von Hans Beispiel, http://diskwrite.example/" & ControlChars.NewLine
        sInfoText &= ControlChars.NewLine
        sInfoText &= "Fragen und Anregungen zu PhysGUI bitte an: max.muster@mail.example"
        Me.TextBoxDescription.Text = sInfoText

        ' Resets the mouse pointer to the default through the shared helper once the dialog is
        ' filled.
        Call gsSetCursor(Cursors.Default)

    End Sub

End Class
