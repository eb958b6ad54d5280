' Pings one address, trying a set number of times, and writes the outcome as a small text file in
' a temp subfolder. A caller sets the name, address, row and retry fields and then calls pPing,
' which copies them before it starts. SendPing turns one ping into a flag and a message, and pPing
' records both. The shared counter goes up when pPing starts and down when it ends.
Imports System.Net.NetworkInformation
Public Class clsPing
    Public Shared pIntThreadCount As Integer = 0
    Public pIntAllCount As Integer = 0

    Public pComputerName As String = ""

    Public pIpAddress As String = ""
    Public pintRow As Integer = 0
    Public pintRetry As Integer = 2
    Public Enum eStat
        no = 0
        ok = 1
        ng = 9
    End Enum
    Public Sub pPing()
        Dim sTm1 As DateTime = Now()
        Dim strFileName As String = ""
        Dim intRetryCount As Integer = 0
        Dim strComputerName As String = ""
        Dim strIp As String = ""
        Dim intRow As Integer = 0
        Dim blnRtn As Boolean = False
        Dim strMsg = ""
        Dim intPingCount = 0

        Dim strFolderTemp As String = pAdd_PathFileNet(pGetPath2Temp(), pFOLDER_TEMP)

        pIntThreadCount += 1
        pIntAllCount += 1

        strComputerName = pComputerName
        strIp = pIpAddress
        intRow = pintRow

        Do
            Try
                blnRtn = SendPing(strIp, strMsg)
            Catch ex As Exception

            End Try

            If blnRtn Then Exit Do
            intRetryCount += 1
            ' pintRetry counts total attempts: with 2, a failed first ping sleeps 50 ms and
            ' retries, then stops at count 2; 0 or 1 allows one attempt.
            If pintRetry <= intRetryCount Then Exit Do
            intPingCount += 1
            System.Threading.Thread.Sleep(50)
        Loop
        System.Threading.Thread.Sleep(50)
        Try
            strFileName = "PING_" & intRow.ToString("000") & strComputerName & "_" & strIp
            If blnRtn Then
                strFileName &= "_ok.txt"
            Else
                strFileName &= "_ng.txt"
            End If
            strFileName = pAdd_PathFileNet(strFolderTemp, strFileName)
            ' False overwrites any file with the same name; each line is a key constant followed
            ' by its value.
            Dim sw As New System.IO.StreamWriter(strFileName, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

            sw.WriteLine(pKEY_IPADDRESS & strIp)
            sw.WriteLine(pKEY_STATUS & blnRtn.ToString())
            sw.WriteLine(pKEY_ERR_MESSAGE & strMsg)
            sw.WriteLine(pKEY_DATE_START & Format(sTm1, "yyyy/MM/dd HH:mm:ss"))
            sw.WriteLine(pKEY_DATE_END & Format(Now(), "yyyy/MM/dd HH:mm:ss"))
            sw.WriteLine(pKEY_ROW_NO & intRow.ToString())
            sw.Close()
        Catch ex As Exception

        End Try

        pIntThreadCount -= 1

    End Sub
    Private Function SendPing(ByVal strIp4 As String, ByRef rMsg As String) As Boolean
        Dim blnRtn As Boolean = False

        Dim ping As New Ping()
        Try
            Dim reply As PingReply = ping.Send(strIp4)
            If reply.Status = IPStatus.Success Then
                blnRtn = True
                rMsg = ""
            Else
                ' A reply other than Success returns False with a fixed message, while an
                ' exception puts its own message in rMsg.
                rMsg = "PingError:通信エラーがありました."
            End If
        Catch ex As Exception
            rMsg = "PingError:" & ex.Message() & "のエラーがありました."
        Finally
            ping.Dispose()
        End Try

        Return blnRtn
    End Function
End Class
