''' <summary>
''' The rules and branches that the form's work rests on, reached through the form as a user
''' reaches them.
''' </summary>
Public Class RuleTests
    Implements IDisposable

    ''' <summary>
    ''' Kept so Dispose closes the form, including the second one that Seconds_ZeroWaitsThirty
    ''' starts.
    ''' </summary>
    Private mForm As frmWakeupOnLan

    Public Sub Dispose() Implements IDisposable.Dispose
        If mForm IsNot Nothing Then mForm.Dispose()
    End Sub

    <Fact>
    Public Sub FieldCheck_StopsAtTheFirstFaultWithItsMessage()
        mForm = StartForm("")
        Using objDialogs As New Dialogs, objPackets As New PacketListener
            ' Each click stops at the first fault: a missing name, IP and MAC in that order, then
            ' the IP's form, then the MAC's length.
            SetFields(mForm, "", "", "", mForm.CmdAdd)
            SetFields(mForm, "pca", "", "", mForm.CmdAdd)
            SetFields(mForm, "pca", "127.0.0.1", "", mForm.CmdAdd)
            SetFields(mForm, "pca", "127.0.0", "00163E000001", mForm.CmdAdd)
            ' Eleven hex digits; the wake button runs the same checks as Add, so nothing is sent.
            SetFields(mForm, "pca", "127.0.0.1", "00163E00000", mForm.CmdWakeup)

            Assert.Equal({"コンピュータ名が未設定です", "IPアドレスが未設定です", "MACアドレスが未設定です",
                          "IPアドレスが正しくありません.", "MACアドレスの桁数が無効です."}, objDialogs.Messages)
            Assert.Empty(objPackets.Received())
        End Using
        Assert.Empty(Rows(mForm))
    End Sub

    <Fact>
    Public Sub IpAddress_FourPartsFrom0To255()
        For Each strIp In {"0.0.0.0", "255.255.255.255", "192.168.1.10"}
            Assert.Equal(basComm.eRetCode.ok, basComm.pIsIpAddress(strIp))
        Next
        ' Three parts, five parts, an empty part, a part above 255 or below 0, a letter and an
        ' empty string all fail.
        For Each strIp In {"1.2.3", "1.2.3.4.5", "1..2.3", "256.1.1.1", "1.2.3.-1", "a.1.1.1", ""}
            Assert.Equal(basComm.eRetCode.failed, basComm.pIsIpAddress(strIp))
        Next
    End Sub

    <Fact>
    Public Sub Retry_ZeroGivesSixPacketsAndAboveNineGivesTen()
        mForm = StartForm("pca" & vbTab & "127.0.0.1" & vbTab & "00163E000001")
        Using objPackets As New PacketListener
            SetFields(mForm, "pca", "127.0.0.1", "00163E000001")
            mForm.TxtNum.Text = "0"
            mForm.CmdWakeup.PerformClick()
            ' A retry count of 0 gives 6 packets, as 5 would.
            Assert.Equal(6, objPackets.Received().Count)

            mForm.TxtNum.Text = "12"
            mForm.CmdWakeup.PerformClick()
            ' 12 gives 10 packets, as 9 would, so the count is capped.
            Assert.Equal(10, objPackets.Received().Count)

            Using New Dialogs(DialogResult.Yes)
                mForm.TxtNum.Text = "0"
                mForm.CmdAll.PerformClick()
            End Using
            ' The bulk send keeps the same rule: 0 becomes 6 packets for the one row.
            Assert.Equal(6, objPackets.Received().Count)
        End Using
    End Sub

    <Fact>
    Public Sub Seconds_ZeroWaitsThirty()
        mForm = StartForm(FormTests.LIST_TWO)
        SetFields(mForm, "pca", "127.0.0.1", "00163E000001")
        mForm.TxtNum.Text = "1"
        mForm.ChkPING.Checked = True
        mForm.TxtSecond.Text = "0"
        mForm.CmdWakeup.PerformClick()
        ' One tick after about a second brings the 30-second wait down to 29 in both the label and
        ' the bar; the test then stops the timer so no PING follows.
        Pump(1100)
        mForm.objTimer.Stop()
        Assert.Equal("30", mForm.TxtSecond.Text)
        Assert.Equal("PING 実行 待機中...( 29 )秒", mForm.lblMessage.Text)
        Assert.Equal(29, mForm.objProgressBar.Value)

        mForm.Dispose()
        mForm = StartForm(FormTests.LIST_TWO)
        mForm.TxtNum.Text = "1"
        mForm.ChkPING.Checked = True
        mForm.TxtSecond.Text = "0"
        Using New Dialogs(DialogResult.Yes)
            mForm.CmdAll.PerformClick()
        End Using
        mForm.objTimer.Stop()
        ' The bulk send also turns 0 seconds into 30.
        Assert.Equal("30", mForm.TxtSecond.Text)
    End Sub

    <Fact>
    Public Sub WakeOne_ReportsAComputerThatDoesNotAnswer()
        mForm = StartForm("")
        Using objDialogs As New Dialogs
            SetFields(mForm, "pcb", "127.0.0.2", "00163E000002")
            mForm.TxtNum.Text = "1"
            mForm.ChkPING.Checked = True
            mForm.TxtSecond.Text = "1"
            mForm.CmdWakeup.PerformClick()
            PumpUntil(Function() objDialogs.Messages.Count > 0)
            Assert.Equal({"PING応答がありませんでした."}, objDialogs.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Duplicates_FirstMatchingRowDecidesAndNoKeepsTheRow()
        mForm = StartForm(FormTests.LIST_TWO)
        Using objDialogs As New Dialogs(DialogResult.OK, DialogResult.OK, DialogResult.No)
            ' pcc carries PCB's MAC and is refused.
            SetFields(mForm, "pcc", "127.0.0.3", "00163e000002", mForm.CmdAdd)
            ' pcb names row PCB but its IP is PCA's; PCA is checked first, so the IP message wins
            ' over the name question.
            SetFields(mForm, "pcb", "127.0.0.1", "00163E000009", mForm.CmdAdd)
            ' The same name with a new IP and MAC brings the question; No keeps the old row.
            SetFields(mForm, "pcb", "127.0.0.9", "00163E000009", mForm.CmdAdd)

            Assert.Equal({"MACアドレスが登録済みです.", "IPアドレスが登録済みです.",
                          "同じコンピュータ名がありました." & vbCrLf & "置き換えしますか"}, objDialogs.Messages)
        End Using
        Assert.Equal({"PCA 127.0.0.1 00163E000001", "PCB 127.0.0.2 00163E000002"}, Rows(mForm))
    End Sub

    <Fact>
    Public Sub PingResult_AFileWithoutTheIpKeyMarksNothingAndIsRemoved()
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), basWakeupOnLan.pFOLDER_TEMP)
        Dim strStale As String = Path.Combine(strFolder, "PING_001PCB_127.0.0.2_ok.txt")
        Directory.CreateDirectory(strFolder)
        ' No IP_ADDRESS: line, so this result file matches no row.
        File.WriteAllText(strStale, basWakeupOnLan.pKEY_STATUS & "True" & vbCrLf & basWakeupOnLan.pKEY_ROW_NO & "1" & vbCrLf)
        mForm = StartForm(FormTests.LIST_TWO)

        ' The current cell starts on the first row, so PCA is pinged; the stale file is read as
        ' well, marks nothing and is deleted.
        mForm.objMenuPopUpPING.PerformClick()

        Assert.Equal({"PCA 127.0.0.1 00163E000001 ○", "PCB 127.0.0.2 00163E000002"}, Rows(mForm))
        Assert.False(File.Exists(strStale))
    End Sub

    <Fact>
    Public Sub WakeUp_ABadMacSendsNothingAndWithoutTheSettingTheCallersAddressIsUsed()
        Using objPackets As New PacketListener
            ' G is no hex digit, so building the packet fails and nothing is sent; a Nothing MAC
            ' sends nothing either.
            basWakeupOnLan.pWakeUp("00163E00000G", "127.0.0.1", 9, 128)
            basWakeupOnLan.pWakeUp(Nothing, "127.0.0.1", 9, 128)
            Assert.Empty(objPackets.Received())

            Environment.SetEnvironmentVariable(basWakeupOnLan.pENV_WAKEUP_ADDRESS, Nothing)
            Try
                basWakeupOnLan.pWakeUp("00163E000001", "127.0.0.1", 9, 128)
            Finally
                Environment.SetEnvironmentVariable(basWakeupOnLan.pENV_WAKEUP_ADDRESS, "127.0.0.1")
            End Try
            ' A short pump lets the datagram arrive before the listener is read.
            Pump(100)
            Assert.Equal({MagicPacket(0, &H16, &H3E, 0, 0, 1)}, objPackets.Received())
        End Using
    End Sub

End Class
