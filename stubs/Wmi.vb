' Stand-in for Windows' WMI service, compiled into PhysGUI by PhysGUI.vbproj only where the OS is not
' Windows, where there is no WMI and no COM. forStart.fsReadDrives calls GetObject("winmgmts:..."),
' which finds this module before Microsoft.VisualBasic's Interaction; a "winmgmts:" moniker gets the
' stand-in service, anything else goes on to Interaction.GetObject. The service answers the queries
' that fsReadDrives sends from the description that StandInDisks.vb reads.

Public Module WmiStandIn

    Public Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
        If PathName IsNot Nothing AndAlso PathName.StartsWith("winmgmts:", StringComparison.OrdinalIgnoreCase) Then
            Return New WmiStandInService
        End If
        Return Interaction.GetObject(PathName, [Class])
    End Function

End Module

Public Class WmiStandInService

    ' Read once, when GetObject creates the service; fsReadDrives gets a new service on every refresh.
    Private ReadOnly moDisks As List(Of StandInDisk) = gfReadStandInDisks()

    ''' <summary>
    ''' Answers "SELECT * FROM Win32_DiskDrive" with every disk, and "ASSOCIATORS OF {Class.DeviceID="key"}
    ''' WHERE AssocClass=..." with the partitions of a disk or the logical disks of a partition; the key
    ''' has its backslashes doubled, as WMI wants it.
    ''' </summary>
    Public Function ExecQuery(lsQuery As String) As Object
        If Regex.IsMatch(lsQuery, "^\s*SELECT\s+\*\s+FROM\s+Win32_DiskDrive\s*$", RegexOptions.IgnoreCase) Then
            Return moDisks
        End If

        Dim loMatch As Match = Regex.Match(lsQuery,
            "^\s*ASSOCIATORS\s+OF\s+\{(\w+)\.DeviceID=""(.*)""\}\s+WHERE\s+AssocClass\s*=\s*(\w+)\s*$", RegexOptions.IgnoreCase)
        If loMatch.Success Then
            Dim lsKey As String = loMatch.Groups(2).Value.Replace("\\", "\")
            Select Case LCase(loMatch.Groups(1).Value & " " & loMatch.Groups(3).Value)
                Case "win32_diskdrive win32_diskdrivetodiskpartition"
                    Return moDisks.Where(Function(loDisk) String.Equals(loDisk.DeviceID, lsKey, StringComparison.OrdinalIgnoreCase)) _
                        .SelectMany(Function(loDisk) loDisk.PartitionList).ToList()
                Case "win32_diskpartition win32_logicaldisktopartition"
                    Return moDisks.SelectMany(Function(loDisk) loDisk.PartitionList) _
                        .Where(Function(loPartition) String.Equals(loPartition.DeviceID, lsKey, StringComparison.OrdinalIgnoreCase)) _
                        .SelectMany(Function(loPartition) loPartition.LogicalDisks).ToList()
            End Select
        End If

        Throw New ArgumentException("Invalid query: " & lsQuery)
    End Function

End Class
