' Collects program-wide helpers in one module: null-tolerant conversion of loosely typed values to
' strings, numbers, booleans and dates; checks for digits, dates, times, IP text and ranges; SQL
' literal building; OS tasks such as shutdown, reboot, process launch and shell commands;
' text-encoding detection; mail, NTP time, battery status and log files. Many helpers catch their
' own exceptions and fall back to an empty string, zero, False or eRetCode.failed rather than
' throwing. Date input flows from pInDateNum2Date through pInDateHosei2String, which pads short
' digit strings, to pChkDateYMDNum, which validates it and whose result lands in the shared
' pRetVal. pOSReboot must call pAdjustToken before ExitWindowsEx so the process holds the shutdown
' privilege. The Public "constants" are ordinary fields, so any caller can change them for the
' whole program.
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System
Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Text
Imports System.Net
Imports System.Net.Mail

Imports System.Runtime.InteropServices


Module basComm
#Region "定数定義"

    '数字書式の定数
    Public pFORMAT_NUM5 As String = "00000"
    ''' <summary>
    ''' Zero-padding patterns for Format, e.g. Format(42, pFORMAT_NUM5) gives "00042".
    ''' </summary>
    Public pFORMAT_NUM6 As String = "000000"
    Public pFORMAT_NUM7 As String = "0000000"

    '印の定数
    Public pMSG_MARK_ON As String = "○" '入力がある印
    ''' <summary>
    ''' Marks shown when a value is present; pMSG_MARK_OFF is the empty string shown when it is
    ''' absent.
    ''' </summary>
    Public pMSG_MARK_CHECK As String = "✓" '入力がある印
    Public pMSG_MARK_OFF As String = "" '入力がない印

    ''''''''''''''''''''''''
    'DB登録時の定数定義
    Public pINT_DELETE_ON As Integer = 1
    ''' <summary>
    ''' Flag values written to delete and invalid columns: 1 means set, 0 means clear.
    ''' </summary>
    Public pINT_DELETE_OFF As Integer = 0
    Public pINT_INVALID_ON As Integer = 1
    Public pINT_INVALID_OFF As Integer = 0


    ''''''''''



    Public pFORMAT_DATE_YMD As String = "yyyy/MM/dd"
    ''' <summary>
    ''' The slash patterns are for display and SQL text; the _NUM patterns give digit-only strings
    ''' such as yyyyMMdd, the form pChkDateYMDNum and pInDateNum2Date read back.
    ''' </summary>
    Public pFORMAT_DATE_YMDTIME As String = "yyyy/MM/dd HH:mm:ss"
    Public pFORMAT_DATE_YMD_NUM As String = "yyyyMMdd"
    Public pFORMAT_DATE_YMDTIME_NUM As String = "yyyyMMddHHmmss"


    ''' <summary>
    ''' Status returned by the check and conversion functions here. pAppPrevious and
    ''' pAppPreviousTitle return ok when another instance is found, so there ok means "found", not
    ''' "no problem".
    ''' </summary>
    Public Enum eRetCode
        ok = 0
        failed = -1
        other = 2
    End Enum

    ''' <summary>
    ''' Shared result slot: pInDateNum2Date stores the outcome of pChkDateYMDNum here as a side
    ''' effect, so its value belongs to whichever call ran last, on any thread.
    ''' </summary>
    Public pRetVal As eRetCode

    Public Enum eGetSave
        eGet = -1
        eSave = 0
    End Enum


    'DB接続設定
    Public Structure pinfDbSetting
        Public strHostName As String
        Public lngPort As Long
        Public strUserName As String
        Public strPassword As String
        Public strDBname As String
        Public intTimeOutSecond As Integer
        Public bolConnectDb As Boolean
        Public bolConnectDbTest As Boolean
        Public strMsgErr As String
    End Structure


    'メール送信用パラメーター
    Public Structure pinfMail
        ''' <summary>
        ''' pSendMail reads the server, sender, recipient, subject, body, credential, SSL, timeout
        ''' and port fields of this structure and writes ErrMsg back through its ByRef parameter
        ''' when sending fails.
        ''' </summary>
        Public Smtp As String '送信SMTP
        Public Mailfrom As String 'From
        Public Mailto As String   'To
        Public Subject As String  '件名
        Public Body As String     '本文
        Public File As String     '添付ファイル
        Public ErrMsg As String    'エラー時のメッセージ
        Public bolInfErr As Boolean '送信者にエラーを送る
        Public bolSendAll As Boolean '全員に送信するのか？
        Public tempFileSMTPSetting As String '一時ファイル用
        Public tempFileMailList As String '一時ファイル用

        Public SMTPUser As String 'SMTPユーザー
        Public SMTPPass As String 'SMTPパスワード

        ''' <summary>
        ''' Passed straight to SmtpClient.EnableSsl, which negotiates TLS with STARTTLS on the
        ''' connected port.
        ''' </summary>
        Public bolSMTPSSL As Boolean   'SSL-Auth	Y/N
        Public intTimeOut As Integer   '送信時のタイムアウト時間（秒）
        ''' <summary>
        ''' 0 keeps the SmtpClient default port; any other value is narrowed from Long to the
        ''' Integer Port property, so values above Integer.MaxValue throw inside pSendMail's Try and
        ''' end as failed.
        ''' </summary>
        Public SMTPPort As Long    'Port	Set the port number. The default port is 25.

    End Structure


#End Region

#Region "メソッド定義　スタックオーバーフロー信頼性が高い有名はCL"

#Region "基本的にWin32APIを呼んでいるので、このプログラム以外での動作の場合は注意して呼ぶこと。"

    ''' <summary>特権の情報を設定する構造体</summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure TOKEN_PRIVILEGES
        ''' <summary>
        ''' Holds exactly one privilege entry, so PrivilegeCount must stay 1; Pack:=1 places the
        ''' 8-byte Luid directly after the count, and the whole structure is passed ByRef to
        ''' AdjustTokenPrivileges.
        ''' </summary>
        Public PrivilegeCount As Integer

        ''' <summary>LUID構造体（アクセストークン内での権利を一意に識別する識別子）</summary>
        Public Luid As Long


        Public Attributes As Integer
    End Structure


    ''' <summary>
    ''' Win32 entry points used by pAdjustToken; the runtime supplies the empty bodies through
    ''' DllImport, and SetLastError lets Marshal.GetLastWin32Error read a failure code.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("advapi32.dll", SetLastError:=True)>
    Private Function OpenProcessToken(
    ByVal ProcessHandle As IntPtr,
    ByVal DesiredAccess As Integer,
    ByRef TokenHandle As IntPtr
) As Boolean

    End Function


    <System.Runtime.InteropServices.DllImport("kernel32.dll", SetLastError:=True)>
    Private Function CloseHandle(ByVal hHandle As IntPtr) As Boolean
    End Function


    <DllImport("Advapi32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Private Function LookupPrivilegeValue(ByVal lpSystemName As String, ByVal lpName As String, ByRef lpLuid As Long) As Boolean
    End Function

    <DllImportAttribute("advapi32.dll", SetLastError:=True)>
    Private Function AdjustTokenPrivileges(ByVal TokenHandle As IntPtr, ByVal DisableAllPrivileges As Boolean, ByRef NewState As TOKEN_PRIVILEGES, ByVal BufferLength As Integer, ByVal PreviousState As IntPtr, ByVal ReturnLength As IntPtr) As Boolean
    End Function


    ''' <summary>
    ''' Flag values for ExitWindowsEx that can be combined with Or, e.g. EWX_REBOOT Or EWX_FORCE
    ''' gives &amp;H6.
    ''' </summary>
    Public Enum ExitWindows As Integer
        EWX_LOGOFF = &H0   ' ログオフ
        EWX_SHUTDOWN = &H1 ' シャットダウン
        EWX_REBOOT = &H2 ' 再起動
        EWX_POWEROFF = &H8 ' 電源切断
        EWX_RESTARTAPPS = &H40 ' 再立ち上げ
        EWX_FORCE = &H4 ' 実行中のアプリケーションを強制的にクローズ
        EWX_FORCEIFHUNG = &H10 ' 応答のないアプリケーションを強制的にクローズ
    End Enum

    ''' <summary> シャットダウン処理 </summary>
    ''' <param name="uFlags">シャットダウンの方法</param>
    ''' <param name="dwReason">シャットダウンの理由（通常は「0」）</param>
    ''' <returns>関数の成否</returns>
    <DllImportAttribute("user32.dll", SetLastError:=True)>
    Public Function ExitWindowsEx(ByVal uFlags As ExitWindows, ByVal dwReason As Integer) As Boolean

    End Function

    ''' <summary>プロセスに対するアクセス権の取得 </summary>
    Public Sub pAdjustToken()

        ' Enables the shutdown privilege on the current process token, and only on NT-family
        ' platforms. The sub reports no outcome, so callers such as pOSReboot learn of a missing
        ' privilege only when the shutdown call itself fails.
        Dim hProcess As IntPtr
        Dim hToken As IntPtr
        Dim TokenPri As TOKEN_PRIVILEGES

        'プラットフォーム判断
        If (Environment.OSVersion.Platform = PlatformID.Win32NT) Then

            '実行中のプロセスのトークンを取得（TOKEN_ADJUST_PRIVILEGES Or TOKEN_QUERY）
            hProcess = GetCurrentProcess()
            ' hToken receives the token handle opened with adjust and query rights; it has to be
            ' closed once the privilege is set.
            OpenProcessToken(hProcess, &H20 Or &H8, hToken)

            ' シャットダウン権を有効にする（SE_PRIVILEGE_ENABLED）
            TokenPri = Nothing
            ' TokenPri was cleared on the line before, so no stale fields remain; count and
            ' attributes are filled first and LookupPrivilegeValue then writes the Luid.
            TokenPri.Attributes = &H2
            TokenPri.PrivilegeCount = 1
            ' Nothing as the system name looks the privilege up on the local machine.
            LookupPrivilegeValue(Nothing, "SeShutdownPrivilege", TokenPri.Luid)
            ' BufferLength 0 with two zero pointers asks for no copy of the previous privilege
            ' state.
            AdjustTokenPrivileges(hToken, False, TokenPri, 0, IntPtr.Zero, IntPtr.Zero)

            ' Only the token handle is closed; GetCurrentProcess returns a pseudo-handle that
            ' needs no closing.
            CloseHandle(hToken)
        End If
    End Sub

    <DllImport("kernel32.dll", SetLastError:=True)>
    Private Function GetCurrentProcess() As IntPtr
    End Function

    Private Declare Sub Sleep Lib "kernel32.dll" (ByVal dwMilliseconds As Integer)


#End Region

#Region "Left etc"

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength exceeds its length:
    ''' pLeft("ABCDE", 3) = "ABC", pLeft("AB", 5) = "AB". A Nothing string or a negative length
    ''' throws.
    ''' </summary>
    Public Function pLeft(stTarget As String, iLength As Integer) As String
        Dim stRet = String.Empty

        If iLength <= stTarget.Length Then
            stRet = stTarget.Substring(0, iLength)
        Else
            stRet = stTarget
        End If

        Return stRet
    End Function

    ''' <summary>
    ''' 1-based like VB Mid: pMid("ABCDE", 2) = "BCDE", and a start past the end gives "". iStart
    ''' must be at least 1, because 0 makes Substring(-1) throw.
    ''' </summary>
    Public Function pMid(stTarget As String, iStart As Integer) As String
        Dim stRet As String

        If iStart <= stTarget.Length Then
            stRet = stTarget.Substring(iStart - 1)
        Else
            stRet = String.Empty
        End If

        Return stRet
    End Function

    ''' <summary>
    ''' Clamps the length to what remains: pMid("ABCDE", 4, 5) finds 4 + 5 - 1 = 8 &gt; 5 and
    ''' returns Substring(3) = "DE". A start past the end gives "".
    ''' </summary>
    Public Function pMid(stTarget As String, iStart As Integer, iLength As Integer) As String
        Dim stRet As String

        If iStart <= stTarget.Length Then
            If (iStart + iLength - 1) <= stTarget.Length Then
                stRet = stTarget.Substring(iStart - 1, iLength)
            Else
                stRet = stTarget.Substring(iStart - 1)
            End If
        Else
            stRet = String.Empty
        End If

        Return stRet
    End Function

    ''' <summary>
    ''' pRight("ABCDE", 2) takes Substring(5 - 2) = "DE"; a length longer than the string returns
    ''' the whole string.
    ''' </summary>
    Public Function pRight(stTarget As String, iLength As Integer) As String
        Dim stRet As String

        If iLength <= stTarget.Length Then
            stRet = stTarget.Substring(stTarget.Length - iLength)
        Else
            stRet = stTarget
        End If

        Return stRet
    End Function

#End Region

#Region "数字判定"
    ''' <summary>
    ''' Converts to Double, returning 0 for Nothing, an empty string or anything IsNumeric rejects.
    ''' </summary>
    Public Function pcNumeric(varIn As Object) As Double

        Dim dblRet As Double = 0

        If IsNothing(varIn) = False Then
            If varIn.ToString() <> "" Then
                If IsNumeric(varIn) = True Then
                    Try
                        ' Implicit late-bound conversion; the Catch maps any failure that got past
                        ' IsNumeric to 0.
                        dblRet = varIn
                    Catch ex As Exception
                        dblRet = 0
                    End Try
                End If
            End If
        End If

        Return dblRet

    End Function


#End Region

#Region "数字判定"
    ''' <summary>
    ''' Optional Boolean = 1 makes bolSpaceIsTrue default to True, so an empty value counts as a
    ''' valid date unless the caller passes False.
    ''' </summary>
    Public Function pIsDate(varIn As Object, Optional bolSpaceIsTrue As Boolean = 1) As Boolean

        Dim bolRet As Boolean
        Dim stTarget As String = pIn2String(varIn)
        Dim stKeywordSlash As String = "/"
        ' Slashes are stripped only for the emptiness test: input made only of slashes, such as
        ' "//", counts as empty, while IsDate still checks the original text.
        Dim stIn = Replace(stTarget, stKeywordSlash, "")
        Dim stNum = pIn2String(stIn)

        bolRet = False

        If stNum.Length = 0 Then
            If bolSpaceIsTrue Then
                bolRet = True
            End If
        Else
            If IsDate(stTarget) Then
                bolRet = True
            End If
        End If

        Return bolRet

    End Function


#End Region

#Region "数字判定"
    ''' <summary>
    ''' True unless the value is Nothing, its text is empty, or its implicit conversion to Double
    ''' throws; "12a" fails the conversion and returns False.
    ''' </summary>
    Public Function pIsNumeric(varIn As Object) As Boolean
        Dim bolRet As Boolean = True

        If IsNothing(varIn) Then
            bolRet = False
        Else
            If varIn.ToString() = "" Then
                bolRet = False
            Else
                Try
                    Dim wk As Double
                    wk = varIn
                Catch ex As Exception
                    bolRet = False
                End Try
            End If
        End If

        Return bolRet
    End Function
#End Region

#Region "管理者権限"
    ''' <summary>管理者権限で実行されているか判定</summary>
    Public Function pIsAdministrator() As Boolean
        ' True only when the current Windows identity is in the built-in Administrators role;
        ' under UAC a non-elevated process reports False even for an administrator account.
        Dim usrId As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
        Return New System.Security.Principal.WindowsPrincipal(usrId).IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
    End Function
#End Region

#Region "ローマ字・半角空白"
    ''' <summary>
    ''' Trims, removes every occurrence of strExclude, then requires one or more ASCII letters and
    ''' nothing else: pIsAlphabet("AB CD", " ") tests "ABCD" and returns True, while input that
    ''' becomes empty returns False because the pattern needs at least one letter.
    ''' </summary>
    Public Function pIsAlphabet(ByVal strIn As String, Optional strExclude As String = "") As Boolean

        Dim bolSuccess As Boolean = False

        Dim stTarget As String
        ' The Trim runs outside the Try, so a Nothing argument throws to the caller.
        stTarget = strIn.Trim

        Try
            If strExclude.Length <> 0 Then
                stTarget = stTarget.Replace(strExclude, "")
            End If

            Dim chk As Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(stTarget, "^[a-zA-Z]+$")

            If chk.Success Then
                bolSuccess = True
            Else
                System.Diagnostics.Debug.WriteLine("半角アルファベットはありませんでした。")
            End If

        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("没")
        End Try

        Return bolSuccess

    End Function

#End Region

#Region "IP文字判定"
    ''' <summary>
    ''' Checks one IP octet: after trimming, the text must be numeric and between 0 and 255
    ''' inclusive, so " 10 " passes and "256" fails. The comparisons with 255 and 0 convert the
    ''' string to a number implicitly.
    ''' </summary>
    Public Function pIpNum(strIn As String) As eRetCode

        Dim status As Integer = eRetCode.ok

        strIn = Trim(strIn)
        If strIn = "" Then
            status = eRetCode.failed
        ElseIf Not IsNumeric(strIn) Then
            status = eRetCode.failed
        ElseIf strIn > 255 Then
            status = eRetCode.failed
        ElseIf strIn < 0 Then
            status = eRetCode.failed
        End If

        Return status

    End Function
#End Region

#Region "IP　アジュレーション"
    ''' <summary>
    ''' Accepts text that splits on "." into exactly four parts, each numeric and within 0–255; the
    ''' first bad part ends the loop. A trailing dot adds a fifth part and fails the count, an empty
    ''' part fails pIsNumeric, and a part of 300 fails the maximum check.
    ''' </summary>
    Public Function pIsIpAddress(ByVal strIp As String) As eRetCode

        Dim stIp() As String
        Dim lngCnt As Integer
        Dim retValue As eRetCode = eRetCode.ok

        '変数の初期化
        lngCnt = 0
        stIp = Split(strIp, ".")


        '要素数のチェック
        If stIp.Length <> 4 Then
            retValue = eRetCode.failed
        Else
            '要素ごとのチェック
            For lngCnt = 0 To stIp.Length - 1 '要素数分ループ
                '数値チェック
                If Not (pIsNumeric(stIp(lngCnt))) Then
                    retValue = eRetCode.failed '数値以外
                    Exit For
                End If

                '範囲チェック：最小値（0)
                If pIn2Number(stIp(lngCnt)) < 0 Then
                    retValue = eRetCode.failed '範囲外（最小値未満）
                    Exit For
                End If

                '範囲チェック：最大値（255）
                If pIn2Number(stIp(lngCnt)) > 255 Then
                    retValue = eRetCode.failed '範囲外（最大値超過）
                    Exit For
                End If
            Next lngCnt
        End If

        '戻り値の設定
        Return retValue

    End Function
#End Region

#Region "OSバージョン"
    ''' <summary>
    ''' Looks for "WINDOWS11" in the caption from the parameterless pGetOSVersionEX after
    ''' upper-casing and removing spaces. Server captions have "Windows" removed there, and the
    ''' VersionString fallback used when the caption query fails does not contain that word, so both
    ''' give False.
    ''' </summary>
    Public Function pIsWindows11() As Boolean

        Dim bolRet As Boolean = False

        Dim verInf As String = pGetOSVersionEX()

        Dim strVer = verInf.ToUpper().Replace(" ", "")

        If strVer.IndexOf("WINDOWS11") = -1 Then
            bolRet = False
        Else
            bolRet = True
        End If

        Return bolRet
    End Function
#End Region

#Region "空白トラップ"

    ''' <summary>
    ''' Pads the trimmed input on the right with spaces up to intLen bytes as counted by pLenByte,
    ''' so a double-byte character uses two of the width: "ab" with 5 gets three spaces. The count
    ''' is taken from the untrimmed input, so trimmed-off spaces still count against intLen, and
    ''' longer input is never cut.
    ''' </summary>
    Public Function pAddRightSpace(strIn As String, intLen As Integer) As String

        Dim intCnt As Integer = 0
        Dim intCnt2 As Integer = 0
        Dim strBuild As System.Text.StringBuilder
        strBuild = New System.Text.StringBuilder()

        strBuild.Append(Trim(strIn))
        intCnt2 = intLen - pLenByte(strIn)
        If intCnt2 > 0 Then
            For intCnt = 1 To intCnt2
                strBuild.Append(" ")
            Next intCnt
        End If


        Return strBuild.ToString()

    End Function


    ''' <summary>
    ''' Left-pads the untrimmed input to intLen bytes: intCnt2 = intLen - bytes - 1 and the loop
    ''' runs 0 to intCnt2, adding intCnt2 + 1 spaces, so "ab" with 5 gives intCnt2 = 2 and "   ab".
    ''' Equal or longer input makes intCnt2 negative and comes back unchanged.
    ''' </summary>
    Public Function pAddLeftSpace(strIn As String, intLen As Integer) As String

        Dim intCnt As Integer = 0
        Dim intCnt2 As Integer = 0
        Dim strBuild As String

        strBuild = strIn

        intCnt2 = intLen - pLenByte(strIn) - 1
        If intCnt2 >= 0 Then
            For intCnt = 0 To intCnt2
                strBuild = " " & strBuild
            Next intCnt
        End If

        Return strBuild.ToString()

    End Function


#End Region

#Region "NULL"
    ''' <summary>
    ''' Treats Nothing, values whose text is empty (DBNull.Value among them) and, when bolSpaceChk
    ''' is True, whitespace-only text as null. Any array counts as not null without its contents
    ''' being looked at.
    ''' </summary>
    Public Function IsNull(strIn As Object, Optional ByVal bolSpaceChk As Boolean = True) As Boolean

        Dim bolRet As Boolean = False

        '--Nothingチェック
        If IsNothing(strIn) Then
            bolRet = True
            Return bolRet
        End If

        '--配列の場合、チェック対象から外す
        If IsArray(strIn) = True Then
            bolRet = False
            Return bolRet
        End If

        Dim objTemp As String = strIn.ToString()

        Try
            '--Nothingチェック
            If IsNothing(objTemp) = True Then
                bolRet = True
            ElseIf objTemp Is String.Empty Then
                bolRet = True
            ElseIf IsDate(objTemp) Then
                bolRet = False
            ElseIf objTemp.Trim = "" And bolSpaceChk = True Then
                bolRet = True
            Else
                bolRet = False
            End If
        Catch ex As Exception
            bolRet = True

        End Try

        Return bolRet

    End Function
#End Region

#Region "暗黙キャスト代用　string"

    ''' <summary>
    ''' Central string converter used by many helpers here: Nothing or empty gives "", otherwise the
    ''' trimmed text, or Format(varIn, strFormat), such as "000" turning 5 into "005". bolWide
    ''' widens the result with StrConv, and bolReplaceSingleQuote swaps ASCII apostrophes for ’
    ''' whatever the other options are.
    ''' </summary>
    Public Function pIn2String(varIn As Object, Optional bolWide As Boolean = 0, Optional strFormat As String = "", Optional bolReplaceSingleQuote As Boolean = 0) As String
        Dim strRet As String = ""

        Try
            If IsNothing(varIn) = False Then
                If varIn.ToString() <> "" Then
                    If strFormat = "" Then
                        strRet = Trim(varIn)
                        If bolWide = True Then
                            strRet = StrConv(strRet, vbWide)
                        End If
                    Else
                        strRet = Format(varIn, strFormat)
                        If bolWide = True Then
                            strRet = StrConv(strRet, vbWide)
                        End If
                    End If

                End If
            End If

            If bolReplaceSingleQuote Then
                strRet = strRet.Replace("'", "’")
            End If

        Catch ex As Exception
            ' On a conversion or format failure the untrimmed, unformatted text of the value comes
            ' back instead of "".
            strRet = varIn.ToString()
        End Try

        Return strRet

    End Function

    ''' <summary>
    ''' Returns an 8-digit yyyyMMdd string when pIsDate accepts the value, otherwise the value's own
    ''' text unchanged, so callers can receive non-digit text.
    ''' </summary>
    Public Function pInDate2YMDNum(varIn As Object) As String
        Dim strRet As String = ""

        Try
            If IsNothing(varIn) = False Then

                If varIn.ToString() <> "" Then
                    If pIsDate(varIn) = False Then

                        strRet = varIn.ToString()

                    Else
                        strRet = Format(CDate(varIn), "yyyyMMdd")

                    End If
                End If
            End If
        Catch ex As Exception
            strRet = varIn.ToString()
        End Try

        Return strRet

    End Function

    ''' <summary>"　有りを"　に置き換える</summary>
    Public Function pIn2StringChr34Wide(varIn As Object, Optional bolWide As Boolean = 0, Optional strFormat As String = "") As String
        ' Converts through pIn2String first, then replaces each ASCII double quote with the
        ' full-width form StrConv produces.
        Dim strRet As String = pIn2String(varIn, bolWide, strFormat)

        If strRet.Length <> 0 Then
            If strRet.IndexOf(Chr(34)) > -1 Then
                Dim strRep = StrConv(Chr(34), vbWide)

                strRet = Replace(strRet, Chr(34), strRep)
            End If
        End If
        Return strRet
    End Function
    ''' <summary>置き換え</summary>
    Public Function pReplaceString(varIn As Object, strReplaceFrom As String, strReplaceTo As String, Optional bolWide As Boolean = 0, Optional strFormat As String = "") As String
        ' Converts with pIn2String, then replaces every case-sensitive occurrence of
        ' strReplaceFrom; an empty result skips the replacement.
        Dim strRet As String = pIn2String(varIn, bolWide, strFormat)

        If strRet.Length <> 0 Then
            If InStr(strRet, strReplaceFrom) > 0 Then
                strRet = Replace(strRet, strReplaceFrom, strReplaceTo)
            End If
        End If
        Return strRet
    End Function


    ''' <summary>タブを削除する</summary>
    Public Function pIn2StringTab2Space(varIn As Object, Optional bolWide As Boolean = 0, Optional strFormat As String = "") As String
        ' Tabs are deleted, not turned into spaces: "a" & vbTab & "b" becomes "ab".
        Dim strRet As String = pIn2String(varIn, bolWide, strFormat)

        If InStr(strRet, vbTab) > 0 Then
            strRet = Replace(strRet, vbTab, "")

        End If

        Return strRet
    End Function
    ''' <summary>'　有りを’　に置き換える</summary>
    Public Function pReplaceSingleQuotation(strIn As String) As String
        ' Trims before replacing; a Nothing argument throws.
        Dim strRet As String = strIn.Trim

        If strRet.Length <> 0 Then
            strRet = strRet.Replace("'", "’")
        End If

        Return strRet

    End Function

#End Region

#Region "暗黙キャスト代用　Number"

    ''' <summary>
    ''' Like pcNumeric but with no IsNumeric pre-check: the value is converted to Double implicitly,
    ''' and any failure, such as "abc", returns 0.
    ''' </summary>
    Public Function pIn2Number(varIn As Object) As Double
        Dim dblRet As Double = 0

        If IsNothing(varIn) = False Then
            If varIn.ToString() <> "" Then
                Try
                    dblRet = varIn
                Catch ex As Exception
                    dblRet = 0
                End Try
            End If
        End If

        Return dblRet

    End Function


    ''' <summary>
    ''' Zero and every input pIn2Number maps to 0 (Nothing, "", non-numeric text) give "", so the
    ''' result does not tell a real zero from a missing value.
    ''' </summary>
    Public Function pIn2NumberStringZeroSpace(varIn As Object) As String
        Dim dblRet As Double
        dblRet = pIn2Number(varIn)
        If dblRet = 0 Then
            Return ""
        Else
            Return dblRet.ToString
        End If
    End Function


    Public Function pIn2Numeric(varIn As Object) As Double

        Dim dblRet As Double = pIn2Number(varIn)

        Return dblRet

    End Function

#End Region

#Region "暗黙キャスト代用　boolean"

    ''' <summary>
    ''' Null or blank input is False before CBool is tried; text CBool cannot read, such as "yes",
    ''' is also False.
    ''' </summary>
    Public Function pIn2boolean(varIn As Object) As Boolean

        Dim bolRet As Boolean = False


        '--NULL判定
        If IsNull(varIn) = True Then
            bolRet = False
        Else
            Try
                bolRet = CBool(varIn)
            Catch ex As Exception
                bolRet = False '未設定時はチェックOFFとする

            End Try
        End If

        Return bolRet
    End Function

#End Region

#Region "アプリケーションバージョンの取得"

    Public Function pGetAppVersion(Optional bulPutAll As Boolean = True) As String

        Dim strRet As String

        strRet = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileVersion.ToString()

        Dim strTemp() As String = strRet.Split(".")

        If bulPutAll = False Then
            If strTemp.Length <> 0 Then
                If strTemp.Length >= 2 Then
                    strRet = strTemp(0) & "." & strTemp(1) & "." & strTemp(2)

                End If
            End If
        End If


        Return strRet
    End Function

#End Region


#Region "日付の取得"
    ''' <summary>
    ''' Current local time as yyyy/MM/dd, or yyyy/MM/dd HH:mm:ss when bolTime is True.
    ''' </summary>
    Public Function pGetNowYMDString(bolTime As Boolean) As String
        Dim strRet As String

        If bolTime = False Then
            strRet = Format(Now(), "yyyy/MM/dd")
        Else
            strRet = Format(Now(), "yyyy/MM/dd HH:mm:ss")
        End If

        Return strRet
    End Function
#End Region


#Region "文字列から数字のみ取得"
    ''' <summary>
    ''' Deletes every character \d does not match: "12-34a" gives "1234". In .NET, \d also matches
    ''' other Unicode digits such as full-width ones, and those are kept. A Nothing argument throws
    ''' inside the Try and gives "".
    ''' </summary>
    Public Function pGetStringNumOnly(strIn As String) As String
        Dim strRet As String = ""
        Dim regex As New System.Text.RegularExpressions.Regex("[^\d]")

        Try
            strRet = regex.Replace(strIn, "")

        Catch ex As Exception

        End Try

        Return strRet
    End Function

#End Region

#Region "文字列置き換え"
    ''' <summary>
    ''' Replaces each case-sensitive occurrence of beforeMoji by building outMoji from the text
    ''' between matches. Step lengths come from Trim, so beforeMoji must carry no outer spaces; a
    ''' blank beforeMoji is given length 1. An empty result returns the input, so replacing the
    ''' whole text with "" changes nothing. With bolRetry the pass repeats on its own output while
    ''' beforeMoji still appears: "aaa" with "aa" to "a" gives "aa", then "a".
    ''' </summary>
    Public Function pReplaceMoji2Moji(ByVal inMoji As String, ByVal beforeMoji As String, ByVal afterMoji As String,
                                   Optional ByVal bolRetry As Boolean = False) As String
        'パラメータ	 ： inMoji 			探索対象文字列
        '				beforeMoji			置き換え前の文字列（この文字列が afterMoji　に置き換えられる）
        '				afterMoji			置き換え後の文字列（beforeMojiはこの文字列に置き換えられる）
        '				bolRetry			再設定オプション
        '					(省略可、既定値 ― False)置き換え後にさらに置き換えを行うことはしない
        '					True 	-> 	置き換え後にさらに置き換えを行う
        'InStrと同じく、デフォルトでは大文字と小文字を区別する

        '置き換え後の文字列を返す
        Dim outMoji As String = ""

        'inMoji 用　文字長
        Dim inMojiLength As Integer = 0
        'beforeMoji, afterMoji用　文字長
        Dim beforeMojiLength As Integer = 0

        '判定用　位置
        Dim place As Integer = 0

        Dim startC As Integer = 0
        Dim i As Integer = 0

        Dim wCnt As Integer = 0
        Dim wPlace As Integer = 0

        '再設定が必要かどうか
        Dim retryMe As Integer

        retryMe = 0

        Do
            ' Caps repeated passes at 1000; without it an afterMoji that contains beforeMoji would
            ' keep the retry loop growing the text.
            If retryMe > 1000 Then Exit Do

            '比較対照文字の長さ
            inMojiLength = Len(Trim(inMoji))

            If IsNull(beforeMoji) = True Then
                beforeMojiLength = 1
            Else
                'beforeMoji用　文字長の取得
                beforeMojiLength = Len(Trim(beforeMoji))
            End If


            'afterMoji用　文字長の取得
            Dim afterMojiLength As Integer = Len(Trim(afterMoji))

            ' place only tests whether any match exists; the inner loop searches again from
            ' startC.
            place = InStr(inMoji, beforeMoji)
            outMoji = ""

            If place Then
                startC = 1

                Do While True
                    place = InStr(startC, inMoji, beforeMoji)
                    If place = 0 Then Exit Do

                    ' Copies the text from startC up to the match, then the replacement; for
                    ' "a-b-c" with "-" to "+" this gives "a+" and then "a+b+".
                    outMoji = outMoji & Mid(inMoji, startC, place - startC) & afterMoji

                    ' When another match follows, the next search starts just past this one;
                    ' otherwise the tail after the last match is added below.
                    If InStr(place + beforeMojiLength, inMoji, beforeMoji) Then
                        startC = place + beforeMojiLength
                        Continue Do
                    End If
                    ' The tail test compares the trimmed input length with startC, the start of
                    ' the last copied segment; for "a-b-c" it is 5 >= 3 + 1, so "c" is added to
                    ' give "a+b+c".
                    If inMojiLength >= startC + beforeMojiLength Then
                        outMoji = outMoji & Mid(inMoji, place + beforeMojiLength)
                    End If
                    wCnt = wCnt + 1
                    Exit Do
                Loop
            End If

            ' An empty outMoji means nothing was found (or everything became ""), so the input is
            ' returned as it is.
            If outMoji = "" Then
                outMoji = inMoji
                Exit Do
            Else
                If bolRetry Then
                    If InStr(outMoji, beforeMoji) Then
                        retryMe = retryMe + 1 '再変換回数のカウント
                        inMoji = outMoji
                        Continue Do
                    End If
                End If

                Exit Do
            End If
        Loop

        pReplaceMoji2Moji = outMoji
    End Function
#End Region


#Region "SQLインジェクション対策　シングルクオートの文字を置き換える　English Language文字列"
    ''' <summary>SQLインジェクション対策　シングルクオートの文字を置き換える</summary>
    Public Function pReplaceDbInvalidChar(strName As String, Optional intLen As Integer = 0) As String
        ' Prepares text for SQL string literals: double quotes are removed, ASCII apostrophes
        ' become ’, and with intLen > 0 the result is cut to intLen characters, not bytes. Blank
        ' or Nothing input comes back unchanged, as does the original on any exception.
        Dim strRet As String
        strRet = strName
        Try
            If pIn2String(strName).Trim.Length <> 0 Then

                strRet = Replace(strRet, """", "")
                strRet = Replace(strRet, "'", "’")          '--シングルクオートの全角に置換

                If intLen <> 0 Then
                    If strRet.Length > intLen Then
                        strRet = strRet.Substring(0, intLen)
                    End If
                End If
            End If


        Catch ex As Exception
            strRet = strName
        End Try

        Return strRet
    End Function
#End Region

#Region "入力されている日付を　yyyy/MM/dd"
    ''' <summary>日付を指定の書式の文字列に変換する</summary>
    Public Function pIn2YmdString(objIn As Object _
                                   , Optional ByVal strFormat As String = "yyyy/MM/dd" _
                                   , Optional strDefault As String = "") As String
        ' Formats with a date pattern; Nothing or blank input and any Format failure return
        ' strDefault.
        Dim strRet As String = strDefault

        If IsNull(objIn) = False Then
            Try
                strRet = Format(objIn, strFormat)
            Catch ex As Exception

            End Try
        End If


        Return strRet
    End Function
#End Region

#Region "暗黙キャスト代用　String NULL '文字'  またはnull を返す"
    ''' <summary>とりあえず文字列に変換することを目的としている</summary>
    Public Function pIn2StrDbNullK(varIn As Object, Optional ByVal strDefault As String = "") As String

        ' Builds a SQL string literal: Nothing or "" give the bare word null, or the quoted
        ' strDefault when one is given. Other values are trimmed, each apostrophe becomes ".", and
        ' the result is wrapped in quotes followed by one space, so "it's" becomes "'it.s' ".
        ' Whitespace-only input trims to "" and gives "'' ".
        Dim strRet As String = "null"

        Try
            If IsNothing(varIn) = True Then
                If strDefault <> "" Then
                    strRet = "'" & strDefault & "'"
                End If

            Else
                If varIn.ToString() = "" Then
                    If strDefault <> "" Then
                        strRet = "'" & strDefault & "'"
                    End If
                Else
                    strRet = Trim(CStr(varIn))
                    If InStr(strRet, "'") > 0 Then
                        strRet = Replace(strRet, "'", ".")
                    End If

                    strRet = "'" & strRet & "' "
                End If
            End If
        Catch ex As Exception

            If strDefault <> "" Then
                strRet = "'" & strDefault & "'"
            End If

        End Try

        Return strRet
    End Function
#End Region

#Region "暗黙キャスト代用　数字型 NULL ''  またはnull を返す"
    ''' <summary>とりあえず文字列に変換することを目的としている</summary>
    Public Function pIn2NumDbNullK(varIn As Object, Optional bolSinglequote As Boolean = False) As String

        ' Builds a SQL numeric literal: Nothing or "" give the bare word null, and anything else
        ' goes in as its trimmed text with no numeric check. bolSinglequote wraps non-null results
        ' in quotes, except trimmed text that is literally "null", which stays bare.
        ' Whitespace-only input trims to "" and returns "" (or "''").
        Dim strRet As String = "null"

        Try
            If IsNothing(varIn) = False Then
                If varIn.ToString() <> "" Then
                    strRet = Trim(varIn.ToString())
                End If
            End If

        Catch ex As Exception

        End Try

        If strRet <> "null" Then
            If bolSinglequote Then
                strRet = "'" & strRet & "'"
            End If
        End If

        Return strRet
    End Function
#End Region

#Region "不正文字判定　使うべきではない"

    ''' <summary>
    ''' True when the text contains any of \ / : * ? " &lt; &gt; |, the characters Windows rejects
    ''' in file names; null or blank input is False.
    ''' </summary>
    Public Function pisNGAscii(objIn As Object) As Boolean
        Dim bolRet As Boolean

        If IsNull(objIn) Then
            bolRet = False
        Else
            If InStr(objIn.ToString(), "\") > 0 Then
                bolRet = True
            ElseIf InStr(objIn.ToString(), "/") > 0 Then
                bolRet = True
            ElseIf InStr(objIn.ToString(), ":") > 0 Then
                bolRet = True
            ElseIf InStr(objIn.ToString(), "*") > 0 Then
                bolRet = True
            ElseIf InStr(objIn.ToString(), "?") > 0 Then
                bolRet = True
            ElseIf InStr(objIn.ToString(), """") > 0 Then
                bolRet = True
            ElseIf InStr(objIn.ToString(), "<") > 0 Then
                bolRet = True
            ElseIf InStr(objIn.ToString(), ">") > 0 Then
                bolRet = True
            ElseIf InStr(objIn.ToString(), "|") > 0 Then
                bolRet = True
            Else
                bolRet = False
            End If
        End If

        Return bolRet

    End Function

    ''' <summary>
    ''' Replaces the characters pisNGAscii checks. With bolWide each becomes its full-width form,
    ''' except that "|" is left alone and "." is widened too; otherwise each becomes strConvM, so
    ''' "a/b" gives "a.b" by default. Null or blank input gives "".
    ''' </summary>
    Public Function pReplaceNGAscii(objIn As Object _
                                      , Optional bolWide As Boolean = 0 _
                                      , Optional strConvM As String = ".") As String


        Dim strRet As String = ""

        If IsNull(objIn) Then
            strRet = ""

        Else

            strRet = objIn.ToString()

            If bolWide = True Then
                strRet = Replace(strRet, "\", StrConv("\", vbWide))
                strRet = Replace(strRet, "/", StrConv("/", vbWide))
                strRet = Replace(strRet, ":", StrConv(":", vbWide))
                strRet = Replace(strRet, "*", StrConv("*", vbWide))
                strRet = Replace(strRet, "?", StrConv("?", vbWide))
                strRet = Replace(strRet, """", StrConv("""", vbWide))
                strRet = Replace(strRet, "<", StrConv("<", vbWide))
                strRet = Replace(strRet, ">", StrConv(">", vbWide))
                strRet = Replace(strRet, ".", StrConv(".", vbWide))

            Else
                strRet = Replace(strRet, "\", strConvM)
                strRet = Replace(strRet, "/", strConvM)
                strRet = Replace(strRet, ":", strConvM)
                strRet = Replace(strRet, "*", strConvM)
                strRet = Replace(strRet, "?", strConvM)
                strRet = Replace(strRet, """", strConvM)
                strRet = Replace(strRet, "<", strConvM)
                strRet = Replace(strRet, ">", strConvM)
                strRet = Replace(strRet, "|", strConvM)
            End If

        End If

        Return strRet

    End Function

    '日付数値　変換
    Public Function pIn2YmdNum(objIn As Object) As Double
        ' Returns a date as its yyyyMMdd digits held in a Double; null, blank or non-date input
        ' gives 0.
        Dim dblRet As Double
        If IsNull(objIn) Then
            dblRet = 0

        ElseIf IsDate(objIn) Then
            Dim dteInD As Date
            dteInD = CDate(objIn)

            Try
                dblRet = pIn2Numeric(Format(dteInD, "yyyyMMdd").ToString())
            Catch ex As Exception
                dblRet = 0
            End Try

        Else
            dblRet = 0
        End If

        Return dblRet

    End Function
#End Region

#Region "スワップ"
    Public Sub pSwapA2B(ByRef a As Object, ByRef b As Object)
        Dim tmp As Object = Nothing
        tmp = a
        a = b
        b = tmp

    End Sub

#End Region

#Region "数字　from to 入ってしるか判定"
    ''' <summary>
    ''' Inclusive range test that accepts reversed bounds: pChkNum2FromTo(5, 10, 1) swaps them to 1
    ''' and 10 and returns True. Non-numeric input returns False.
    ''' </summary>
    Public Function pChkNum2FromTo(objIn As Object, dblFrom As Double, dblTo As Double) As Boolean
        Dim bolRet As Boolean

        If pIsNumeric(objIn) = False Then
            bolRet = False
        Else

            Dim dblVal As Double = pIn2Numeric(objIn)
            If dblFrom > dblTo Then
                Dim objfrom As Object = dblFrom
                Dim objto As Object = dblTo
                pSwapA2B(objfrom, objto)
                dblTo = objto
                dblFrom = objfrom
            End If

            ' Case dblFrom To dblTo matches both end points.
            Select Case dblVal
                Case dblFrom To dblTo
                    bolRet = True
                Case Else
                    bolRet = False
            End Select

        End If

        Return bolRet

    End Function
#End Region

#Region "メールの送信"

    ''' <summary>SMTPサーバを使用してメールの送信する</summary>
    Public Function pSendMail(ByRef infM As pinfMail) As eRetCode

        'SMTPクラス	 	SmtpClient	 	名前空間：System.Net.Mail
        '	Send		メッセージを送信する(同期)
        '	SendAsync		メッセージを送信する(非同期)

        Dim mClient As SmtpClient = New SmtpClient()

        ' Starts as failed and becomes ok only after Send returns; infM is ByRef so the caller
        ' sees ErrMsg.
        Dim status As eRetCode = eRetCode.failed

        Try
            mClient.Host = infM.Smtp
            ' Credentials are attached only when a user name is given; otherwise the client sends
            ' without authentication.
            If pIn2String(infM.SMTPUser) <> "" Then
                mClient.Credentials = New NetworkCredential(infM.SMTPUser, infM.SMTPPass)
            End If
            If infM.intTimeOut <> 0 Then
                ' intTimeOut is in seconds and SmtpClient.Timeout counts milliseconds. 0 keeps the
                ' client default of 100 seconds.
                mClient.Timeout = infM.intTimeOut * 1000
            End If

            mClient.EnableSsl = infM.bolSMTPSSL
            If infM.SMTPPort <> 0 Then
                mClient.Port = infM.SMTPPort
            End If

            ' Synchronous: blocks until the server accepts the message or the timeout runs out.
            mClient.Send(infM.Mailfrom, infM.Mailto, infM.Subject,
                                    infM.Body)

            status = eRetCode.ok
        Catch ex As Exception
            ' The inner exception's message, when there is one, is appended on a new line after
            ' the outer message.
            infM.ErrMsg = ex.Message
            If Not IsNothing(ex.InnerException) Then
                infM.ErrMsg = infM.ErrMsg & vbCrLf & ex.InnerException.Message
            End If
        Finally
            ' Dispose runs on success and failure alike and closes any connection the client
            ' opened.
            mClient.Dispose()
        End Try

        Return status

    End Function

#End Region

#Region "doevent"
    ''' <summary>
    ''' Processes pending window messages so the UI can repaint during long loops; event handlers
    ''' can run re-entrantly inside this call. Exceptions are discarded.
    ''' </summary>
    Public Sub pDoevents()

        Try
            Application.DoEvents()

        Catch ex As Exception
        End Try

    End Sub
#End Region


#Region "文字の追加"

    ''' <summary>
    ''' Appends strIn to rAdd with a space between them, or nothing when bolSpace is False; a blank
    ''' rAdd is replaced rather than appended to, and an empty strIn changes nothing. bolFrontCRLF
    ''' puts a CRLF before the space, so "a" plus "b" gives "a", CRLF, " b".
    ''' </summary>
    Public Sub pAddString(strIn As String, ByRef rAdd As String _
        , Optional bolSpace As Boolean = True _
        , Optional bolFrontCRLF As Boolean = False)

        Dim strSpace As String = ""

        If bolSpace Then
            strSpace = " "
        End If

        If strIn.Length <> 0 Then
            If IsNull(rAdd) Then
                rAdd = strIn
            Else
                If bolFrontCRLF = True Then
                    rAdd = rAdd & vbCrLf
                End If
                rAdd = rAdd & strSpace & strIn
            End If

        End If


    End Sub


    ''' <summary>
    ''' Joins with the separator and one space: "a" plus "b" with "," gives "a, b"; a blank rAdd is
    ''' replaced by strIn.
    ''' </summary>
    Public Sub pAddStringSeparator(strIn As String, strSeparator As String, ByRef rAdd As String)

        If strIn.Length <> 0 Then
            If IsNull(rAdd) Then
                rAdd = strIn
            Else
                rAdd = rAdd & strSeparator & " " & strIn
            End If

        End If


    End Sub

#End Region

#Region "ＭidB"

    '   文字列の最初の Start バイトから始まる部分文字列を返します。
    '   Start と Length はいずれもバイト数で指定します。
    '   Length を省略するか大きな値を指定すると、文字列の右端まで返されます。
    Public Function MidB(ByVal str As String, ByVal Start As Integer,
                     Optional ByVal Length As Integer = 0) As String
        ' Byte-based substring in Shift_JIS: Start and Length count bytes, and Start is 1-based.
        ' Start must lie within the byte length, because an empty decoded buffer makes the Asc
        ' test below throw.
        Dim Ret As String
        Dim bs As Integer
        Dim ls As Integer
        Dim cm As Integer

        If str = "" Then
            Ret = ""
        Else
            ' bs is the number of bytes from Start to the end: "あいう" is 6 bytes, so Start 3 gives
            ' bs = 4.
            bs = System.Text.Encoding.GetEncoding("Shift_JIS") _
    .GetByteCount(str) - Start + 1
            '   Length が 0 か、それとも大きい場合
            If Length = 0 OrElse Length > bs Then
                ' A Length of 0, or one larger than the remaining bytes, is clamped to bs and
                ' returns the rest of the string.
                Length = bs
            End If
            'Encoding オブジェクトの取得
            Dim enc As System.Text.Encoding =
        System.Text.Encoding.GetEncoding("Shift-JIS")
            ' buf receives exactly Length bytes copied from offset Start - 1 of the encoded string
            ' and is then decoded back to text.
            Dim buf(Length - 1) As Byte
            '指定した位置からバッファにコピー
            Array.Copy(enc.GetBytes(str), Start - 1, buf, 0, Length)
            'バイト配列から文字列へ変換
            Dim tmpText As String = enc.GetString(buf)
            ' tmpBts is the decoded text's byte count minus Start plus 1; the second test below
            ' compares it with Length.
            Dim tmpBts As Integer = System.Text.Encoding.GetEncoding("Shift_JIS") _
    .GetByteCount(tmpText) - Start + 1

            ' The last character is dropped when it is a NUL, or when Length equals tmpBts - 1;
            ' otherwise the decoded text is returned whole.
            If Asc(Right(tmpText, 1)) = 0 Then
                Ret = tmpText.Substring(0, tmpText.Length - 1)

            ElseIf Length = tmpBts - 1 Then
                Ret = tmpText.Substring(0, tmpText.Length - 1)

            Else
                Ret = tmpText

            End If
        End If


        MidB = Ret
    End Function

#End Region


#Region " 日付を取得　96以前は受入れない"

    ''' <summary>
    ''' Completes a short month-day entry with the current year: 3 characters get the year and "0"
    ''' in front ("315" becomes year &amp; "0315"), 4 characters get the year, and anything longer
    ''' than 4 comes back unchanged. One or two characters give "". The blank test trims, but the
    ''' length tests do not.
    ''' </summary>
    Public Function pInDateHosei(objIn As Object) As String
        Dim strRet As String = ""

        Try
            If IsNull(objIn) = False Then
                If Trim(objIn) <> "" Then
                    If Len(objIn) > 4 Then
                        strRet = objIn.ToString()

                    Else
                        If Len(objIn) = 3 Then

                            strRet = Year(Now) & "0" & objIn

                        ElseIf Len(objIn) = 4 Then

                            strRet = Year(Now) & objIn
                        End If
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

        Return strRet
    End Function

#End Region

#Region " ４桁などの数字を補正する"

    ''' <summary>
    ''' Expands short digit dates to yyyyMMdd, taking missing digits from the current year: 7 digits
    ''' get "2" in front, 6 digits starting "20" are read as yyyyMM and get "01", other 6-digit
    ''' values get the current century's two digits, 5 digits get the first three year digits, 4 get
    ''' the full year and 3 get the year plus "0". Eight digits and other lengths come back as
    ''' given.
    ''' </summary>
    Public Function pInDateHosei2String(strDateNum As String) As String

        Dim bolUseSlash As Boolean = False
        Dim intSlashCount As Integer = 0
        Dim intCnt As Integer = 0
        Dim strRet As String = strDateNum

        ' Only a slash after the first character counts, since the test is IndexOf > 0; a leading
        ' "/" takes the digit-only path. A Nothing argument throws here, before the Try.
        If strDateNum.IndexOf("/") > 0 Then
            bolUseSlash = True
            intSlashCount = pCountChar(strDateNum, "/")
        End If

        Try


            If bolUseSlash = False Then
                If IsNull(strDateNum) = False Then
                    If Trim(strDateNum) <> "" Then

                        If Len(strDateNum) <> 8 Then

                            If Len(strDateNum) = 7 Then

                                strRet = "2" & strDateNum

                            ElseIf Len(strDateNum) = 6 Then

                                If strDateNum.Substring(0, 2) = "20" Then
                                    strRet = strDateNum & "01"
                                Else
                                    strRet = Mid(Format(Now, "yyyy"), 1, 2) & strDateNum

                                End If

                            ElseIf Len(strDateNum) = 5 Then
                                strRet = Mid(Format(Now, "yyyy"), 1, 3) & strDateNum

                            ElseIf Len(strDateNum) = 4 Then
                                strRet = Year(Now) & strDateNum

                            ElseIf Len(strDateNum) = 3 Then

                                strRet = Year(Now) & "0" & strDateNum

                            End If
                        End If
                    End If
                End If
            Else
                ' One slash is read as M/d and gets the current year and a slash in front; with
                ' more slashes a 2- or 3-digit year part gets "20" or "2" in front, so yy/M/d
                ' becomes 20yy/M/d. Results keep their slashes, and pChkDateYMDNum, which needs
                ' digits only, rejects them when reached through pInDateNum2Date.
                If intSlashCount = 1 Then
                    strRet = Now.ToString("yyyy") & "/" & strDateNum

                Else

                    Dim intPos As Integer
                    intPos = strDateNum.IndexOf("/")

                    Select Case strDateNum.Substring(0, intPos).Length
                        Case 2
                            strRet = "20" & strDateNum
                        Case 3
                            strRet = "2" & strDateNum
                        Case Else
                    End Select



                End If
            End If


        Catch ex As Exception

        End Try

        Return strRet

    End Function


#End Region

#Region " YMDNum文字列を物理データに変換 戻り値はString型           "

    ''' <summary>
    ''' "" when pInDateNum2Date fails, otherwise the date as yyyy/MM/dd.
    ''' </summary>
    Public Function pInDateNum2DateString(strDateNum As String) As String
        Dim dblRet As Date
        Dim strRet As String = ""

        If pInDateNum2Date(strDateNum, dblRet) = eRetCode.failed Then
            strRet = ""
        Else
            strRet = Format(dblRet, "yyyy/MM/dd")
        End If

        Return strRet

    End Function

#End Region

#Region " YMDNum文字列を物理データに変換 戻り値はINTEGER"

    ''' <summary>
    ''' Turns a digit date string into a Date. rDate is set to a fixed fallback first, so the caller
    ''' always gets a value, and status stays failed unless every step passes. Input of two or fewer
    ''' characters fails without normalisation.
    ''' </summary>
    Public Function pInDateNum2Date(strDateNum As String, ByRef rDate As Date) As eRetCode

        Dim status As eRetCode = eRetCode.failed
        Dim strCheck As String
        Dim strDate As String

        rDate = CDate("1980/01/01")

        If Len(strDateNum) > 2 Then
            ' Pads short input before validation (see pInDateHosei2String), e.g. a 4-digit MMdd
            ' gains the current year.
            strDateNum = pInDateHosei2String(strDateNum)

            ' Writes the shared pRetVal as a side effect; any later reader of pRetVal sees this
            ' check's result.
            pRetVal = pChkDateYMDNum(strDateNum)
            If pRetVal = eRetCode.ok Then
                ' Only the first eight characters are used, so a longer digit string such as
                ' yyyyMMddHHmm yields just its date part.
                strDate = Mid(strDateNum, 1, 4) & "/" & Mid(strDateNum, 5, 2) & "/" & Mid(strDateNum, 7, 2)

                If IsDate(strDate) Then
                    rDate = CDate(strDate)
                    status = eRetCode.ok
                End If
            End If

        End If

        Return status

    End Function

    ''' <summary>
    ''' Validates a digit date and, when the caller passes a non-Nothing rMsg, writes a message into
    ''' it. Checks run in order: numeric, half-width only, at least two bytes, then a real calendar
    ''' date. Short input is padded as in pInDateHosei2String, but only for 3, 4 and 6 digits, and 6
    ''' digits always get "20".
    ''' </summary>
    Public Function pChkDateYMDNum(strDateNum As String _
                                    , Optional ByRef rMsg As String = Nothing) As eRetCode
        Dim status As eRetCode = eRetCode.failed

        Dim msg As String = "正常"
        Dim strYY As String
        Dim strMM As String
        Dim strDD As String

        If IsNumeric(strDateNum) = False Then
            msg = "数字以外が入力されています."
        ElseIf LenB(strDateNum) <> Len(strDateNum) Then
            msg = "全角数字が入力されています."
        ElseIf LenB(strDateNum) < 2 Then
            msg = "日付文字列として桁数が足りない."
        Else
            Dim stTemp As String


            If Len(strDateNum) = 3 Then
                strDateNum = Year(Now) & "0" & strDateNum
            End If

            If Len(strDateNum) = 4 Then
                strDateNum = Year(Now) & strDateNum
            End If

            If Len(strDateNum) = 6 Then
                strDateNum = "20" & strDateNum
            End If

            strYY = Mid(strDateNum, 1, 4)
            strMM = Mid(strDateNum, 5, 2)
            strDD = Mid(strDateNum, 7, 2)

            ' IsDate on yyyy/MM/dd rejects impossible dates such as a 13th month or a 30th day of
            ' February.
            If IsDate(strYY & "/" & strMM & "/" & strDD) = False Then
                msg = "日付として正しくない."
            Else
                status = eRetCode.ok
            End If
        End If

        ' rMsg is Optional with default Nothing, so a caller has to pass an initialised string,
        ' even "", to receive the message.
        If IsNothing(rMsg) = False Then
            rMsg = msg
        End If

        pChkDateYMDNum = status

    End Function

#End Region


#Region "全角対応の LenB"
    ''' <summary>
    ''' Shift_JIS byte count of the trimmed text: ASCII counts 1 per character, full-width
    ''' characters 2; null or blank input gives 0.
    ''' </summary>
    Public Function LenB(objIn As Object) As Integer

        Dim intRet As Integer = 0

        If IsNull(objIn) = True Then
            intRet = 0
        Else
            Dim strTar As String = Trim(CStr(objIn))
            Dim strShift As String = "shift-jis" 'JIS X 0208
            intRet = System.Text.Encoding.GetEncoding(strShift).GetByteCount(strTar)

        End If


        Return intRet

    End Function

#End Region

#Region "日付変換"

    ''' <summary>
    ''' Formats dates with strFormat; non-date values come back as their text, null or blank values
    ''' as "".
    ''' </summary>
    Public Function pIn2Date(varIn As Object, Optional ByVal strFormat As String = "yyyy/MM/dd") As String

        Dim strRet As String

        '--NULLチェック
        If IsNull(varIn) = True Then
            strRet = ""
        Else

            If IsDate(varIn) = False Then
                strRet = CStr(varIn)
            Else
                strRet = Format(varIn, strFormat)

            End If
        End If

        Return strRet

    End Function

#End Region

#Region "時間文字取得"
    ''' <summary>時間が正しいか判定</summary>
    Public Function pChkHour(strHour As String _
        , Optional bolLength0 As Boolean = False) As eRetCode

        ' bolLength0 lets an empty string pass. And evaluates both operands, so strHour must not
        ' be Nothing even when the flag is False.
        Dim status As eRetCode

        If bolLength0 And strHour.Length = 0 Then
            Return eRetCode.ok
        End If

        ' Valid hours are 0 to 23 inclusive.
        status = pChkString2NumFromTo(strHour, 0, 23)

        Return status

    End Function

    ''' <summary>分が正しいか判定</summary>
    Public Function pChkMinute(strMinute As String _
        , Optional bolLength0 As Boolean = False) As eRetCode
        ' Same rules as pChkHour with the range 0 to 59.
        Dim status As eRetCode

        If bolLength0 And strMinute.Length = 0 Then
            Return eRetCode.ok
        End If

        status = pChkString2NumFromTo(strMinute, 0, 59)

        Return status
    End Function

    ''' <summary>文字列を数字に変換し範囲チェック</summary>
    Public Function pChkString2NumFromTo(strIn As String _
                           , intFrom As Integer, intTo As Integer) As eRetCode

        ' The value is converted before the IsNumeric test; pIn2Number returns 0 for text it
        ' cannot read, and IsNumeric then decides the result.
        Dim status As eRetCode = eRetCode.ok
        ' CInt rounds halves to even: "23.5" becomes 24 and fails the 0–23 hour range, while
        ' "22.5" becomes 22 and passes. Values outside Integer range make CInt throw, and nothing
        ' here catches it.
        Dim intTemp As Integer = CInt(pIn2Number(strIn))


        If IsNumeric(strIn) = False Then
            status = eRetCode.failed
        ElseIf intTemp > intTo Then
            status = eRetCode.failed
        ElseIf intTemp < intFrom Then
            status = eRetCode.failed
        End If

        Return status

    End Function

#End Region

#Region "数字もしくは　, . -  + は印の入力"

    ''' <summary>数字のエラー無し</summary>
    Public Function pChkNumber(ByVal strIn As String) As Boolean
        ' Allows only digits and the symbols , . - + in any number and order, by removing those
        ' four symbols first: "1,234.5" leaves "12345" and passes, "12a" fails, and an empty
        ' string or one made only of those symbols passes.
        Dim bolRet As Boolean = True
        Dim regex As New System.Text.RegularExpressions.Regex("[^\d]")


        strIn = strIn.Replace(",", "")
        strIn = strIn.Replace(".", "")
        strIn = strIn.Replace("-", "")
        strIn = strIn.Replace("+", "")

        If strIn.Length = 0 Then
            bolRet = True
        ElseIf regex.Replace(strIn, "") = strIn Then
            bolRet = True
        Else
            bolRet = False
        End If


        Return bolRet
    End Function

#End Region

#Region "半角英字の判定"

    ''' <summary>半角英字の判定</summary>
    Public Function pChkAlphabet(strIn As String) As Boolean

        ' True when the text contains at least one uppercase A–Z anywhere; lowercase alone gives
        ' False. Nothing throws inside the Try and gives False.
        Dim bolRet As Boolean = False

        Try
            Dim regex As New System.Text.RegularExpressions.Regex("[A-Z]")
            bolRet = regex.IsMatch(strIn)


        Catch ex As Exception
            'データ変換に失敗
        End Try

        Return bolRet
    End Function

#End Region

#Region "半角数字変換"

    ''' <summary>
    ''' Narrows only runs of full-width digits, Latin letters, colon, comma, minus and ideographic
    ''' space; other full-width characters such as kana stay as they are. strReplacer converts each
    ''' matched run.
    ''' </summary>
    Public Function pConvAlphabetNumToNarrow(s As String) As String
        Dim regex = New System.Text.RegularExpressions.Regex("[０-９Ａ-Ｚａ-ｚ：，－　]+")
        Return (regex.Replace(s, New System.Text.RegularExpressions.MatchEvaluator(AddressOf strReplacer)))
    End Function

    Public Function strReplacer(ByVal m As System.Text.RegularExpressions.Match) As String
        Return StrConv(m.Value, VbStrConv.Narrow)
    End Function

#End Region

#Region "コンピュータ名の取得"

    Public Function pGetComputerName() As String
        Dim strRet As String

        strRet = System.Environment.MachineName.ToString

        Return strRet

    End Function

#End Region

#Region "引数の分析"

    ''' <summary>インプットの分析</summary>
    Public Function pInCommand2UserPassConnA(strCmd As String _
        , ByRef rUser As String _
        , ByRef rPass As String _
        , ByRef rConn As String _
        , ByRef rMsg As String) As eRetCode

        ' Parses a "user/password@connection" argument into its three parts, so "usr/pw@conn"
        ' gives usr, pw and conn. All outputs are reset first, so a failed parse leaves them
        ' empty.
        Dim stCal(0) As String
        rUser = ""
        rPass = ""
        rConn = ""
        rMsg = ""

        ' A leading "@" means the user and password part is missing.
        If InStr(strCmd, "@") = 1 Then
            rMsg = "引数に接続文字列が未設定のようです.:" & strCmd
        Else
            stCal = Split(strCmd, "@")
            ' Exactly one "@" is required; no "@" and several both land here, so a password
            ' containing "@" cannot be parsed.
            If UBound(stCal) <> 1 Then
                rMsg = "引数が所定の書式になっていません.@ が多い:" & strCmd
            Else
                rConn = stCal(1)
                If InStr(stCal(0), "/") = 0 Then
                    rMsg = "引数が所定の書式になっていません./ なし:" & strCmd
                Else
                    ' The user/password part must hold exactly one "/".
                    stCal = Split(stCal(0), "/")
                    If UBound(stCal) <> 1 Then
                        rMsg = "引数が所定の書式になっていません./ が多い:" & strCmd
                    Else
                        rUser = stCal(0)
                        rPass = stCal(1)
                        ' The password is masked as **** before anything reaches the console.
                        Console.WriteLine(" 引数　　　　　." & Replace(strCmd, "/" & rPass & "@", "/****@"))
                        Console.WriteLine(" 分析　　　　　." & rUser & "/****@" & rConn)
                    End If
                End If
            End If
        End If


        ' Returns ok on every path; callers detect a parse failure by a non-empty rMsg.
        Return eRetCode.ok

    End Function

#End Region

#Region "システム稼働時間"

    ''' <summary>
    ''' Reads the System Up Time performance counter and formats it as dd-HH:mm, e.g. 90061 seconds
    ''' is 1 day, 1 hour, 1 minute, giving "01-01:01". Any failure, such as a missing counter,
    ''' returns "".
    ''' </summary>
    Public Function pGetSystemUpTime() As String
        Dim strRet As String = ""

        Try
            Dim objApp = "System Up Time"
            Dim objTime As New PerformanceCounter("System", objApp)
            Dim ts As TimeSpan
            ' The first sample is read and discarded; only the second NextValue is used.
            objTime.NextValue()
            ' NextValue returns a Single, which goes through ToString and an implicit conversion
            ' back to Double for FromSeconds.
            ts = TimeSpan.FromSeconds(objTime.NextValue().ToString())
            strRet = Format(ts.Days, "00") & "-" & Format(ts.Hours, "00") & ":" & Format(ts.Minutes, "00")
            objTime.Dispose()

        Catch ex As Exception

        End Try

        Return strRet

    End Function

    ''' <summary>
    ''' Returns uptime in minutes as hours * 60 plus the minutes of the TimeSpan, leaving whole days
    ''' out, and returns 1440 once Days exceeds 1. So 1 day 2 hours 30 minutes gives 150, while 2
    ''' days gives 1440. Failures return 0.
    ''' </summary>
    Public Function pGetSystemUpMinutes() As Integer

        Dim intRet As Integer = 0

        Dim intH As Integer = 0
        Dim intM As Integer = 0

        Dim intD As Integer = 0


        Try
            Dim objApp = "System Up Time"
            Dim objTime As New PerformanceCounter("System", objApp)
            Dim ts As TimeSpan
            objTime.NextValue()
            ts = TimeSpan.FromSeconds(objTime.NextValue().ToString())
            intD = ts.Days
            intH = ts.Hours
            intM = ts.Minutes + intH * 60

            If intD > 1 Then
                intM = 1440
            End If

        Catch ex As Exception
            '動作していない
        End Try

        intRet = intM


        Return intRet

    End Function


#End Region

#Region "OSバージョンの取得"
    ''' <summary>
    ''' OSバージョンの取得
    ''' </summary>
    ''' <returns>
    ''' OSバージョン情報
    ''' エラー無しで　ns11 64 bit 日本語 version 10.0.22000.1335　等が取得できる
    ''' </returns>
    ''' <remarks></remarks>
    Public Enum eOsVerReturn As Integer
        ''' <summary>
        ''' Chooses between the raw version text (rNormal) and a shortened upper-case form (rShout).
        ''' </summary>
        rNormal = 0
        rShout = 1
    End Enum

    ''' <summary>
    ''' With rShout the text is upper-cased, "SERVICE PACK" becomes "Sp", and only the part after
    ''' "NT" is kept, so "Microsoft Windows NT 1.2" gives " 1.2". Without "NT", InStr returns 0 and
    ''' Mid starts at 2, dropping just the first character.
    ''' </summary>
    Public Function pGetOSVersionEX(eReturn As eOsVerReturn) As String

        Dim verInf As String = System.Environment.OSVersion.VersionString

        If eReturn = eOsVerReturn.rShout Then
            verInf = UCase(verInf)
            verInf = Replace(verInf, "SERVICE PACK", "Sp")
            verInf = Mid(verInf, InStr(verInf, "NT") + 2)
        End If

        pGetOSVersionEX = verInf
    End Function

    ''' <summary>
    ''' OSバージョンの取得
    ''' </summary>
    ''' <returns>
    ''' OSバージョン情報
    ''' Microsoft N Windows Server 2022 Datacenter Evaluation　のwindowsを削除　VersionStringコールと同じ
    ''' </returns>
    ''' <remarks>システム情報のデータのOSを取得　VBの時代のままであります</remarks>
    Public Function pGetOSVersionEX() As String

        ' VersionString is the fallback returned when the WMI query throws.
        Dim strRet As String = Environment.OSVersion.VersionString
        Try
            'Win32_OperatingSystemから情報を取得
            Dim cls As New System.Management.ManagementClass("Win32_OperatingSystem")
            Dim clsObj As Management.ManagementObjectCollection = cls.GetInstances()

            Dim strName = ""
            ' Each instance overwrites strName, so the last caption wins; with no instances
            ' strName stays "" and "" is returned, not the fallback.
            For Each mnObj As Management.ManagementObject In clsObj
                strName = mnObj("Caption").ToString
                Dim strVer = mnObj("Version").ToString
            Next mnObj

            ' "Microsoft" is removed from every caption; "Windows" is removed only from server
            ' editions, so a desktop caption keeps it.
            strName = strName.Replace("Microsoft", "")
            If strName.ToLower.IndexOf("server") > -1 Then
                strName = strName.Replace("Windows", "")
            End If
            strRet = strName.Trim
        Catch

        End Try

        Return strRet


    End Function

#End Region

#Region "文字配列"
    ''' <summary>
    ''' Appends strAdd to rArrange unless an equal element is already there, growing the array by
    ''' one with ReDim Preserve: {"a"} plus "b" gives {"a","b"}, and "a" again leaves it unchanged.
    ''' An empty array (UBound -1) or one whose first element is blank is rebuilt to hold only
    ''' strAdd. rArrange must not be Nothing, since UBound would throw.
    ''' </summary>
    Public Sub pAddArrange2Moji(strAdd As String, ByRef rArrange() As String)

        Dim intCnt As Integer = 0
        Dim intMax As Integer = UBound(rArrange)
        Dim bolFind As Boolean = False
        Dim bolSetFirst As Boolean = False


        If intMax = -1 Then
            '初回
            bolSetFirst = True
        Else
            For intCnt = 0 To UBound(rArrange)

                If intCnt = 0 Then
                    If IsNull(rArrange(intCnt)) Then
                        bolSetFirst = True
                        bolFind = False
                        Exit For
                    End If
                End If

                If strAdd = rArrange(intCnt) Then
                    bolFind = True
                    Exit For
                End If
            Next intCnt
        End If

        If bolFind = False Then
            If bolSetFirst Then
                intMax = 0
                ' ReDim without Preserve discards whatever the array held.
                ReDim rArrange(0)
            Else
                intMax = intMax + 1
                ReDim Preserve rArrange(intMax)
            End If

            rArrange(intMax) = strAdd

        End If

    End Sub
#End Region

#Region "文字配列"

    ''' <summary>
    ''' Returns ok when strMoji matches an element of strArray. bolUpper upper-cases both sides
    ''' before comparing; bolFind switches from whole-value equality to testing whether an element
    ''' occurs inside strMoji, so "ERROR: disk" finds "disk". In find mode an empty element matches
    ''' any non-empty strMoji, because InStr with "" returns 1.
    ''' </summary>
    Public Function pChkArray(strMoji As String _
                               , strArray() As String _
                               , Optional bolUpper As Boolean = 0 _
                               , Optional bolFind As Boolean = 0) As eRetCode

        Dim status As eRetCode = eRetCode.failed
        Dim idx As Integer = 0


        If bolUpper Then
            strMoji = UCase(strMoji)
            If bolFind Then
                '検索モード
                For idx = 0 To strArray.Length - 1

                    If InStr(strMoji, UCase(strArray(idx))) > 0 Then
                        status = eRetCode.ok
                        Exit For
                    End If
                Next idx

            Else
                '厳密モード
                For idx = 0 To strArray.Length - 1

                    If strMoji = UCase(strArray(idx)) Then
                        status = eRetCode.ok
                        Exit For
                    End If
                Next idx
            End If


        Else
            '大文字小文字区別
            If bolFind Then
                '検索
                For idx = 0 To strArray.Length - 1

                    If InStr(strMoji, strArray(idx)) > 0 Then
                        status = eRetCode.ok
                        Exit For
                    End If
                Next idx
            Else
                '厳密に判定
                For idx = 0 To strArray.Length - 1

                    If strMoji = strArray(idx) Then
                        status = eRetCode.ok
                        Exit For
                    End If
                Next idx
            End If

        End If

        Return status

    End Function
#End Region

#Region "この汎用処理を呼び出すとアプリが終了する"
    ''' <summary>
    ''' Ends the process at once with exit code 0; code after the call does not run.
    ''' </summary>
    Public Sub pAppEnd()
        System.Environment.Exit(0)
    End Sub
#End Region

#Region "先行起動チェック 起動していたらアプリは終了"


    ''' <summary>
    ''' Returns ok when more than one process shares this process's name, meaning another instance
    ''' is running, since the current process is always counted. Processes of other users on the
    ''' machine are counted too.
    ''' </summary>
    Public Function pAppPrevious() As eRetCode
        Dim myAppName As String = System.Diagnostics.Process.GetCurrentProcess().ProcessName

        If System.Diagnostics.Process.GetProcessesByName(myAppName).Length > 1 Then
            Return eRetCode.ok
        Else
            Return eRetCode.failed
        End If


    End Function

    ''' <summary>タイトルを見て先行起動チェック　起動していたらアプリは終了</summary>
    Public Function pAppPreviousTitle(strAppTitle As String) As eRetCode
        ' Returns ok when any process's main window has exactly the given title. The current
        ' process is included, so once its own main window carries that title the result is ok.
        Dim myProc As System.Diagnostics.Process
        Dim status As eRetCode = eRetCode.failed

        For Each myProc In System.Diagnostics.Process.GetProcesses()
            If myProc.MainWindowTitle.Length = 0 Then
                Continue For
            End If

            If myProc.MainWindowTitle = strAppTitle Then
                status = eRetCode.ok
                Exit For
            End If
        Next

        Return status
    End Function

#End Region

#Region "丸込み"
    ''' <summary>
    ''' Rounds half away from zero at iDigits decimals, unlike Math.Round's default half-to-even:
    ''' pRound(2.5, 0) = 3 and pRound(-2.5, 0) = -3, where Math.Round gives 2 and -2. A negative
    ''' iDigits returns the input unchanged.
    ''' </summary>
    Public Function pRound(dblNum As Double _
                            , iDigits As Integer) As Double
        'VBネーティブの丸め関数はRound
        '-----------------------------------------------------------------
        'Math.Roundは、「銀行丸め」と呼ばれる方式を採用している。
        ' 銀行丸めとは、四捨五入して間違いの無いように細心の注意を払った丸め方式である。
        ' 具体的な動作は、通常の四捨五入と同じである。
        '　**　但し、六捨五”0”入の場合に限り、四捨六”0”入して、偶数にする *
        '  (5が連続する場合、1つ置きに処理を行う)
        '-----------------------------------------------------------------

        If iDigits < 0 Then
            pRound = dblNum
        Else
            Dim pow As Double = 10 ^ iDigits

            If dblNum > 0 Then
                ' Scales, adds 0.5 and floors; the scaled product is a binary Double, so a decimal
                ' half such as 1.005 at 2 digits can land just below .5 and round down.
                pRound = System.Math.Floor(dblNum * pow + 0.5R) / pow
            Else
                pRound = System.Math.Ceiling(dblNum * pow - 0.5R) / pow
            End If
        End If



    End Function


    ''' <summary>小数点第一位以降を切り上げ</summary>
    ''' <remarks>Math.Ceilingは、小数点以下を切り上げる。</remarks>
    Public Function pRoundUp(dblNum As Double) As Double
        ' Ceiling rounds toward positive infinity: 1.2 gives 2 and -1.5 gives -1.
        Dim dblRet As Double = dblNum
        Try
            dblRet = System.Math.Ceiling(dblNum)
        Catch ex As Exception

        End Try

        Return dblRet

    End Function


    ''' <summary>小数点第一位以降を切り捨て</summary>
    ''' <remarks>Math.Flooreは、小数点以下を切り捨てる。「Truncate」という関数も小数点以下を切り捨てる関数があります。</remarks>
    Public Function pRoundCut(dblNum As Double _
                                , Optional bolModeTruncate As Boolean = 1) As Double
        ' The default (True) truncates toward zero and False floors: -1.5 gives -1 or -2
        ' respectively, while positive numbers give the same result either way.
        Dim dblRet As Double

        If bolModeTruncate = False Then
            ''Math.Flooreは、小数点以下を切り捨てる。
            Try
                dblRet = System.Math.Floor(dblNum)
            Catch ex As Exception
                dblRet = dblNum
            End Try
        Else
            ''Truncateは、小数点以下を切り捨てる。
            Try
                dblRet = Math.Truncate(dblNum)
            Catch ex As Exception
                dblRet = dblNum

            End Try
        End If

        Return dblRet

    End Function
#End Region

#Region "ユーザー名の取得"
    Public Function pGetUserName() As String

        Dim strRet As String = ""

        Try

            strRet = Environment.UserName

        Catch ex As Exception
            '未宣言かな
        End Try

        Return strRet

    End Function

    Public Function pGetUserNameFullJP(strDomainName As String) As String


        Dim strRet As String = ""
        Try

            Dim path As String = "WinNT://" & strDomainName & "/" & pGetUserName()
            Dim de As System.DirectoryServices.DirectoryEntry = New System.DirectoryServices.DirectoryEntry(path)

            strRet = de.Properties("FullName").Value.ToString()

        Catch ex As Exception
            '未宣言かな
        End Try

        Return strRet

    End Function

#End Region

#Region "デバッグモード"
    ''' <summary>デバッグモードの認識</summary>
    Public Function pGetDebugMode() As Boolean
        ' True when pGetFilePathName2FileNameNet, given the upper-cased pGetAppPath value, returns
        ' text containing "DEBUG".
        Dim bolRet As Boolean

        If pGetFilePathName2FileNameNet(pGetAppPath().ToUpper()).IndexOf("DEBUG") = -1 Then
            bolRet = False
        Else
            bolRet = True
        End If

        Return bolRet
    End Function

#End Region

#Region "コードの取得"
    ''' <summary>"CODE" & Chr(9) & "NAME"の文字列からコードを取得</summary>
    Public Function pGetCodeNameToCode(strIn As String _
                           , Optional strSeparator As String = Chr(9)) As String

        ' Splits on the separator, tab by default, and returns the trimmed first part only when
        ' there are exactly two parts: "A01" & vbTab & "Name" gives "A01", while no separator or
        ' several return the input unchanged.
        Dim strRet As String = strIn
        Dim stCal() As String

        stCal = Split(strIn, strSeparator)
        If stCal.Length = 2 Then
            strRet = stCal(0).Trim
        End If

        Return strRet

    End Function
    ''' <summary>"CODE" & Chr(9) & "NAME"の文字列から名前を取得</summary>
    Public Function pGetCodeNameToName(strIn As String _
                           , Optional strSeparator As String = Chr(9)) As String

        ' Same split rule as pGetCodeNameToCode, returning the trimmed second part.
        Dim strRet As String = strIn
        Dim stCal() As String

        stCal = Split(strIn, strSeparator)
        If stCal.Length = 2 Then
            strRet = stCal(1).Trim
        End If

        Return strRet

    End Function

#End Region

#Region "バイト数の長さの取得"

    ''' <summary>バイト数の長さの取得</summary>
    Public Function pLenByte(ByVal MojiStr As String) As Long
        ' Byte length in the system default encoding; UBound + 1 gives 0 for "". If GetBytes
        ' throws, for example on Nothing, the Shift_JIS count from LenB is used instead, which is
        ' 0 for Nothing.
        Dim strRet As Long = 0

        Try
            strRet = UBound(System.Text.Encoding.Default.GetBytes(MojiStr)) + 1

        Catch ex As Exception
            strRet = LenB(MojiStr)
        End Try

        Return strRet
    End Function

#End Region

#Region "文字列　足し算"

    ''' <summary>文字がある場合のみ　CRLFを入れて後ろに追加する</summary>
    Public Sub pMojiAdd(ByRef strMoto As String _
                         , ByVal strAdd As String _
                          , Optional bolCRLF As Boolean = 0)

        ' Appends only when strAdd is non-blank. With bolCRLF the CRLF is added even when strMoto
        ' is empty, unlike pAddTextCRLF.
        If pIn2String(strAdd) <> "" Then
            If bolCRLF Then
                strMoto = strMoto & vbCrLf & strAdd
            Else
                strMoto = strMoto & strAdd
            End If
        End If

    End Sub

#End Region

#Region "0の値があれば以降を空にする"

    ''' <summary>Chr(0)があれば以降を空にする</summary>
    Public Function pTrimChr0(inWord As String) As String
        ' Cuts at the first NUL: "abc" & Chr(0) & "x" gives "abc"; text without a NUL comes back
        ' as it is.
        Dim strRet As String

        If InStr(inWord, Chr(0)) > 0 Then
            strRet = Left(inWord, InStr(inWord, Chr(0)) - 1)

        Else
            strRet = inWord
        End If

        pTrimChr0 = strRet
    End Function

#End Region

#Region "文字列内の特定文字をカウントする"

    ''' <summary>
    ''' Counts a character by how much shorter the text gets when it is removed: "a/b/c" without "/"
    ''' is 5 - 3 = 2. Nothing input returns 0 through the Catch.
    ''' </summary>
    Public Function pGetCharCount(strAll As String, strChar As Char) As Integer

        Dim intRet As Integer = 0

        Try
            intRet = strAll.Length - (strAll.Replace(strChar.ToString, "")).Length

        Catch ex As Exception

        End Try

        Return intRet

    End Function


#End Region

#Region "ドメイン名の取得"

    Public Function pGetDomainName() As String

        Dim strRet As String = ""

        Try
            strRet = Environment.UserDomainName

        Catch ex As Exception
            '未宣言かな
        End Try

        Return strRet

    End Function


#End Region

#Region "アプリケーションの設定フォルダ名 c:\user\xxxx\appdata\nasuby　の下けれども作成されるとコゾルもしくはログ"

    ''' <summary>c:\user\xxxx\appdata\nasuby　の下</summary>
    Public Function pGetFolderAppPathSetting() As String
        ' Builds the Setting folder path under pGetAppPath and passes it to pCreateFolder on every
        ' call before returning it.
        Dim strRet As String
        strRet = pAdd_PathFileNet(pGetAppPath(), "Setting")
        pCreateFolder(strRet)

        Return strRet
    End Function

    ''' <summary>c:\user\xxxx\appdata\nasuby　の下</summary>
    Public Function pGetFolderAppPathLog() As String
        ' Same pattern for the Log folder, which pLogPutToFile and pDelFileLog use.
        Dim strRet As String
        strRet = pAdd_PathFileNet(pGetAppPath(), "Log")
        pCreateFolder(strRet)

        Return strRet
    End Function

    Public Function pGetPathAppPathLog() As String
        Return pGetFolderAppPathLog()
    End Function
    Public Function pGetPathAppPathSetting() As String

        Return pGetFolderAppPathSetting()

    End Function


    ''' <summary>c:\user\xxxx\appdata\nasuby　の下</summary>
    Public Function pGetFolderAppPathLogErr() As String
        ' LogErr folder, chosen by pLogPutToFile when bolErrFolder is True.
        Dim strRet As String
        strRet = pAdd_PathFileNet(pGetAppPath(), "LogErr")
        pCreateFolder(strRet)

        Return strRet
    End Function

    Public Function pGetPathAppPathLogErr() As String
        Return pGetFolderAppPathLogErr()
    End Function


#End Region

#Region "特定ドメインであればTrue"
    ''' <summary>特定ドメインでない　開発環境を認めない"</summary>
    Public Function pNGDomainTOA(Optional bolUserCheck As Boolean = 0) As Boolean

        ' Returns True only when the domain name equals one of two fixed names, compared in lower
        ' case, and, when bolUserCheck is True, the user name also equals one of two fixed names.
        ' Any other domain gives False.
        Dim bolRet As Boolean = False
        Dim strDom As String = pGetDomainName()

        Dim strUser As String = pGetUserName().ToLower
        Dim bolUCheck As Boolean = False

        If bolUserCheck Then

            If strUser = "devuser" Then
                bolUCheck = True
            ElseIf strUser = "sampleco" Then
                bolUCheck = True
            End If
        End If


        If strDom.ToLower = "sampleco" Then
            If bolUserCheck = False Then
                bolRet = True
            Else
                If bolUCheck = True Then
                    bolRet = True
                Else
                    bolRet = False
                End If
            End If

        ElseIf strDom.ToLower = "sampleco.example" Then
            If bolUserCheck = False Then
                bolRet = True
            Else
                If bolUCheck = True Then
                    bolRet = True
                Else
                    bolRet = False
                End If
            End If

        Else
            bolRet = False
        End If

        Return bolRet

    End Function
#End Region

#Region "シャットダウン　サードパーティー起動のみ動作"
    ''' <summary>
    ''' Writes a one-line batch file into the temporary folder and runs it with no window; the
    ''' command waits 10 seconds before shutting down. Errors appear in a message box. pOSRebootBat
    ''' writes to the same file name, so each run overwrites the other's file.
    ''' </summary>
    Public Sub pOSShoutDownBat()

        Dim stTemp As String = pGetPath2Temp()
        Dim stFile As String = "runshutdown.bat"
        Dim sinf As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo()


        Try
            stFile = pAdd_PathFile(stTemp, stFile)
            Dim objSW As New IO.StreamWriter(stFile, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
            objSW.WriteLine("shutdown -s -t 10")
            objSW.Close()

            sinf.FileName = stFile

            sinf.CreateNoWindow = True
            sinf.UseShellExecute = False

            System.Diagnostics.Process.Start(sinf)

        Catch ex As Exception
            MsgBox("pOSShoutDownBat.でエラーがありました." & vbCrLf & ex.Message & vbCrLf & "のエラーがありました.", MsgBoxStyle.Critical, "確認")
        End Try

    End Sub
#End Region


#Region "シャットダウン　サードパーティー起動のみで動作し再起動"
    ''' <summary>
    ''' Same as pOSShoutDownBat, except the command restarts the machine after 10 seconds.
    ''' </summary>
    Public Sub pOSRebootBat()

        Dim stTemp As String = pGetPath2Temp()
        Dim stFile As String = "runshutdown.bat"
        Dim sinf As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo()


        Try
            stFile = pAdd_PathFile(stTemp, stFile)
            Dim objSW As New IO.StreamWriter(stFile, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
            objSW.WriteLine("shutdown -r -t 10")
            objSW.Close()

            sinf.FileName = stFile

            sinf.CreateNoWindow = True
            sinf.UseShellExecute = False

            System.Diagnostics.Process.Start(sinf)

        Catch ex As Exception
            MsgBox("pOSRebootBat.でエラーがありました." & vbCrLf & ex.Message & vbCrLf & "のエラーがありました.", MsgBoxStyle.Critical, "確認")
        End Try

    End Sub
#End Region


#Region "シャットダウン"

    ''' <summary>
    ''' Shuts down through the WMI Win32_OperatingSystem.Win32Shutdown method. Impersonate with
    ''' EnablePrivileges lets the call use the shutdown privilege without pAdjustToken. There is no
    ''' Try, so connection or permission errors reach the caller.
    ''' </summary>
    Public Sub pOSShoutDownWMI()


        Dim options As New System.Management.ConnectionOptions()
        '特権レベルをImpersonateに設定する
        options.Impersonation = System.Management.ImpersonationLevel.Impersonate
        'シャットダウン権を有効にする
        options.EnablePrivileges = True

        Dim scope As New System.Management.ManagementScope("\ROOT\CIMV2", options)
        scope.Connect()

        Dim query As New System.Management.ObjectQuery("select * from Win32_OperatingSystem")

        Dim searcher As New System.Management.ManagementObjectSearcher(scope, query)

        'シャットダウン処理の実行
        For Each os As System.Management.ManagementObject In searcher.Get()
            ' シャットダウン処理の値を設定する
            Dim inParams As System.Management.ManagementBaseObject = os.GetMethodParameters("Win32Shutdown")
            ' Reserved must be 0 for the call to be accepted.
            inParams("Flags") = 1  ' Shutdown
            inParams("Reserved") = 0   '使われていない(must be 0)

            ' シャットダウン処理を実行する
            os.InvokeMethod("Win32Shutdown", inParams, Nothing)

            'オブジェクトを破棄する
            os.Dispose()
        Next os

        'オブジェクトの破棄
        searcher.Dispose()

    End Sub


#End Region

#Region "再起動"

    Public Sub pOSReboot()

        Try
            ' The privilege has to be enabled before ExitWindowsEx runs. ExitWindowsEx reports
            ' failure through its return value rather than an exception, so the Catch covers only
            ' errors from loading or calling the native functions.
            pAdjustToken()
            '再起動
            ExitWindowsEx(ExitWindows.EWX_REBOOT, 0)

        Catch ex As Exception
        End Try

    End Sub


#End Region


#Region "テキストファイルの起動"
    ''' <summary>テキストファイルを開く</summary>
    Public Sub pOpenTextFile(strFile As String)

        Try
            ' Process.Start receives the path itself; failures such as a missing file are shown in
            ' a message box instead of being thrown.
            System.Diagnostics.Process.Start(strFile)

        Catch ex As Exception
            MsgBox("テキストファイルを開けませんでした." & vbCrLf & ex.Message & vbCrLf & "のエラーがありました.", MsgBoxStyle.Critical, "確認")

        End Try

    End Sub

    ''' <summary>このアプリに紐づくテキストエディタでファイルを開く</summary>
    Public Sub pOpenFileTextEditor(strFile As String)

        ' sb receives the path of the program associated with .txt files; FindExecutable needs an
        ' existing file, so the dummy Text.txt is written first.
        Dim sb As New System.Text.StringBuilder(255)
        Dim strText As String

        strText = pAdd_PathFileNet(pGetPath2AppTemp(), "Text.txt")

        Dim objErr As New System.Text.StringBuilder(255)

        Try

            pSaveFileText(strText, "text", False)

            ' FindExecutable returns a value above 32 on success; otherwise nothing is opened and
            ' no message is shown.
            Dim status = FindExecutable(strText, Nothing, sb)

            If status > 32 Then
                ' The dummy file is deleted once the program is known; the target path is quoted
                ' so a name with spaces stays one argument.
                pFileDelete(strText, "")
                pDoevents()

                '最後に$trimしています。valueのバッファ長を255としたため、それ以下となった場合のヌル文字対策です。
                System.Diagnostics.Process.Start(sb.ToString.Trim(), """" & strFile & """")
            End If


        Catch ex As Exception
            MsgBox("テキストファイルを開けませんでした." & vbCrLf & ex.Message & vbCrLf & "のエラーがありました.", MsgBoxStyle.Critical, "確認")

        End Try

    End Sub
#End Region

#Region "テキスト用　置き換え"
    ''' <summary>
    ''' Joins with CRLF only between two non-empty pieces; an empty strBaseText is simply replaced.
    ''' Either argument being Nothing throws.
    ''' </summary>
    Public Sub pAddTextCRLF(ByRef strBaseText As String, strAddText As String)
        If strAddText.Length <> 0 Then
            If strBaseText.Length = 0 Then
                strBaseText = strAddText
            Else
                strBaseText = strBaseText & vbCrLf & strAddText
            End If
        End If
    End Sub

#End Region

#Region "バイト配列指定でNull文字以降を削除して返す"
    ''' <summary>
    ''' Every zero byte is skipped, not only trailing ones, so bytes after a NUL still appear; each
    ''' remaining byte becomes one character through Chr.
    ''' </summary>
    Public Function pASCtoStr(ByVal inByte() As Byte) As String
        Dim ret As String = ""
        For Each B In inByte
            If (B <> &H0) Then
                ret = ret & Chr(B)
            End If
        Next B

        Return ret
    End Function

#End Region

#Region "バイト　転少数点数値 変換"
    ''' <summary>
    ''' Reads two Int32 values at InOfs and InOfs + 4 in the machine's byte order and returns their
    ''' quotient as Single: numerator 3 and denominator 2 give 1.5, and a zero denominator gives 0.
    ''' inVal needs at least InOfs + 8 bytes.
    ''' </summary>
    Public Function pBytetoInt(ByVal inVal() As Byte, ByVal InOfs As Integer) As Single
        Dim sngNumer As Single
        Dim sngDenom As Single

        sngNumer = BitConverter.ToInt32(inVal, InOfs)
        sngDenom = BitConverter.ToInt32(inVal, InOfs + 4)

        If sngDenom = 0 Then
            Return 0
        Else
            Return sngNumer / sngDenom
        End If
    End Function

#End Region

#Region "実行ファイル・コマンド処理を実行"
    ''' <summary>
    ''' Window placement for pProcessWait: x, y, width w and height h in pixels, applied only when
    ''' bolSet is True.
    ''' </summary>
    Public Structure pinfExecutePos  '

        Public x As Integer
        Public y As Integer
        Public h As Integer
        Public w As Integer
        Public bolSet As Boolean

    End Structure
    ''' <summary>実行ファイル・コマンド処理を実行する</summary>
    Public Function pProcessWait(strFileExe As String _
                               , Optional ByVal strCommand As String = "" _
                               , Optional ByRef rExitCode As Integer = -1 _
                                   , Optional infXyWh As pinfExecutePos = Nothing _
                                   , Optional lngWaitTime As Long = 0) As eRetCode
        '-----------------------------------
        '引数：　pstrFileExe　起動したい実行プログラムのファイル名
        '　　　　Optional　パラメータ	(省略可)	実行ファイルに渡すパラメータ
        '戻り値：int	起動の正否	成功-1	，失敗0 を返す。
        '------------------------------------
        pProcessWait = eRetCode.failed
        ' Waits for a program to finish and returns ok with its exit code in rExitCode. A missing
        ' file shows a message box and returns failed.
        Dim objProcess As System.Diagnostics.Process = Nothing

        If IO.File.Exists(strFileExe) = False Then
            MsgBox("指定のファイルが存在しません", MsgBoxStyle.Critical, "確認")
            Return eRetCode.failed
        End If

        '実行ファイルの存在を確認

        Try
            ' FORMのサイズ等
            If strCommand.Length = 0 Then
                '実行可能ファイル	サイズと場所取得ガ重用
                objProcess = System.Diagnostics.Process.Start(strFileExe)

                ' FORMのサイズ等
            Else
                '実行可能ファイル	サイズと場所取得ガ重用


                objProcess = System.Diagnostics.Process.Start(strFileExe, strCommand)
            End If

            ' infXyWh is a structure, so IsNothing is always False here and bolSet alone decides
            ' whether the window is moved.
            If IsNothing(infXyWh) = False Then
                If infXyWh.bolSet Then
                    ' WaitForInputIdle waits until the new process is ready for input; a program
                    ' without a message loop makes it throw, which returns failed.
                    objProcess.WaitForInputIdle()               '起動完了する

                    System.Threading.Thread.Sleep(100)

                    ' MoveWindow takes width before height, so w and h go in that order; the final
                    ' 1 repaints the window.
                    MoveWindow(objProcess.MainWindowHandle, infXyWh.x, infXyWh.y, infXyWh.w, infXyWh.h, 1)

                End If
            End If

            If lngWaitTime = 0 Then
                objProcess.WaitForExit()   '起動完了する
            Else
                ' lngWaitTime is in seconds: 5 becomes 5000 ms for WaitForExit.
                lngWaitTime = lngWaitTime * 1000

                objProcess.WaitForExit(CInt(lngWaitTime))
            End If

            ' If a timed wait ends before the process exits, reading ExitCode throws and the Catch
            ' returns failed with rExitCode -1, while the process keeps running.
            rExitCode = objProcess.ExitCode
            objProcess.Dispose()
            Return eRetCode.ok

        Catch ex As Exception
            rExitCode = -1
            If objProcess IsNot Nothing Then objProcess.Dispose()
            Return eRetCode.failed
        End Try


    End Function

    <DllImport("shell32.dll")>
    Public Function FindExecutable(ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As Text.StringBuilder) As Integer
    End Function

    Private Declare Function MoveWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Integer

#End Region

#Region "実行"
    Public pRetMsgBox As MsgBoxResult = MsgBoxResult.No
    ''' <summary>
    ''' These fields are set from path helpers when the module is first used; an exception in those
    ''' helpers surfaces as a TypeInitializationException on first access to any member of the
    ''' module.
    ''' </summary>
    Public pPath2NasubyAppSettingDataRoute As String = pGetPath2NasubyAppSettingExeRoute()
    Public pPath2NasubyComm As String = pGetPath2Nasuby() & "\aldafenComm"


    'shell関数は処理の終了を待ちません。したがって、処理を待つ場合には終了を待たせるために遅延が必要です
    Public Function pRuncmd(ByVal strcmd As String) As String

        ' Runs strcmd through cmd.exe /c and returns its standard output; standard error is not
        ' captured, and failures return "".
        Dim strBuf As String = ""

        Dim objProc As New Process()

        Try

            Dim sInfo = objProc.StartInfo
            sInfo.FileName = Environment.GetEnvironmentVariable("ComSpec")
            sInfo.UseShellExecute = False
            sInfo.RedirectStandardOutput = True
            sInfo.RedirectStandardInput = False
            sInfo.CreateNoWindow = True
            sInfo.Arguments = "/c " & strcmd
            ' Standard output is read to the end before WaitForExit, so a full output pipe cannot
            ' block the child while this side waits.
            objProc.Start()
            '結果を読み取る
            strBuf = objProc.StandardOutput.ReadToEnd()

            '終了を待つ
            objProc.WaitForExit()

            '解放
            objProc.Close()

        Catch ex As Exception
        End Try

        Return strBuf

    End Function

#End Region

#Region "文字エンコーディング"

    ''' <summary>
    ''' Encoding names accepted by Encoding.GetEncoding.
    ''' </summary>
    Public pENCOD_S_SJIS As String = "shift_jis"
    Public pENCOD_EUC As String = "euc-jp"
    Public pENCOD_UTF7 As String = "utf-7"
    Public pENCOD_UTF8 As String = "utf-8"
    Public pENCOD_UTF16 As String = "utf-16"


    ''' <summary>
    ''' Guesses a text encoding from the Shift-JIS bytes of strCheck and returns Nothing when it
    ''' cannot decide. Checks run in order: control-like bytes (Unicode or Nothing), pure 7-bit text
    ''' (ASCII), escape sequences (code page 50220), then three scores for Shift_JIS, EUC and UTF-8
    ''' pairs, where the strictly highest wins.
    ''' </summary>
    Public Function pGetCode(ByVal strCheck As String) As Text.Encoding
        Dim intMJCOUNTS As Integer = 0
        Dim intMJCOUNTE As Integer = 0
        Dim intMJCOUNTU As Integer = 0

        ' The scan runs over the bytes of the text in Shift-JIS, the encoding of this program's
        ' files.
        Dim bytText As Byte() = System.Text.Encoding.GetEncoding("Shift-JIS").GetBytes(strCheck)
        Dim length As Integer = bytText.Length
        Dim b1 As Byte
        Dim b2 As Byte
        Dim b3 As Byte
        Dim b4 As Byte

        Dim _containsStrangeBinary As Boolean = False
        Dim i As Integer


        For i = 0 To length - 1
            b1 = bytText(i)

            ' Bytes 0–6, &H7F and &HFF mark binary content; only the zero-byte case below can
            ' still return an encoding.
            If b1 <= &H6 OrElse b1 = &H7F OrElse b1 = &HFF Then
                _containsStrangeBinary = True

                ' A zero byte followed by a byte up to &H7F returns Unicode at once.
                If b1 = 0 AndAlso i < length - 1 AndAlso bytText(i + 1) <= &H7F Then
                    Return Text.Encoding.Unicode
                End If
            End If
        Next


        If _containsStrangeBinary Then
            Return Nothing
        End If

        Dim isAscii As Boolean = True

        For i = 0 To length - 1
            b1 = bytText(i)

            ' &H1B (escape) or any byte from &H80 up means the text is not plain ASCII.
            If b1 = &H1B OrElse b1 >= &H80 Then
                isAscii = False
                Exit For
            End If
        Next

        If isAscii Then
            Return Text.Encoding.ASCII
        End If

        For i = 0 To length - 3
            b1 = bytText(i)
            b2 = bytText(i + 1)
            b3 = bytText(i + 2)

            ' Each escape sequence recognised here returns code page 50220 at once; b4 and
            ' bytText(i + 5) are read only after bounds checks on i.
            If b1 = &H1B Then
                If b2 = &H24 AndAlso b3 = &H40 Then
                    Return Text.Encoding.GetEncoding(50220)

                ElseIf b2 = &H24 AndAlso b3 = &H42 Then
                    Return Text.Encoding.GetEncoding(50220)

                ElseIf b2 = &H28 Then
                    If b3 = &H42 OrElse b3 = &H4A Then
                        Return Text.Encoding.GetEncoding(50220)
                    End If
                End If

                If b2 = &H28 AndAlso b3 = &H49 Then
                    Return Text.Encoding.GetEncoding(50220)
                End If

                If i < length - 3 Then
                    b4 = bytText(i + 3)

                    If b2 = &H24 AndAlso b3 = &H28 AndAlso b4 = &H44 Then
                        Return Text.Encoding.GetEncoding(50220)
                    End If

                    If i < length - 5 AndAlso b2 = &H26 AndAlso b3 = &H40 AndAlso b4 = &H1B AndAlso bytText(i + 4) = &H24 AndAlso bytText(i + 5) = &H42 Then
                        Return Text.Encoding.GetEncoding(50220)
                    End If
                End If
            End If
        Next


        Dim SCORE_SJIS As Integer = 0
        Dim SCORE_EUC As Integer = 0
        Dim SCORE_UTF8 As Integer = 0

        For i = 0 To length - 2
            b1 = bytText(i)
            b2 = bytText(i + 1)

            ' A lead byte in &H81–&H9F or &HE0–&HFC followed by a valid trail byte scores 2. Bytes
            ' &H82 &HA0 score 2 here and nothing in the EUC or UTF-8 loops, so code page 932 wins.
            If (&H81 <= b1 AndAlso b1 <= &H9F OrElse &HE0 <= b1 AndAlso b1 <= &HFC) AndAlso (&H40 <= b2 AndAlso b2 <= &H7E OrElse &H80 <= b2 AndAlso b2 <= &HFC) Then

                ' SJIS $81-$9F/$E0-$FC に該当し、かつSJIS 2バイト目として$40-$7E/$80-$FCがある場合

                SCORE_SJIS += 2
                ' Changing the For counter inside the loop is allowed in VB, so the next pass
                ' starts after the pair.
                i += 1
            End If
        Next


        For i = 0 To length - 2
            b1 = bytText(i)
            b2 = bytText(i + 1)

            ' Two-byte EUC pairs and half-width kana after &H8E score 2; the three-byte form
            ' starting &H8F scores 3.
            If ((&HA1 <= b1 AndAlso b1 <= &HFE) AndAlso (&HA1 <= b2 AndAlso b2 <= &HFE)) OrElse (b1 = &H8E AndAlso &HA1 <= b2 AndAlso b2 <= &HDF) Then
                ' EUCで2バイト文字範囲かつEUCで2バイト文字(0x00A1-0x00FE)
                ' EUCで2バイト文字範囲かつEUCで半角かな(0x008E00A1-0x008E00DF)

                SCORE_EUC += 2
                i += 1

            ElseIf i < length - 2 Then
                b3 = bytText(i + 2)

                If b1 = &H8F AndAlso (&HA1 <= b2 AndAlso b2 <= &HFE) AndAlso (&HA1 <= b3 AndAlso b3 <= &HFE) Then

                    ' EUCで3バイト文字範囲かつEUCで3バイト文字(0x00008FA1A1-0x00008FFEFE)

                    SCORE_EUC += 3
                    i += 2
                End If
            End If
        Next

        ' UTF-8 以降に必ずASCIIコードや'る制御コードが無ければカウントしない方が正確かもしれない。
        For i = 0 To length - 2
            b1 = bytText(i)
            b2 = bytText(i + 1)

            ' Two-byte UTF-8 sequences score 2 and three-byte sequences 3; four-byte sequences
            ' score nothing.
            If (&HC0 <= b1 AndAlso b1 <= &HDF) AndAlso (&H80 <= b2 AndAlso b2 <= &HBF) Then

                ' UTF-8で2バイト文字範囲かつUTF-8で2バイト文字(0x0080-0x07FF)

                SCORE_UTF8 += 2
                i += 1

            ElseIf i < length - 2 Then
                b3 = bytText(i + 2)

                If (&HE0 <= b1 AndAlso b1 <= &HEF) AndAlso (&H80 <= b2 AndAlso b2 <= &HBF) AndAlso (&H80 <= b3 AndAlso b3 <= &HBF) Then

                    ' UTF-8で3バイト文字範囲かつUTF-8で3バイト文字(0x000800-0x00FFFF)
                    SCORE_UTF8 += 3
                    i += 2

                End If

            End If

        Next

        ' Ties between the highest scores, including all zero, return Nothing.
        If SCORE_EUC > SCORE_SJIS AndAlso SCORE_EUC > SCORE_UTF8 Then

            Return Text.Encoding.GetEncoding(51932)

        ElseIf SCORE_SJIS > SCORE_EUC AndAlso SCORE_SJIS > SCORE_UTF8 Then

            Return Text.Encoding.GetEncoding(932)

        ElseIf SCORE_UTF8 > SCORE_EUC AndAlso SCORE_UTF8 > SCORE_SJIS Then

            Return Text.Encoding.UTF8

        Else
            Return Nothing
        End If
    End Function


    Public Function pURLFull2UrlPath(strURL As String) As String
        Dim strUrlPath As String = strURL
        Dim Ipos As Integer = -1
        Dim Jpos As Integer
        Dim wwwroot As String


        ' wwwroot ends just before the first "/" after "//": in the example "//" is at 8, the
        ' search starts at 10, finds "/" at 14, and wwwroot is the first 13 characters.
        wwwroot = Mid(strURL, 1, InStr(InStr(strURL, "//") + 2, strURL, "/") - 1)

        Jpos = Len(wwwroot) + 1
        ' Walks every "/" after the host and keeps the last position in Ipos: 14, 16, then 18 in
        ' the example.
        Do
            Jpos = InStr(Jpos, strURL, "/")
            If Jpos = 0 Then Exit Do
            Ipos = Jpos
            Jpos = Jpos + 1
            If Jpos > Len(strURL) Then Exit Do
        Loop

        If Ipos <> -1 Then
            ' Cuts before that last slash and then adds one back.
            strUrlPath = Mid(strURL, 1, Ipos - 1)
            If Right(strUrlPath, Len(strUrlPath)) = "/" Then '末尾にスラッシング追加
            Else
                strUrlPath = strUrlPath & "/"
            End If
        End If

        pURLFull2UrlPath = strUrlPath


    End Function
#End Region

#Region " Base64"
    ''' <summary>文字列をbase64登録</summary>
    Public Function pBase64Encode(strIn As String _
                                    , Optional strEnc As String = "UTF-8") As String
        ' Encodes the text's bytes in strEnc, UTF-8 by default, so "abc" gives "YWJj". An unknown
        ' encoding name throws before the Try; encoding failures return the input unchanged.
        Dim strRet As String
        'Base64で文字列をエンコードする

        '文字列をバイト型配列に変換
        Dim enc As System.Text.Encoding =
            System.Text.Encoding.GetEncoding(strEnc)
        Try
            strRet = Convert.ToBase64String(enc.GetBytes(strIn))

        Catch ex As Exception
            strRet = strIn
        End Try

        Return strRet

    End Function

    ''' <summary>base64から文字列に変換</summary>
    Public Function pBase64Decode(strIn As String _
                                    , Optional strEnc As String = "UTF-8") As String
        ' Decodes Base64 to bytes and reads them as strEnc text; invalid Base64 returns the input
        ' unchanged, so the caller cannot tell decoded text from undecoded text.
        Dim strRet As String
        '文字列をバイト型配列に変換
        Dim enc As System.Text.Encoding =
            System.Text.Encoding.GetEncoding(strEnc)

        Try
            strRet = enc.GetString(Convert.FromBase64String(strIn))

        Catch ex As Exception
            strRet = strIn
        End Try

        Return strRet

    End Function
#End Region

#Region "文字内の改行をスペースに置き換え"

    ''' <summary>
    ''' Turns line breaks into spaces and collapses every whitespace run, tabs included, to one
    ''' space; the ends are not trimmed. A Nothing argument makes Replace throw inside the Try and
    ''' Nothing is returned.
    ''' </summary>
    Public Function pReplaceCRLFtoSpace(strIn As String) As String

        Dim stRet As String = strIn

        Dim stSpace As String = " "
        Dim strPt As String = "\s+"

        Try
            ' CR and LF are replaced one at a time, so no pair is left for the CRLF step; "a" &
            ' vbCrLf & "b" becomes "a  b", and the regex then makes it "a b".
            strIn = strIn.Replace(vbCr, stSpace)         'CRをスペース
            strIn = strIn.Replace(vbLf, stSpace)         'LFをスペース
            strIn = strIn.Replace(vbCrLf, stSpace)   'CR+LFをスペース

            '連続スペースを一つにする

            stRet = Text.RegularExpressions.Regex.Replace(strIn, strPt, stSpace)
        Catch ex As Exception

        End Try

        Return stRet
    End Function

#End Region

#Region "COM解放"

    ''' <summary>
    ''' Releases one reference held by the runtime wrapper of a COM object and sets the caller's
    ''' variable to Nothing in every case, even when the release throws.
    ''' </summary>
    Public Sub pReleaseComObject(ByRef objCom As Object)
        Try
            If IsNothing(objCom) = False Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(
                                    objCom)
            End If
        Catch ex As Exception
        Finally
            objCom = Nothing
        End Try
    End Sub

#End Region

#Region "文字列　置き換え"

    ''' <summary>
    ''' Replaces at most intCount matches using the given comparison; a negative intCount never
    ''' equals the running count, so every match is replaced. Nothing or empty strInput or
    ''' strOldValue, or intCount 0, return strInput unchanged. pStringReplace("a-b-c", "-", "+", 1)
    ''' gives "a+b-c".
    ''' </summary>
    Public Function pStringReplace(ByVal strInput As String,
                        ByVal strOldValue As String,
                        ByVal strNewValue As String,
                        ByVal intCount As Integer,
                        ByVal objCompInfo As System.Globalization.CompareInfo,
                        ByVal objCompOptions As System.Globalization.CompareOptions) As String

        If (strInput Is Nothing) OrElse
           (strInput.Length = 0) OrElse
           (strOldValue Is Nothing) OrElse
           (strOldValue.Length = 0) OrElse
           intCount = 0 Then
            Return strInput
        End If

        ' Without a CompareInfo the options argument is replaced too, giving an ordinal,
        ' case-sensitive search.
        If (objCompInfo Is Nothing) Then
            objCompInfo = System.Globalization.CultureInfo.InvariantCulture.CompareInfo
            objCompOptions = System.Globalization.CompareOptions.Ordinal
        End If

        Dim intInputLength As Integer = strInput.Length
        Dim intOldValueLength As Integer = strOldValue.Length
        Dim objSBuf As System.Text.StringBuilder = New System.Text.StringBuilder(intInputLength)
        Dim intPos As Integer = 0, intMatch As Integer = -1, intCnt As Integer = 0

        Do
            intMatch = objCompInfo.IndexOf(strInput, strOldValue, intPos, objCompOptions)
            If (intMatch < 0) Then
                objSBuf.Append(strInput.Substring(intPos))
                Exit Do
            Else
                objSBuf.Append(strInput.Substring(intPos, intMatch - intPos))
                objSBuf.Append(strNewValue)
                ' The next search starts after the matched text, so matches never overlap:
                ' replacing every "aa" in "aaa" gives "+a".
                intPos = intMatch + intOldValueLength
                intCnt += 1

                ' Once the limit is reached, the rest of the input is copied unchanged.
                If (intCnt = intCount) Then
                    objSBuf.Append(strInput.Substring(intPos))
                    Exit Do
                End If
            End If
        Loop While (intPos < intInputLength)

        Return objSBuf.ToString()


    End Function

    ''' <summary>
    ''' bolIgnoreCase selects OrdinalIgnoreCase, otherwise Ordinal, both with the invariant
    ''' culture's CompareInfo.
    ''' </summary>
    Public Function pStringReplace(ByVal strInput As String,
                        ByVal strOldValue As String,
                        ByVal strNewValue As String,
                        ByVal intCount As Integer, ByVal bolIgnoreCase As Boolean) As String
        Dim ret As String
        If bolIgnoreCase = True Then
            ret = pStringReplace(strInput, strOldValue, strNewValue, intCount, System.Globalization.CultureInfo.InvariantCulture.CompareInfo,
                                 System.Globalization.CompareOptions.OrdinalIgnoreCase)
        Else
            ret = pStringReplace(strInput, strOldValue, strNewValue, intCount, System.Globalization.CultureInfo.InvariantCulture.CompareInfo,
                System.Globalization.CompareOptions.Ordinal)

        End If

        Return ret

    End Function

    ''' <summary>
    ''' Case-sensitive ordinal overload.
    ''' </summary>
    Public Function pStringReplace(ByVal strInput As String,
                        ByVal strOldValue As String,
                        ByVal strNewValue As String,
                        ByVal intCount As Integer) As String

        Return pStringReplace(strInput, strOldValue, strNewValue, intCount, System.Globalization.CultureInfo.InvariantCulture.CompareInfo,
                              System.Globalization.CompareOptions.Ordinal)

    End Function

#End Region

#Region "ストップウオッチの値を含んだ時間文字列を返す"
    ''' <summary>
    ''' Formats elapsed time as HH:mm:ss.cc; days are not shown, so 25 hours reads "01".
    ''' Milliseconds / 10 is a Double, so 995 ms gives 99.5, which the "00" format rounds to "100".
    ''' </summary>
    Public Function pobjStopWatchToTimeString(objSW As System.Diagnostics.Stopwatch) As String
        Dim stRet As String
        Dim tsTimer As System.TimeSpan
        tsTimer = New System.TimeSpan()

        'objSWのパフォーマンスカウンタから、TimeSpanにして取得します。
        tsTimer = objSW.Elapsed

        Try
            'tsTimerのプロパティから、時間・分・秒・ミリ秒取り出して文字列作成↓
            stRet = String.Format("{0:00}:{1:00}:{2:00}.{3:00}",
                                   tsTimer.Hours, tsTimer.Minutes, tsTimer.Seconds, tsTimer.Milliseconds / 10)
        Catch ex As Exception
            stRet = ""
        End Try

        Return stRet
    End Function
#End Region

#Region "文字列内の特定文字をカウントする"

    ''' <summary>
    ''' Same length-difference count as pGetCharCount, so "a/b/c" has 2 slashes; strAll must not be
    ''' Nothing, since its Length is read outside any Try.
    ''' </summary>
    Public Function pCountChar(strAll As String, strTarget As Char) As Integer

        Dim intRet As Integer = 0

        If strAll.Length = 0 Then
            intRet = 0
        Else

            intRet = strAll.Length - (strAll.Replace(strTarget.ToString, "")).Length
        End If

        Return intRet

    End Function

#End Region

#Region "NTP時間の取得"
    ''' <summary>NTPサーバから現在時刻を取得する</summary>
    Public Function pNTPTime() As DateTime

        ' Queries an NTP server over UDP and returns its time plus nine hours. The initial value
        ' is the NTP base time and is also what the function returns on any failure.
        Dim timeRet As DateTime = "1900/01/01"

        Dim lcEP As System.Net.IPEndPoint
        lcEP = New System.Net.IPEndPoint(Net.IPAddress.Any, 0)

        Dim lcUDP As System.Net.Sockets.UdpClient
        ' Binds to any local address on a port chosen by the system.
        lcUDP = New System.Net.Sockets.UdpClient(lcEP)


        ' The server name is fixed, and the request goes to UDP port 123, the NTP port.
        Dim strNTPSv As String = "time.windows.com"

        Try
            'NTPサーバからのデータに必要な文字数
            Dim intData(47) As Byte

            'VN3でClient(NTPサーバへの要求)
            intData(0) = &HB

            'NTPサーバへ送信
            lcUDP.Send(intData, intData.GetLength(0), strNTPSv, 123)

            'NTPサーバから応答
            Dim intResData() As Byte

            ' No receive timeout is set, so this call waits until a reply datagram arrives.
            intResData = lcUDP.Receive(lcEP)


            Dim longSec As Long

            ' Bytes 40–43 of the reply hold the whole seconds of the server's transmit time, read
            ' big-endian as b40*2^24 + b41*2^16 + b42*2^8 + b43; the fraction in bytes 44–47 is
            ' not read.
            longSec = (intResData(40) * (2 ^ 24) + intResData(41) * (2 ^ 16) + intResData(42) * (2 ^ 8) + intResData(43))

            Dim intDays As Long
            Dim intHours As Long
            Dim intMinutes As Long
            Dim intSeconds As Long

            ' Splits the seconds into days, hours, minutes and seconds before adding each to the
            ' base, so 90061 gives 1 day, 1 hour, 1 minute, 1 second.
            intDays = longSec \ 86400
            longSec = longSec Mod 86400
            intHours = longSec \ 3600
            longSec = longSec Mod 3600
            intMinutes = longSec \ 60
            longSec = longSec Mod 60
            intSeconds = longSec

            '経過時間を加算
            timeRet = timeRet.AddDays(intDays)
            timeRet = timeRet.AddHours(intHours)
            timeRet = timeRet.AddMinutes(intMinutes)
            timeRet = timeRet.AddSeconds(intSeconds)

            '世界標準時(UTC)を日本時間(JST)に変換
            timeRet = timeRet.AddHours(9)

        Catch ex As Exception
            'エラーになった時の処理
        Finally
            ' The socket is closed on success and on failure.
            lcUDP.Close()
        End Try

        Return timeRet
    End Function

#End Region

#Region "半角数字"
    ''' <summary>
    ''' Same conversion as pConvAlphabetNumToNarrow, with myReplacer as the evaluator.
    ''' </summary>
    Public Function pAlphabetNumToHankaku(s As String) As String
        Dim rxp As New Text.RegularExpressions.Regex("[０-９Ａ-Ｚａ-ｚ：，－　]+")
        Return (rxp.Replace(s, New Text.RegularExpressions.MatchEvaluator(AddressOf myReplacer)))
    End Function

    Public Function myReplacer(ByVal m As Text.RegularExpressions.Match) As String
        Return StrConv(m.Value, VbStrConv.Narrow)
    End Function
#End Region

#Region "ＰＯＷＥＲ　ＳＨＥＬＬ　実行"
    ''' <summary>".../powershell.exe -ExecutionPolicy RemoteSigned \Test\aaa.ps1 arg1 arg2"と """...&amp;H5C;powershell.exe"" -ExecutionPolicy RemoteSigned ""\Test\aaa.ps1"" arg1 arg2"　cmd.exeはセットしていない</summary>
    Public Function pGetPWShellString(strPara As String) As String


        ' Runs cmd.exe with strPara as its complete argument list; unlike pRuncmd nothing is put
        ' in front, so the caller supplies /c. Standard output is returned, and errors give "".
        Dim strRet As String = ""
        Dim objProc As New Process()
        Try
            'ComSpec (Cmd.Exe) のパスを取得する
            objProc.StartInfo.FileName = Environment.GetEnvironmentVariable("ComSpec")
            '出力を読み取れるようにする
            objProc.StartInfo.UseShellExecute = False
            objProc.StartInfo.RedirectStandardOutput = True
            objProc.StartInfo.RedirectStandardInput = False
            'ウィンドウを表示しないようにする
            objProc.StartInfo.CreateNoWindow = True

            '引数：strPara
            objProc.StartInfo.Arguments = strPara

            '起動
            objProc.Start()
            '結果を読み取る
            strRet = objProc.StandardOutput.ReadToEnd()

            '終了を待つ
            objProc.WaitForExit()

            '解放
            objProc.Close()
            objProc.Dispose()
        Catch ex As Exception
        End Try
        Return strRet
    End Function
#End Region

#Region "バッテリーの残量 %"

    Public Function pPowerStatusBatteryLifePercent() As Single

        Dim fltRet As Single = 0
        Try
            ' BatteryLifePercent is a fraction from 0 to 1, so 0.57 becomes 57.
            fltRet = SystemInformation.PowerStatus.BatteryLifePercent * 100
        Catch ex As Exception
        End Try
        Return fltRet
    End Function

#End Region


#Region "バッテリーの残量ステータス"

    Public Function pPowerStatusBatteryLevelString() As String

        Dim strRet As String = "不明"
        Try
            Dim bcs As BatteryChargeStatus = SystemInformation.PowerStatus.BatteryChargeStatus

            ' Flags are tested in order and later matches overwrite earlier ones, so priority runs
            ' NoSystemBattery, Charging, Critical, Low, High: High plus Charging reports charging.
            If bcs = BatteryChargeStatus.Unknown Then
                strRet = "不明"
            Else
                If (bcs And BatteryChargeStatus.High) <> 0 Then
                    strRet = "66%以上"
                End If

                If (bcs And BatteryChargeStatus.Low) <> 0 Then
                    strRet = "33%未満"
                End If

                If (bcs And BatteryChargeStatus.Critical) <> 0 Then
                    strRet = "05%未満"
                End If

                If (bcs And BatteryChargeStatus.Charging) <> 0 Then
                    strRet = "充電中"
                End If

                If (bcs And BatteryChargeStatus.NoSystemBattery) <> 0 Then
                    strRet = "バッテリーがなし"
                End If
            End If

        Catch ex As Exception
        End Try
        Return strRet
    End Function
#End Region

#Region "バッテリーの残量ステータス 秒数"

    Public Function pPowerBatteryFullLifetime() As Integer

        Dim intRet As Integer = 0
        Try
            ' Full-charge lifetime in seconds as the system reports it; errors return 0.
            intRet = SystemInformation.PowerStatus.BatteryFullLifetime
        Catch ex As Exception
        End Try
        Return intRet
    End Function

#End Region

#Region "電源の接続状態"

    ''' <summary>
    ''' Maps the power-line state to OnLine, OffLine or Unknown.
    ''' </summary>
    Public Function pPowerLineStatus() As String

        Dim strRet As String = "Unknown"
        Try
            Select Case SystemInformation.PowerStatus.PowerLineStatus
                Case PowerLineStatus.Offline
                    strRet = "OffLine"
                Case PowerLineStatus.Online
                    strRet = "OnLine"
                Case PowerLineStatus.Unknown
                    strRet = "Unknown"
            End Select

        Catch ex As Exception
        End Try
        Return strRet
    End Function


#End Region

#Region "エラーログの記録"

    ''' <summary>
    ''' Appends to an in-memory log that pLogPutToFile writes out later; with bolConsolPut the line
    ''' is echoed to the console. A Nothing list makes Add throw, and the message is dropped without
    ''' notice.
    ''' </summary>
    Public Sub pLogSetMemory(strMsg As String _
                              , ByRef rLogs As List(Of String) _
                              , bolConsolPut As Boolean)
        Try
            rLogs.Add(strMsg)
            If bolConsolPut Then
                Console.WriteLine(strMsg)
            End If


        Catch ex As Exception

            '未設定サービス起動していない
        End Try

    End Sub


    ''' <summary>エラーログの出力　フォルダ　必要であれば作成</summary>
    Public Function pLogPutToFile(ByRef strLogs As List(Of String) _
                  , Optional strFileHeader As String = "" _
                  , Optional bolErrFolder As Boolean = False) As String


        ' Writes all collected lines to a new Shift-JIS file in the Log folder, or LogErr when
        ' bolErrFolder is True, and returns its path even when writing failed.
        Dim strFile As String = ""
        Dim strFolder As String = pGetFolderAppPathLog()
        Dim strFileName As String = "log_" & Now.ToString("yyyyMMddHHmmss") & ".txt"
        Dim intCnt As Integer = 0
        Dim sw As IO.StreamWriter = Nothing

        If bolErrFolder Then
            strFolder = pGetFolderAppPathLogErr()
        End If

        pCreateFolder(strFolder)


        If strFileHeader.Length <> 0 Then
            ' A header without "_" gets one added, so "batch" gives log_batch_yyyyMMddHHmmss.txt;
            ' "batch_" is used as is, and a header with "_" elsewhere, such as "a_b", is joined
            ' straight to the timestamp.
            If strFileHeader.IndexOf("_") = -1 Then
                strFileName = "log_" & strFileHeader & "_" & Now.ToString("yyyyMMddHHmmss") & ".txt"
            Else
                strFileName = "log_" & strFileHeader & Now.ToString("yyyyMMddHHmmss") & ".txt"
            End If
        End If

        strFile = pAdd_PathFileNet(strFolder, strFileName)

        Try
            ' The file is opened for overwrite, so two calls within the same second with the same
            ' header leave only the second file.
            sw = New IO.StreamWriter(strFile, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

            For intCnt = 0 To strLogs.Count - 1
                sw.WriteLine(strLogs.Item(intCnt))
            Next

            sw.Close()
            ' The list is cleared only after a successful close, so lines that failed to write
            ' stay in memory for the next call.
            strLogs.Clear()

        Catch ex As Exception
        End Try


        Return strFile
    End Function

    ''' <summary>
    ''' Quoted SQL date literal in strFormat.
    ''' </summary>
    Public Function pDBDateSQL(datDate As DateTime, Optional strFormat As String = "yyyy/MM/dd HH:mm:ss") As String

        Return "'" & datDate.ToString(strFormat) & "'"

    End Function


    ''' <summary>
    ''' Deletes .txt files directly in the Log folder whose creation date, read through
    ''' pGetFileInfo, is 90 days old or more. An exception ends the loop and leaves the remaining
    ''' files.
    ''' </summary>
    Public Sub pDelFileLog()

        Dim strFolder As String = pGetFolderAppPathLog()
        Dim stTarget() As String = Nothing
        Dim intCnt As Integer = 0
        ' The cutoff is now minus 90 days, time of day included.
        Dim dteDate As System.DateTime = DateAdd(DateInterval.Day, -90, Now)
        Dim stError() As String = Nothing

        pCreateFolder(strFolder)

        Try
            stTarget = System.IO.Directory.GetFiles(strFolder, "*.txt", System.IO.SearchOption.TopDirectoryOnly)

            '削除（ログは３ヶ月）

            If stTarget.Length <> 0 Then

                For intCnt = 0 To stTarget.Length - 1
                    If (pGetFileInfo(stTarget(intCnt), False, True).DateCreate <= dteDate) Then
                        pFileDelete(stTarget(intCnt), "")

                    End If

                Next intCnt

            End If
        Catch ex As Exception


        End Try


    End Sub

#End Region

#End Region

End Module
