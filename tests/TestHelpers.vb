Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection

''' <summary>
''' The form as a plain start shows it, the files it reads, and the loop that lets it work.
''' </summary>
Module TestHelpers

    Public ReadOnly SJIS As Text.Encoding = Text.Encoding.GetEncoding("Shift-JIS")

    Public Function ListFile() As String
        Return Path.Combine(basFile.pGetAppPath(), "IpMacList.txt")
    End Function

    ''' <summary>
    ''' Writes IpMacList.txt beside the exe and the form's settings file (or removes it), then
    ''' shows the form as a plain start does.
    ''' </summary>
    Public Function StartForm(strList As String, Optional strSetting As String = Nothing) As frmWakeupOnLan
        Dim strSettingFile As String = Path.Combine(basFile.pGetPath2GalratecAppSettingExeRoute(), "solriVik_frmWakeupOnLan.ini")

        File.WriteAllText(ListFile(), strList, SJIS)
        If strSetting Is Nothing Then
            File.Delete(strSettingFile)
        Else
            File.WriteAllText(strSettingFile, strSetting, SJIS)
        End If
        Return ShowForm()
    End Function

    Public Function ShowForm() As frmWakeupOnLan
        Dim objForm As New frmWakeupOnLan
        objForm.Show()
        Pump(300)
        Return objForm
    End Function

    ''' <summary>Fills the form's fields, then clicks the button where one is given.</summary>
    Public Sub SetFields(objForm As frmWakeupOnLan, strName As String, strIp As String, strMac As String, Optional objClick As Button = Nothing)
        objForm.TxtCompNm.Text = strName
        objForm.TxtIp.Text = strIp
        objForm.TxtMAC.Text = strMac
        If objClick IsNot Nothing Then objClick.PerformClick()
    End Sub

    Public Sub Pump(intMs As Integer)
        Dim dteEnd As DateTime = Now.AddMilliseconds(intMs)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Now < dteEnd
    End Sub

    ''' <summary>Lets the form work until the condition holds, 20 seconds at the most.</summary>
    Public Sub PumpUntil(fnDone As Func(Of Boolean))
        Dim dteEnd As DateTime = Now.AddSeconds(20)
        Do Until fnDone() OrElse Now > dteEnd
            Pump(50)
        Loop
    End Sub

    ''' <summary>The grid's rows, each as "NAME IP MAC PING".</summary>
    Public Function Rows(objForm As frmWakeupOnLan) As List(Of String)
        Dim lstRet As New List(Of String)
        For Each objRow As DataGridViewRow In objForm.objGrid.Rows
            lstRet.Add(String.Join(" ", From objCell As DataGridViewCell In objRow.Cells Select CStr(objCell.Value)).Trim)
        Next
        Return lstRet
    End Function

    ''' <summary>6 bytes FF, then the MAC's 6 bytes 16 times.</summary>
    Public Function MagicPacket(ParamArray bytMac() As Byte) As Byte()
        Dim lstRet As New List(Of Byte)({&HFF, &HFF, &HFF, &HFF, &HFF, &HFF})
        For intW = 1 To 16
            lstRet.AddRange(bytMac)
        Next
        Return lstRet.ToArray
    End Function

End Module

''' <summary>
''' Answers each message box that opens with the next of the given results (OK once they run
''' out) and keeps its text. Mono's message box keeps the text in its field msgbox_text.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly mAnswers As Queue(Of DialogResult)
    Private WithEvents mTimer As New Timer With {.Interval = 50}

    Public Sub New(ParamArray answers() As DialogResult)
        mAnswers = New Queue(Of DialogResult)(answers)
        mTimer.Start()
    End Sub

    Private Sub mTimer_Tick(sender As Object, e As EventArgs) Handles mTimer.Tick
        For Each objForm As Form In Application.OpenForms
            If Not TypeOf objForm Is frmWakeupOnLan AndAlso objForm.Visible Then
                Messages.Add(objForm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objForm))
                objForm.DialogResult = If(mAnswers.Count > 0, mAnswers.Dequeue, DialogResult.OK)
                Exit Sub
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Dispose()
    End Sub

End Class

''' <summary>Receives what is sent to UDP 127.0.0.1:9.</summary>
Public Class PacketListener
    Implements IDisposable

    Private ReadOnly mUdp As New UdpClient(New IPEndPoint(IPAddress.Loopback, 9))

    Public Function Received() As List(Of Byte())
        Dim lstRet As New List(Of Byte())
        Dim objFrom As IPEndPoint = Nothing
        Do While mUdp.Available > 0
            lstRet.Add(mUdp.Receive(objFrom))
        Loop
        Return lstRet
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mUdp.Close()
    End Sub

End Class
