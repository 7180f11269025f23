''' <summary>
''' Shared helpers for application paths and assembly info, file and folder handling, starting
''' processes, expanding environment variables, and ListView column widths and sorting. Every
''' routine runs under On Error Resume Next, so failures usually end in an empty string, False or an
''' unchanged control rather than an exception; the timeout in gfRunCMD is the one case where an
''' error is raised to the caller. gfApplication builds its exe, ini and log paths with
''' gfSetFilename, and it supplies the product name that keys the registry settings used by the
''' ListView width routines. gsListViewSortColumn installs a ListViewSort comparer and reads its
''' column and order back on the next click.
''' </summary>
Module INCL


#Region " Member Variables "

#End Region

#Region " Namespace "
	Public Enum enGetFileName
		Filename
		Path
		Extension
	End Enum

	''' <summary>
	''' Orders two ListViewItems by the text of column ColNr, using the column header's Tag to turn
	''' that text into a sortable string; gsListViewSortColumn creates it and later reads ColNr and
	''' SortOrder back.
	''' </summary>
	Public Class ListViewSort
		Implements IComparer

		Public ColNr As Integer
		Public SortOrder As SortOrder

		Public Sub New(Byval liColNr As Integer, byval loSortOrder As SortOrder)
			On Error Resume Next
			colNr = liColNr
			SortOrder = loSortOrder
		End Sub

		''' <summary>
		''' Both items are turned into strings the same way and then compared with String.Compare;
		''' descending order swaps the arguments instead of negating the result. An item with fewer
		''' subitems than ColNr+1 counts as "", so it comes first when ascending.
		''' </summary>
		Public Function Compare(ByVal loCol1 As Object, ByVal loCol2 As Object) As Integer _
			 Implements System.Collections.IComparer.Compare
			On Error Resume Next
			' Only indexes 1 and 2 are used, one per compared item.
			Dim lsCol(2) As String
			Dim letCol(2) As ListViewItem

			letCol(1) = loCol1 
			letCol(2) = loCol2 

			For llLoop As Long = 1 To 2
				If ColNr > letCol(llLoop).SubItems.Count -1 Then
					lsCol(llLoop) = ""
				Else
					Dim lstTagName As String
					If letCol(llLoop).ListView.Columns(ColNr).Tag Is Nothing Then
						lstTagName = ""
					Else
						' The Tag is lowered, so "Datum" and "DATUM" also match the cases below.
						lstTagName = letCol(llLoop).ListView.Columns(ColNr).Tag.ToString.ToLower
					End If
					Select case lstTagName 
						case "datum"
							lsCol(llLoop) = letCol(llLoop).SubItems(colNr).Text
							' Text in the form DD.MM.YYYY is rearranged as characters 7-10, 4-5
							' and 1-2, giving YYYYMMDD, so plain string order equals date order.
							lsCol(llLoop) = Mid(lsCol(llLoop), 7, 4) & Mid(lsCol(llLoop), 4, 2) & Mid(lsCol(llLoop), 1, 2)
						case "zahl"
							lsCol(llLoop) = letCol(llLoop).SubItems(colNr).Text
							' Left-padding with zeros makes digit strings compare by value, e.g.
							' "7" and "42" become "...007" and "...042"; Right keeps only the last
							' 30 characters.
							lsCol(llLoop) = Right("000000000000000000000000000000" & letCol(llLoop).SubItems(colNr).Text, 30)
						case Else
							lsCol(llLoop) = letCol(llLoop).SubItems(ColNr).Text
					end Select
				End If
			Next

			If SortOrder = System.Windows.Forms.SortOrder.Ascending Then
				Return String.Compare(lsCol(1), lsCol(2))
			Else
				Return String.Compare(lsCol(2), lsCol(1))
			End If

		End Function

	End Class
#End Region

#Region " Structures "

	Public Enum enApplication
		ExeName = 1
		ExePath
		ExeFullPath
		IniName
		IniPath
		IniFullPath
		LogName
		LogPath
		LogFullPath
		Version
		ProductName
		CompanyName
		Copyright
		Title
	End Enum

#End Region

#Region " Constants "
#End Region

#Region " Implementation "

	''' <summary>
	''' Every value is computed on each call and one is then picked; a value outside the listed
	''' cases returns "". The ini and log files sit in the executable's folder, and Version is the
	''' executing assembly's version string.
	''' </summary>
	Public Function gfApplication(leModus As enApplication) As String
		On Error Resume Next
		Dim lsRet As String = "" 
		Dim lsExeName As String = "" 
		Dim lsExePath As String = "" 
		Dim lsExeFullPath As String = "" 
		Dim lsIniName As String = "" 
		Dim lsIniPath As String = "" 
		Dim lsIniFullPath As String = "" 
		Dim lsLogName As String = "" 
		Dim lsLogPath As String = "" 
		Dim lsLogFullPath As String = "" 
		Dim lsVersion As String = "" 
		Dim lsProductName As String = "" 
		Dim lsCompanyName As String = "" 
		Dim lsCopyright As String = "" 
		Dim lsTitle As String = "" 
		Dim lsAssembliesVersion As String = "" 

		' The exe name is built from the assembly name plus ".exe", not read from the running
		' file.
		lsExeName = My.Application.Info.AssemblyName & ".exe"
		lsExePath = My.Application.Info.DirectoryPath
		lsExeFullPath = gfSetFilename(lsExePath, lsExeName)
		lsIniName = My.Application.Info.AssemblyName & ".ini"
		lsIniPath = My.Application.Info.DirectoryPath
		lsIniFullPath = gfSetFilename(lsExePath, lsIniName)
		lsLogName = My.Application.Info.AssemblyName & ".log"
		lsLogPath = My.Application.Info.DirectoryPath
		lsLogFullPath = gfSetFilename(lsExePath, lsLogName)
		lsAssembliesVersion = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
		lsProductName = My.Application.Info.ProductName
		lsCompanyName = My.Application.Info.CompanyName
		lsCopyright = My.Application.Info.Copyright
		lsTitle = My.Application.Info.Title

		Select Case leModus
			Case enApplication.ExeName
				lsRet = lsExeName
			Case enApplication.ExePath
				lsRet = lsExePath
			Case enApplication.ExeFullPath
				lsRet = lsExeFullPath
			Case enApplication.IniName
				lsRet = lsIniName
			Case enApplication.IniPath
				lsRet = lsIniPath
			Case enApplication.IniFullPath
				lsRet = lsIniFullPath
			Case enApplication.LogName
				lsRet = lsLogName
			Case enApplication.LogPath
				lsRet = lsLogPath
			Case enApplication.LogFullPath
				lsRet = lsLogFullPath
			Case enApplication.Version
				lsRet = lsAssembliesVersion
			Case enApplication.ProductName
				lsRet = lsProductName
			Case enApplication.CompanyName
				lsRet = lsCompanyName
			Case enApplication.Copyright
				lsRet = lsCopyright
			Case enApplication.Title
				lsRet = lsTitle
		End Select

		Return lsRet

	End Function

	''' <summary>
	''' Restores each column's width from the settings stored by gsSaveListViewWidth, under the
	''' product name, section "Tables\&lt;list name&gt;\Cols" and the column's Name as key. A
	''' missing, zero or non-numeric value gives Val 0 and leaves the width unchanged; columns with
	''' the same Name share one stored width.
	''' </summary>
	Public Sub gsLoadListViewWidth(loListView As ListView)
		On Error Resume Next
		For llLoop As Integer = 0 To loListView.Columns.Count - 1

			Dim lsBuffer As String = GetSetting(gfApplication(enApplication.ProductName), "Tables\" & loListView.Name & "\Cols", loListView.Columns(llLoop).Name, "") 

			If Val(lsBuffer) <> 0 Then
				loListView.Columns(llLoop).Width = CInt(Val(lsBuffer))
			End If
		Next
	End Sub


	Public Sub gsSaveListViewWidth(loListView As ListView)
		On Error Resume Next

		For llLoop As Integer = 0 To loListView.Columns.Count - 1

			' Str puts a leading space before non-negative numbers, which LTrim removes, so a
			' width of 120 is stored as "120".
			SaveSetting(gfApplication(enApplication.ProductName), "Tables\" & loListView.Name & "\Cols", loListView.Columns(llLoop).Name, LTrim(Str(loListView.Columns(llLoop).Width)))
		Next

	End Sub

	Public Sub gsSetCursor(loCursor As Cursor)
		On Error Resume Next
		Cursor.Current = loCursor
	End Sub

	Public Sub gsCreatePath(lsLocalPath As String )
		On Error Resume Next

		' CreateDirectory also creates any missing parent folders and does nothing if the folder
		' already exists.
		IO.Directory.CreateDirectory(lsLocalPath)

	End Sub

	Public Function gfDeltree(lsPath As String ) As String
		On Error Resume Next
		Dim lsRet As String = "" 

		' A blank path, "c:\" and "c:", in either case, return before the recursive delete. The
		' result is always "".
		If LCase(Trim(lsPath)) = "c:\" _
			Or LCase(Trim(lsPath)) = "c:" _
			Or Trim(lsPath) = "" _
			Then
			Return lsRet
		End If

		' With True, the folder is removed together with all its files and subfolders; errors such
		' as a missing folder are swallowed.
		IO.Directory.Delete(lsPath,True)

		Return lsRet

	End Function

	''' <summary>
	''' Joins with exactly one separator at the seam: ("C:\a\", "\b.ini") and ("C:\a", "b.ini") both
	''' give "C:\a\b.ini". Only one leading separator is removed from the file part.
	''' </summary>
	Public Function gfSetFilename(lsPath As String , lsFile As String , Optional lsTrennchar As String  = "\") As String
		On Error Resume Next
		If Left(lsFile, 1) = lsTrennchar Then lsFile = Mid(lsFile, 2)

		If Right(lsPath, 1) <> lsTrennchar Then lsPath = lsPath & lsTrennchar

            Return  lsPath & lsFile
	End Function

	''' <summary>
	''' Splits at the last "\" and the last ".". For "C:\d\f.txt" this gives Path "C:\d", Filename
	''' "f.txt" and Extension "txt"; a file name without "." has Extension "". Without a "\",
	''' Filename is the whole string and Path is "".
	''' </summary>
	Public Function gfGetFileName(lsFullPathFilename As String , leOption As enGetFileName) As String
		On Error Resume Next
		Dim llPos As Long = InStrRev(lsFullPathFilename, "\", , CompareMethod.Text)
		Dim llPosPunkt As Long = InStrRev(lsFullPathFilename, ".", , CompareMethod.Text)
		Dim lsRet As String = "" 
		Select case leOption
			case enGetFileName.Path
				' Without a "\", llPos is 0 and Mid with length -1 raises an error, which Resume
				' Next skips, so Path stays "".
				lsRet = Mid(lsFullPathFilename, 1, llPos - 1)     
			Case enGetFileName.Filename
				lsRet = Mid(lsFullPathFilename, llPos + 1)     
			Case enGetFileName.Extension
				' The dot has to come after the last "\", so a dot in a folder name such as
				' "C:\a.b\f" gives no extension.
				If llPosPunkt > llPos Then lsRet = Mid(lsFullPathFilename, llPosPunkt + 1)
		End Select
		Return lsRet
	End Function


	''' <summary>
	''' The buffer is sized to the file length, so FileGet in Binary mode fills the whole string in
	''' one read; if FileLen fails, for example on a missing file, "" is returned.
	''' </summary>
	Public Function gfFileReadToString(lsFullFileName As String ) As String
		On Error Resume Next
		Dim lsRet As String = "" 

		Dim llFnr As Integer = FreeFile()
		Dim llSize As Long
		llSize = FileLen(lsFullFileName)

		' Under Resume Next, Err.Number still holds any error from FileLen, which decides whether
		' reading goes ahead.
		If Err.Number = 0 Then
			lsRet = Space(llSize)
			FileOpen(llFnr, lsFullFileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
			If Err.Number = 0 Then
				FileGet(llFnr, lsRet)
				FileClose(llFnr)
			End If
		End If

		Return lsRet
	End Function


	''' <summary>
	''' By default the buffer is written through the VB file functions; with lbCommandFile it is
	''' written with a StreamWriter in code page 437, replacing any existing content. The result is
	''' always "".
	''' </summary>
	Public Function gfFileWriteFromString(lsFullFileName As String , lsBuffer As String , Optional lbCommandFile As Boolean = false) As String
		On Error Resume Next

		If lbCommandFile = False Then
			Dim llFnr As Integer = FreeFile()
			Err.Clear()
			' Output mode creates or truncates the file, and LockWrite keeps others from writing
			' while it is open.
			FileOpen(llFnr, lsFullFileName, OpenMode.Output, OpenAccess.Write, OpenShare.LockWrite)
			If Err.Number = 0 Then
				Print(llFnr, lsBuffer)
				FileClose(llFnr)
			End If
			Else
			Dim leSW As System.IO.StreamWriter = New System.IO.StreamWriter(lsFullFileName, False, System.Text.Encoding.GetEncoding(437))
			If Err.Number = 0 Then
				leSW.Write(lsBuffer)
				leSW.Close()
				leSW.Dispose()
			End If
		End If

		Return ""

	End Function

	''' <summary>
	''' Returns "" at once if the program file does not exist. The working directory defaults to the
	''' program's folder. Redirected output forces a wait and is returned; it needs
	''' lbUseShellExecute False. A timeout of 0 or less waits without limit, and a positive one
	''' raises error 810 to the caller if the process is still running.
	''' </summary>
	Public Function gfRunCMD(lsProgramm As String , lsParameter As String , Optional lsWorkingDirectory As String  = "", Optional lbUseShellExecute As Boolean = false, Optional lbWaitForExit As Boolean = false, Optional llTimeOutSec As Long = 0, Optional lbRedirectStandardOutput As Boolean = false, Optional llWindowStyle As ProcessWindowStyle = ProcessWindowStyle.Hidden) As String
		On Error Resume Next
		Dim loStartInfo As New ProcessStartInfo()
		Dim lsReturn As String = "" 
		Dim lbTimeOut As Boolean = false
		Dim lfFI As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(lsProgramm)

		If lfFI.Exists = false Then Return lsReturn

		' Quotes are added only to ends that lack them, so an already quoted path stays unchanged.
		If Left(lsProgramm, 1) <> """" Then lsProgramm = """" & lsProgramm
		If Right(lsProgramm, 1) <> """" Then lsProgramm = lsProgramm & """"
		If lsWorkingDirectory = "" Then lsWorkingDirectory = lfFI.DirectoryName

		With loStartInfo
			.FileName = lsProgramm
			.Arguments = lsParameter
			.WorkingDirectory = lsWorkingDirectory
			.RedirectStandardOutput = lbRedirectStandardOutput
			.WindowStyle = llWindowStyle
			.UseShellExecute = lbUseShellExecute
		End With

		Dim lpProcess As Process = Process.Start(loStartInfo)

		If lbRedirectStandardOutput Then
			lbWaitForExit = True
			' The output is read to the end before waiting, which returns once the process closes
			' its output.
			lsReturn = lpProcess.StandardOutput.ReadToEnd
		End If

		If lbWaitForExit Then
			If llTimeOutSec <= 0 Then
				lpProcess.WaitForExit()
			Else
				' WaitForExit returns True when the process ended in time, so False means a
				' timeout; 5 seconds becomes 5000 ms.
				lbTimeOut = lpProcess.WaitForExit(llTimeOutSec * 1000)
				If lbTimeOut = False Then
					' The handler is switched off, so the error reaches the caller.
					On Error GoTo 0
					Err.Raise(810, , "Fehler beim starten des Programmes, Timeout!")
				End If
			End If
		End If

		lpProcess.Dispose()
		Return lsReturn

	End Function

	''' <summary>
	''' Collects the names between pairs of "%" and replaces each "%NAME%", ignoring case, with its
	''' Environ value; unset or empty variables stay as "%NAME%". For example, "%TEMP%\x" with TEMP
	''' set to "C:\T" gives "C:\T\x". An unmatched trailing "%" is ignored.
	''' </summary>
	Public Function gfReplaceEnvironVar(lsFullPath As String ) As String
		On Error Resume Next
		Dim lbFound As Boolean = false
		Dim llLoop As Long

		Dim leColl As Collection = New Collection
		Dim lsChar As String = "" 
		Dim lsEnvironVar As String = "" 
		Dim lsEnvironVarWert As String = "" 

		For  llLoop = 1 To Len(lsFullPath)
			lsChar = Mid(lsFullPath, llLoop, 1)
			If lsChar = "%" And lbFound = false Then
				lbFound = true
				lsEnvironVar = ""
			ElseIf lsChar = "%" And lbFound = true Then
				lbFound = false
				' The name is also the key; adding a name again raises an error that is skipped,
				' so each name is replaced only once, and the case-insensitive Replace covers all
				' its spellings.
				leColl.Add(lsEnvironVar, lsEnvironVar)
			Elseif lbFound = true then
				lsEnvironVar = lsEnvironVar & lsChar 
			End If
		Next

		If leColl.Count > 0 Then
			For  llLoop = 1 To leColl.Count
				lsEnvironVarWert = Environ(leColl(llLoop))
				If lsEnvironVarWert <> "" Then
					lsFullPath = Replace(lsFullPath, "%" + leColl(llLoop) + "%", lsEnvironVarWert, , , CompareMethod.Text)
				End If
			Next
		End If

		Return lsFullPath

	End Function

	''' <summary>
	''' Nothing gives False; FileInfo.Exists is False for a folder.
	''' </summary>
	Public Function gfFileExist(loFileInfo As System.IO.FileInfo) As Boolean
		On Error Resume Next
		Dim bRet As Boolean = false
		If loFileInfo Is Nothing = False Then
			If loFileInfo.Exists Then
				bRet = true
			End If
		End If

		Return bRet
	End Function

	Public Function gfFileExist(lsFileName As String) As Boolean
		On Error Resume Next
		Dim bRet As Boolean = false

		' A blank name counts as not existing, without creating a FileInfo.
		If Trim(lsFileName) <> "" Then
			Dim lfFI As New System.IO.FileInfo(lsFileName)
			bRet = gfFileExist(lfFI )
		End If

		Return bRet

	End Function


	Public Function gfDirExist(loDirInfo As System.IO.DirectoryInfo) As Boolean
		On Error Resume Next
		Dim bRet As Boolean = false
		If loDirInfo Is Nothing = False Then
			If loDirInfo.Exists Then
				bRet = true
			End If
		End If

		Return bRet
	End Function

	Public Function gfDirExist(lsDirName As String ) As Boolean
		On Error Resume Next
		Dim bRet As Boolean = false

		' A blank name counts as not existing, without creating a DirectoryInfo.
		If Trim(lsDirName) <> "" Then
			Dim lfDI As New System.IO.DirectoryInfo(lsDirName)
			bRet = gfDirExist(lfDI)
		End If

		Return bRet

	End Function

	Public Sub gsDemo_gsSetListViewColumnWidth()
		On Error Resume Next
	End Sub

	Public Sub gsDemo_gsListViewSortColumn()
		On Error Resume Next
	End Sub

	''' <summary>
	''' Clicking the column that is sorted ascending switches it to descending; any other click
	''' sorts ascending. With a SmallImageList, the icon is cleared from the previously sorted
	''' column and "ListViewSort_ASC" or "ListViewSort_DSC" is put on the new one; a missing key
	''' gives index -1, so no icon is shown. The cursor shows waiting during the sort and is then
	''' restored.
	''' </summary>
	Public Sub gsListViewSortColumn(livListView As ListView, liColumn As Integer)
		On Error Resume Next
		Dim loOldCursor As Cursor = Cursor.Current
		Dim loSort As INCL.ListViewSort
		Dim leSortOrderNew As SortOrder

		gsSetCursor(Cursors.WaitCursor)

		leSortOrderNew = SortOrder.Ascending


		If livListView.ListViewItemSorter Is Nothing = false Then
			' If the current sorter is not a ListViewSort, the cast fails and loSort stays
			' Nothing.
			loSort = livListView.ListViewItemSorter 

			If liColumn =  loSort.ColNr Then
				If  loSort.SortOrder = SortOrder.Ascending Then leSortOrderNew = SortOrder.Descending
			End If
		End If

		If livListView.SmallImageList Is Nothing = False Then
			If loSort Is Nothing = FALSE Then
				livListView.Columns(loSort.ColNr).ImageIndex = -1
			End If

			If leSortOrderNew = SortOrder.Ascending Then
				livListView.Columns(liColumn).ImageIndex = livListView.SmallImageList.Images.IndexOfKey("ListViewSort_ASC") 
			Else
				livListView.Columns(liColumn).ImageIndex = livListView.SmallImageList.Images.IndexOfKey("ListViewSort_DSC") 
			End If

		End If

		With livListView
			.ListViewItemSorter = New INCL.ListViewSort(liColumn, leSortOrderNew)
			.Sort()
		End With

		gsSetCursor(loOldCursor)

	End Sub

	Public Sub gsSetListViewColumnWidth(livListView As ListView)
		On Error Resume Next
		If livListView.Items.Count <= 0 Then
			Exit Sub
		End If

		Dim lcColHead As ColumnHeader

		For Each lcColHead In livListView.Columns
			' A width of -1 sizes each column to its longest item text; an empty list returns
			' earlier and keeps its widths.
			lcColHead.Width = -1
		Next

	End Sub

#End Region

End Module
