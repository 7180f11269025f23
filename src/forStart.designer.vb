<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class forStart
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(forStart))
        Me.mesMainMenu = New System.Windows.Forms.MenuStrip()
        Me.tmiDatei = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmiEnde = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmiHilfe = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmiInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.tosMainToolstrip = New System.Windows.Forms.ToolStrip()
        Me.tsbAktualisieren = New System.Windows.Forms.ToolStripButton()
        Me.imlImages = New System.Windows.Forms.ImageList(Me.components)
        Me.stsStatus = New System.Windows.Forms.StatusStrip()
        Me.tosProgress = New System.Windows.Forms.ToolStripProgressBar()
        Me.livDrives = New System.Windows.Forms.ListView()
        Me.ofdDialog = New System.Windows.Forms.OpenFileDialog()
        Me.mesMainMenu.SuspendLayout()
        Me.tosMainToolstrip.SuspendLayout()
        Me.stsStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'mesMainMenu
        '
        Me.mesMainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tmiDatei, Me.tmiHilfe})
        Me.mesMainMenu.Location = New System.Drawing.Point(0, 0)
        Me.mesMainMenu.Name = "mesMainMenu"
        Me.mesMainMenu.Size = New System.Drawing.Size(396, 24)
        Me.mesMainMenu.TabIndex = 0
        Me.mesMainMenu.Text = "MenuStrip1"
        '
        'tmiDatei
        '
        Me.tmiDatei.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tmiEnde})
        Me.tmiDatei.Name = "tmiDatei"
        Me.tmiDatei.Size = New System.Drawing.Size(44, 20)
        Me.tmiDatei.Text = "&Datei"
        '
        'tmiEnde
        '
        Me.tmiEnde.Name = "tmiEnde"
        Me.tmiEnde.Size = New System.Drawing.Size(152, 22)
        Me.tmiEnde.Text = "&Ende"
        '
        'tmiHilfe
        '
        Me.tmiHilfe.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tmiInfo})
        Me.tmiHilfe.Name = "tmiHilfe"
        Me.tmiHilfe.Size = New System.Drawing.Size(40, 20)
        Me.tmiHilfe.Text = "&Hilfe"
        '
        'tmiInfo
        '
        Me.tmiInfo.Name = "tmiInfo"
        Me.tmiInfo.Size = New System.Drawing.Size(152, 22)
        Me.tmiInfo.Text = "&Info"
        '
        'tosMainToolstrip
        '
        Me.tosMainToolstrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbAktualisieren})
        Me.tosMainToolstrip.Location = New System.Drawing.Point(0, 24)
        Me.tosMainToolstrip.Name = "tosMainToolstrip"
        Me.tosMainToolstrip.Size = New System.Drawing.Size(396, 25)
        Me.tosMainToolstrip.TabIndex = 3
        Me.tosMainToolstrip.Text = "ToolStrip1"
        '
        'tsbAktualisieren
        '
        Me.tsbAktualisieren.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAktualisieren.Image = CType(resources.GetObject("tsbAktualisieren.Image"), System.Drawing.Image)
        Me.tsbAktualisieren.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAktualisieren.Name = "tsbAktualisieren"
        Me.tsbAktualisieren.Size = New System.Drawing.Size(23, 22)
        Me.tsbAktualisieren.ToolTipText = "Aktualisieren"
        '
        'imlImages
        '
        Me.imlImages.ImageStream = CType(resources.GetObject("imlImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlImages.TransparentColor = System.Drawing.Color.Transparent
        Me.imlImages.Images.SetKeyName(0, "ListViewSort_DSC")
        Me.imlImages.Images.SetKeyName(1, "ListViewSort_ASC")
        Me.imlImages.Images.SetKeyName(2, "Aktualisieren")
        Me.imlImages.Images.SetKeyName(3, "USB")
        Me.imlImages.Images.SetKeyName(4, "IDE")
        '
        'stsStatus
        '
        Me.stsStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tosProgress})
        Me.stsStatus.Location = New System.Drawing.Point(0, 254)
        Me.stsStatus.Name = "stsStatus"
        Me.stsStatus.Size = New System.Drawing.Size(396, 22)
        Me.stsStatus.TabIndex = 5
        '
        'tosProgress
        '
        Me.tosProgress.Name = "tosProgress"
        Me.tosProgress.Size = New System.Drawing.Size(100, 16)
        '
        'livDrives
        '
        Me.livDrives.Dock = System.Windows.Forms.DockStyle.Fill
        Me.livDrives.GridLines = True
        Me.livDrives.Location = New System.Drawing.Point(0, 49)
        Me.livDrives.Name = "livDrives"
        Me.livDrives.Size = New System.Drawing.Size(396, 205)
        Me.livDrives.SmallImageList = Me.imlImages
        Me.livDrives.TabIndex = 6
        Me.livDrives.UseCompatibleStateImageBehavior = False
        Me.livDrives.View = System.Windows.Forms.View.Details
        '
        'ofdDialog
        '
        Me.ofdDialog.FileName = "OpenFileDialog1"
        '
        'forStart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(396, 276)
        Me.Controls.Add(Me.livDrives)
        Me.Controls.Add(Me.stsStatus)
        Me.Controls.Add(Me.tosMainToolstrip)
        Me.Controls.Add(Me.mesMainMenu)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.mesMainMenu
        Me.MinimumSize = New System.Drawing.Size(320, 240)
        Me.Name = "forStart"
        Me.Text = "PhysGUI"
        Me.mesMainMenu.ResumeLayout(False)
        Me.mesMainMenu.PerformLayout()
        Me.tosMainToolstrip.ResumeLayout(False)
        Me.tosMainToolstrip.PerformLayout()
        Me.stsStatus.ResumeLayout(False)
        Me.stsStatus.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mesMainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents tmiDatei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmiEnde As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tosMainToolstrip As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbAktualisieren As System.Windows.Forms.ToolStripButton
    Friend WithEvents imlImages As System.Windows.Forms.ImageList
    Friend WithEvents stsStatus As System.Windows.Forms.StatusStrip
    Friend WithEvents livDrives As System.Windows.Forms.ListView
    Friend WithEvents tosProgress As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ofdDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tmiHilfe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmiInfo As System.Windows.Forms.ToolStripMenuItem

End Class
