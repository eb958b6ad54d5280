''' <summary>
''' One test for each thing the form does. Each shows the real form as a plain start does; its
''' files lie beside the test's copy of the exe and in the per-user settings folder.
''' </summary>
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' Kept so Dispose can close the form; xunit makes a new instance of the class for each test
    ''' and disposes it afterwards.
    ''' </summary>
    Private mForm As frmWakeupOnLan

    ''' <summary>
    ''' The # line is skipped; the lower-case names and MACs let the tests see them stored
    ''' upper-cased.
    ''' </summary>
    Public Const LIST_TWO As String = "#header" & vbCrLf &
        "pca" & vbTab & "127.0.0.1" & vbTab & "00163e000001" & vbCrLf &
        "pcb" & vbTab & "127.0.0.2" & vbTab & "00163e000002" & vbCrLf

    Public Sub Dispose() Implements IDisposable.Dispose
        If mForm IsNot Nothing Then mForm.Dispose()
    End Sub

    <Fact>
    Public Sub Start_RestoresFieldsAndFillsGridFromList()
        ' One line of each kind the form drops: a #-comment, a blank line, a line of two fields
        ' and one of four; only the pcz line and the padded pcw line survive, trimmed and
        ' upper-cased.
        mForm = StartForm("#pcx" & vbTab & "1.1.1.1" & vbTab & "000000000009" & vbCrLf &
                          vbCrLf &
                          "pcz" & vbTab & "1.1.1.3" & vbTab & "00163e00000c" & vbCrLf &
                          "two" & vbTab & "fields" & vbCrLf &
                          "pcy" & vbTab & "1.1.1.2" & vbTab & "00163e00000b" & vbTab & "extra" & vbCrLf &
                          " pcw " & vbTab & "1.1.1.4" & vbTab & "00163e00000a" & vbCrLf,
                          "COMPUTER_NAME:PC1" & vbCrLf & "IP:10.0.0.1" & vbCrLf & "MAC:AABBCCDDEEFF" & vbCrLf &
                          "RETRY_NUM:7" & vbCrLf & "CHKPING:True" & vbCrLf & "SECOND:5" & vbCrLf)

        Assert.Equal("solriVik ver:1.0.0.0", mForm.Text)
        ' TxtNum shows 3 although the settings have RETRY_NUM:7, so the retry count is not
        ' restored from that key, while the other fields are.
        Assert.Equal({"PC1", "10.0.0.1", "AABBCCDDEEFF", "3", "5"},
                     {mForm.TxtCompNm.Text, mForm.TxtIp.Text, mForm.TxtMAC.Text, mForm.TxtNum.Text, mForm.TxtSecond.Text})
        Assert.True(mForm.ChkPING.Checked)
        ' PCW comes before PCZ, the reverse of their order in the file.
        Assert.Equal({"PCW 1.1.1.4 00163E00000A", "PCZ 1.1.1.3 00163E00000C"}, Rows(mForm))
    End Sub

    <Fact>
    Public Sub Add_AddsRefusesSameIpAndReplacesSameNameWhenAsked()
        mForm = StartForm(LIST_TWO)
        Using objDialogs As New Dialogs(DialogResult.OK, DialogResult.Yes)
            SetFields(mForm, "pcc", "127.0.0.3", "00163e000003", mForm.CmdAdd)
            ' pcd reuses pcc's IP and is refused; the first answer, OK, closes that message.
            SetFields(mForm, "pcd", "127.0.0.3", "00163e000004", mForm.CmdAdd)
            ' PCA matches the loaded pca by name, so the form asks; the Yes answer swaps in the
            ' new IP and MAC.
            SetFields(mForm, "PCA", "127.0.0.9", "00163E000009", mForm.CmdAdd)

            Assert.Equal({"IPアドレスが登録済みです.", "同じコンピュータ名がありました." & vbCrLf & "置き換えしますか"}, objDialogs.Messages)
        End Using
        Assert.Equal({"PCA 127.0.0.9 00163E000009", "PCB 127.0.0.2 00163E000002", "PCC 127.0.0.3 00163E000003"}, Rows(mForm))
    End Sub

    <Fact>
    Public Sub WakeOne_SendsRetryPlusOnePacketsRegistersAndReportsPing()
        mForm = StartForm("")
        Using objPackets As New PacketListener, objDialogs As New Dialogs
            SetFields(mForm, "pca", "127.0.0.1", "00163E1A2B3C")
            mForm.ChkPING.Checked = True
            mForm.TxtSecond.Text = "1"
            ' TxtNum stays at its starting 3, so this click sends 3 + 1 = 4 packets.
            mForm.CmdWakeup.PerformClick()

            Dim lstPackets As List(Of Byte()) = objPackets.Received()
            Assert.Equal(4, lstPackets.Count)
            ' The MAC 00163E1A2B3C gives the bytes 00 16 3E 1A 2B 3C, repeated 16 times after six
            ' FF bytes.
            Assert.All(lstPackets, Sub(bytPacket) Assert.Equal(MagicPacket(&H0, &H16, &H3E, &H1A, &H2B, &H3C), bytPacket))
            Assert.Equal({"PCA 127.0.0.1 00163E1A2B3C"}, Rows(mForm))

            ' The PING result comes after the one-second wait, so the message loop runs until its
            ' message box shows.
            PumpUntil(Function() objDialogs.Messages.Count > 0)
            Assert.Equal({"PING応答がありました."}, objDialogs.Messages)

            ' A second send with the same name replaces the row without asking.
            mForm.ChkPING.Checked = False
            mForm.TxtNum.Text = "1"
            mForm.TxtIp.Text = "127.0.0.5"
            mForm.CmdWakeup.PerformClick()
            Assert.Equal(2, objPackets.Received().Count)
            ' Still one message: with the PING box cleared nothing is reported.
            Assert.Equal(1, objDialogs.Messages.Count)
        End Using
        Assert.Equal({"PCA 127.0.0.5 00163E1A2B3C"}, Rows(mForm))
    End Sub

    <Fact>
    Public Sub WakeAll_SendsToEveryRowThenMarksEachPing()
        mForm = StartForm(LIST_TWO)
        ' Column 3 is PCB's PING mark; the stale value shows that the bulk send clears old marks.
        mForm.objGrid(3, 1).Value = "old"
        Using objPackets As New PacketListener, objDialogs As New Dialogs(DialogResult.Yes)
            mForm.TxtNum.Text = "1"
            mForm.ChkPING.Checked = True
            mForm.TxtSecond.Text = "1"
            mForm.CmdAll.PerformClick()

            Assert.Equal({"マジックパケットを一括送信します." & vbCrLf & "よろしいですか."}, objDialogs.Messages)
            Assert.Equal({MagicPacket(0, &H16, &H3E, 0, 0, 1), MagicPacket(0, &H16, &H3E, 0, 0, 1),
                          MagicPacket(0, &H16, &H3E, 0, 0, 2), MagicPacket(0, &H16, &H3E, 0, 0, 2)}, objPackets.Received())
            Assert.Equal({"PCA 127.0.0.1 00163E000001", "PCB 127.0.0.2 00163E000002"}, Rows(mForm))

            ' CmdAll stays disabled during the PING wait, so its return to enabled marks the end.
            PumpUntil(Function() mForm.CmdAll.Enabled)
        End Using
        Assert.Equal({"PCA 127.0.0.1 00163E000001 ○", "PCB 127.0.0.2 00163E000002 ×"}, Rows(mForm))
    End Sub

    <Fact>
    Public Sub PingOneRow_MarksOnlyTheSelectedRow()
        mForm = StartForm(LIST_TWO)

        ' The popup PING works at once, with no wait, and marks only the current row.
        mForm.objGrid.CurrentCell = mForm.objGrid(0, 1)
        mForm.objMenuPopUpPING.PerformClick()
        Assert.Equal({"PCA 127.0.0.1 00163E000001", "PCB 127.0.0.2 00163E000002 ×"}, Rows(mForm))

        mForm.objGrid.CurrentCell = mForm.objGrid(0, 0)
        mForm.objMenuPopUpPING.PerformClick()
        Assert.Equal({"PCA 127.0.0.1 00163E000001 ○", "PCB 127.0.0.2 00163E000002 ×"}, Rows(mForm))
    End Sub

    <Fact>
    Public Sub DeleteRow_AsksThenRemovesTheSelectedRow()
        mForm = StartForm(LIST_TWO)
        mForm.objGrid.CurrentCell = mForm.objGrid(0, 1)
        Using objDialogs As New Dialogs(DialogResult.Yes)
            mForm.objMenuPopUpDel1.PerformClick()
            ' The question names the row's computer, and Yes removes only that row.
            Assert.Equal({"PCBを削除します."}, objDialogs.Messages)
        End Using
        Assert.Equal({"PCA 127.0.0.1 00163E000001"}, Rows(mForm))
    End Sub

    <Fact>
    Public Sub PickRow_CopiesTheRowIntoTheFields()
        mForm = StartForm(LIST_TWO)
        ' Moving the current cell alone fills the three fields from that row, with no click.
        mForm.objGrid.CurrentCell = mForm.objGrid(0, 1)
        Assert.Equal({"PCB", "127.0.0.2", "00163E000002"}, {mForm.TxtCompNm.Text, mForm.TxtIp.Text, mForm.TxtMAC.Text})
    End Sub

    <Fact>
    Public Sub Close_WritesSettingsPositionAndListThatTheNextStartReads()
        ' Removing the saved position first means the location seen after the restart can only
        ' come from what this close writes.
        File.Delete(Path.Combine(basFile.pGetPath2GalratecAppSettingExeRoute(), "frmWakeupOnLan_frm.ini"))
        mForm = StartForm(LIST_TWO)
        ' Typed but never added, so these come back through the settings file and not as a grid
        ' row.
        SetFields(mForm, "PCQ", "127.0.0.7", "00163E000007")
        mForm.ChkPING.Checked = True
        mForm.TxtSecond.Text = "4"
        mForm.Left = 33
        mForm.Top = 44
        mForm.CmdClose.PerformClick()

        ' The list is rewritten in Shift-JIS: three comment lines, then the rows upper-cased and
        ' tab-separated.
        Assert.Equal({"#ファイルの書式は下記になっています.", "#コンピュータ名 <TAB> IpAddress <TAB> MacAddress", "#-----------------------------------",
                      "PCA" & vbTab & "127.0.0.1" & vbTab & "00163E000001", "PCB" & vbTab & "127.0.0.2" & vbTab & "00163E000002"},
                     File.ReadAllLines(ListFile(), SJIS))

        ' ShowForm, not StartForm, so the files this close wrote are read unchanged.
        mForm = ShowForm()
        Assert.Equal({"PCQ", "127.0.0.7", "00163E000007", "4"}, {mForm.TxtCompNm.Text, mForm.TxtIp.Text, mForm.TxtMAC.Text, mForm.TxtSecond.Text})
        Assert.True(mForm.ChkPING.Checked)
        Assert.Equal(New Drawing.Point(33, 44), mForm.Location)
        Assert.Equal(2, mForm.objGrid.RowCount)
    End Sub

    <Fact>
    Public Sub UnattendedRun_SendsToEveryRowAndCloses()
        Using objRun As New ExeRun("pca" & vbTab & "127.0.0.1" & vbTab & "00163e000001" & vbCrLf), objPackets As New PacketListener
            Assert.Equal(0, objRun.Run("/ALL"))
            ' With the retry count at its starting 3 the one row gets 4 packets, and no dialog
            ' holds up the run.
            Assert.Equal(4, objPackets.Received().Count)
            ' The unattended run keeps the list as written, lower case included, and writes no
            ' .ini file under the home folder.
            Assert.Equal({"pca" & vbTab & "127.0.0.1" & vbTab & "00163e000001"}, File.ReadAllLines(objRun.ListFile, SJIS))
            Assert.Empty(Directory.GetFiles(objRun.Home, "*.ini", SearchOption.AllDirectories))

            ' A list of only comment lines leaves nothing to send; the run still exits with 0 and
            ' logs why.
            File.WriteAllText(objRun.ListFile, "#none" & vbCrLf)
            Assert.Equal(0, objRun.Run("/ALL"))
            Assert.Contains("Error       :処理対象が未登録", objRun.Log())
        End Using
    End Sub

    <Fact>
    Public Sub WrongArgument_LogsTheArgumentsAndCloses()
        Using objRun As New ExeRun(LIST_TWO)
            Assert.Equal(0, objRun.Run("/all", "x"))
            ' The first four log lines are skipped; then come the error, one line per argument and
            ' a blank line.
            Assert.Equal({"Error       :引数が不正", "引数        :/all", "引数        :x", ""}, objRun.Log().Skip(4))
            Assert.Equal(LIST_TWO, File.ReadAllText(objRun.ListFile, SJIS))
        End Using
    End Sub

    ''' <summary>Types on the X display through xdotool; the window under the pointer takes the keys.</summary>
    Private Sub Keyboard(strCommand As String)
        Process.Start("xdotool", strCommand).WaitForExit()
        Pump(300)
    End Sub

    <Fact>
    Public Sub Keys_EnterMovesFocusAndTextIsSelected()
        mForm = StartForm("")
        mForm.TxtIp.Text = "127.0.0.1"
        mForm.TxtCompNm.Focus()
        ' The window under the pointer takes the keys, so the pointer is put over the form first.
        Keyboard("mousemove 320 240")

        ' Return moves from the name to the IP field and selects all 9 characters of 127.0.0.1.
        Keyboard("key Return")
        Assert.Same(mForm.TxtIp, mForm.ActiveControl)
        Assert.Equal(9, mForm.TxtIp.SelectionLength)

        Keyboard("key shift+Return")
        Assert.Same(mForm.TxtCompNm, mForm.ActiveControl)
    End Sub

End Class

''' <summary>
''' A copy of the built program's folder with its own IpMacList.txt and home folder, in which
''' solriVik.exe is started as a user starts it.
''' </summary>
Public Class ExeRun
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Run sets HOME to this folder, so the exe's per-user folders land here and not in the
    ''' tester's own.
    ''' </summary>
    Public ReadOnly Home As String = Path.Combine(Folder, "home")

    Public Sub New(strList As String)
        Directory.CreateDirectory(Home)
        For Each strFile In Directory.GetFiles(basFile.pGetAppPath())
            ' StartsWith also takes files whose names begin with solriVik.exe, not only the exe
            ' itself.
            If strFile.EndsWith(".dll") OrElse Path.GetFileName(strFile).StartsWith("solriVik.exe") Then
                File.Copy(strFile, Path.Combine(Folder, Path.GetFileName(strFile)))
            End If
        Next
        File.WriteAllText(ListFile, strList, SJIS)
    End Sub

    Public Function ListFile() As String
        Return Path.Combine(Folder, "IpMacList.txt")
    End Function

    Public Function Log() As String()
        ' The log name carries the day of the month: on the 7th it reads logWakeUpOnLan(07).log.
        Return File.ReadAllLines(Path.Combine(Folder, "logWakeUpOnLan(" & Format(Now, "dd") & ").log"), SJIS)
    End Function

    ''' <summary>Runs the exe with the arguments and returns its exit code, once it has closed.</summary>
    Public Function Run(ParamArray strArgs() As String) As Integer
        Dim objInfo As New ProcessStartInfo("mono", "solriVik.exe " & String.Join(" ", strArgs)) With {
            .WorkingDirectory = Folder, .UseShellExecute = False}
        objInfo.EnvironmentVariables("HOME") = Home
        Using objProcess As Process = Process.Start(objInfo)
            ' A run still open after 30 seconds is killed before the assertion fails, so it cannot
            ' outlive the test.
            Dim bolExited As Boolean = objProcess.WaitForExit(30000)
            If Not bolExited Then objProcess.Kill()
            Assert.True(bolExited)
            Return objProcess.ExitCode
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub

End Class
