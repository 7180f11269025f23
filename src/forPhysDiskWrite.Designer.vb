<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class forPhysDiskWrite
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.butOk = New System.Windows.Forms.Button()
        Me.butAbbrechen = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chbRemove2GBWarning = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'butOk
        '
        Me.butOk.Location = New System.Drawing.Point(104, 93)
        Me.butOk.Name = "butOk"
        Me.butOk.Size = New System.Drawing.Size(85, 27)
        Me.butOk.TabIndex = 1
        Me.butOk.Text = "&Ok"
        Me.butOk.UseVisualStyleBackColor = True
        '
        'butAbbrechen
        '
        Me.butAbbrechen.Location = New System.Drawing.Point(195, 93)
        Me.butAbbrechen.Name = "butAbbrechen"
        Me.butAbbrechen.Size = New System.Drawing.Size(85, 27)
        Me.butAbbrechen.TabIndex = 2
        Me.butAbbrechen.Text = "&Abbrechen"
        Me.butAbbrechen.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chbRemove2GBWarning)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(268, 75)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Optionen"
        '
        'chbRemove2GBWarning
        '
        Me.chbRemove2GBWarning.AutoSize = True
        Me.chbRemove2GBWarning.Location = New System.Drawing.Point(6, 19)
        Me.chbRemove2GBWarning.Name = "chbRemove2GBWarning"
        Me.chbRemove2GBWarning.Size = New System.Drawing.Size(203, 17)
        Me.chbRemove2GBWarning.TabIndex = 0
        Me.chbRemove2GBWarning.Text = "Remove 2GB restriction (WARNING!)"
        Me.chbRemove2GBWarning.UseVisualStyleBackColor = True
        '
        'forPhysDiskWrite
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 130)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.butAbbrechen)
        Me.Controls.Add(Me.butOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "forPhysDiskWrite"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PhysGUI"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butOk As System.Windows.Forms.Button
    Friend WithEvents butAbbrechen As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chbRemove2GBWarning As System.Windows.Forms.CheckBox
End Class
