Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO

Module basHTTP7
	
	'***************************************************************
	'HTTPダウンロード処理
	' 戻り値：""         成功
	'        エラー内容  失敗
	'***************************************************************
    Public Function DownLoadFile(ByVal strWURL As String, ByVal strWFile As String) As String
        Dim objWClient As New System.Net.WebClient()
        Dim strWRet As String = ""
        Try

            ' Any failure, such as a bad URL or an unwritable path, is caught and its message
            ' returned, so callers test for "" to detect success.
            objWClient.DownloadFile(strWURL, strWFile)
            strWRet = ""
        Catch ex As Exception
            strWRet = ex.Message
        End Try
        ' Dispose runs after the Try, on both outcomes.
        objWClient.Dispose()
        Return strWRet

    End Function

    Public Function DownLoadFile_VBOnly(ByVal strWURL As String, ByVal strWFile As String) As String
        Dim strWRet As String = ""
        Try
            ' Passes fixed credentials, shows the progress UI, waits up to 600000 ms (ten
            ' minutes), overwrites an existing file and does nothing if the user cancels.
            My.Computer.Network.DownloadFile(strWURL, strWFile, "username", "password", True, 600000, _
                                             True, FileIO.UICancelOption.DoNothing)
        Catch ex As Exception
            strWRet = ex.Message
        End Try
        Return strWRet
    End Function

End Module
