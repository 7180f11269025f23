Option Strict ON
Imports System.Windows.Forms
Module modGlobal
    Public Const gsVersionPhysDiskWrite As String = "v0.5.3"
    Public goExePhysDiskWrite As System.IO.FileInfo
    Public goFilesImg() As System.IO.FileInfo

    ''' <summary>
    ''' Runs the utility without arguments and takes its output from the first "v" up to the next
    ''' space or line break as the version. Returns True only if that matches
    ''' gsVersionPhysDiskWrite, ignoring case.
    ''' </summary>
    Public Function gfCheckVersionPhysDiskWrite(ByVal loFilename As System.IO.FileInfo) _
        As Boolean
        On Error Resume Next

        Dim fRet As Boolean
        Dim leProcess As Process
        Dim lsOutput As String = ""
        Dim llLoop As Integer = 0
        Dim lsChar As String = ""
        Dim lbVersionFound As Boolean = False
        Dim lsVersion As String = ""

        leProcess = New Process
        With leProcess
            .StartInfo.UseShellExecute = False
            .StartInfo.RedirectStandardOutput = True
            .StartInfo.FileName = loFilename.FullName
            .Start()
            ' The output is read before waiting, so a full output pipe cannot stall the utility.
            lsOutput = .StandardOutput.ReadToEnd
            .WaitForExit()
        End With
        leProcess.Dispose()


        ' The output "tool v0.5.3 ok" yields "v0.5.3". A "v" inside a word also starts the
        ' capture. Output without any "v", or a utility that fails to start, gives False.
        For llLoop = 1 To Len(lsOutput)
            lsChar = LCase(Mid(lsOutput, llLoop, 1))
            If lsChar = "v" Then
                lbVersionFound = True
            End If

            If lbVersionFound = True Then
                If lsChar = " " Or lsChar = vbCr Or lsChar = vbLf Then
                    Exit For
                Else
                    lsVersion = lsVersion & lsChar
                End If
            End If

        Next llLoop


        If LCase(lsVersion) = LCase(gsVersionPhysDiskWrite) Then
            fRet = True
        Else
            fRet = False
        End If

        Return fRet

    End Function



End Module
