' Shared Windows Forms helpers grouped in one module: screen and working-area sizes, log and item
' handling for list and combo boxes, per-form size and position files, the current-user Run
' registry entry, batch enabling of buttons, redraw suspension and elevated process launch. Log
' helpers write Shift-JIS text into Log or LogErr folders under the application path and clear the
' list box afterwards. Folder getters create their folder on every call, so callers never create
' it themselves. pMsgBoxXy computes a pixel position into mlngX and mlngY, which the CBT hook
' procedure reads when it moves the activated window and releases mlngHandleToHookProc.
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Drawing.Text
Imports Microsoft.Win32
Imports System.IO
Imports System.DirectoryServices

Module basCommForm
	''' <summary>
	''' Separator between key and value in form setting lines, e.g. "FORM_TOP:120"; the key looked
	''' up keeps this colon.
	''' </summary>
	Const mKEY_KUGI As String = ":"
	''' <summary>
	''' Hook handle that the CBT hook procedure passes to UnhookWindowsHookEx once it has moved the
	''' window.
	''' </summary>
	Dim mlngHandleToHookProc As Long
	Private mAssembly As [Assembly]
	''' <summary>
	''' Target window position in pixels, written by pMsgBoxXy and read by the hook procedure as
	''' SetWindowPos coordinates.
	''' </summary>
	Private mlngX As Long = 0
	Private mlngY As Long = 0

	''' <summary>
	''' Sent with wParam 0 to suspend painting and 1 to resume it.
	''' </summary>
	Private Const WM_SETREDRAW As Integer = &HB
	Private Const SPI_GETWORKAREA As Integer = 48
	''' <summary>
	''' Prefix put before each error line added to a log list box.
	''' </summary>
	Public Const pMSG_ERROR As String = "[ERROR]:"

	''' <summary>
	''' Shared grid display formats: "0.#" shows at most one decimal, so 12.34 shows as 12.3 and 5
	''' as 5.
	''' </summary>
	Public pDATAGRIDVIEW_FORMAT_NUMBER = "0.#"
	Public pDATAGRIDVIEW_DATE = "yyyy/MM/dd HH:mm:ss"

#Region "Declare"

	Private Declare Function GetCursorPos Lib "user32" (ByRef lpPoint As pinfPOINTAPI) As Integer
	Private Declare Function SetWindowsHookEx Lib "user32.dll" Alias "SetWindowsHookExA" (ByVal idHook As Integer, ByVal lpfn As Integer, ByVal hMod As Integer, ByVal dwThreadId As Integer) As Integer
	Private Declare Function SetWindowPos Lib "user32.dll" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
	Private Declare Function UnhookWindowsHookEx Lib "user32.dll" (ByVal hHook As Integer) As Integer

	''' <summary>
	''' Fills the RECT by reference; a nonzero return means the call succeeded.
	''' </summary>
	Private Declare Function SystemParametersInfo Lib "USER32" Alias "SystemParametersInfoA" (ByVal uAction As Integer, ByVal uParam As Integer, ByRef lpvParam As infRect, ByVal fuWinIni As Integer) As Integer

#End Region

	''' <summary>
	''' Field order and Integer sizes match the Win32 RECT, so it can be passed ByRef to
	''' SystemParametersInfo.
	''' </summary>
	Public Structure infRect
		Dim Left As Integer
		Dim Top As Integer
		Dim Right As Integer
		Dim Bottom As Integer
	End Structure

	''' <summary>
	''' Matches the Win32 POINT layout that GetCursorPos fills.
	''' </summary>
	Private Structure pinfPOINTAPI
		Dim x As Integer
		Dim y As Integer
	End Structure

#Region "スクリーンの大きさを取得する Structures"

	Public Structure pinfWH
		Dim h As Integer
		Dim w As Integer
	End Structure

	''' <summary>
	''' One list value plus a flag showing it has already been paired with a value from the other
	''' list.
	''' </summary>
	Private Structure pinfChkData
		Dim strValue As String
		Dim bolFind As Boolean
	End Structure
#End Region

	Public Function pGetPrimaryScreenWH() As pinfWH
		' Bounds cover the whole primary monitor, taskbar included.
		pGetPrimaryScreenWH.h = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
		pGetPrimaryScreenWH.w = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
	End Function

	''' <summary>
	''' GetBounds returns the monitor that holds most of the form, not the form's own size.
	''' </summary>
	Public Function pGetDisplayScreenWH(objF As Form) As pinfWH
		pGetDisplayScreenWH.h = Screen.GetBounds(objF).Height
		pGetDisplayScreenWH.w = Screen.GetBounds(objF).Width
	End Function

	''' <summary>
	''' Like pGetDisplayScreenWH, but taskbar and docked bars are excluded.
	''' </summary>
	Public Function pGetDisplayWorkingScreenWH(objF As Form) As pinfWH
		pGetDisplayWorkingScreenWH.h = Screen.GetWorkingArea(objF).Height
		pGetDisplayWorkingScreenWH.w = Screen.GetWorkingArea(objF).Width
	End Function


	Public Function pGetFormClientSize(objF As Form) As pinfWH
		Dim wkSize As New Size
		' ClientSize leaves out borders and the title bar.
		wkSize = objF.ClientSize
		pGetFormClientSize.h = wkSize.Height
		pGetFormClientSize.w = wkSize.Width
	End Function


	''' <summary>
	''' Adds each string in order, prefixed with pMSG_ERROR when bolErr is set, then selects the
	''' last item so the box scrolls to the newest line. pDoevents lets the box repaint during long
	''' work. An empty input list adds nothing.
	''' </summary>
	Public Sub pPutLogListBox(strlog As List(Of String), bolErr As Boolean, lstLog As ListBox)
		Dim lngCou As Integer = 0
		Dim strOnelog As String = ""
		lngCou = 0
		For lngCou = 0 To strlog.Count - 1
			strOnelog = strlog.Item(lngCou)
			If Not bolErr Then
				lstLog.Items.Add(strOnelog)
			Else
				lstLog.Items.Add(pMSG_ERROR & strOnelog)
			End If
		Next

		lstLog.SelectedIndex = lstLog.Items.Count - 1
		pDoevents()
	End Sub


	''' <summary>
	''' Single-message form of the overload above, with the same prefixing, selection and repaint.
	''' </summary>
	Public Sub pPutLogListBox(strMsg As String, bolErr As Boolean, lstLog As ListBox)
		If Not bolErr Then
			lstLog.Items.Add(strMsg)
		Else
			lstLog.Items.Add(pMSG_ERROR & strMsg)
		End If
		lstLog.SelectedIndex = lstLog.Items.Count - 1
		pDoevents()
	End Sub

	''' <summary>
	''' Flushes the log list box to Log\log_&lt;FORM NAME&gt;_&lt;yyyyMMddHHmmss&gt;.txt, or to a
	''' name ending in _end.txt when bolEndApp is set. A header block goes first, then every item,
	''' and the list is cleared. Write errors are swallowed.
	''' </summary>
	Public Sub pListBoxLogPutToFileLog(objFrm As Form, lstLog As ListBox, Optional bolEndApp As Boolean = False)
		Dim strPath As String = pGetFolderLog()
		Dim strFile As String = ""
		Dim strPathFile As String = ""
		Dim lngCou As Integer = 0
		Dim stW As System.IO.StreamWriter = Nothing
		Dim bolPlusMode As Boolean = False

		pCreateFolder(strPath)
		If Not bolEndApp Then
			strFile = "log_" & objFrm.Name.ToUpper & "_" & Now.ToString("yyyyMMddHHmmss") & ".txt"
		Else
			strFile = "log_" & objFrm.Name.ToUpper & "_" & Now.ToString("yyyyMMddHHmmss") & "_end.txt"
		End If
		strPathFile = pAdd_PathFileNet(strPath, strFile)

		' The file name is built first, but nothing is written for an empty list; the Log folder
		' is still created.
		If lstLog.Items.Count = 0 Then
			Exit Sub
		End If

		pRetVal = pChk_File(strPathFile)
		' Any result other than failed switches to append mode, so a second flush within the same
		' second adds to the file instead of overwriting it.
		If pRetVal <> eRetCode.failed Then
			bolPlusMode = True
		End If

		Try
			stW = New StreamWriter(strPathFile, bolPlusMode, System.Text.Encoding.GetEncoding("Shift-JIS"))
			'#----|----|----|----|----|----|----|----|----|----|
			stW.WriteLine("#----|----|----|----|----|----|----|----|----|----|")
			stW.WriteLine("#")
			stW.WriteLine("# Create      : " & Now.ToString("yyyy/MM/dd HH:mm:ss"))
			stW.WriteLine("# App Name    : " & pGetAppExeName())
			stW.WriteLine("# App Version : " & pGetAppVersion(True))
			stW.WriteLine("#")
			stW.WriteLine("#----|----|----|----|----|----|----|----|----|----|")

			lngCou = 0
			For lngCou = 0 To lstLog.Items.Count - 1
				stW.WriteLine(lstLog.Items(lngCou))
			Next
			' The list is cleared only after every item has been written; if an exception occurs
			' first, the items stay in the box.
			lstLog.Items.Clear()
			If bolEndApp Then
				stW.WriteLine("")
				stW.WriteLine("##### アプリを終了します. #####")
			End If

			stW.Close()
		Catch ex As Exception

		Finally
			' Calling Close again after the Close in the Try block does no harm with a
			' StreamWriter.
			If stW IsNot Nothing Then stW.Close()
		End Try
	End Sub


	''' <summary>
	''' Deletes .txt files at the top of the Log folder whose creation time is at or before now
	''' minus intDayNum days. With 30 at noon, files created up to noon 30 days earlier go. Zero
	''' means 90, and a negative count moves the cutoff into the future, so every file qualifies.
	''' </summary>
	Public Sub pDelLogFolderLogFiles(Optional intDayNum As Integer = 0)
		Dim strPath As String = pGetFolderLog()
		Dim strFiles() As String = Nothing
		Dim lngCou As Integer = 0
		Dim dtDelDate As DateTime

		If intDayNum = 0 Then
			intDayNum = 90
		End If

		dtDelDate = DateAdd(DateInterval.Day, intDayNum * -1, Now)

		pCreateFolder(strPath)
		' Errors from listing or deleting stop the sweep without being reported.
		Try
			strFiles = Directory.GetFiles(strPath, "*.txt", SearchOption.TopDirectoryOnly)
			If strFiles.Length = 0 Then
				Exit Sub
			End If

			lngCou = 0
			For lngCou = 0 To strFiles.Length - 1
				If pGetFileInfo(strFiles(lngCou), False, True).DateCreate <= dtDelDate Then
					pFileDelete(strFiles(lngCou), "")
				End If
			Next
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' h is the height of a horizontal scroll bar and w is the width of its thumb.
	''' </summary>
	Public Function pGetScrollBarWH() As pinfWH
		pGetScrollBarWH.h = SystemInformation.HorizontalScrollBarHeight
		pGetScrollBarWH.w = SystemInformation.HorizontalScrollBarThumbWidth
	End Function

	Public Function pGetPathSetting() As String
		Return pGetFolderSetting()
	End Function

	Public Function pGetPathLog() As String
		Return pGetFolderLog()
	End Function

	Public Function pGetPathLogErr() As String
		Return pGetFolderLogErr()
	End Function

	''' <summary>
	''' Returns the Setting folder under the application path, creating it if needed, as the Log and
	''' LogErr getters below also do.
	''' </summary>
	Public Function pGetFolderSetting() As String
		Dim strPath As String = pAdd_PathFileNet(pGetAppPath(), "Setting")
		pCreateFolder(strPath)
		Return strPath
	End Function

	Public Function pGetFolderLog() As String
		Dim strPath As String = pAdd_PathFileNet(pGetAppPath(), "Log")
		pCreateFolder(strPath)
		Return strPath
	End Function

	Public Function pGetFolderLogErr() As String
		Dim strPath As String = pAdd_PathFileNet(pGetAppPath(), "LogErr")
		pCreateFolder(strPath)
		Return strPath
	End Function

	''' <summary>
	''' Returns the primary monitor's work area as start and end corners; all four stay 0 when the
	''' call fails or throws.
	''' </summary>
	Public Sub pGetScreenAreaXy(ByRef rlngSx As Integer, ByRef rlngSy As Integer, ByRef rlngEx As Integer, ByRef rlngEy As Integer)
		Dim infR As New infRect
		rlngSx = 0 : rlngSy = 0 : rlngEx = 0 : rlngEy = 0
		Try
			If SystemParametersInfo(SPI_GETWORKAREA, 0, infR, 0) <> 0 Then
				rlngSx = infR.Left
				rlngSy = infR.Top
				rlngEx = infR.Right
				rlngEy = infR.Bottom
			End If
		Catch ex As Exception

		End Try
	End Sub


	''' <summary>
	''' Returns ok only if the combo text, after pIn2String, equals some item. The match is exact
	''' unless bolUpper makes both sides upper case. Empty text returns failed without searching.
	''' </summary>
	Public Function pChkCurrText2ComboBoxItems(objCmb As ComboBox, Optional bolUpper As Boolean = False) As eRetCode
		Dim strVal As String = pIn2String(objCmb.Text, False, "", False)
		Dim strval2 As String = ""
		Dim lngCou As Integer = 0
		Dim bolCheck As Boolean = False
		'***** Check *****
		If strVal.Length = 0 Then
			Return eRetCode.failed
		End If

		If bolUpper Then
			strval2 = UCase(strVal)
		Else
			strval2 = strVal
		End If

		For lngCou = 0 To objCmb.Items.Count - 1
			If strval2 = If(bolUpper, UCase(objCmb.Items(lngCou)), objCmb.Items(lngCou).ToString) Then
				'------ Check End --------
				bolCheck = True
				Exit For
			End If
		Next

		If bolCheck Then
			Return eRetCode.ok
		Else
			Return eRetCode.failed
		End If
	End Function

	''' <summary>
	''' Adds one entry with many options. When bolCRLF is set, each CRLF-separated line becomes its
	''' own item, with no duplicate check and no time header. Otherwise an item equal to the text is
	''' searched for: if found, it is reselected rather than added again. BeginUpdate and EndUpdate
	''' bracket the work so the box repaints once.
	''' </summary>
	Public Sub pAddListBoxItem(strText As String, ByRef objLst As ListBox, Optional bolFindChk As Boolean = True, Optional bolPutTime As Boolean = False, Optional bolSelected As Boolean = True, Optional bolTimeHeader As Boolean = False, Optional bolLastSelected As Boolean = False, Optional bolCRLF As Boolean = False, Optional bolBeginUpdate As Boolean = True)
		Dim lngCou As Integer = 0
		Dim bolFind As Boolean = False
		Dim strWk() As String
		Dim bolHead As Boolean = False

		ReDim strWk(0)

		'***** 描画停止 *****
		If bolBeginUpdate Then
			objLst.BeginUpdate()
		End If

		If bolCRLF Then
			If InStr(strText, vbCrLf) = 0 Then
				objLst.Items.Add(strText)
			Else
				strWk = Split(strText, vbCrLf)
				' InStr is 1-based, so 1 means the text starts with a tab. Then every later line
				' also gets a tab and stays indented: vbTab & "a" & vbCrLf & "b" gives vbTab & "a"
				' and vbTab & "b".
				If InStr(strText, vbTab) = 1 Then bolHead = True
				For lngCou = 0 To UBound(strWk)
					If Not bolHead Then
						objLst.Items.Add(strWk(lngCou))
					Else
						If lngCou = 0 Then
							objLst.Items.Add(strWk(lngCou))
						Else
							objLst.Items.Add(vbTab & strWk(lngCou))
						End If
					End If
				Next
			End If
		Else
			'******* Header Add *******
			If bolTimeHeader Then
				strText = Format(Now, "HH:mm:ss") & " : " & strText
			End If
			If objLst.Items.Count = 0 Then
				' An empty box can hold no duplicate, so the search is skipped.
				GoTo NextProcess
			End If

			If bolFindChk Then
				For lngCou = 0 To objLst.Items.Count - 1
					If objLst.Items.Item(lngCou) = strText Then
						bolFind = True
						' A duplicate is never re-added, and bolPutTime is then skipped too.
						If Not bolSelected Then
							Exit For
						Else
							objLst.SelectedIndex = lngCou
							Exit For
						End If
					End If
				Next
			End If

NextProcess:
			If Not bolFind Then
				objLst.Items.Add(strText)
				If bolSelected Then
					' In a sorted box the new item can land anywhere, so its index is found by
					' searching for the first equal item.
					If Not objLst.Sorted Then
						objLst.SelectedIndex = objLst.Items.Count - 1
					Else
						For lngCou = 0 To objLst.Items.Count - 1
							If objLst.Items.Item(lngCou) = strText Then
								objLst.SelectedIndex = lngCou
								Exit For
							End If
						Next
					End If
				End If
				' A "--" timestamp line follows the new item and becomes the selection.
				If bolPutTime Then
					objLst.Items.Add("--" & Now.ToString)
					objLst.SelectedIndex = objLst.Items.Count - 1
				End If
			End If
		End If

		' Applied last, so it overrides any selection made above.
		If bolLastSelected Then objLst.SelectedIndex = objLst.Items.Count - 1
		'***** 描画再開 *****
		If bolBeginUpdate Then
			objLst.EndUpdate()
			objLst.Refresh()
		End If
	End Sub


	''' <summary>
	''' Copies items as objects. Sorted is switched off after the clear, so the target keeps the
	''' source order.
	''' </summary>
	Public Sub pAddListBoxToListBox(objLstFrom As ListBox, ByRef objLstTo As ListBox)
		Dim lngCou As Integer = 0
		objLstTo.Items.Clear()
		objLstTo.Sorted = False
		For lngCou = 0 To objLstFrom.Items.Count - 1
			objLstTo.Items.Add(objLstFrom.Items(lngCou))
		Next
	End Sub

	Public Sub pAddComboBoxToComboBox(objCmbFrom As ComboBox, ByRef objCmbTo As ComboBox)
		Dim lngCou As Integer = 0
		objCmbTo.Items.Clear()
		objCmbTo.Sorted = False
		For lngCou = 0 To objCmbFrom.Items.Count - 1
			objCmbTo.Items.Add(objCmbFrom.Items(lngCou))
		Next
	End Sub


	''' <summary>
	''' Checks whether both list boxes hold the same values with the same counts, in any order. Each
	''' From value must pair with a different To value: {a,a,b} against {a,b,b} pairs a and b only,
	''' so 2 of 3 match and failed is returned. The result is returned as an Object holding
	''' eRetCode.
	''' </summary>
	Public Function pChkListBoxAtoB(objLstFrom As ListBox, objLstTo As ListBox)
		Dim lngRet As eRetCode = eRetCode.ok
		Dim lngCou As Integer = 0
		Dim i As Integer = 0

		Dim infFrom() As pinfChkData = Nothing
		Dim infTo() As pinfChkData = Nothing
		Dim intCou As Integer = 0
		Dim intOKC As Integer = 0
		' ---- リストの数が異なっていれば, エラー
		If objLstFrom.Items.Count <> objLstTo.Items.Count Then
			lngRet = eRetCode.failed
		Else
			' Two empty lists count as equal.
			If objLstFrom.Items.Count = 0 And objLstTo.Items.Count = 0 Then
				lngRet = eRetCode.ok
			Else
				ReDim infFrom(objLstFrom.Items.Count - 1)
				ReDim infTo(objLstTo.Items.Count - 1)
				' ---- データ移行
				For lngCou = 0 To objLstFrom.Items.Count - 1
					infFrom(lngCou).strValue = pIn2String(objLstFrom.Items(lngCou), False, "", False)
					infFrom(lngCou).bolFind = False
				Next
				For lngCou = 0 To objLstTo.Items.Count - 1
					infTo(lngCou).strValue = pIn2String(objLstTo.Items(lngCou), False, "", False)
					infTo(lngCou).bolFind = False
				Next
				intCou = infFrom.Length
				For lngCou = 0 To infFrom.Length - 1
					For i = 0 To infTo.Length - 1
						' A To entry that is already paired is skipped, so duplicates must match
						' one to one.
						If infTo(i).bolFind Then GoTo NextI
						If infFrom(lngCou).strValue = infTo(i).strValue Then
							infFrom(lngCou).bolFind = True
							infTo(i).bolFind = True
							intOKC += 1
							Exit For
						End If
NextI:
					Next
				Next
				' The lengths are already equal and pairing is one to one, so a full pair count
				' proves the lists are equal.
				If intOKC <> intCou Then
					lngRet = eRetCode.failed
				End If
			End If
		End If
		pChkListBoxAtoB = lngRet
	End Function

	''' <summary>
	''' Same flow as pAddListBoxItem without the CRLF mode or BeginUpdate. A duplicate that is found
	''' gets checked instead of selected; a new item is selected, not checked.
	''' </summary>
	Public Sub pAddCheckedListBoxItem(strText As String, ByRef objLst As CheckedListBox, Optional bolFindChk As Boolean = True, Optional bolPutTime As Boolean = False, Optional bolSelected As Boolean = True, Optional bolTimeHeader As Boolean = False, Optional bolLastSelected As Boolean = False)
		Dim lngCou As Integer = 0
		Dim bolFind As Boolean = False

		If bolTimeHeader Then
			strText = Format(Now, "HH:mm:ss") & " : " & strText
		End If

		If objLst.Items.Count = 0 Then
			GoTo NextProcess
		End If

		If bolFindChk Then
			For lngCou = 0 To objLst.Items.Count - 1
				If objLst.Items.Item(lngCou) = strText Then
					bolFind = True
					If Not bolSelected Then
						Exit For
					Else
						objLst.SetItemChecked(lngCou, True)
						Exit For
					End If
				End If
			Next
		End If

NextProcess:
		If Not bolFind Then
			objLst.Items.Add(strText)
			If bolSelected Then
				If Not objLst.Sorted Then
					objLst.SelectedIndex = objLst.Items.Count - 1
				Else
					For lngCou = 0 To objLst.Items.Count - 1
						If objLst.Items.Item(lngCou) = strText Then
							objLst.SelectedIndex = lngCou
							Exit For
						End If
					Next
				End If
			End If
			If bolPutTime Then
				objLst.Items.Add("--" & Now.ToString)
				objLst.SelectedIndex = objLst.Items.Count - 1
			End If
		End If
		If bolLastSelected Then objLst.SelectedIndex = objLst.Items.Count - 1

	End Sub

	''' <summary>
	''' Combo form of the add: matches on ToString, adds only when no match is found, and selects
	''' the item only if bolSelected is set, which is off by default.
	''' </summary>
	Public Sub pAddComboBoxItem(strText As String, ByRef objCmb As ComboBox, Optional bolFindChk As Boolean = True, Optional bolSelected As Boolean = False, Optional bolTimeHeader As Boolean = False)
		Dim lngCou As Integer = 0
		Dim bolFind As Boolean = False

		If objCmb.Items.Count = 0 Then
			GoTo NextProcess
		End If

		If bolFindChk Then
			For lngCou = 0 To objCmb.Items.Count - 1
				If objCmb.Items(lngCou).ToString = strText Then
					bolFind = True
					If Not bolSelected Then
						Exit For
					Else
						objCmb.SelectedIndex = lngCou
						Exit For
					End If
				End If
			Next
		End If

NextProcess:
		If Not bolFind Then
			objCmb.Items.Add(strText)
			If bolSelected Then
				objCmb.SelectedIndex = objCmb.Items.Count - 1
			End If
		End If
	End Sub

	''' <summary>
	''' Copies the string forms of the items. An exception stops the copy and leaves the target
	''' partly filled.
	''' </summary>
	Public Sub pComboBox2ComboBox(objCmbFrom As ComboBox, objCmbTo As ComboBox)
		Dim lngCou As Integer = 0

		Try
			objCmbTo.Items.Clear()
			For lngCou = 0 To objCmbFrom.Items.Count - 1
				objCmbTo.Items.Add(objCmbFrom.Items(lngCou).ToString())
			Next
		Catch ex As Exception
			'----- なにもしない
		End Try
	End Sub

	Public Sub pComboBox2ListBox(objCmbFrom As ComboBox, objListTo As ListBox, Optional bolAddSpace As Boolean = True)
		Dim lngCou As Integer = 0

		Try
			objListTo.Items.Clear()
			For lngCou = 0 To objCmbFrom.Items.Count - 1
				' bolAddSpace True copies every item; False drops items for which pIn2String
				' returns an empty string.
				If bolAddSpace Then
					objListTo.Items.Add(objCmbFrom.Items(lngCou).ToString())
				Else
					If pIn2String(objCmbFrom.Items(lngCou).ToString(), False, "", False) <> "" Then
						objListTo.Items.Add(objCmbFrom.Items(lngCou).ToString())
					End If
				End If
			Next
		Catch ex As Exception
			'----- なにもしない
		End Try
	End Sub

	Public Sub pListBox2ComboBox(objListFrom As ListBox, objCmbTo As ComboBox, Optional bolAddSpace As Boolean = True)
		Dim lngCou As Integer = 0

		Try
			objCmbTo.Items.Clear()
			For lngCou = 0 To objListFrom.Items.Count - 1
				If bolAddSpace Then
					objCmbTo.Items.Add(objListFrom.Items(lngCou).ToString())
				Else
					If pIn2String(objListFrom.Items(lngCou).ToString(), False, "", False) <> "" Then
						objCmbTo.Items.Add(objListFrom.Items(lngCou).ToString())
					End If
				End If
			Next
		Catch ex As Exception
			'----- なにもしない
		End Try
	End Sub

	''' <summary>
	''' Selects the first item whose text equals strIn exactly. With no match, or when pIn2String
	''' gives empty for strIn, the current selection is kept.
	''' </summary>
	Public Sub pComboBox2SelectIndex(objCmb As ComboBox, strIn As String)
		Dim lngCou As Integer = 0
		Try
			If pIn2String(strIn, False, "", False) <> "" Then
				For lngCou = 0 To objCmb.Items.Count - 1
					If objCmb.Items(lngCou).ToString() = strIn Then
						objCmb.SelectedIndex = lngCou
						Exit For
					End If

				Next
			End If
		Catch ex As Exception

		End Try
	End Sub
	''' <summary>
	''' Top-level buttons and check boxes are enabled or disabled by bolTabStop. Inside the panel
	''' named objPanelName (case-insensitive), or every panel when bolAll is set, only TextBox
	''' children have TabStop changed. Types are matched by exact runtime type name, so derived
	''' control classes are not affected.
	''' </summary>
	Public Sub pPanelControlOnTextBoxTabStop(objF As Form, objPanelName As String, bolTabStop As Boolean, Optional bolAll As Boolean = False)
		Dim vControl As Control
		Dim hControl As Control
		objPanelName = objPanelName.ToUpper

		Try
			For Each vControl In objF.Controls
				If vControl.GetType().Name.ToLower = "button" Then
					vControl.Enabled = bolTabStop
				ElseIf vControl.GetType().Name.ToLower = "checkbox" Then
					vControl.Enabled = bolTabStop
				ElseIf vControl.GetType().Name.ToLower = "panel" Then
					If bolAll Or objPanelName = vControl.Name.ToUpper Then
						For Each hControl In vControl.Controls
							If hControl.GetType().Name.ToLower = "button" Then
							ElseIf hControl.GetType().Name.ToLower = "chkeckbox" Then
							ElseIf hControl.GetType().Name.ToLower = "textbox" Then
								hControl.TabStop = bolTabStop
							End If
						Next
					End If
				End If
			Next
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Writes every item to a new Shift-JIS file, overwriting any file of the same name, then
	''' clears the box. It returns the path even when writing failed. A header with no underscore
	''' gets one added: "MAIN" gives log_MAIN_&lt;stamp&gt;.txt. A header that has one is used as
	''' is: "A_B" gives log_A_B&lt;stamp&gt;.txt.
	''' </summary>
	Public Function pLogListBoxPutToFile(objLst As ListBox, Optional strFileHeader As String = "", Optional bolErrFolder As Boolean = False) As String
		Dim strPathFile As String = ""
		Dim strPath As String = pGetFolderAppPathLog()
		Dim strFile As String = "log_" & Now.ToString("yyyyMMddHHmmss") & ".txt"
		Dim lngCou As Integer = 0
		Dim stW As System.IO.StreamWriter = Nothing

		If bolErrFolder Then
			strPath = pGetFolderAppPathLogErr()
		End If
		pCreateFolder(strPath)
		If strFileHeader.Length <> 0 Then
			If strFileHeader.IndexOf("_") = -1 Then
				strFile = "log_" & strFileHeader & "_" & Now.ToString("yyyyMMddHHmmss") & ".txt"
			Else
				strFile = "log_" & strFileHeader & Now.ToString("yyyyMMddHHmmss") & ".txt"
			End If
		End If

		strPathFile = pAdd_PathFileNet(strPath, strFile)

		Try
			stW = New StreamWriter(strPathFile, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
			lngCou = 0
			For lngCou = 0 To objLst.Items.Count - 1
				stW.WriteLine(objLst.Items(lngCou))
			Next
			stW.Close()
			' The list is cleared only after a complete write.
			objLst.Items.Clear()
		Catch ex As Exception

		Finally
			If stW IsNot Nothing Then stW.Close()
		End Try
		pLogListBoxPutToFile = strPathFile
	End Function

	''' <summary>
	''' Enables or disables buttons and check boxes on the form and in panels. With bolTagCheck, any
	''' control whose Tag is non-empty is left alone, including a tagged panel and all its children.
	''' With bolPanelBt False, the panel itself is toggled instead, which affects its children
	''' through the WinForms Enabled rule.
	''' </summary>
	Public Sub pEnabledCommandButton(objF As Form, bolOn As Boolean, Optional bolTagCheck As Boolean = False, Optional bolPanelBt As Boolean = True)
		Dim vControl As System.Windows.Forms.Control
		Dim hControl As System.Windows.Forms.Control
		Dim fControl As System.Windows.Forms.Control
		For Each vControl In objF.Controls
			If bolTagCheck And pIn2String(vControl.Tag, False, "", False) <> "" Then
				' **** OK ****
			Else
				If vControl.GetType().Name.ToLower = "button" Then
					vControl.Enabled = bolOn
				ElseIf vControl.GetType().Name.ToLower = "checkbox" Then
					vControl.Enabled = bolOn
				ElseIf vControl.GetType().Name.ToLower = "panel" Then
					'***** Panel ******
					If bolPanelBt Then
						' Children are walked two panel levels deep. A GoTo ForNext, or a Continue For
						' in the inner panel, skips only the rest of the checks for that one child.
						For Each hControl In vControl.Controls
							If hControl.GetType().Name.ToLower = "button" Then
								If bolTagCheck And pIn2String(hControl.Tag, False, "", False) <> "" Then
									GoTo ForNext
								Else
									hControl.Enabled = bolOn
								End If
							End If
							If hControl.GetType().Name.ToLower = "checkbox" Then
								If bolTagCheck And pIn2String(hControl.Tag, False, "", False) <> "" Then
									GoTo ForNext
								Else
									hControl.Enabled = bolOn
								End If
							End If
							If hControl.GetType().Name.ToLower = "panel" Then
								For Each fControl In hControl.Controls
									If fControl.GetType().Name.ToLower = "button" Then
										If bolTagCheck And pIn2String(fControl.Tag, False, "", False) <> "" Then
											Continue For
										Else
											fControl.Enabled = bolOn
										End If
									End If
									If fControl.GetType().Name.ToLower = "checkbox" Then
										If bolTagCheck And pIn2String(fControl.Tag, False, "", False) <> "" Then
											Continue For
										Else
											fControl.Enabled = bolOn
										End If
									End If
								Next
							End If
ForNext:
						Next
					Else
						vControl.Enabled = bolOn
					End If
				End If
			End If
		Next
		' Disabling also shows the wait cursor across the application, and enabling restores the
		' default cursor.
		If Not bolOn Then

			Cursor.Current = Cursors.WaitCursor
			Application.UseWaitCursor = True
		Else

			Cursor.Current = Cursors.Default
			Application.UseWaitCursor = False
		End If
		pDoevents()
	End Sub

	''' <summary>
	''' Replaces the combo items with the string forms of the list items.
	''' </summary>
	Public Sub pSetListBox2ComboBox(objLst As ListBox, objCmb As ComboBox)
		Dim lngCou As Integer = 0

		objCmb.Items.Clear()
		For lngCou = 0 To objLst.Items.Count - 1
			objCmb.Items.Add(objLst.Items(lngCou).ToString())
		Next

	End Sub

	Public Sub pSetListBox2ListBox(objLstFrom As ListBox, objLstTo As ListBox)
		Dim lngCou As Integer = 0

		objLstTo.Items.Clear()
		For lngCou = 0 To objLstFrom.Items.Count - 1
			objLstTo.Items.Add(objLstFrom.Items(lngCou).ToString())
		Next

	End Sub

	''' <summary>
	''' Loads or saves a form's size and position in a "KEY:value" Shift-JIS file. The file name is
	''' built from the form name, plus "_&lt;user&gt;_" when bolFileUserNameAdd is set, plus the Tag
	''' when bolSetTagName is set and the Tag is non-empty. For example, frmMain with user u and Tag
	''' T gives frmMain_u__T_frm.ini. Load returns failed when no file exists, after applying the
	''' default layout.
	''' </summary>
	Public Function pGetSaveFormSetting(bolGet As eGetSave, objF As Form, Optional bolSetWidthHeight As Boolean = True, Optional bolSetTagName As Boolean = False, Optional bolSetTopLeft As Boolean = True, Optional bolSetYZero As Boolean = False, Optional bolSetXZero As Boolean = False, Optional bolSetFirstFormWH As Boolean = False, Optional bolPathExe As Boolean = False, Optional bolFileUserNameAdd As Boolean = False) As eRetCode
		Dim lngRet As eRetCode = eRetCode.failed
		Dim objScr As Screen
		Dim lngScreenWidth As Integer = 0
		Dim strError As String = ""
		Dim strRead As String = ""
		Dim lngIndex As Integer = 0
		Dim strKomoku As String
		Dim dblNumber As Double = 0
		Dim strPath As String = pGetPath2GalratecAppSettingExeRoute()
		Dim strFile As String = ""
		Dim strUserName As String = pIn2String(objF.Tag, False, "", False)
		Dim strFUser As String = ""

		If Not bolPathExe Then
			strPath = pGetPath2GalratecAppSettingExeRoute()
		Else
			strPath = pGetPath2Exe()
		End If

		If bolFileUserNameAdd Then
			strFUser = "_" & pGetUserName() & "_"
		End If

		pCreatePath(strPath)

		If Not bolSetTagName Then
			strFile = strPath & "\" & objF.Name & strFUser & "_frm.ini"
		Else
			If strUserName.Length = 0 Then
				strFile = strPath & "\" & objF.Name & strFUser & "_frm.ini"
			Else
				strFile = strPath & "\" & objF.Name & strFUser & "_" & strUserName & "_frm.ini"
			End If
		End If

		Try
			If bolGet = eGetSave.eGet Then
				If Not System.IO.File.Exists(strFile) Then
					Try
						If bolSetFirstFormWH Then
							With objF
								.Width = Screen.PrimaryScreen.WorkingArea.Width
								.Height = Screen.PrimaryScreen.WorkingArea.Height
							End With
						End If
						If bolSetTopLeft Then
							With objF
								' Centers the form in the primary working area; the Double result
								' is rounded to an Integer, so width 1920 and form 1000 give Left
								' 460.
								.Left = (Screen.PrimaryScreen.WorkingArea.Width - .Width) / 2
								.Top = (Screen.PrimaryScreen.WorkingArea.Height - .Height) / 2
							End With
						Else
							If bolSetXZero Then
								objF.Left = 0
							End If
							If bolSetYZero Then
								objF.Top = 0
							End If
						End If
					Catch ex As Exception

					End Try

					' failed tells the caller that defaults were applied because nothing was
					' saved.
					lngRet = eRetCode.failed
				Else
					Try
						'****** 表示外の場合, "FORM_LEFT", "FORM_TOP" を補正する.
						lngScreenWidth = 0
						' The summed working widths of all monitors serve as the right limit for a
						' saved Left value.
						For Each objScr In Screen.AllScreens
							lngScreenWidth = lngScreenWidth + objScr.WorkingArea.Width
						Next
						With New StreamReader(strFile, System.Text.Encoding.GetEncoding("Shift-JIS"))
							Do
								strRead = .ReadLine()
								' Blank lines and the dashed separator lines, which have no colon,
								' are skipped.
								If strRead <> "" Then
									lngIndex = InStr(strRead, mKEY_KUGI)
									If lngIndex > 0 Then
										' Mid is 1-based and keeps the colon: "FORM_TOP:120" gives
										' index 9, key "FORM_TOP:" and value "120".
										strKomoku = Mid(strRead, 1, lngIndex)
										dblNumber = pcNumeric(Mid(strRead, lngIndex + 1))
										Select Case strKomoku
											Case "FORM_WIDTH" & mKEY_KUGI
												If bolSetWidthHeight Then
													' A saved size is applied only if it is more than
													' half the current size by integer division: at
													' width 800, 300 is ignored and 500 is applied.
													If dblNumber > objF.Width \ 2 Then
														objF.Width = dblNumber
													End If
												End If

											Case "FORM_HEITH" & mKEY_KUGI
												If bolSetWidthHeight Then
													If dblNumber > objF.Height \ 2 Then
														objF.Height = dblNumber
													End If
												End If

											Case "FORM_TOP" & mKEY_KUGI

												If bolSetYZero Then
													objF.Top = 0
												ElseIf bolSetTopLeft Then
													If dblNumber < 0 Then
														dblNumber = 0
													End If
													objF.Top = dblNumber
												End If

											Case "FORM_LEFT" & mKEY_KUGI

												If bolSetXZero Then
													objF.Left = 0
												ElseIf bolSetTopLeft Then
													If dblNumber < 0 Then
														dblNumber = 0
													End If
													' A Left beyond every monitor's width re-centers the
													' form on the primary screen.
													If dblNumber > lngScreenWidth Then
														dblNumber = (Screen.PrimaryScreen.WorkingArea.Width - objF.Width) / 2
													End If
													objF.Left = dblNumber
												End If

										End Select
									End If
								End If
							Loop Until strRead Is Nothing
							.Close()
						End With
					Catch ex As Exception
						strError = "ファイルからのデータ取得エラー"
					End Try
					' A read error shows a message, but load still returns ok.
					lngRet = eRetCode.ok

				End If
			Else
				If System.IO.File.Exists(strFile) Then
					' The old file is deleted first. If it still exists afterwards, save returns
					' failed before writing anything.
					System.IO.File.Delete(strFile)
					If System.IO.File.Exists(strFile) Then
						Return eRetCode.failed 'SAVE Error
					End If
				End If

				' A minimized form is not written, so the off-screen position Windows gives it is
				' never stored. The file is then left deleted and save still returns ok.
				If objF.WindowState <> FormWindowState.Minimized Then
					With New StreamWriter(strFile, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
						Try
							.WriteLine("-------------------")
							.WriteLine("FORM_WIDTH" & mKEY_KUGI & objF.Width.ToString)
							.WriteLine("FORM_HEITH" & mKEY_KUGI & objF.Height.ToString)
							.WriteLine("FORM_TOP" & mKEY_KUGI & objF.Top.ToString)
							.WriteLine("FORM_LEFT" & mKEY_KUGI & objF.Left.ToString)
							.WriteLine("-------------------")
							.Close()
						Catch exMis As MissingMethodException
							strError = exMis.Message
						Catch ex As Exception
							strError = ex.Message
						Finally
							.Close()
						End Try

					End With
				End If
				lngRet = eRetCode.ok
			End If
		Catch

		End Try

		' Any read or write error collected above is shown in one message box.
		If strError <> "" Then
			strError = "画面情報読み込み/保存に失敗しました." & vbCrLf & strError
			MsgBox(strError, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "確認")
		End If

		Return lngRet

	End Function

	''' <summary>
	''' Loads or saves a list box as Shift-JIS lines. On load the box is cleared and each non-empty
	''' line is added with the duplicate check, so repeated lines appear once. A missing file leaves
	''' the box empty and returns ok. Save deletes the old file first and returns failed if it
	''' remains.
	''' </summary>
	Public Function pGetSaveLstBox2File(bolGetSave As eGetSave, objListBox As ListBox, strFile As String) As eRetCode
		Dim strRead As String = ""
		Dim lngCou As Integer = 0
		Dim lngRet As eRetCode = eRetCode.ok

		If bolGetSave = eGetSave.eGet Then
			objListBox.Items.Clear()
			If System.IO.File.Exists(strFile) Then
				With New StreamReader(strFile, System.Text.Encoding.GetEncoding("Shift-JIS"))
					Try
						Do
							strRead = .ReadLine()
							If strRead <> "" Then
								pAddListBoxItem(strRead, objListBox, True, False, True, False, False, False, True)
							End If
						Loop Until strRead Is Nothing
						.Close()
					Catch ex As Exception
						lngRet = eRetCode.failed
					Finally
						.Close()
					End Try
				End With
			End If
			' Selects the first entry after loading when there is one.
			If objListBox.Items.Count > 0 Then objListBox.SelectedIndex = 0
		Else
			'***** Write *****
			If System.IO.File.Exists(strFile) Then
				Try
					System.IO.File.Delete(strFile)
				Catch ex As Exception

				End Try
				If System.IO.File.Exists(strFile) Then
					Return eRetCode.failed
				End If
			End If
			With New StreamWriter(strFile, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
				Try
					For lngCou = 0 To objListBox.Items.Count - 1
						.WriteLine(objListBox.Items(lngCou).ToString)
					Next
					.Close()
				Catch ex As Exception
					lngRet = eRetCode.failed
				Finally
					.Close()
				End Try
			End With
		End If
		Return lngRet
	End Function

	''' <summary>
	''' Returns ok when the current-user Run key holds a non-empty value under the product name. It
	''' returns failed when the value is absent, empty or cannot be read.
	''' </summary>
	Public Function pChkRegKey2AutoStart() As eRetCode
		Dim reg As Microsoft.Win32.RegistryKey
		Dim lngRet As eRetCode = eRetCode.ok
		'****** CurrentUser/Software/Microsoft/Windows/CurrentVersion/Run
		reg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)

		Try
			If pIn2String(reg.GetValue(Application.ProductName), False, "", False).Length = 0 Then

				lngRet = eRetCode.failed
			End If
		Catch ex As Exception
			lngRet = eRetCode.failed
		End Try

		reg.Close()
		Return lngRet
	End Function

	''' <summary>
	''' Stores the executable path under the product name in the current-user Run key, so Windows
	''' starts the application at user logon. Failure shows a message and returns failed.
	''' </summary>
	Public Function pREGSet2AutoRun() As eRetCode
		Dim reg As Microsoft.Win32.RegistryKey
		Dim lngRet As eRetCode = eRetCode.ok
		reg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
		Try
			Dim ExecutablePath As String = Application.ExecutablePath
			reg.SetValue(Application.ProductName, ExecutablePath)
		Catch ex As Exception
			lngRet = eRetCode.failed
			MsgBox("レジスト登録エラーがありました." & vbCrLf & ex.Message & "のエラーがありました.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "確認")
		End Try
		reg.Close()
		Return lngRet
	End Function

	''' <summary>
	''' Removes the Run entry. A missing value makes DeleteValue throw, which shows a message and
	''' returns failed.
	''' </summary>
	Public Function pREGDel2AutoRun() As eRetCode
		Dim reg As Microsoft.Win32.RegistryKey
		Dim lngRet As eRetCode = eRetCode.ok
		reg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
		Try
			reg.DeleteValue(Application.ProductName)
		Catch ex As Exception
			lngRet = eRetCode.failed
			MsgBox("レジスト解除エラーがありました." & vbCrLf & ex.Message & "のエラーがありました.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "確認")
		End Try
		reg.Close()
		Return lngRet
	End Function
	''' <summary>
	''' Returns 0 instead of throwing when the primary screen cannot be read.
	''' </summary>
	Public Function pGetScreenWidth() As Integer
		Try
			Return Screen.PrimaryScreen.WorkingArea.Width
		Catch ex As Exception
			Return 0
		End Try
	End Function
	Public Function pGetScreenHeight() As Integer
		Try
			Return Screen.PrimaryScreen.WorkingArea.Height
		Catch ex As Exception
			Return 0
		End Try
	End Function

	''' <summary>
	''' Clears only direct children whose type is exactly TextBox; boxes inside panels keep their
	''' text.
	''' </summary>
	Public Sub pFormClearControlText(objF As Form)
		Dim hControl As Control = Nothing
		Dim hName As String = ""
		Try
			For Each hControl In objF.Controls
				hName = hControl.GetType().Name
				If hName = "TextBox" Then
					hControl.Text = ""
				End If
			Next
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Places the box position near the cursor, then shows a standard MsgBox and returns its
	''' result. Example on a 1920-wide screen with the cursor at x 1800: 27000 lies in the right
	''' half, and 27000 + 1867.5 exceeds 28800, so X becomes 27000 - 3735 = 23265, which is 1551
	''' pixels. Near the top, Y goes negative and is clamped to 0.
	''' </summary>
	Public Function pMsgBoxXy(strMsg As String, intBt As Integer, strTitle As String) As Integer
		Dim pnPOINTAPI As pinfPOINTAPI
		Dim curlngX As Long = 0
		Dim curlngY As Long = 0

		Dim lngWork As Long = 0
		lngWork = GetCursorPos(pnPOINTAPI)
		' Pixels are scaled by 15 here, like the screen sizes they are compared with, and divided
		' by 15 at the end, so mlngX and mlngY finish in the same pixel units GetCursorPos
		' returns. Both are clamped at 0.
		curlngX = pnPOINTAPI.x * 15
		curlngY = pnPOINTAPI.y * 15
		If curlngX > Screen.PrimaryScreen.Bounds.Width * 15 / 2 Then
			If curlngX + 3735 / 2 > Screen.PrimaryScreen.Bounds.Width * 15 Then
				mlngX = curlngX - 3735
			Else
				mlngX = curlngX - 3735 / 2
			End If
		Else
			mlngX = curlngX - 3735 / 2
		End If
		If mlngX < 0 Then mlngX = 0

		If curlngY > Screen.PrimaryScreen.Bounds.Height * 15 / 2 Then
			If curlngY + 2751 / 2 > Screen.PrimaryScreen.Bounds.Height * 15 Then
				mlngY = curlngY - 1768.5
			Else
				mlngY = curlngY - 2751 / 2
			End If
		Else
			mlngY = curlngY - 1768.5
		End If
		If mlngY < 0 Then mlngY = 0
		mlngX = mlngX / 15 : mlngY = mlngY / 15

		pMsgBoxXy = MsgBox(strMsg, intBt, strTitle)
	End Function

	''' <summary>
	''' CBT hook callback. Code 5 is HCBT_ACTIVATE, where wParam is the handle of the window being
	''' activated. After moving that window once, it removes the hook so later windows stay where
	''' they are. Returning 0 lets the activation go ahead, and every other code returns 0 with
	''' nothing done.
	''' </summary>
	Private Function MsgboxAtXyEq00CBTHookProc(ByVal nCode As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
		Dim lngWork As Long
		' ﾒｯｾｰｼﾞﾎﾞｯｸｽを表示する直前なら
		If nCode = 5 Then
			' ﾒｯｾｰｼﾞﾎﾞｯｸｽの再配置 (SWP_NOSIZE Or SWP_NOZORDER)
			lngWork = SetWindowPos(wParam, 0, mlngX, mlngY, 0, 0, 5)

			'     " !
			'     " ! 重要
			'     " ! フックは必ず解除する, さもないとフックリソースが
			'     " ! 枯渇するし, 場合によってはシステム不安定なってしまう.
			'     " !
			lngWork = UnhookWindowsHookEx(mlngHandleToHookProc)
		End If
		Return 0
	End Function

	''' <summary>
	''' Selects the first item of the form "&lt;code&gt;&lt;separator&gt;&lt;text&gt;" whose code
	''' matches strCode. Both sides go through pIn2Number, so the match is by number rather than
	''' text. Items that split into anything other than exactly two parts are skipped, such as
	''' "3:Red:x" with ":".
	''' </summary>
	Public Sub pSelectCodeNumToComboBox(strCode As String, objCmb As ComboBox, strSeparator As String)
		Dim i As Integer = 0
		Dim lngCode As Integer = pIn2Number(strCode)
		Dim strWk() As String = Nothing
		Try
			For i = 0 To objCmb.Items.Count - 1
				strWk = Split(objCmb.Items(i), strSeparator)
				If strWk.Length = 2 Then
					If lngCode = pIn2Number(strWk(0).Trim) Then
						objCmb.SelectedIndex = i
						Exit For
					End If
				End If
			Next
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' List box form of the numeric code selection, with the same two-part rule.
	''' </summary>
	Public Sub pSelectCodeNumToListBox(strCode As String, objLst As ListBox, strSeparator As String)
		Dim i As Integer = 0
		Dim lngCode As Integer = pIn2Number(strCode)
		Dim strWk() As String = Nothing
		Try
			For i = 0 To objLst.Items.Count - 1
				strWk = Split(objLst.Items(i), strSeparator)
				If strWk.Length = 2 Then
					If lngCode = pIn2Number(strWk(0).Trim) Then
						objLst.SelectedIndex = i
						Exit For
					End If
				End If
			Next
		Catch ex As Exception

		End Try
	End Sub


	''' <summary>
	''' Compares the trimmed code part as text; strCode itself is not trimmed, so " 3" does not
	''' match "3:Red".
	''' </summary>
	Public Sub pSelectCodeStrToComboBox(strCode As String, objCmb As ComboBox, strSeparator As String)
		Dim i As Integer = 0

		Dim strWk() As String = Nothing
		Try
			For i = 0 To objCmb.Items.Count - 1
				strWk = Split(objCmb.Items(i), strSeparator)
				If strWk.Length = 2 Then
					If strCode = strWk(0).Trim Then
						objCmb.SelectedIndex = i
						Exit For
					End If
				End If
			Next
		Catch ex As Exception

		End Try
	End Sub

	Public Sub pSelectCodeStrToListBox(strCode As String, objLst As ListBox, strSeparator As String)
		Dim i As Integer = 0

		Dim strWk() As String = Nothing
		Try
			For i = 0 To objLst.Items.Count - 1
				strWk = Split(objLst.Items(i), strSeparator)
				If strWk.Length = 2 Then
					If strCode = strWk(0).Trim Then
						objLst.SelectedIndex = i
						Exit For
					End If
				End If
			Next
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Fills the combo with the family names of all installed fonts, replacing earlier items.
	''' </summary>
	Public Sub pSetFontName2ComboBox(objCmb As ComboBox)
		Dim cFont As New System.Drawing.Text.InstalledFontCollection
		Dim fonts() As FontFamily = cFont.Families
		Dim iFont As FontFamily
		objCmb.Items.Clear()
		For Each iFont In fonts
			objCmb.Items.Add(iFont.Name)
		Next
	End Sub

	''' <summary>
	''' Shows or hides a busy label and toggles the wait cursor to match. The label is centered
	''' horizontally, with its middle at 1/intNum of the form height: a form 600 high, label 40,
	''' intNum 3 gives Top 180. A non-positive intNum falls back to 3.
	''' </summary>
	Public Sub pShowMessageLabel(objF As Form, objlbl As Label, bolVisible As Boolean, Optional strMsg As String = "", Optional intNum As Integer = 3)
		If bolVisible Then
			If intNum <= 0 Then
				intNum = 3
			End If
			objlbl.Left = objF.Width / 2 - objlbl.Width / 2
			objlbl.Top = objF.Height / intNum - objlbl.Height / 2
			objlbl.BringToFront()
			If strMsg <> "" Then
				objlbl.Text = strMsg
			End If
		End If
		pMouseCursorWait(bolVisible)
		objlbl.Visible = bolVisible
		pDoevents()
	End Sub

	''' <summary>
	''' Puts the stop button half a label height below the label; label Top 180 and height 40 give
	''' button Top 240.
	''' </summary>
	Public Sub pShowStopButton(objF As Form, objCmd As Button, objLbl As Label, bolVisible As Boolean)
		If bolVisible Then
			objCmd.Left = objF.Width / 2 - objCmd.Width / 2
			objCmd.Top = objLbl.Top + objLbl.Height + objLbl.Height / 2
			objCmd.Enabled = True
			objCmd.BringToFront()
		End If
		objCmd.Visible = bolVisible
		pDoevents()
	End Sub

	''' <summary>
	''' Switches between the wait cursor and the default cursor for the whole application, then
	''' pumps messages so the change is shown.
	''' </summary>
	Public Sub pMouseCursorWait(bolTrue As Boolean)
		If bolTrue Then

			Cursor.Current = Cursors.WaitCursor
			Application.UseWaitCursor = True
		Else

			Cursor.Current = Cursors.Default
			Application.UseWaitCursor = False
		End If
		pDoevents()
	End Sub


	''' <summary>
	''' Suspends painting of the control until pControlRedrawOn is called. A control without a
	''' window handle is left unchanged.
	''' </summary>
	Public Sub pControlRedrawOff(objCnt As Control)
		Try
			If Not objCnt.IsHandleCreated Then
				Exit Sub
			Else
				Dim msg As Message = Message.Create(objCnt.Handle, WM_SETREDRAW, IntPtr.Zero, IntPtr.Zero)

				NativeWindow.FromHandle(objCnt.Handle).
					DefWndProc(msg)
			End If

		Catch ex As Exception

		End Try
	End Sub


	''' <summary>
	''' Resumes painting, then invalidates and refreshes, because changes made while painting was
	''' off were not drawn.
	''' </summary>
	Public Sub pControlRedrawOn(objCnt As Control)
		Try
			If Not objCnt.IsHandleCreated Then
				Exit Sub
			Else
				Dim msg As Message = Message.Create(objCnt.Handle, WM_SETREDRAW, New IntPtr(1), IntPtr.Zero)

				NativeWindow.FromHandle(objCnt.Handle).
					DefWndProc(msg)

				objCnt.Invalidate()
				objCnt.Refresh()
			End If

		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Turns automatic sizing of columns, rows and headers on, or returns them to manual resizing.
	''' </summary>
	Public Sub pDataGridViewAutoFit(objGrid As DataGridView, bolFit As Boolean)
		If bolFit Then
			'行ヘッダーの列数にあったサイズで表示できるように設定する
			objGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.ColumnHeader
			'セルの中に入っている値以外の行の高さを自動調節する
			objGrid.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
			'一列目の表示幅を自動調整にする
			objGrid.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.AutoSizeToFirstHeader
			'一行目の高さを自動調整にする
			objGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Else
			objGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
			objGrid.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
			objGrid.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
			objGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
		End If
	End Sub

	''' <summary>
	''' Starts a program through the shell with the runas verb, which asks for elevation; Verb only
	''' works with UseShellExecute. A missing file throws FileNotFoundException. It returns False
	''' when the elevation prompt is declined and True otherwise, and waits for the process to exit
	''' when bolWaitExit is set.
	''' </summary>
	Function pExecuteElevated(strFileName As String, _
								strArguments As String, _
								strParentForm As Form, _
								bolWaitExit As Boolean) As Boolean
		If Not File.Exists(strFileName) Then _
			Throw New System.IO.FileNotFoundException()

		'ProcessStartInfoオブジェクトを作成する
		Dim objInfo As New System.Diagnostics.ProcessStartInfo()
		objInfo.UseShellExecute = True
		objInfo.FileName = strFileName
		objInfo.Verb = "runas"
		objInfo.Arguments = strArguments
		If strParentForm IsNot Nothing Then
			'ダイアログの親ウィンドウを指定する
			objInfo.ErrorDialog = True
			objInfo.ErrorDialogParentHandle = strParentForm.Handle
		End If

		'起動する
		Try
			Dim p As System.Diagnostics.Process = _
				System.Diagnostics.Process.Start(objInfo)
			If bolWaitExit Then
				p.WaitForExit()
			End If
		Catch ex As System.ComponentModel.Win32Exception
			'拒否された時は、Win32Exceptionが発生する
			Return False
		End Try

		Return True
	End Function

End Module
