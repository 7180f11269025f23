<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test gets its own folder for the stand-ins' disk description, named by PHYSGUI_DISKS, and
''' the invariant culture, so sizes read "1.50 KB".
''' </summary>
Public MustInherit Class StandInMachine
    Implements IDisposable

    Protected Const csDisks As String =
        "disk|\\.\PHYSICALDRIVE1|USB Stick USB Device|Removable Media|USB|1000000000" & vbLf &
        "partition|Disk #1, Partition #0|1048576|E: F:" & vbLf &
        "partition|Disk #1, Partition #1|2097152|G:" & vbLf &
        "disk|\\.\PHYSICALDRIVE0|ATA Disk|Fixed" & vbTab & "hard disk media|IDE|80000000000" & vbLf &
        "partition|Disk #0, Partition #0|1073741824|C:" & vbLf &
        "disk|\\.\PHYSICALDRIVE2|Empty Disk|Fixed hard disk media|SCSI|1000"

    Protected ReadOnly msFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "PhysGUI.Tests." & Guid.NewGuid().ToString("N"))

    Protected Sub New()
        IO.Directory.CreateDirectory(msFolder)
        gsDescribeDisks(csDisks)
        Environment.SetEnvironmentVariable("PHYSGUI_DISKS", msFolder)
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
    End Sub

    Protected Sub gsDescribeDisks(lsDescription As String)
        IO.File.WriteAllText(IO.Path.Combine(msFolder, "disks.txt"), lsDescription)
    End Sub

    ''' <summary>
    ''' Clicks, in turn, the button that each finder picks from the shown forms, as a user would: a
    ''' Forms timer does it, so each click happens inside the modal loop of the dialog the test opens.
    ''' </summary>
    Protected Shared Sub gsClickInTurn(ParamArray loFinders() As Func(Of Form, Button))
        Dim llNext As Integer = 0
        Dim loTimer As New Timer With {.Interval = 100}
        AddHandler loTimer.Tick,
            Sub()
                Dim loButton As Button = Application.OpenForms.Cast(Of Form)().Where(Function(loForm) loForm.Visible) _
                    .Select(loFinders(llNext)).LastOrDefault(Function(loFound) loFound IsNot Nothing)
                If loButton Is Nothing Then Return
                llNext += 1
                If llNext = loFinders.Length Then loTimer.Stop()
                ' Clicked once the tick has returned, as a timer does not tick again while its handler runs.
                loButton.BeginInvoke(New Action(AddressOf loButton.PerformClick))
            End Sub
        loTimer.Start()
    End Sub

    ''' <summary>Picks a message box's button by its text, such as "Yes".</summary>
    Protected Shared Function gfMessageBoxButton(lsText As String) As Func(Of Form, Button)
        Return Function(loForm) loForm.Controls.OfType(Of Button)().FirstOrDefault(Function(loButton) loButton.Text = lsText)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(msFolder, True)
    End Sub

End Class
