Option Explicit On

Imports System.IO
Imports System.Text

''' <summary>
''' Checks for a newer build either on a web page or in a local folder, then swaps in the new
''' executable and manual and restarts; both flows share the module fields below.
''' </summary>
Module basAutoUpdate7
    ''' <summary>
    ''' Address of the version page. Nothing in this module assigns it, so it must be set before
    ''' Check_Update. The executable and manual addresses are derived from it by swapping its .html
    ''' ending for .exe or .pdf.
    ''' </summary>
    Public strUpdateURL As String                   '更新ファイルのURL
    ''' <summary>
    ''' Filled only when a check finds a differing version, then shown in the update prompt.
    ''' </summary>
    Public strUpdate_Version As String              '更新ファイルのVersion
    ''' <summary>
    ''' Folder holding the local update files, taken from the first line of local_update.dat by
    ''' Update_Mode_Web; Check_Update_Local and both local copy functions build their source paths
    ''' from it.
    ''' </summary>
    Public strUpdateLocal As String = ""            ' ローカル更新対応
    ''' <summary>
    ''' Web flow: check, ask, replace the executable, then the manual, then restart. Returns 1 when
    ''' the check throws out to here. Otherwise it returns 0, including when the user declines. A
    ''' failed executable download is reported inside Download_Update_File and skips the restart.
    ''' </summary>
    Public Function Auto_Update7(ByVal intWManual As Integer) As Integer
        'Declarations -------------
        Dim intRet As Integer = 0
        Dim blnVerUP As Boolean = False             '更新用Version有り無しのフラグ
        Try
            '更新ファイルVerアップ有無確認
            blnVerUP = Check_Update()
            If blnVerUP Then                                '有り
                If MessageBox.Show("最新版 " & strUpdate_Version & "に更新しますか？", "更新確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
                    = Windows.Forms.DialogResult.Yes Then
                    '更新ファイルのダウンロード
                    intRet = Download_Update_File()
                    ' Only a successful executable swap goes on. The manual's result is not
                    ' checked, so the restart follows even when the manual step failed.
                    If intRet = 0 Then
                        '更新マニュアルファイルのダウンロード
                        intRet = Download_Update_Manual_File()
                        ' Restart closes and relaunches the program, so the replaced executable
                        ' now under the original name is what starts.
                        Application.Restart()
                    End If
                End If
            Else
                MessageBox.Show("最新のバージョンです。", "更新版なし", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Auto_Update7 = 0
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Auto_Update7 = 1
        End Try
    End Function
    ''' <summary>
    ''' Same sequence as Auto_Update7 but reading from the strUpdateLocal folder, which must already
    ''' hold that folder as set by Update_Mode_Web.
    ''' </summary>
    Public Function Auto_Update7_Local(ByVal intWManual As Integer) As Integer
        'Declarations -------------
        Dim intRet As Integer = 0
        Dim blnVerUP As Boolean = False             '更新用Version有り無しのフラグ
        Try
            '更新ファイルVerアップ有無確認
            blnVerUP = Check_Update_Local()
            If blnVerUP Then                                '有り
                If MessageBox.Show("最新版 " & strUpdate_Version & "に更新しますか？", "更新確認(ローカル対応）", MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
                    = Windows.Forms.DialogResult.Yes Then
                    '更新ファイルのダウンロード
                    intRet = Download_Update_File_Local()
                    If intRet = 0 Then
                        '更新マニュアルファイルのダウンロード
                        intRet = Download_Update_Manual_File_Local()
                        Application.Restart()
                    End If
                End If
            Else
                MessageBox.Show("最新のバージョンです。", "更新版なし", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Auto_Update7_Local = 0
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Auto_Update7_Local = 1
        End Try
    End Function
    '
    '   WebサーバからVersionを探す
    '   Check_Update ☆
    '
    Public Function Check_Update() As Boolean
        'Declarations -------------
        Dim strVer As String = ""
        Dim strCurrent As String = String.Format("Ver-{0}", My.Application.Info.Version.ToString)
        Dim intStart As Integer = 0
        Dim intEnd As Integer = 0
        Dim blnVerUP As Boolean = False

        Try
            Dim webClient As New System.Net.WebClient()
            webClient.Encoding = System.Text.Encoding.GetEncoding(932)      'Shift_Jis
            ' Any network failure throws here and is rethrown to the caller.
            Dim strHP As String = webClient.DownloadString(strUpdateURL)
            '
            webClient.Dispose()
            '
            intStart = strHP.IndexOf("Ver-", 0)
            If intStart >= 0 Then
                intEnd = strHP.IndexOf(" は", intStart)
                strVer = strHP.Substring(intStart, intEnd - intStart)
            End If
            '
            If strVer.Length > 0 AndAlso strVer <> strCurrent Then
                blnVerUP = True
                strUpdate_Version = strVer
            Else
                blnVerUP = False
            End If
        Catch ex As Exception
            Throw
        Finally
            ' Runs even when the exception is rethrown, but the caller then receives the exception
            ' rather than this value.
            Check_Update = blnVerUP
        End Try
    End Function
    '
    '   Localサーバから更新するか否かを探す
    '
    Public Function Check_Update_Local() As Boolean
        'Declarations -------------
        Dim strVer As String = ""
        Dim strCurrent As String = String.Format("Ver-{0}", My.Application.Info.Version.ToString)
        Dim intStart As Integer = 0
        Dim intEnd As Integer = 0

        Dim blnVerUP As Boolean = False

        Try
            ' The page is read from a file named from Get_AppExeName2 plus .html inside
            ' strUpdateLocal, and parsed exactly as in Check_Update.
            Dim str_file As String = strUpdateLocal & "\" & Get_AppExeName2() & ".html"
            Dim objFile_Reader As New StreamReader(str_file, System.Text.Encoding.GetEncoding("Shift_JIS"))
            Dim strHP As String = objFile_Reader.ReadToEnd()
            objFile_Reader.Close()
            '
            intStart = strHP.IndexOf("Ver-", 0)
            If intStart >= 0 Then
                intEnd = strHP.IndexOf(" は", intStart)
                strVer = strHP.Substring(intStart, intEnd - intStart)
            End If
            '
            If strVer.Length > 0 AndAlso strVer <> strCurrent Then
                blnVerUP = True
                strUpdate_Version = strVer
            Else
                blnVerUP = False
            End If
            '
        Catch ex As Exception
            Throw
        Finally
            Check_Update_Local = blnVerUP
        End Try
    End Function

    '
    '   更新ファイルのダウンロード★
    '   Download_Update_File ☆
    '
    Public Function Download_Update_File() As Integer
        'Declarations -------------
        Dim intRet As Integer = 0
        Dim strAPP As String = Get_AppExeName2()
        Dim strPATH As String = Get_AppPath2() & "\"
        ' An update URL ending in App.html yields one ending in App.exe at the same location.
        Dim strURL As String = strUpdateURL.Replace(".html", ".exe")
        Dim strWork As String = ""

        Try
            '最新版のGET（ファイル名を変えてダウンロード）
            If File_Found(strPATH & strAPP & ".old") Then
                ' Removes a leftover backup from an earlier update so the rename below does not
                ' fail on an existing target.
                File.Delete(strPATH & strAPP & ".old")
            End If
            ' The current executable is renamed to .old, freeing its name for the download while
            ' keeping a copy to restore.
            File.Move(strPATH & strAPP & ".exe", strPATH & strAPP & ".old")
            '
            strWork = DownLoadFile_VBOnly(strURL, strPATH & strAPP & ".exe")
            ' DownLoadFile_VBOnly returns an empty string on success and the exception message
            ' otherwise.
            If strWork.Length = 0 Then
                intRet = 0
            Else
                ' On failure the backup goes back to the .exe name so the program can still start.
                File.Move(strPATH & strAPP & ".old", strPATH & strAPP & ".exe")
                MessageBox.Show(strWork, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                intRet = 1
            End If
        Catch ex As Exception
            ' Exceptions from the delete, the renames or the restore end here and return 1 without
            ' a message.
            intRet = 1
        Finally
            Download_Update_File = intRet
        End Try
    End Function

    '
    '   更新ファイルのダウンロード★　ローカル対応
    '   Download_Update_File ☆
    '
    Public Function Download_Update_File_Local() As Integer
        'Declarations -------------
        Dim intRet As Integer = 0
        Dim strAPP As String = Get_AppExeName2()
        Dim strPATH As String = Get_AppPath2() & "\"
        ' The source is the file named from Get_AppExeName2 plus .exe inside strUpdateLocal.
        Dim strFilename As String = strUpdateLocal & "\" & Get_AppExeName2() & ".exe"      'ローカル対応

        Try
            '最新版のGET（ファイル名を変えてダウンロード）
            If File_Found(strPATH & strAPP & ".old") Then
                File.Delete(strPATH & strAPP & ".old")
            End If
            File.Move(strPATH & strAPP & ".exe", strPATH & strAPP & ".old")         '現行バージョン名を、.oldにファイル名変更
            '
            Try
                ' Overwrite is off. The target name was just freed by the rename above, so this
                ' fails only on a copy error, and the inner catch then restores the backup.
                File.Copy(strFilename, strPATH & strAPP & ".exe", False)            'ローカル対応
                intRet = 0
            Catch ex As Exception
                File.Move(strPATH & strAPP & ".old", strPATH & strAPP & ".exe")
                MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                intRet = 1
            End Try
        Catch ex As Exception
            intRet = 1
        Finally
            Download_Update_File_Local = intRet
        End Try
    End Function

    '
    '   更新マニュアルファイルのダウンロード★
    '   Download_Update_Manual_File ☆
    '
    Public Function Download_Update_Manual_File() As Integer
        'Declarations -------------
        Dim intRet As Integer = 0
        ' The manual always lands as manual.pdf in the application folder, with the previous copy
        ' kept as manual.pdf.old2.
        Dim strPDF As String = "manual.pdf"
        Dim strPATH As String = Get_AppPath2() & "\"
        ' Derived like the executable URL, swapping .html for .pdf.
        Dim strURL As String = strUpdateURL.Replace(".html", ".pdf")
        Dim strWork As String = ""

        Try
            '最新版のGET（ファイル名を変えてダウンロード）
            If File_Found(strPATH & strPDF & ".old2") Then
                File.Delete(strPATH & strPDF & ".old2")
            End If
            ' Unlike the executable, the manual may be absent, so it is moved aside only when
            ' present.
            If File_Found(strPATH & strPDF) Then File.Move(strPATH & strPDF, strPATH & strPDF & ".old2")
            '
            strWork = DownLoadFile_VBOnly(strURL, strPATH & strPDF)
            If strWork.Length = 0 Then
                intRet = 0
            Else
                ' If no manual existed before, there is no .old2 to move back. This Move then
                ' throws, the outer catch returns 1, and the download message is not shown.
                File.Move(strPATH & strPDF & ".old2", strPATH & strPDF)
                MessageBox.Show(strWork, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                intRet = 1
            End If
        Catch ex As Exception
            intRet = 1
        Finally
            Download_Update_Manual_File = intRet
        End Try
    End Function

    '
    '   更新マニュアルファイルのダウンロード★　ローカル対応
    '   Download_Update_Manual_File
    '
    Public Function Download_Update_Manual_File_Local() As Integer
        'Declarations -------------
        Dim intRet As Integer = 0
        Dim strPDF As String = "manual.pdf"
        Dim strPATH As String = Get_AppPath2() & "\"
        ' The local source is named from Get_AppExeName2 plus .pdf, while the target is still
        ' manual.pdf.
        Dim strFilename As String = strUpdateLocal & "\" & Get_AppExeName2() & ".pdf"      'ローカル対応

        Try
            '最新版のGET（ファイル名を変えてダウンロード）
            If File_Found(strPATH & strPDF & ".old2") Then
                File.Delete(strPATH & strPDF & ".old2")
            End If
            If File_Found(strPATH & strPDF) Then File.Move(strPATH & strPDF, strPATH & strPDF & ".old2")         '現行バージョン名を、.oldにファイル名変更
            '
            Try
                ' Copy without overwrite relies on manual.pdf having been moved aside or never
                ' existing.
                File.Copy(strFilename, strPATH & strPDF)
                intRet = 0
            Catch ex As Exception
                File.Move(strPATH & strPDF & ".old2", strPATH & strPDF)
                MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                intRet = 1
            End Try
            '
        Catch ex As Exception
            intRet = 1
        Finally
            Download_Update_Manual_File_Local = intRet
        End Try
    End Function

    '
    '　VBで用意されているもの　一発ファイルダウンロード　URLからダウンロードする
    '    DownLoadFile_VBOnly
    '
    Public Function DownLoadFile_VBOnly(ByVal strWURL As String, ByVal strWFile As String) As String
        'Declarations -------------
        Dim strWordResult As String = ""
        Try
            ' Shows the progress dialog and waits up to 600000 ms (ten minutes) for the
            ' connection. It replaces an existing target file, and a user cancel does nothing
            ' rather than throwing.
            My.Computer.Network.DownloadFile(strWURL, strWFile, "username", "password", True, 600000, True, FileIO.UICancelOption.DoNothing)
        Catch ex As Exception
            ' Failures become a message string instead of propagating; callers treat a non-empty
            ' result as failure.
            strWordResult = ex.Message
        Finally
            DownLoadFile_VBOnly = strWordResult
        End Try
    End Function

    '
    '   最新版を、Web経由でとりにいくか、ローカルからとるかを判定
    '   CheckはこのFunctionの内部のみで
    '  
    ' ローカル更新の場合、文字列が入っている
    Public Function Update_Mode_Web() As Boolean
        ' Web mode is the default unless local_update.dat exists beside the application.
        Dim blnRet As Boolean = True                    'デフォルト・・・Web
        Dim strFile As String = ""

        Try
            strFile = Get_AppPath2() & "\local_update.dat"
            If File_Found(strFile) Then
                ' The file's presence alone selects local mode, and its first line becomes the
                ' local update folder. An empty file makes ReadLine return Nothing.
                blnRet = False
                Dim objFile_Reader As New StreamReader(strFile, System.Text.Encoding.GetEncoding("Shift_JIS"))
                strUpdateLocal = objFile_Reader.ReadLine                   'Local
                objFile_Reader.Close()
            End If
        Catch ex As Exception
            ' A read error falls back to web mode.
            blnRet = True        'デフォルト
        Finally
            Update_Mode_Web = blnRet
        End Try
    End Function

End Module
