' Stand-in, not part of PhysGUI: reads the plain text description of the stand-in machine's disks
' for the WMI stand-in (Wmi.vb) and the physdiskwrite stand-in (physdiskwrite/), which both compile
' this file. The environment variable PHYSGUI_DISKS names the folder that holds disks.txt, where each
' line describes a disk, or a partition of the disk above it; other lines are skipped:
'   disk|DeviceID|Caption|MediaType|InterfaceType|size in bytes
'   partition|DeviceID|size in bytes|names of its logical disks, separated by spaces

Public Class StandInDisk
    Public Property DeviceID As String
    Public Property Caption As String
    Public Property MediaType As String
    Public Property InterfaceType As String
    Public Property Size As Long
    Public ReadOnly Property PartitionList As New List(Of StandInPartition)

    ''' <summary>The number of partitions, as WMI's Win32_DiskDrive.Partitions gives it.</summary>
    Public ReadOnly Property Partitions As Integer
        Get
            Return PartitionList.Count
        End Get
    End Property
End Class

Public Class StandInPartition
    Public Property DeviceID As String
    Public Property Size As Long
    Public ReadOnly Property LogicalDisks As New List(Of StandInLogicalDisk)
End Class

Public Class StandInLogicalDisk
    Public Property Name As String
End Class

Public Module StandInDisks

    Public Function gfStandInFolder() As String
        Return Environment.GetEnvironmentVariable("PHYSGUI_DISKS")
    End Function

    ''' <summary>Reads disks.txt anew on every call, so a changed description shows at once.</summary>
    Public Function gfReadStandInDisks() As List(Of StandInDisk)
        Dim loDisks As New List(Of StandInDisk)
        For Each lsLine As String In IO.File.ReadAllLines(IO.Path.Combine(gfStandInFolder(), "disks.txt"))
            Dim lsFields() As String = lsLine.Split("|"c)
            Select Case lsFields(0).Trim().ToLower()
                Case "disk"
                    loDisks.Add(New StandInDisk With {.DeviceID = lsFields(1).Trim(), .Caption = lsFields(2).Trim(),
                        .MediaType = lsFields(3).Trim(), .InterfaceType = lsFields(4).Trim(), .Size = CLng(lsFields(5))})
                Case "partition"
                    Dim loPartition As New StandInPartition With {.DeviceID = lsFields(1).Trim(), .Size = CLng(lsFields(2))}
                    For Each lsName As String In lsFields(3).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                        loPartition.LogicalDisks.Add(New StandInLogicalDisk With {.Name = lsName})
                    Next
                    loDisks(loDisks.Count - 1).PartitionList.Add(loPartition)
            End Select
        Next
        Return loDisks
    End Function

End Module
