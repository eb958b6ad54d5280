' Keeps a list of computers (name, IP, MAC) in a grid and sends wake-on-LAN magic packets to the
' entry in the text boxes or to every row, optionally pinging the targets after a countdown. The
' text fields are restored from a per-form ini file on load, the list is read from IpMacList.txt
' when the form is shown, and both are written back on close unless the form was started with an
' argument. Packets go out on the UI thread with Sleep and DoEvents between them. When ping is
' chosen, targets are queued in mlstRow, objTimer counts down in seconds, and StartPing starts one
' clsPing thread per target and waits for them. SetPINGLog then reads the PING_* files in a temp
' folder and marks the grid or shows a message. mbolEvents stops the grid row handlers from
' overwriting the text boxes while code fills or edits the grid.
Imports System.IO
Imports System.Threading
Public Class frmWakeupOnLan

    ''' <summary>
    ''' One queued ping target: the grid row it belongs to plus the name, IP and MAC copied when it
    ''' was queued. StartPing hands intRowNo to each clsPing as pintRow, and SetPINGLog uses the row
    ''' number found in the result file to place the ○ or × mark.
    ''' </summary>
    Private Structure minfWakeUp

        ''' <summary>
        ''' 行№
        ''' </summary>
        ''' <remarks></remarks>
        Dim intRowNo As Integer
        ''' <summary>
        ''' コンピュータ名
        ''' </summary>
        ''' <remarks></remarks>
        Dim strComputerName As String

        ''' <summary>
        ''' IPアドレス
        ''' </summary>
        ''' <remarks></remarks>
        Dim strIP As String

        ''' <summary>
        ''' MAC
        ''' </summary>
        ''' <remarks></remarks>
        Dim strMac As String


    End Structure

    ''' <summary>
    ''' Set on the first Shown event so that the command-line check and the list load run once only.
    ''' </summary>
    Private mbolShown As Boolean = False    '画面表示された
    ''' <summary>
    ''' Set when the program was started with any argument. FormClosing then returns early and saves
    ''' nothing.
    ''' </summary>
    Private mbolAutoRun As Boolean = False  '自動実行中

    ''' <summary>
    ''' Reset to zero before each send and raised by one for every packet StartWakeUpALL sends.
    ''' </summary>
    Private mintAutoRunCount As Integer = 0 '実行カウント

    ''' <summary>
    ''' True while code fills or edits the grid and during a bulk send from CmdAll. RowEnter and the
    ''' selection handler return at once while it is set, so rows that code adds or selects do not
    ''' overwrite the text boxes. CmdAll also uses it to refuse a second click that DoEvents lets
    ''' through.
    ''' </summary>
    Private mbolEvents As Boolean = False   '画面で処理中

    ''' <summary>
    ''' When true, StartPing stops starting ping threads for the remaining queued rows.
    ''' </summary>
    Private mbolStop As Boolean = False     'Flag
    ''' <summary>
    ''' True only when the ping follows a single send from CmdWakeup. SetPINGLog then reports the
    ''' result in a message box instead of marking the status column. Every other ping path sets it
    ''' to False.
    ''' </summary>
    Private mbolStartOne As Boolean = False '１件表示

    ''' <summary>
    ''' Column indexes of objGrid. GetSaveIpMacList also uses the first three as field positions
    ''' within a tab-separated line of the list file. The status column is never saved.
    ''' </summary>
    Private Const mCOL_COMPUTER_NAME As Integer = 0
    Private Const mCOL_IPADDRESS As Integer = 1
    Private Const mCOL_MACADDRESS As Integer = 2
    Private Const mCOL_PING_STATUS As Integer = 3
    ''' <summary>
    ''' Row names are "ROW_" plus this five-digit number, e.g. the third row read is "ROW_00003".
    ''' The value goes into the first cell and is overwritten by the computer name straight after.
    ''' </summary>
    Private Const mFORMAT_NUM5 As String = "00000"

    '---- タイマー処理用
    Private mTimeCount As Integer = 0
    ''' <summary>
    ''' mTimeCount counts timer ticks and mTimeCountMax is the tick at which the ping starts. Ticks
    ''' are 1000 ms apart, so both are in seconds. A zero from TxtSecond becomes 30.
    ''' </summary>
    Private mTimeCountMax As Integer = 0
    ''' <summary>
    ''' Ping queue. CmdWakeup and objMenuPopUpPING put one entry here and StartWakeUpALL adds one
    ''' per grid row. The timer hands the queue to StartPing when the countdown ends.
    ''' </summary>
    Private mlstRow As Generic.List(Of minfWakeUp) = New Generic.List(Of minfWakeUp)


#Region "画面イベント"

    ''' <summary>
    ''' フォーム クローズ時の前処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmWakeupOnLan_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' During a run started with an argument (/ALL or a wrong one), closing the form writes
        ' neither the settings file nor the list file. Both stay as they were read.
        If mbolAutoRun = True Then
            Return
        End If

        ' Saves the text fields to the ini file, then the shared form settings through
        ' basCommForm, then the grid rows to the list file.
        Call GetSaveFormSetting(basComm.eGetSave.eSave)
        Call basCommForm.pGetSaveFormSetting(basComm.eGetSave.eSave, Me, True, False, True, False, False, False, False, False)
        ' The save sorts the grid by MAC before writing, so the file is always in MAC order.
        Call GetSaveIpMacList(basComm.eGetSave.eSave)

    End Sub

    ''' <summary>
    ''' 画面読み込みイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmWakeupOnLan_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Only the text fields are restored here. The list is loaded in Shown, after the
        ' command-line arguments have been checked.
        Call GetSaveFormSetting(basComm.eGetSave.eGet)
        Call basCommForm.pGetSaveFormSetting(basComm.eGetSave.eGet, Me, False, False, True, False, False, False, False, False)

        lblMessage.Visible = False
        lblMessageStatus.Text = ""

        ' Runs after the ini restore, so a RETRY_NUM read from the file is replaced by 3 on every
        ' start.
        TxtNum.Text = "3"

        objProgressBar.Visible = False

        ' objTimer_Tick counts one second per tick, which is why mTimeCountMax can be taken
        ' straight from the seconds box.
        objTimer.Interval = 1000
        objTimer.Stop()


        'Windowsタイトルにバージョン追加
        Me.Text = Me.Text & " ver:" & basComm.pGetAppVersion(True)
        ' Lets the form's KeyDown see Enter before the focused control, so Enter can move focus
        ' between fields.
        Me.KeyPreview = True

    End Sub

    ''' <summary>
    ''' 画面表示時処理 （コマンド実行確認）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmWakeupOnLan_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim strCommand() As String = Nothing
        Dim intCount As Integer = 0
        ' The log name contains only the day of the month and the log is opened for appending. A
        ' run on the 7th of any month therefore adds to the same "(07)" file.
        Dim strPath As String = GetLogFileNm()

        If mbolShown = True Then
            Exit Sub
        End If
        mbolShown = True

        ' Element 0 is the program path, so a length of 1 means no arguments were given.
        strCommand = Environment.GetCommandLineArgs

        ' Interactive start: the list is loaded and the form waits for the user.
        If strCommand.Length = 1 Then
            '-----------------------------------
            '   画面表示で実行
            '-------------
            Call GetSaveIpMacList(basComm.eGetSave.eGet)
            Exit Sub
        End If

        ' Shows the message and disables the buttons. DoEvents and the 500 ms pause give the form
        ' time to paint before the run begins.
        Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "自動実行中です...", 3)
        Call basCommForm.pEnabledCommandButton(Me, False, False, True)
        Call Application.DoEvents()
        Call basCommNet4.pSleepDoEvents(500)

        mbolAutoRun = True

        ' The comparison is exact and case-sensitive. "/all" or any extra spelling goes to the
        ' invalid-argument log below.
        If strCommand(1) = "/ALL" Then
            '-----------------------------------
            '   一括実行
            '-------------
            'ファイルから取得
            Call GetSaveIpMacList(basComm.eGetSave.eGet)

            Me.WindowState = FormWindowState.Minimized

            ' With no rows there is nothing to send, so only a log entry is appended and the form
            ' closes. Errors while writing the log are ignored.
            If objGrid.RowCount = 0 Then
                Try
                    Dim objWriter As New StreamWriter(strPath, True, System.Text.Encoding.GetEncoding("Shift-JIS"))
                    objWriter.WriteLine("#Start Log--------------------")
                    objWriter.WriteLine("#Application:" & basFile.pGetAppExeName)
                    objWriter.WriteLine("#Vesion     :" & basComm.pGetAppVersion(True))
                    objWriter.WriteLine("#DateTime   :" & Format(Now, "yyyy/MM/dd HH:mm:ss"))

                    objWriter.WriteLine("Error       :処理対象が未登録")
                    objWriter.WriteLine("")
                    objWriter.Close()
                    objWriter.Dispose()

                Catch ex As Exception

                End Try
            Else

                ' The form is closed as soon as StartWakeUpALL returns.
                Call StartWakeUpALL()
            End If

            Me.Close()
            Exit Sub
        End If

        ' Any argument other than "/ALL" is logged together with every argument given, and the
        ' form closes without sending.
        Try
            Dim objWriter As New StreamWriter(strPath, True, System.Text.Encoding.GetEncoding("Shift-JIS"))
            objWriter.WriteLine("#Start Log--------------------")
            objWriter.WriteLine("#Application:" & basFile.pGetAppExeName)
            objWriter.WriteLine("#Vesion     :" & basComm.pGetAppVersion(True))
            objWriter.WriteLine("#DateTime   :" & Format(Now, "yyyy/MM/dd HH:mm:ss"))

            objWriter.WriteLine("Error       :引数が不正")

            ' Starts at 1 to skip the program path in element 0.
            For intCount = 1 To (strCommand.Length - 1)
                objWriter.WriteLine("引数        :" & strCommand(intCount))
            Next
            objWriter.WriteLine("")

            objWriter.Close()
            objWriter.Dispose()

        Catch ex As Exception

        End Try
        Me.Close()
        Exit Sub


    End Sub

    ''' <summary>
    ''' Enterキーが押された時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmWakeupOnLan_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' Enter moves focus to the next control, or to the previous one when only Shift is held.
        ' Marking the key handled keeps it from reaching the control.
        If e.KeyCode = Keys.Enter Then
            Me.SelectNextControl(Me.ActiveControl, e.Modifiers <> Keys.Shift, True, True, True)
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' マジックパケットの送信
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CmdWakeup_Click(sender As Object, e As EventArgs) Handles CmdWakeup.Click

        Dim intW As Integer = 0

        Dim strMac As String = TxtMAC.Text
        ' A zero count becomes 5 and anything above 9 is capped at 9. The send loop runs from 0 to
        ' intNum, so "3" gives 4 packets about 2 seconds apart.
        Dim intNum As Integer = basComm.pIn2Number(TxtNum.Text)
        Dim infData As minfWakeUp = Nothing

        ' Focus moves before validation, and ChkForm may then move it onto the field that failed.
        Call TxtIp.Focus()

        If ChkForm() = basComm.eRetCode.failed Then
            Exit Sub
        End If

        If intNum = 0 Then
            intNum = 5
        End If
        If intNum > 9 Then
            intNum = 9
        End If

        Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "マジックパケット送信中です...", 3)
        Call basCommForm.pEnabledCommandButton(Me, False, False, True)

        For intW = 0 To intNum
            Call basWakeupOnLan.pWakeUp(strMac, "255.255.255.255", 9, 128)
            Call Application.DoEvents()
            Call System.Threading.Thread.Sleep(500)
        Next

        ' With bolMsgPut False the entry is added without questions. A name already in the list
        ' has its IP and MAC replaced, and an IP or MAC already used by another row is skipped
        ' silently.
        Call AddWakeUpList(TxtCompNm.Text, TxtIp.Text, TxtMAC.Text, False)

        If ChkPING.Checked = True Then
            '-----------------------------------
            '   WakeUp 後に PING を実行する
            '-------------

            '------------------------------------
            '   タイマー処理
            '--------------
            mintAutoRunCount = 0

            mTimeCount = 0
            ' Countdown length in seconds before the ping. The text box is updated when the
            ' default of 30 is used.
            mTimeCountMax = basComm.pIn2Number(TxtSecond.Text)
            If mTimeCountMax = 0 Then
                mTimeCountMax = 30
                TxtSecond.Text = mTimeCountMax.ToString
            End If

            mlstRow.Clear()
            infData.intRowNo = intW
            infData.strComputerName = TxtCompNm.Text.Trim
            infData.strIP = TxtIp.Text.Trim
            infData.strMac = TxtMAC.Text.Trim
            mlstRow.Add(infData)

            '-------------------------------------
            '   送信後 件数分の待機
            '---------
            Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "PING実行待機です...", 3)

            ' A single-target run, so SetPINGLog will show a message box rather than mark a grid
            ' row.
            mbolStartOne = True

            ' The bar starts full and objTimer_Tick lowers it by one each second, e.g. 30, 29, 28.
            objProgressBar.Maximum = mTimeCountMax
            objProgressBar.Minimum = 0
            objProgressBar.Value = mTimeCountMax
            objProgressBar.Visible = True
            lblMessageStatus.Text = ""

            Call Application.DoEvents()

            ' The method returns here. The buttons stay disabled until StartPing re-enables them
            ' after the ping.
            Call objTimer.Start()

            '-------------------------------
            '   スレッドとし   件数分が終了後　PING実行
            '--------
        Else
            ' Without a ping the run is over, so the message is hidden and the buttons are enabled
            ' again at once.
            Call basCommForm.pShowMessageLabel(Me, lblMessage, False, "起動中です...", 3)
            Call basCommForm.pEnabledCommandButton(Me, True, False, True)

        End If

        Call TxtIp.Focus()

    End Sub

    ''' <summary>
    ''' 一括送信
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CmdAll_Click(sender As Object, e As EventArgs) Handles CmdAll.Click

        Dim strMsg As String = ""
        Dim objResult As DialogResult

        ' Refuses a second bulk send while one is running. DoEvents inside the send loop would
        ' otherwise let another click start one.
        If mbolEvents = True Then
            Exit Sub
        End If

        mbolEvents = True

        strMsg = "マジックパケットを一括送信します." & vbCrLf &
                    "よろしいですか."

        ' Any answer other than No goes ahead.
        objResult = MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If objResult = Windows.Forms.DialogResult.No Then
            mbolEvents = False
            Exit Sub
        End If

        Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "マジックパケット送信中です...", 3)
        Call basCommForm.pEnabledCommandButton(Me, False, False, True)


        Call StartWakeUpALL()

        ' With ping checked the buttons stay disabled and the countdown started by StartWakeUpALL
        ' continues. StartPing re-enables them at its end.
        If ChkPING.Checked = False Then
            Call basCommForm.pShowMessageLabel(Me, lblMessage, False, "起動中です...", 3)
            Call basCommForm.pEnabledCommandButton(Me, True, False, True)
        End If

        mbolEvents = False
    End Sub

    ''' <summary>
    ''' リストに追加
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CmdAdd_Click(sender As Object, e As EventArgs) Handles CmdAdd.Click

        ' Adds only after validation, and shows messages for duplicates through bolMsgPut True.
        If ChkForm() = basComm.eRetCode.failed Then
            Exit Sub
        End If

        Call TxtCompNm.Focus()

        Call AddWakeUpList(TxtCompNm.Text, TxtIp.Text, TxtMAC.Text, True)

    End Sub

    ''' <summary>
    ''' 終了
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CmdClose_Click(sender As Object, e As EventArgs) Handles CmdClose.Click

        Call Me.Close()

    End Sub

    ''' <summary>
    ''' Selects the whole text on focus so that typing replaces the old value.
    ''' </summary>
    Private Sub TextBox_GotFocus(sender As Object, e As EventArgs) Handles TxtIp.GotFocus, TxtMAC.GotFocus, TxtCompNm.GotFocus

        '-------------------------------------------------
        '   テキストボックスの内容を全選択
        '-----------------------------------
        Dim objText As TextBox = sender

        objText.SelectAll()

    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtIp.KeyPress, TxtMAC.KeyPress, TxtCompNm.KeyPress
        ' Swallows Enter and Esc in the text boxes, so the character is not processed. Focus
        ' movement on Enter is handled by the form's KeyDown.
        If e.KeyChar = vbCr Or e.KeyChar = Chr(27) Then e.Handled = True
    End Sub

    ''' <summary>
    ''' LstIpMac_SelectedIndexChanged
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LstIpMac_SelectedIndexChanged(sender As Object, e As EventArgs)

        Dim intRowIndex As Integer

        ' Copies the current row into the three text boxes, trimmed, unless code is filling the
        ' grid or the grid is empty.
        If mbolEvents = True Then Exit Sub
        If objGrid.RowCount = 0 Then Exit Sub

        '※tabindexの設定によってはIndex外0が発生
        intRowIndex = objGrid.CurrentCell.RowIndex
        If intRowIndex = -1 Then Exit Sub

        Me.TxtCompNm.Text = objGrid(mCOL_COMPUTER_NAME, intRowIndex).Value.ToString.Trim
        Me.TxtIp.Text = objGrid(mCOL_IPADDRESS, intRowIndex).Value.ToString.Trim
        Me.TxtMAC.Text = objGrid(mCOL_MACADDRESS, intRowIndex).Value.ToString.Trim

    End Sub

    ''' <summary>
    ''' 選択　削除
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub objMenuPopUpDel1_Click(sender As Object, e As EventArgs) Handles objMenuPopUpDel1.Click

        Dim intRowIndex As Integer
        Dim strMsg As String = ""

        ' Deletion changes only the grid. The list file is rewritten from the grid when the form
        ' closes.
        If objGrid.RowCount <> 0 Then

            '※tabindexの設定によってはIndex外0が発生
            intRowIndex = objGrid.CurrentCell.RowIndex
            If intRowIndex <> -1 Then

                Try

                    ' Value is Object, so Trim is resolved at run time. Any failure here, as with
                    ' the removal, is shown by the Catch below.
                    strMsg = objGrid(mCOL_COMPUTER_NAME, intRowIndex).Value.trim & "を削除します."
                    ' Every answer other than No removes the row.
                    If MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No Then
                        objGrid.Rows.RemoveAt(intRowIndex)
                    End If

                Catch ex As Exception

                    strMsg = "objMenuPopUpDel1.でエラーがありました."
                    strMsg = strMsg & vbCrLf & " " & ex.Message
                    strMsg = strMsg & vbCrLf & "のエラーがありました."
                    Call MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try

            End If
        End If

        Call objGrid.Focus()

    End Sub

    Private Sub objMenuPopUpPING_Click(sender As Object, e As EventArgs) Handles objMenuPopUpPING.Click

        Dim intRowIndex As Integer
        Dim infData As minfWakeUp = Nothing

        If objGrid.RowCount = 0 Then
            Exit Sub
        End If

        '※tabindexの設定によってはIndex外0が発生
        intRowIndex = objGrid.CurrentCell.RowIndex
        If intRowIndex = -1 Then
            Exit Sub
        End If

        ' The row is pinged at once, with no countdown, and SetPINGLog marks it in the grid.
        mlstRow.Clear()
        ' Uses the grid row index, so SetPINGLog writes the mark back onto the row that was
        ' clicked.
        infData.intRowNo = intRowIndex
        infData.strComputerName = objGrid(mCOL_COMPUTER_NAME, intRowIndex).Value
        infData.strIP = objGrid(mCOL_IPADDRESS, intRowIndex).Value
        infData.strMac = objGrid(mCOL_MACADDRESS, intRowIndex).Value
        mlstRow.Add(infData)
        mbolStartOne = False

        ' Runs on the UI thread and returns only when every ping thread has ended or the wait in
        ' StartPing has run out.
        Call StartPing(mlstRow)

    End Sub

    Private Sub objGrid_RowLeave(sender As Object, e As DataGridViewCellEventArgs) Handles objGrid.RowLeave

    End Sub

    Private Sub objGrid_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles objGrid.RowEnter

        Dim intRowIndex As Integer

        ' Skips the copy while code adds, sorts or selects rows. Otherwise the entered row's
        ' values go into the text boxes.
        If mbolEvents = True Then Exit Sub

        intRowIndex = e.RowIndex

        Me.TxtCompNm.Text = objGrid(mCOL_COMPUTER_NAME, intRowIndex).Value
        Me.TxtIp.Text = objGrid(mCOL_IPADDRESS, intRowIndex).Value
        Me.TxtMAC.Text = objGrid(mCOL_MACADDRESS, intRowIndex).Value


    End Sub

    ''' <summary>
    ''' タイマーによるPING実行処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub objTimer_Tick(sender As Object, e As System.EventArgs) Handles objTimer.Tick

        ' Runs once a second. With mTimeCountMax 30, the ping starts on the 30th tick. After 12
        ' ticks the bar and the label both show 18 seconds left.
        mTimeCount += 1

        If mTimeCount >= mTimeCountMax Then
            '------------------------
            '   PING 実行開始
            '--------------
            Call objTimer.Stop()
            Me.lblMessage.Text = "PING実行中..."

            '-------------------------------------------------
            '   WakeUp 後に PING を実行する場合  スレッドで実行
            '----------------------------------------
            Call StartPing(mlstRow)

            Exit Sub
        End If

        ' Counts the bar down from the maximum in step with the label.
        objProgressBar.Value = mTimeCountMax - mTimeCount
        Application.DoEvents()

        Me.lblMessage.Visible = True
        Me.lblMessage.Text = "PING 実行 待機中...( " & (mTimeCountMax - mTimeCount).ToString & " )秒"
        Call Application.DoEvents()


    End Sub
#End Region

#Region "画面内関数処理"

    ''' <summary>
    ''' 画面内容チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ChkForm() As basComm.eRetCode

        Dim strMsg As String

        ' Checks run in a fixed order and only the first failure is reported, with focus on that
        ' field. A 17-character MAC such as "00-11-22-33-44-55" fails the 12-character rule,
        ' although AddWakeUpList would strip those separators.
        ChkForm = basComm.eRetCode.ok
        strMsg = ""

        If TxtCompNm.Text.Length = 0 Then
            strMsg = "コンピュータ名が未設定です"
            Me.TxtCompNm.Focus()
        ElseIf TxtIp.Text.Length = 0 Then
            strMsg = "IPアドレスが未設定です"
            Me.TxtIp.Focus()
        ElseIf TxtMAC.Text.Length = 0 Then
            strMsg = "MACアドレスが未設定です"
            Me.TxtMAC.Focus()
        ElseIf basComm.pIsIpAddress(TxtIp.Text) = basComm.eRetCode.failed Then
            strMsg = "IPアドレスが正しくありません."
            Me.TxtIp.Focus()
        ElseIf TxtMAC.Text.Length <> 12 Then
            strMsg = "MACアドレスの桁数が無効です."
            Me.TxtMAC.Focus()
        End If

        If strMsg.Length > 0 Then
            Call MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ChkForm = basComm.eRetCode.failed
        End If

    End Function

    ''' <summary>
    ''' データグリッドの初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GridIni()

        Dim strWk As String = ""
        Dim objG As System.Drawing.Graphics
        Dim objCol As DataGridViewColumn

        Dim intCount As Integer = 0


        Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "準備中です...", 3)
        ' Redraw is turned off while the columns are rebuilt and turned back on at the end.
        Call basCommForm.pControlRedrawOff(Me.objGrid)

        objG = Me.CreateGraphics
        Application.DoEvents()

        Me.objGrid.EnableHeadersVisualStyles = False
        ' Without the new-row placeholder, RowCount equals the number of data rows, which every
        ' loop over the grid here relies on.
        Me.objGrid.AllowUserToAddRows = False

        '**** 全てを削除する    ****
        objGrid.Rows.Clear()
        ' Drops all rows and columns, so anything shown before, including the PING marks, is
        ' discarded.
        objGrid.Columns.Clear()

        ' Editing starts on entry, but every column is made read-only below.
        objGrid.EditMode = DataGridViewEditMode.EditOnEnter

        '行の高さ
        objGrid.RowTemplate.Height = 25
        objGrid.RowTemplate.MinimumHeight = 25

        '行ヘッダーの幅
        objGrid.RowHeadersWidth = 20
        '列ヘッダーの高さ
        objGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        objGrid.ColumnHeadersHeight = 50

        '列見出しの配置
        objGrid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        objGrid.RowCount = 0

        '選択モード[一択]
        objGrid.MultiSelect = False
        ' One whole row is selected at a time, so CurrentCell.RowIndex identifies the chosen
        ' computer.
        objGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect

        '列名称の設定と追加
        objGrid.Columns.Add("COL_" & mCOL_COMPUTER_NAME.ToString, "コンピュータ名")
        objGrid.Columns.Add("COL_" & mCOL_IPADDRESS.ToString, "IPアドレス")
        objGrid.Columns.Add("COL_" & mCOL_MACADDRESS.ToString, "MACアドレス")
        objGrid.Columns.Add("COL_" & mCOL_PING_STATUS.ToString, "PING" & vbCrLf & "状態")

        ' Each column is sized from its header text plus one extra full-width character, then
        ' doubled for the three text columns and multiplied by 1.5 for the status column.
        For Each objCol In objGrid.Columns

            '並び替え
            objCol.SortMode = DataGridViewColumnSortMode.Automatic
            '編集
            objCol.ReadOnly = True

            '列の幅を調整
            strWk = objGrid.Columns(objCol.Index).HeaderCell.Value & "あ"
            ' MeasureString returns a Single, which is converted to the Integer width on
            ' assignment.
            objCol.Width = objG.MeasureString(strWk, Me.Font).Width

            intCount = objCol.Index

            Select Case intCount
                Case mCOL_COMPUTER_NAME
                    objCol.Width = objG.MeasureString(strWk, Me.Font).Width * 2
                    ' Setting the style on the cell template affects the cells of rows added
                    ' later, which after the clear is every row.
                    objGrid.Columns(objCol.Index).CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                Case mCOL_IPADDRESS
                    objCol.Width = objG.MeasureString(strWk, Me.Font).Width * 2
                    objGrid.Columns(objCol.Index).CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                Case mCOL_MACADDRESS
                    objCol.Width = objG.MeasureString(strWk, Me.Font).Width * 2
                    objGrid.Columns(objCol.Index).CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                Case mCOL_PING_STATUS
                    objCol.Width = objG.MeasureString(strWk, Me.Font).Width * 1.5
                    objGrid.Columns(objCol.Index).CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            End Select


        Next
        ' The Graphics object was needed only for measuring header widths.
        objG.Dispose()

        Call basCommForm.pControlRedrawOn(Me.objGrid)
        Call basCommForm.pShowMessageLabel(Me, lblMessage, False, "準備中です...", 3)

    End Sub

    ''' <summary>
    ''' 画面設定をファイルから取得・ファイルに保存
    ''' </summary>
    ''' <param name="bolGet"></param>
    ''' <remarks></remarks>
    Private Sub GetSaveFormSetting(ByVal bolGet As basComm.eGetSave)
        ' Folder given by basFile. The file name below is the executable name, an underscore, the
        ' form name and ".ini".
        Dim strPath As String = basFile.pGetPath2GalratecAppSettingExeRoute()
        Dim strFile As String = ""

        Dim strBuffer As String
        Dim intWk As Integer = 0
        Dim intStart As Integer
        Dim intLen As Integer

        Dim strKey As String
        Dim strValue As String

        Dim bolWk As Boolean = False

        Dim objFileWk As System.IO.StreamWriter
        Dim objFileRed As System.IO.StreamReader

        Dim strMsg As String = ""

        strFile = basFile.pAdd_PathFile(strPath, basFile.pGetApp2RouteExecuteName & "_" & Me.Name & ".ini")

        If bolGet = basComm.eGetSave.eGet Then

            If System.IO.File.Exists(strFile) = True Then
                objFileRed = New StreamReader(strFile, System.Text.Encoding.GetEncoding("Shift-JIS"))
                Try
                    Do
                        ' ReadLine returns Nothing at the end of the file. Nothing = "" is True
                        ' for VB strings, so Continue Do jumps to the loop test, which then ends
                        ' the loop.
                        strBuffer = objFileRed.ReadLine

                        If strBuffer = "" Then
                            Continue Do
                        End If

                        intStart = InStr(strBuffer, ":")
                        If intStart <= 0 Then
                            Continue Do
                        End If

                        '---- Key
                        strKey = Mid(strBuffer, 1, intStart)

                        '---- Value
                        strValue = Mid(strBuffer, intStart + 1)
                        ' The flag is worked out for every line but used only by the CHKPING key.
                        ' The "# File Make Date:" line and unknown keys match no Case and are
                        ' skipped.
                        If UCase(strValue) = "TRUE" Then
                            bolWk = True
                        Else
                            bolWk = False
                        End If

                        Select Case strKey
                            Case "COMPUTER_NAME:"
                                Me.TxtCompNm.Text = strValue
                            Case "IP:"
                                Me.TxtIp.Text = strValue
                            Case "MAC:"
                                Me.TxtMAC.Text = strValue
                            Case "RETRY_NUM:"
                                Me.TxtNum.Text = strValue
                            Case "CHKPING:"
                                Me.ChkPING.Checked = bolWk
                            Case "SECOND:"
                                Me.TxtSecond.Text = strValue
                        End Select

                    Loop Until strBuffer Is Nothing
                    Call objFileRed.Close()

                Catch ex As Exception
                    strMsg = "GetSaveFormSetting.Getでエラーがありました."
                    strMsg = strMsg & vbCrLf & " " & ex.Message
                    strMsg = strMsg & vbCrLf & "のエラーがありました."
                    Call MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try

            End If

        Else
            '------------------------
            '---- 登録
            If System.IO.File.Exists(strFile) = True Then
                Try
                    System.IO.File.Delete(strFile)
                Catch ex As Exception

                End Try
                If System.IO.File.Exists(strFile) = True Then
                    Exit Sub
                End If
            End If
            ' False opens the file for overwriting in Shift-JIS, the same encoding the reader
            ' expects.
            objFileWk = New StreamWriter(strFile, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

            Try

                objFileWk.WriteLine("------------------------------------------------------")
                objFileWk.WriteLine("# File Make Date:" & Format(Now, "yyyy/MM/dd HH:mm:ss"))
                objFileWk.WriteLine("------------------------------------------------------")

                objFileWk.WriteLine("COMPUTER_NAME:" & Me.TxtCompNm.Text)
                objFileWk.WriteLine("IP:" & Me.TxtIp.Text)
                objFileWk.WriteLine("MAC:" & Me.TxtMAC.Text)
                objFileWk.WriteLine("RETRY_NUM:" & Me.TxtNum.Text)
                ' Boolean.ToString writes "True" or "False", which the reader turns back into a
                ' flag through the UCase comparison with "TRUE".
                objFileWk.WriteLine("CHKPING:" & Me.ChkPING.Checked.ToString)
                objFileWk.WriteLine("SECOND:" & Me.TxtSecond.Text)

                Call objFileWk.Close()

            Catch ex As Exception
                strMsg = "GetSaveFormSetting.Saveでエラーがありました."
                strMsg = strMsg & vbCrLf & " " & ex.Message
                strMsg = strMsg & vbCrLf & "のエラーがありました."
                Call MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' リスト内容をファイルに保存
    ''' </summary>
    ''' <param name="bolGetSave"></param>
    ''' <remarks></remarks>
    Private Sub GetSaveIpMacList(bolGetSave As basComm.eGetSave)

        Dim strPath As String = ""
        Dim strFile As String = ""

        Dim strWk As String = ""        'ワーク
        Dim strMsg As String = ""       'ワーク

        Dim objFile As StreamWriter     '出力ファイル
        Dim objFileR As StreamReader    '入力ファイル

        Dim intCount As Integer = 0     'ワーク
        Dim intMax As Integer = 0

        Dim strBuffer As String
        Dim intStart As Integer
        Dim strDatas() As String = Nothing

        Dim intLen As Integer
        Dim intAlignCount As Integer = 0

        ' Set for the whole load or save so that rows added or sorted here do not trigger the row
        ' handlers.
        mbolEvents = True

        '------------------------------
        '   ファイル名の指定
        '----------------
        strPath = basFile.pGetAppPath()
        ' The list file sits in the application folder, not in the settings folder used by the ini
        ' file.
        strFile = basFile.pAdd_PathFile(strPath, "IpMacList.txt")

        If bolGetSave = basComm.eGetSave.eGet Then
            '--------------------------------------
            '-- データグリッドをクリアー
            '----------------------
            Call GridIni()

            If System.IO.File.Exists(strFile) = True Then
                Call basCommForm.pControlRedrawOff(Me.objGrid)

                objFileR = New IO.StreamReader(strFile, System.Text.Encoding.GetEncoding("Shift-JIS"))

                Try

                    Do
                        strBuffer = objFileR.ReadLine

                        ' The Nothing returned at end of file goes to the loop test, which ends
                        ' the loop.
                        If IsNothing(strBuffer) Then
                            Continue Do
                        End If

                        If strBuffer.Length = 0 Then
                            Continue Do
                        End If

                        ' A line is treated as a comment only when # is its first character.
                        If strBuffer.IndexOf("#") = 0 Then
                            Continue Do
                        End If

                        strDatas = Split(strBuffer, vbTab)

                        If strDatas.Length <> 3 Then
                            Continue Do
                        End If

                        intMax = intMax + 1

                        ' Rows.Add with one value fills the first cell with the row name, which
                        ' the next statement replaces. intMax - 1 is the new row's index because
                        ' rows are only appended while reading.
                        Me.objGrid.Rows.Add("ROW_" & Format(intMax, mFORMAT_NUM5))
                        ' All three fields are stored upper-cased and trimmed, matching the form
                        ' AddWakeUpList stores.
                        Me.objGrid.Item(mCOL_COMPUTER_NAME, intMax - 1).Value = strDatas(mCOL_COMPUTER_NAME).ToUpper.Trim
                        Me.objGrid.Item(mCOL_IPADDRESS, intMax - 1).Value = strDatas(mCOL_IPADDRESS).ToUpper.Trim
                        Me.objGrid.Item(mCOL_MACADDRESS, intMax - 1).Value = strDatas(mCOL_MACADDRESS).ToUpper.Trim

                    Loop Until strBuffer Is Nothing

                    objFileR.Close()

                Catch ex As Exception

                    strMsg = "GetSaveIpMacList.Readでエラーがありました."
                    strMsg = strMsg & vbCrLf & " " & ex.Message
                    strMsg = strMsg & vbCrLf & "のエラーがありました."
                    Call MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try

            End If

            If Me.objGrid.RowCount <> 0 Then
                '----------------------------------
                '   並び順の設定
                '-------------
                objGrid.Sort(objGrid.Columns(mCOL_MACADDRESS), System.ComponentModel.ListSortDirection.Ascending)

            End If


            Call basCommForm.pControlRedrawOn(Me.objGrid)

        Else
            '--------------------------------------------------------
            '----　ファイル出力
            '-------------------------------------
            '---- 既存ファイルは削除
            If System.IO.File.Exists(strFile) = True Then
                '---- 既に存在する
                Try
                    ' Delete errors are ignored. If the file still exists the method returns
                    ' without writing.
                    System.IO.File.Delete(strFile)
                Catch ex As Exception

                End Try
                If System.IO.File.Exists(strFile) = True Then
                    Exit Sub
                End If
            End If

            objFile = New IO.StreamWriter(strFile, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

            Try
                '----------------------------------
                '   並び順の設定
                '-------------
                objGrid.Sort(objGrid.Columns(mCOL_MACADDRESS), System.ComponentModel.ListSortDirection.Ascending)

                ' The header lines start with #, so the reader above skips them.
                objFile.WriteLine("#ファイルの書式は下記になっています.")
                objFile.WriteLine("#コンピュータ名 <TAB> IpAddress <TAB> MacAddress")
                objFile.WriteLine("#-----------------------------------")

                For intCount = 0 To objGrid.RowCount - 1

                    ' Writes name, IP and MAC separated by tabs, the three-field format the reader
                    ' expects. The status column is not written.
                    strBuffer = (objGrid.Item(mCOL_COMPUTER_NAME, intCount).Value.trim & vbTab &
                                objGrid.Item(mCOL_IPADDRESS, intCount).Value & vbTab &
                                objGrid.Item(mCOL_MACADDRESS, intCount).Value)

                    If strBuffer.Length <> 0 Then
                        objFile.WriteLine(strBuffer)
                    End If

                Next

                objFile.Close()

            Catch ex As Exception

                strMsg = "GetSaveIpMacList.Saveでエラーがありました."
                strMsg = strMsg & vbCrLf & " " & ex.Message
                strMsg = strMsg & vbCrLf & "のエラーがありました."
                Call MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End Try

        End If

        mbolEvents = False

    End Sub

    ''' <summary>
    ''' LogFile名
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLogFileNm() As String
        ' Builds the name from the day of the month only, e.g. "logWakeUpOnLan(07).log" on the
        ' 7th, in the application folder.
        Return (basFile.pAdd_PathFile(basFile.pGetAppPath(), "logWakeUpOnLan(" & Format(Now, "dd") & ").log"))

    End Function

    ''' <summary>
    ''' マジックパケット送信一覧の追加
    ''' </summary>
    ''' <param name="strCompNm"></param>
    ''' <param name="strSendIP"></param>
    ''' <param name="strSendMac"></param>
    ''' <remarks></remarks>
    Private Sub AddWakeUpList(ByVal strCompNm As String,
                              ByVal strSendIP As String,
                              ByVal strSendMac As String,
                              ByVal bolMsgPut As Boolean)

        Dim strKey = strCompNm & vbTab & strSendIP & vbTab & strSendMac

        Dim bolAddress As Boolean = False
        Dim bolName As Boolean = False

        Dim intCount As Integer = 0

        Dim strMsg As String = ""
        Dim strWk As String = ""

        Dim strArry() As String = Split(strSendIP, ".")
        Dim intEnter As Integer = 0

        Dim objDialogResult As MsgBoxResult = MsgBoxResult.No

        ' Set while the grid is edited so that RowEnter does not copy rows into the text boxes.
        mbolEvents = True

        ' Upper-casing the name matches how names are stored, so "pc1" and "PC1" count as the same
        ' computer.
        strCompNm = strCompNm.ToUpper.Trim

        For intCount = 0 To strArry.Length - 1
            If intCount = 0 Then
                strWk = strArry(intCount)
            Else
                strWk = strWk & "." & strArry(intCount)
            End If
        Next

        ' Colons and hyphens are removed and letters upper-cased, so "00-1a-2b-3c-4d-5e" is stored
        ' and compared as "001A2B3C4D5E". The IP is compared as given.
        strSendMac = strSendMac.Replace(":", "")
        strSendMac = strSendMac.Replace("-", "")
        strSendMac = strSendMac.ToUpper.Trim

        '----------------------------------------------------------
        '   MACアドレスがあるか？
        '-------------

        If objGrid.RowCount <> 0 Then
            For intCount = 0 To (objGrid.RowCount - 1)
                With Me.objGrid
                    ' The first row matching anything ends the search. A name match (bolName) leads
                    ' to an offer to replace that row's IP and MAC. An IP or MAC match on another
                    ' row (bolAddress) is refused with a message. The name is checked first within
                    ' each row.
                    If (basComm.pIn2String(.Item(mCOL_COMPUTER_NAME, intCount).Value, False, "", False).ToUpper = strCompNm) Then
                        bolName = True
                        strMsg = "コンピュータ名が登録済みです."
                        Me.TxtCompNm.Focus()
                        ' Remembers the matching row so that a replacement can write into it.
                        intEnter = intCount
                    ElseIf (basComm.pIn2String(.Item(mCOL_IPADDRESS, intCount).Value, False, "", False).ToUpper = strSendIP) Then
                        bolAddress = True
                        strMsg = "IPアドレスが登録済みです."
                        Me.TxtIp.Focus()
                    ElseIf (basComm.pIn2String(.Item(mCOL_MACADDRESS, intCount).Value, False, "", False).ToUpper = strSendMac) Then
                        bolAddress = True
                        strMsg = "MACアドレスが登録済みです."
                        Me.TxtMAC.Focus()
                    End If

                End With

                If (bolName Or bolAddress) Then
                    Exit For
                End If

            Next
        End If

        ' An IP or MAC already used by another row blocks the add. The message appears only when
        ' bolMsgPut is True.
        If bolAddress = True Then

            If bolMsgPut = True Then
                Call MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        ElseIf bolName = True Then

            If bolMsgPut = True Then
                strMsg = "同じコンピュータ名がありました."
                strMsg = strMsg & vbCrLf & "置き換えしますか"
                objDialogResult = MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            Else
                ' Without a prompt a name match counts as Yes, so the stored IP and MAC are
                ' replaced silently.
                objDialogResult = MsgBoxResult.Yes
            End If

            ' DialogResult.Yes and MsgBoxResult.Yes share the value 6, so the MessageBox answer
            ' compares correctly here.
            If objDialogResult = MsgBoxResult.Yes Then
                '---- 置き換え
                Me.objGrid.Item(mCOL_IPADDRESS, intEnter).Value = strSendIP
                Me.objGrid.Item(mCOL_MACADDRESS, intEnter).Value = strSendMac

                ' Scrolls to and selects the replaced row. mbolEvents is still set, so RowEnter
                ' does not copy it back into the text boxes.
                Me.objGrid.FirstDisplayedScrollingRowIndex = intEnter
                Me.objGrid.CurrentCell = Me.objGrid(mCOL_MACADDRESS, intEnter)
            End If

        Else
            Try
                '---- 追加
                Me.objGrid.Rows.Add("ROW_" & Format(objGrid.RowCount, mFORMAT_NUM5))

                intEnter = objGrid.RowCount - 1
                Me.objGrid.Item(mCOL_COMPUTER_NAME, intEnter).Value = strCompNm
                Me.objGrid.Item(mCOL_IPADDRESS, intEnter).Value = strSendIP
                Me.objGrid.Item(mCOL_MACADDRESS, intEnter).Value = strSendMac

            Catch ex As Exception
                strMsg = "AddWakeUpList.Rows.Add.でエラーがありました"
                strMsg = strMsg & vbCrLf & " " & ex.Message
                strMsg = strMsg & vbCrLf & "のエラーがありました."
                Call MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End Try

        End If

        mbolEvents = False

    End Sub

    ''' <summary>
    ''' 一括WakeUp実行
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StartWakeUpALL()

        Dim intW As Integer = 0
        Dim intR As Integer = 0

        Dim intNum As Integer = basComm.pIn2Number(TxtNum.Text)
        Dim infData As minfWakeUp = Nothing

        ' The checkbox is read once, so changing it during the send loop has no effect on this
        ' run.
        Dim bolCheckPing As Boolean = ChkPING.Checked

        mintAutoRunCount = 0
        ' Bulk runs mark results in the status column, not in a message box.
        mbolStartOne = False

        ' Same limits as a single send: 0 becomes 5 and anything above 9 becomes 9.
        If intNum = 0 Then
            intNum = 5
        End If
        If intNum > 9 Then
            intNum = 9
        End If

        '------------------------------------
        '   タイマー処理
        '--------------
        objTimer.Stop()
        mTimeCount = 0
        mTimeCountMax = basComm.pIn2Number(TxtSecond.Text)
        If mTimeCountMax = 0 Then
            mTimeCountMax = 30
            TxtSecond.Text = mTimeCountMax.ToString
        End If

        objProgressBar.Visible = True
        ' The maximum is one more than the row count, and each row sets the value to its index
        ' plus one.
        objProgressBar.Maximum = objGrid.RowCount + 1
        objProgressBar.Minimum = 0
        objProgressBar.Value = 0

        ' Old marks are cleared and the queue is emptied only when pinging, so a send without ping
        ' leaves earlier results visible.
        If bolCheckPing = True Then
            mlstRow.Clear()
        End If
        If bolCheckPing = True Then
            For intW = 0 To objGrid.RowCount - 1
                objGrid.Item(mCOL_PING_STATUS, intW).Value = ""
            Next
        End If

        For intR = 0 To (objGrid.RowCount - 1)
            '-----------------------------------
            '   リストにて登録者すべてにWakeUp を実行
            '-------------

            objProgressBar.Value = intR + 1

            ' Each row gets intNum + 1 packets 500 ms apart. With 3 retries and 20 rows that is
            ' 80 packets in about 40 seconds.
            For intW = 0 To intNum
                mintAutoRunCount += 1
                objGrid.Item(mCOL_COMPUTER_NAME, intR).Selected = True
                ' Each packet uses the MAC stored in the grid, which is already upper-cased with
                ' separators removed.
                Call basWakeupOnLan.pWakeUp(objGrid.Item(mCOL_MACADDRESS, intR).Value, "255.255.255.255", 9, 128)
                lblMessageStatus.Text = basComm.pIn2String(objGrid.Item(mCOL_COMPUTER_NAME, intR).Value, False, "", False)
                Call Application.DoEvents()
                Call System.Threading.Thread.Sleep(500)
            Next

            ' Each row is queued after all of its packets have been sent.
            If bolCheckPing = True Then
                infData.intRowNo = intR
                infData.strComputerName = objGrid.Item(mCOL_COMPUTER_NAME, intR).Value
                infData.strIP = objGrid.Item(mCOL_IPADDRESS, intR).Value
                infData.strMac = objGrid.Item(mCOL_MACADDRESS, intR).Value
                mlstRow.Add(infData)
            End If
        Next

        ' Same countdown as a single send, but mbolStartOne is False, so results go into the
        ' status column.
        If bolCheckPing = True Then
            Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "PING実行待機です...", 3)

            objProgressBar.Maximum = mTimeCountMax
            objProgressBar.Minimum = 0
            objProgressBar.Value = mTimeCountMax

            objProgressBar.Visible = True
            lblMessageStatus.Text = ""

            Call Application.DoEvents()

            Call objTimer.Start()
        Else
            ' Without ping the run ends here, so the bar and the status text are cleared at once.
            objProgressBar.Visible = False
            lblMessageStatus.Text = ""
            Call Application.DoEvents()
            Call basCommForm.pShowMessageLabel(Me, lblMessage, False, "起動中です...", 3)
        End If

    End Sub

    ''' <summary>
    ''' 一覧リストにあるPC名に PING を実行する(スレッド実行
    ''' </summary>
    ''' <param name="lstRow"></param>
    ''' <remarks></remarks>
    Private Sub StartPing(ByVal lstRow As Generic.List(Of minfWakeUp))

        Dim datStart As DateTime = Now

        Dim intW As Integer = 0
        ' An empty list skips both loops. SetPINGLog still runs and the buttons are re-enabled.
        Dim intMax As Integer = lstRow.Count - 1

        Dim strMsg As String = ""

        Dim objTh As Thread

        Dim objPing As clsPing = New clsPing

        Dim intSleepCount As Integer = 0
        ' At most 50 ping threads run at once. The wait polls every 20 ms and refreshes the label
        ' every tenth poll, about every 200 ms.
        Dim intThreadMax As Integer = 50
        Dim intSleep As Integer = 0
        Dim strPath As String = ""
        Dim intTC As Integer = 0
        Dim intSec As Integer = 0
        Dim strMsgW As String = "Therad終了待ち."
        ' The final wait polls every 100 ms up to 300 times, so it gives up after about 30
        ' seconds.
        Dim intTCS As Integer = 300

        Dim infRow As minfWakeUp = Nothing

        ' Temp folder that SetPINGLog later searches for PING_* files. It is created if needed.
        strPath = basFile.pAdd_PathFileNet(basFile.pGetPath2Temp(), basWakeupOnLan.pFOLDER_TEMP)
        basFile.pCreateFolder(strPath)

        Try

            SyncLock objPing
                '-------------------------
                '   リストの数だけ実行
                '---------
                objProgressBar.Visible = True
                objProgressBar.Value = 0
                objProgressBar.Maximum = intMax + 1
                objProgressBar.Minimum = 0
                lblMessageStatus.Text = ""

                Call Application.DoEvents()

                For intW = 0 To intMax
                    objProgressBar.Value = intW
                    ' Checked before each row, so rows already started still finish and are read
                    ' afterwards.
                    If mbolStop = True Then Exit For

                    infRow = lstRow(intW)

                    While clsPing.pIntThreadCount > intThreadMax
                        intSleepCount = intSleepCount + 1
                        Call System.Threading.Thread.Sleep(20)

                        If intSleepCount Mod 10 = 0 Then
                            lblMessageStatus.Text = infRow.strIP & "....."
                            Call Application.DoEvents()
                        End If

                    End While

                    ' Each thread runs pPing on its own clsPing instance, so the next pass cannot
                    ' change the row it pings. The thread count is shared by all instances.
                    objPing = New clsPing
                    objTh = New System.Threading.Thread(AddressOf objPing.pPing)
                    objPing.pIpAddress = infRow.strIP
                    objPing.pintRow = infRow.intRowNo
                    objPing.pComputerName = infRow.strComputerName
                    ' Foreground threads keep the process alive until their ping ends, even after
                    ' the form has closed.
                    objTh.IsBackground = False
                    objTh.Start()

                    lblMessageStatus.Text = infRow.strIP & " の処理をしています."
                    Call Application.DoEvents()

                    ' A 50 ms gap between starts, so 20 rows take at least one second just to
                    ' start.
                    Call System.Threading.Thread.Sleep(50)

                    intSleep = intSleep + 1
                Next

                If intSleep > 0 Then

                    lblMessageStatus.Text = ""
                    objProgressBar.Value = 0
                    Call Application.DoEvents()
                    ' Waits until the shared thread count reaches zero, showing the remaining time
                    ' each second.
                    Do While clsPing.pIntThreadCount <> 0
                        System.Threading.Thread.Sleep(100)
                        intTC += 1

                        If intTC Mod 10 = 0 Then
                            ' intTC is a multiple of 10 here, so the division is exact. After 100
                            ' polls, (300 - 100) / 10 leaves 20 seconds.
                            intSec = (intTCS - intTC) / 10
                            lblMessage.Text = strMsgW & " 実行中" & "( " & clsPing.pIntThreadCount.ToString & " ) - " & "あと " & intSec.ToString & " 秒待機"
                            Call Application.DoEvents()
                        End If

                        ' After about 30 seconds the wait ends even if threads are still running,
                        ' and SetPINGLog reads whatever files exist by then.
                        If intTC > intTCS Then
                            Exit Do
                        End If
                    Loop

                End If

            End SyncLock

        Catch ex As Exception
            strMsg = "StartPing.で処理エラーがありました."
            strMsg = strMsg & vbCrLf & " " & ex.Message
            strMsg = strMsg & vbCrLf & "のエラーがありました."
            Call MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        ' Runs even after an error above, so any result files already written are still read and
        ' deleted.
        Call SetPINGLog(strPath)

        objProgressBar.Value = 0
        objProgressBar.Visible = False
        Call Application.DoEvents()

        ' Both ping paths end here, which is where the buttons disabled by a ping run are enabled
        ' again.
        Call basCommForm.pShowMessageLabel(Me, lblMessage, False, "起動中です...", 3)
        Call basCommForm.pEnabledCommandButton(Me, True, False, True)

    End Sub

    Private Sub SetPINGLog(ByVal strPath As String)

        Dim strBuffer As String
        Dim intStart As Integer
        Dim strKey As String
        Dim strValue As String

        Dim strFile() As String
        Dim strMsg As String = ""
        Dim intCount As Integer = 0

        Dim obj As System.IO.StreamReader = Nothing

        Dim bolDeviceOK As Boolean = False
        Dim bolStatusOK As Boolean = False
        Dim dblValue As Double = 0

        Dim bolWk As Boolean = False
        Dim bolStatus As Boolean = False
        Dim intRow As Integer = 0
        Dim bolColumnOK As Boolean = False

        Try
            ' A short pause before the files are read.
            Call Threading.Thread.Sleep(100)

            Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "処理ログを取込中です...", 3)

            ' Searches every subfolder of the temp folder, so every PING_* file found there is
            ' processed.
            strFile = Directory.GetFiles(strPath, "PING_*", IO.SearchOption.AllDirectories)

            If strFile.Length <> 0 Then
                Call basCommForm.pControlRedrawOff(Me.objGrid)

                ' One step of the bar per file, with DoEvents every tenth file to keep the form
                ' painting.
                objProgressBar.Maximum = strFile.Length
                objProgressBar.Minimum = 0
                objProgressBar.Value = 0
                Call Application.DoEvents()


                For intCount = 0 To strFile.Length - 1
                    bolColumnOK = False
                    objProgressBar.Value = intCount
                    If intCount Mod 10 = 0 Then
                        Call Application.DoEvents()
                    End If


                    ' Read as Shift-JIS. The same Nothing = "" test as in the ini reader ends the
                    ' loop at end of file.
                    obj = New StreamReader(strFile(intCount), System.Text.Encoding.GetEncoding("Shift-JIS"))
                    Do
                        strBuffer = obj.ReadLine

                        If strBuffer = "" Then
                            Continue Do
                        End If

                        ' As in the ini reader, the key keeps its colon. It matches a pKEY_*
                        ' constant only if that constant includes the colon.
                        intStart = InStr(strBuffer, ":")
                        If intStart <= 0 Then
                            Continue Do
                        End If

                        '---- Key
                        strKey = Mid(strBuffer, 1, intStart)

                        '---- Value
                        strValue = Mid(strBuffer, intStart + 1)
                        ' The TRUE test and the number conversion are done for every line. Only
                        ' the status key uses the flag and only the row key uses the number.
                        If UCase(strValue) = "TRUE" Then
                            bolDeviceOK = True
                        Else
                            bolDeviceOK = False
                        End If
                        dblValue = 0
                        dblValue = basComm.pIn2Number(strValue)

                        Select Case strKey
                            ' VB Case blocks do not fall through, so the computer-name key does
                            ' nothing. Only the IP key marks the file as usable through
                            ' bolColumnOK.
                            Case basWakeupOnLan.pKEY_COMPUTERNAME
                            Case basWakeupOnLan.pKEY_IPADDRESS
                                bolColumnOK = True

                            Case basWakeupOnLan.pKEY_STATUS
                                bolStatusOK = bolDeviceOK

                            Case basWakeupOnLan.pKEY_ERR_MESSAGE

                            Case basWakeupOnLan.pKEY_DATE_START

                            Case basWakeupOnLan.pKEY_DATE_END

                            Case basWakeupOnLan.pKEY_ROW_NO
                                ' The Double row number is converted to Integer and then used as a
                                ' grid row index.
                                intRow = dblValue

                        End Select

                    Loop Until strBuffer Is Nothing
                    obj.Close()


                    ' Only files that contained the IP key are applied, either as ○ or × in the
                    ' status column or as a message box in single-target mode.
                    If bolColumnOK = True Then
                        If mbolStartOne = False Then
                            If bolStatusOK = False Then
                                objGrid.Item(mCOL_PING_STATUS, intRow).Value = "×"
                            Else
                                objGrid.Item(mCOL_PING_STATUS, intRow).Value = "○"
                            End If
                        Else
                            If bolStatusOK = False Then
                                strMsg = "PING応答がありませんでした."
                                Call MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Else
                                strMsg = "PING応答がありました."
                                Call MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                        End If

                    End If

                    ' Each file is deleted once read, so the next run does not see old results.
                    Call basFile.pFileDelete(strFile(intCount), "")

                Next

                '---- 表示位置の変更
                If bolStatusOK = False Then
                    Me.objGrid.FirstDisplayedScrollingRowIndex = 0
                    Me.objGrid.CurrentCell = Me.objGrid(mCOL_MACADDRESS, 0)
                End If


                Call basCommForm.pControlRedrawOn(Me.objGrid)

            End If


        Catch ex As Exception
            strMsg = "SetPINGLog.で処理エラーがありました."
            strMsg = strMsg & vbCrLf & " " & ex.Message
            strMsg = strMsg & vbCrLf & "のエラーがありました."
            Call MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        End Try

    End Sub

#End Region

End Class
