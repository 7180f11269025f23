' Stand-in for physdiskwrite.exe, the Windows tool that writes an image to a physical disk. It never
' touches a device: "-d N" names the disk of the description (see ../StandInDisks.vb) whose DeviceID
' ends in PHYSICALDRIVE<N>, and the image's bytes go to the file PHYSICALDRIVE<N>.disk in the folder
' of that description. Without arguments it prints its banner, with its version, and its usage.

Module modPhysDiskWrite

    Private Const gcl2GB As Long = 2L * 1024 * 1024 * 1024

    Function Main(lsArgs() As String) As Integer
        If lsArgs.Length = 0 Then
            Console.WriteLine("physdiskwrite v0.5.3 stand-in, writes to files named in PHYSGUI_DISKS")
            Console.WriteLine("Usage: physdiskwrite [-u] [-y] -d drive-number file-name")
            Return 0
        End If

        Dim lbRemove2GB As Boolean = False
        Dim lsDrive As String = ""
        Dim lsFile As String = ""
        Dim llLoop As Integer = 0
        Do While llLoop < lsArgs.Length
            Select Case lsArgs(llLoop)
                Case "-u" : lbRemove2GB = True
                Case "-y" ' Asks nothing in any case.
                Case "-d" : llLoop += 1 : If llLoop < lsArgs.Length Then lsDrive = lsArgs(llLoop)
                Case Else : lsFile = lsArgs(llLoop)
            End Select
            llLoop += 1
        Loop

        Dim loDisk As StandInDisk = gfReadStandInDisks().FirstOrDefault(Function(loEntry) loEntry.DeviceID.EndsWith("\PHYSICALDRIVE" & lsDrive, StringComparison.OrdinalIgnoreCase))
        If loDisk Is Nothing Then Return gfRefuse("Disk " & lsDrive & " is not described.")
        If loDisk.Size > gcl2GB AndAlso Not lbRemove2GB Then Return gfRefuse("Disk " & lsDrive & " is larger than 2 GB; -u removes this restriction.")
        Dim llImageSize As Long = New IO.FileInfo(lsFile).Length
        If llImageSize > loDisk.Size Then Return gfRefuse("The image is larger than disk " & lsDrive & ".")

        IO.File.Copy(lsFile, IO.Path.Combine(gfStandInFolder(), "PHYSICALDRIVE" & lsDrive & ".disk"), True)
        Console.WriteLine(llImageSize & " bytes written to disk " & lsDrive & ".")
        Return 0
    End Function

    Private Function gfRefuse(lsMessage As String) As Integer
        Console.Error.WriteLine(lsMessage)
        Return 1
    End Function

End Module
