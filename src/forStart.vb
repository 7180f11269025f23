' Lists the machine's physical disks from WMI in a list view and lets the user pick an image file
' to hand, together with the selected disk, to a write dialog. Each refresh rebuilds the context
' menu and column headers and then adds one row per disk. The row's drive letters and total size
' come from walking each disk's partitions and their logical disks. The first column holds the WMI
' DeviceID, and the "öffnen" menu action passes that text to forPhysDiskWrite. Every routine uses
' On Error Resume Next, so a failing statement is skipped and execution carries on with the next
' one.
Imports System.IO

Public Class forStart

    ''' <summary>
    ''' Runs on the UI thread, so the form stays busy until every disk has been queried. It is
    ''' reached from Shown, the toolbar button, F5 and the context menu's refresh item.
    ''' </summary>
    Public Sub fsReadDrives()
        On Error Resume Next
        Dim objWMIService As Object = Nothing
        Dim objDisks As Object = Nothing
        Dim objColDrives As Object = Nothing
        Dim objColLogicalDisks As Object = Nothing

        Dim lstItem As ListViewItem

        Dim llNumberOfDrives As Long = 0
        Dim llDeviceSize As Long = 0
        Dim llNumberOfPartitions As Long = 0

        Dim lsCaption As String = ""
        Dim lsDeviceID As String = ""
        Dim lsDriveLetters As String = ""
        Dim lsMediaType As String = ""
        Dim lsInterfaceType As String = ""

        gsSetCursor(Cursors.WaitCursor)

        fsInitDrivesContextMenu()
        ' Clear removes the columns as well as the rows, so the headers can be added again below
        ' without being doubled on each refresh.
        livDrives.Clear()
        livDrives.Items.Clear()
        fsInitDrivesColumnHeader()

        ' Binds to the local machine's root\cimv2 WMI namespace through a moniker; every query in
        ' this routine goes through this object.
        objWMIService = GetObject("winmgmts:\\.\root\cimv2", vbNullString)

        objDisks = objWMIService.ExecQuery("SELECT * FROM Win32_DiskDrive")
        llNumberOfDrives = objDisks.Count()
        ' The progress bar counts one step per disk and is set back to zero only after the loop.
        tosProgress.Maximum = llNumberOfDrives

        For Each objDisk As Object In objDisks
            tosProgress.Value = tosProgress.Value + 1
            ' Repaints the form between disks so the progress bar moves while the slow WMI queries
            ' run.
            Refresh()

            lsDeviceID = objDisk.DeviceID()
            lsCaption = objDisk.Caption()
            lsMediaType = objDisk.MediaType()
            lsInterfaceType = objDisk.InterfaceType()
            ' Reset for each disk so one disk's letters and size do not carry into the next row.
            lsDriveLetters = ""
            llDeviceSize = 0
            llNumberOfPartitions = objDisk.Partitions()

            'Die Windows DeviceId enthält Backslashs (z.B. "\\.\PHYSICALDRIVE0"); die Abfrage funktioniert nur, wenn ich die Backslashs doppele
            objColDrives = objWMIService.ExecQuery("ASSOCIATORS OF {Win32_DiskDrive.DeviceID=""" & Replace(lsDeviceID, "\", "\\") & """} WHERE AssocClass=Win32_DiskDriveToDiskPartition")
            For Each objColDrive As Object In objColDrives
                ' The shown size is the sum of the partition sizes, so space that is not
                ' partitioned is not counted; a disk with partitions of 100 MB and 400 MB shows
                ' 500 MB.
                llDeviceSize = llDeviceSize + objColDrive.Size
                ' The partition DeviceID is put between Chr(34) quotes as it stands, without the
                ' backslash doubling used for the disk query above.
                objColLogicalDisks = objWMIService.ExecQuery("ASSOCIATORS OF {Win32_DiskPartition.DeviceID=" + Chr(34) + objColDrive.DeviceID + Chr(34) + "} WHERE AssocClass=Win32_LogicalDiskToPartition")
                For Each objLogicalDisk As Object In objColLogicalDisks
                    ' Each logical disk name is followed by a ";", giving text such as "C:;D:;".
                    lsDriveLetters = lsDriveLetters + objLogicalDisk.name + ";"
                Next
            Next
            ' Drops only the final separator, so "C:;D:;" becomes "C:;D:". A disk with no logical
            ' disks keeps an empty string.
            If Strings.Right(lsDriveLetters, 1) = ";" Then lsDriveLetters = Mid(lsDriveLetters, 1, Len(lsDriveLetters) - 1)

            lstItem = New ListViewItem

            ' The match ignores case. Any interface other than usb, such as SCSI, gets the IDE
            ' icon.
            Select Case LCase(lsInterfaceType)
                Case "ide" : lstItem.ImageIndex = Me.imlImages.Images.IndexOfKey("IDE")
                Case "usb" : lstItem.ImageIndex = Me.imlImages.Images.IndexOfKey("USB")
                Case Else : lstItem.ImageIndex = Me.imlImages.Images.IndexOfKey("IDE")
            End Select

            ' The DeviceID is the row text that the "öffnen" action reads from the selected item.
            lstItem.Text = lsDeviceID
            lstItem.SubItems.Add(lsDriveLetters)
            lstItem.SubItems.Add(ffRecalcSize(llDeviceSize))
            lstItem.SubItems.Add(llNumberOfPartitions.ToString)
            lstItem.SubItems.Add(lsCaption)
            ' Tabs inside the media type are turned into spaces so the cell stays on one line.
            lstItem.SubItems.Add(Replace(lsMediaType, vbTab, " "))
            lstItem.SubItems.Add(lsInterfaceType)
            livDrives.Items.Add(lstItem)

        Next

        objWMIService = Nothing
        objDisks = Nothing
        objColDrives = Nothing
        objColLogicalDisks = Nothing

        tosProgress.Value = 0
        ' Columns are sized only after all rows are present, so the widths take the cell contents
        ' into account.
        gsSetListViewColumnWidth(Me.livDrives)
        gsSetCursor(Cursors.Default)
    End Sub

    ''' <summary>
    ''' The column order here must match the order in which fsReadDrives adds sub items, or the
    ''' values land under the wrong headers.
    ''' </summary>
    Public Sub fsInitDrivesColumnHeader()
        On Error Resume Next
        Dim lcColHead As ColumnHeader

        'set the properties to show a list with full row select
        livDrives.FullRowSelect = True
        livDrives.GridLines = True
        livDrives.HideSelection = False
        livDrives.MultiSelect = False

        lcColHead = New ColumnHeader
        With lcColHead
            .Name = "DeviceID" : .Text = "Device ID" : .TextAlign = HorizontalAlignment.Left
        End With
        livDrives.Columns.Add(lcColHead)

        lcColHead = New ColumnHeader
        With lcColHead
            .Name = "DriveLetters" : .Text = "Zugeordnete Laufwerke" : .TextAlign = HorizontalAlignment.Left
        End With
        livDrives.Columns.Add(lcColHead)

        lcColHead = New ColumnHeader
        With lcColHead
            .Name = "Size" : .Text = "Grösse Total" : .TextAlign = HorizontalAlignment.Right
        End With
        livDrives.Columns.Add(lcColHead)

        lcColHead = New ColumnHeader
        With lcColHead
            .Name = "Partitions" : .Text = "Anzahl Partitionen" : .TextAlign = HorizontalAlignment.Left
        End With
        livDrives.Columns.Add(lcColHead)

        lcColHead = New ColumnHeader
        With lcColHead
            .Name = "Caption" : .Text = "Bezeichnung" : .TextAlign = HorizontalAlignment.Left
        End With
        livDrives.Columns.Add(lcColHead)

        lcColHead = New ColumnHeader
        With lcColHead
            .Name = "MediaType" : .Text = "Media Type" : .TextAlign = HorizontalAlignment.Left
        End With
        livDrives.Columns.Add(lcColHead)

        lcColHead = New ColumnHeader
        With lcColHead
            .Name = "Interface" : .Text = "Interface" : .TextAlign = HorizontalAlignment.Left
        End With
        livDrives.Columns.Add(lcColHead)
    End Sub

    ''' <summary>
    ''' A new menu is built on each refresh and replaces the list view's previous one. Both actions
    ''' route to fsContextMenuEventHandler.
    ''' </summary>
    Public Sub fsInitDrivesContextMenu()
        On Error Resume Next
        Dim ltiDropDownItem As ToolStripItem

        Dim lcmsContextMenu As ContextMenuStrip = New ContextMenuStrip
        Dim leMenuEventHandler As EventHandler = AddressOf Me.fsContextMenuEventHandler

        ' Fills goFilesImg with the *.img files found in the application folder at the moment the
        ' menu is built.
        goFilesImg = ffReadImages()

        lcmsContextMenu.Items.Clear()

        Dim ltmiMenuItem As ToolStripMenuItem = New ToolStripMenuItem("Image laden")
        lcmsContextMenu.Items.Add(ltmiMenuItem)

        ' The last argument sets the item's Name, which the handler matches after LCase, so it is
        ' given in lower case.
        ltiDropDownItem = New ToolStripMenuItem("Öffnen", Nothing, leMenuEventHandler, "öffnen")
        ltmiMenuItem.DropDownItems.Add(ltiDropDownItem)

        Dim sepNewMenu As New ToolStripSeparator : lcmsContextMenu.Items.Add(sepNewMenu)
        ltmiMenuItem = New ToolStripMenuItem("Aktualisieren", Me.imlImages.Images("aktualisieren"), leMenuEventHandler, "aktualisieren")
        lcmsContextMenu.Items.Add(ltmiMenuItem)

        livDrives.ContextMenuStrip = lcmsContextMenu
    End Sub

    ''' <summary>
    ''' Uses 1024-based units and truncates to two decimals rather than rounding. For example,
    ''' 5,000,000 bytes gives 4.768 MB, then Int(476.8)/100 = 4.76, so the result is "4.76 MB". 1536
    ''' bytes gives "1.50 KB".
    ''' </summary>
    Public Overloads Function ffRecalcSize(ByVal llSize As Long) As String
        On Error Resume Next
        Dim ldSize As Double
        Dim lsSize As String
        If llSize < 1024 * 1024 Then
            ldSize = llSize / 1024
            lsSize = Format((Int(ldSize * 100) / 100), "0.00") & " KB"
        ElseIf llSize < 1024 * 1024 * 1024 Then
            ldSize = llSize / 1024 / 1024
            lsSize = Format((Int(ldSize * 100) / 100), "0.00") & " MB"
        Else
            ldSize = llSize / 1024 / 1024 / 1024
            lsSize = Format((Int(ldSize * 100) / 100), "0.00") & " GB"
        End If
        Return lsSize
    End Function

    Public Overloads Function ffReadImages() As FileInfo()
        On Error Resume Next
        Dim lfdDir As New DirectoryInfo(gfApplication(enApplication.ExePath))
        ' Searches only the top level of the folder, not its subfolders.
        Dim laFiles() As FileInfo = lfdDir.GetFiles("*.img", System.IO.SearchOption.TopDirectoryOnly)
        Return laFiles
    End Function

    Private Sub forStart_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        On Error Resume Next
        ' Paints the form before the slow drive scan starts, so the window does not appear blank.
        Me.Refresh()
        fsReadDrives()
    End Sub

    Private Sub tmiEnde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmiEnde.Click
        On Error Resume Next
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shared by both menu items. It dispatches on the sender's Name, so the names set in
    ''' fsInitDrivesContextMenu must match these cases.
    ''' </summary>
    Public Sub fsContextMenuEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Select Case LCase(sender.Name)
            Case "aktualisieren"
                fsReadDrives()

            Case "öffnen"
                ' All dialog settings are set again each time, and FileName is emptied so no
                ' earlier choice is preselected.
                With Me.ofdDialog
                    .CheckFileExists = True
                    .CheckPathExists = True
                    .InitialDirectory = gfApplication(enApplication.ExePath)
                    .Multiselect = False
                    .Title = "Image auswählen"
                    .ValidateNames = True
                    .FileName = ""
                    .Filter = "img files (*.img)|*.img|All files (*.*)|*.*"
                    .FilterIndex = 1
                End With

                Dim ldrResult As DialogResult
                ldrResult = Me.ofdDialog.ShowDialog()
                Select Case ldrResult
                    Case System.Windows.Forms.DialogResult.OK
                        ' The file and drive are placed in forPhysDiskWrite's fields before
                        ' ShowDialog, so that dialog finds them when it opens.
                        forPhysDiskWrite.fsFullFileName = Me.ofdDialog.FileName
                        ' Emptied first, so with no row selected the dialog gets no drive, not the last one.
                        forPhysDiskWrite.fsSelectedDrive = ""
                        forPhysDiskWrite.fsSelectedDrive = Me.livDrives.SelectedItems(0).Text   'DeviceId!
                        ldrResult = forPhysDiskWrite.ShowDialog()

                        If ldrResult = System.Windows.Forms.DialogResult.OK Then
                            MsgBox("PhysDiskWrite beendet.", MsgBoxStyle.Information, gfApplication(enApplication.Title))
                        End If

                        ' Puts the cursor back in case the write dialog left it changed.
                        gsSetCursor(Cursors.Default)
                End Select
                Me.ofdDialog.Dispose()

        End Select
    End Sub

    Private Sub tsbAktualisieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbAktualisieren.Click
        On Error Resume Next

        fsReadDrives()
    End Sub

    Private Sub livDrives_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles livDrives.ColumnClick
        On Error Resume Next
        ' Sorts by the index of the clicked column.
        gsListViewSortColumn(Me.livDrives, e.Column)
    End Sub

    Private Sub livDrives_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles livDrives.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            ' F5 gives the same rescan as the toolbar button and the menu's refresh item.
            Case Keys.F5 : fsReadDrives()
        End Select
    End Sub

    Private Sub tmiInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmiInfo.Click
        On Error Resume Next

        ' The wait cursor stays on while the info dialog is shown modally, and is restored once it
        ' closes.
        gsSetCursor(Cursors.WaitCursor)

        forInfo.ShowDialog()

        gsSetCursor(Cursors.Default)

    End Sub
End Class
