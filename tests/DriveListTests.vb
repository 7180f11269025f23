Public Class DriveListTests
    Inherits StandInMachine

    ''' <summary>
    ''' Each row reads index:text|text|…, so an empty column, such as drive 2's letters, leaves two
    ''' bars side by side.
    ''' </summary>
    Private Shared Function gfRows(loStart As forStart) As String()
        Return loStart.livDrives.Items.Cast(Of ListViewItem)() _
            .Select(Function(loItem) loItem.ImageIndex & ":" & String.Join("|", loItem.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(loSub) loSub.Text))) _
            .ToArray()
    End Function

    <Fact>
    Public Sub ReadDrives_ListsEachDiskWithLettersSummedSizeAndIcon()
        Using loStart As New forStart
            loStart.fsReadDrives()

            ' Rows keep the description's order. The letters of all partitions join with
            ' semicolons, and the size is the sum of the partitions rather than the disk size:
            ' 1048576 + 2097152 = 3145728 bytes reads 3.00 MB. The tab in disk 0's media type is
            ' expected to show as a space.
            Assert.Equal(New String() {
                "3:\\.\PHYSICALDRIVE1|E:;F:;G:|3.00 MB|2|USB Stick USB Device|Removable Media|USB",
                "4:\\.\PHYSICALDRIVE0|C:|1.00 GB|1|ATA Disk|Fixed hard disk media|IDE",
                "4:\\.\PHYSICALDRIVE2||0.00 KB|0|Empty Disk|Fixed hard disk media|SCSI"}, gfRows(loStart))
            Assert.Equal(7, loStart.livDrives.Columns.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Refresh_ShowsTheChangedDisks()
        Using loStart As New forStart
            loStart.fsReadDrives()
            gsDescribeDisks("disk|\\.\PHYSICALDRIVE5|Card Reader|Removable Media|USB|2048" & vbLf & "partition|Disk #5, Partition #0|1536|H:")

            ' Refreshing builds a new service, which reads this rewritten description; 1536 / 1024
            ' gives 1.50 KB.
            loStart.tsbAktualisieren.PerformClick()

            Assert.Equal(New String() {"3:\\.\PHYSICALDRIVE5|H:|1.50 KB|1|Card Reader|Removable Media|USB"}, gfRows(loStart))
            ' The count stays at seven, so a refresh does not add the headers again.
            Assert.Equal(7, loStart.livDrives.Columns.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ColumnClick_SortsAscendingThenDescendingAndMovesTheIcon()
        ' The list sorts only once its window exists, and showing it reads the drives.
        Using loStart As New forStart
            loStart.Show()
            Application.DoEvents()
            ' OnColumnClick is protected, so reflection raises ColumnClick as a header click
            ' would.
            Dim loClick As Reflection.MethodInfo = GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            Dim loCaptions As Func(Of String()) = Function() loStart.livDrives.Items.Cast(Of ListViewItem)().Select(Function(loItem) loItem.SubItems(4).Text).ToArray()
            Dim loColumns As ListView.ColumnHeaderCollection = loStart.livDrives.Columns
            Dim loImages As ImageList.ImageCollection = loStart.imlImages.Images

            loClick.Invoke(loStart.livDrives, {New ColumnClickEventArgs(4)})
            Assert.Equal(New String() {"ATA Disk", "Empty Disk", "USB Stick USB Device"}, loCaptions())
            Assert.Equal(loImages.IndexOfKey("ListViewSort_ASC"), loColumns(4).ImageIndex)

            loClick.Invoke(loStart.livDrives, {New ColumnClickEventArgs(4)})
            Assert.Equal(New String() {"USB Stick USB Device", "Empty Disk", "ATA Disk"}, loCaptions())
            Assert.Equal(loImages.IndexOfKey("ListViewSort_DSC"), loColumns(4).ImageIndex)

            ' A new column starts ascending. By DeviceID, PHYSICALDRIVE0, 1, 2 give this caption
            ' order, and the old column loses its icon.
            loClick.Invoke(loStart.livDrives, {New ColumnClickEventArgs(0)})
            Assert.Equal(New String() {"ATA Disk", "USB Stick USB Device", "Empty Disk"}, loCaptions())
            Assert.Equal(-1, loColumns(4).ImageIndex)
            Assert.Equal(loImages.IndexOfKey("ListViewSort_ASC"), loColumns(0).ImageIndex)
        End Using
    End Sub

    <Fact>
    Public Sub RecalcSize_TruncatesToTwoDecimalsInKBMBOrGB()
        Using loStart As New forStart
            ' Sizes are cut, not rounded: 1048575 / 1024 = 1023.999… shows 1023.99, not 1024.00.
            Assert.Equal("0.00 KB", loStart.ffRecalcSize(0))
            Assert.Equal("1023.99 KB", loStart.ffRecalcSize(1048575))
            Assert.Equal("1.00 MB", loStart.ffRecalcSize(1048576))
            Assert.Equal("1023.99 MB", loStart.ffRecalcSize(1073741823))
            Assert.Equal("1.00 GB", loStart.ffRecalcSize(1073741824))
            Assert.Equal("1.49 GB", loStart.ffRecalcSize(1610612735))
        End Using
    End Sub

End Class
