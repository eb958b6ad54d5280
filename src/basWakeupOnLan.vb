Imports System.Net.Sockets

Module basWakeupOnLan

    ''' <summary>
    ''' The subfolder of the system temp folder where clsPing writes its PING_* result files.
    ''' </summary>
    Public Const pFOLDER_TEMP As String = "WakeUpOnLan"

    ''' <summary>
    ''' When this environment variable is set, pWakeUp sends to its address instead of the one
    ''' its caller names.
    ''' </summary>
    Public Const pENV_WAKEUP_ADDRESS As String = "SOLRIVIK_WAKEUP_ADDRESS"

    '---- 結果ファイルのキー: SetPINGLog reads a line's key up to and including its first ":".
    Public Const pKEY_COMPUTERNAME As String = "COMPUTER_NAME:"
    Public Const pKEY_IPADDRESS As String = "IP_ADDRESS:"
    Public Const pKEY_STATUS As String = "STATUS:"
    Public Const pKEY_ERR_MESSAGE As String = "ERR_MESSAGE:"
    Public Const pKEY_DATE_START As String = "DATE_START:"
    Public Const pKEY_DATE_END As String = "DATE_END:"
    Public Const pKEY_ROW_NO As String = "ROW_NO:"

    ''' <summary>
    ''' Sends one magic packet: 6 bytes FF, then the MAC's 6 bytes 16 times. The MAC is 12 hex
    ''' digits. A bad MAC or a failed send is ignored.
    ''' </summary>
    Public Sub pWakeUp(strMac As String, strIp As String, intPort As Integer, intTtl As Integer)
        Dim bytPacket(101) As Byte
        Dim intW As Integer = 0
        Dim strAddress As String = Environment.GetEnvironmentVariable(pENV_WAKEUP_ADDRESS)

        If Not String.IsNullOrEmpty(strAddress) Then
            strIp = strAddress
        End If

        Try
            For intW = 0 To 5
                bytPacket(intW) = &HFF
            Next
            For intW = 6 To 101
                bytPacket(intW) = Convert.ToByte(Mid(strMac, ((intW - 6) Mod 6) * 2 + 1, 2), 16)
            Next

            Using objUdp As New UdpClient()
                objUdp.EnableBroadcast = True
                objUdp.Ttl = intTtl
                objUdp.Send(bytPacket, bytPacket.Length, strIp, intPort)
            End Using

        Catch ex As Exception
        End Try

    End Sub

End Module
