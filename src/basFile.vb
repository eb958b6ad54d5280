Imports System.IO

Module basFile

    ''' <summary>
    ''' What pGetFileInfo reads of a file.
    ''' </summary>
    Public Structure pinfFileInfo
        Public DateCreate As DateTime
    End Structure

#Region "アプリケーションのパス"

    ''' <summary>The folder that holds the running exe, without a trailing separator.</summary>
    Public Function pGetAppPath() As String
        Return Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    Public Function pGetPath2Exe() As String
        Return pGetAppPath()
    End Function

    ''' <summary>The exe's file name, for example solriVik.exe.</summary>
    Public Function pGetAppExeName() As String
        Return Path.GetFileName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    ''' <summary>The exe's file name without its extension.</summary>
    Public Function pGetApp2RouteExecuteName() As String
        Return Path.GetFileNameWithoutExtension(pGetAppExeName())
    End Function

#End Region

#Region "設定フォルダ・一時フォルダ"

    ''' <summary>
    ''' The per-user settings folder of this exe: the maker's folder, then one for the exe name,
    ''' under the user's application-data folder. It is created here, so callers may write to it
    ''' at once.
    ''' </summary>
    Public Function pGetPath2GalratecAppSettingExeRoute() As String
        Dim strRet As String = pAdd_PathFileNet(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Galratec")

        strRet = pAdd_PathFileNet(strRet, pGetApp2RouteExecuteName())
        pCreateFolder(strRet)

        Return strRet
    End Function

    ''' <summary>The "nasuby" folder under the user's application-data folder. Not created here.</summary>
    Public Function pGetPath2Nasuby() As String
        Return pAdd_PathFileNet(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "nasuby")
    End Function

    Public Function pGetPath2NasubyAppSettingExeRoute() As String
        Return pAdd_PathFileNet(pGetPath2Nasuby(), pGetApp2RouteExecuteName())
    End Function

    Public Function pGetPath2Temp() As String
        Return Path.GetTempPath()
    End Function

    ''' <summary>This program's own folder under the system temp folder, created here.</summary>
    Public Function pGetPath2AppTemp() As String
        Dim strRet As String = pAdd_PathFileNet(pGetPath2Temp(), pGetApp2RouteExecuteName())

        pCreateFolder(strRet)

        Return strRet
    End Function

#End Region

#Region "パスの結合・フォルダ作成"

    Public Function pAdd_PathFile(strPath As String, strFile As String) As String
        Return pAdd_PathFileNet(strPath, strFile)
    End Function

    Public Function pAdd_PathFileNet(strPath As String, strFile As String) As String
        Return Path.Combine(strPath, strFile)
    End Function

    ''' <summary>Makes the folder, with its parents, where it is missing. A failure is ignored.</summary>
    Public Sub pCreateFolder(strPath As String)
        Try
            Directory.CreateDirectory(strPath)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub pCreatePath(strPath As String)
        pCreateFolder(strPath)
    End Sub

#End Region

#Region "ファイル操作"

    ''' <summary>
    ''' Deletes the file. On failure the reason is put in rErrMsg and failed comes back.
    ''' </summary>
    Public Function pFileDelete(strFile As String, ByRef rErrMsg As String) As basComm.eRetCode
        Try
            File.Delete(strFile)
        Catch ex As Exception
            rErrMsg = ex.Message
            Return basComm.eRetCode.failed
        End Try

        Return basComm.eRetCode.ok
    End Function

    Public Function pChk_File(strFile As String) As basComm.eRetCode
        If File.Exists(strFile) Then
            Return basComm.eRetCode.ok
        End If

        Return basComm.eRetCode.failed
    End Function

    ''' <summary>
    ''' Reads the file's creation time, as UTC with bolUtc; with bolGetDate False it stays unset.
    ''' </summary>
    Public Function pGetFileInfo(strFile As String, bolUtc As Boolean, bolGetDate As Boolean) As pinfFileInfo
        Dim infRet As pinfFileInfo = Nothing

        Try
            If bolGetDate Then
                If bolUtc Then
                    infRet.DateCreate = File.GetCreationTimeUtc(strFile)
                Else
                    infRet.DateCreate = File.GetCreationTime(strFile)
                End If
            End If
        Catch ex As Exception
        End Try

        Return infRet
    End Function

    ''' <summary>Writes the text to the file in Shift-JIS; bolAppend False overwrites it.</summary>
    Public Function pSaveFileText(strFile As String, strText As String, bolAppend As Boolean) As basComm.eRetCode
        Try
            Using objWriter As New StreamWriter(strFile, bolAppend, System.Text.Encoding.GetEncoding("Shift-JIS"))
                objWriter.Write(strText)
            End Using
        Catch ex As Exception
            Return basComm.eRetCode.failed
        End Try

        Return basComm.eRetCode.ok
    End Function

    Public Function pGetFilePathName2FileNameNet(strPath As String) As String
        Return Path.GetFileName(strPath)
    End Function

#End Region

End Module
