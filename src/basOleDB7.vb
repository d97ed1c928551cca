Option Strict Off
Option Explicit On

Imports System.Data.Common

''' <summary>
''' 作業テーブル(診療行為)への接続。プロバイダーと接続文字列は &lt;exe名&gt;.ini の [DB] Provider / ConnectionString
''' から読む。既定は OleDb プロバイダーと exe と同じフォルダの Access ファイル。
''' </summary>
Module basOleDB7

    ''' <summary>
    ''' Builds the &lt;exe name&gt;.ini and &lt;exe name&gt;.accdb paths in the application folder,
    ''' then reads the provider name and the connection string, in that order, into the same
    ''' 1024-character buffer. It returns an open connection that the caller must dispose. A missing
    ''' provider or an unreachable database throws, and both callers log that and turn it into their
    ''' failure value.
    ''' </summary>
    Private Function Open_Connection() As DbConnection
        Dim strBuff As New System.Text.StringBuilder(1024)
        Dim strIniPath As String = Get_AppPath2()
        ' Without the backslash the file names would be glued onto the folder name.
        If strIniPath.EndsWith("\") = False Then strIniPath = strIniPath & "\"
        Dim strAccessFile As String = strIniPath & Get_AppExeName2() & ".accdb"
        strIniPath = strIniPath & Get_AppExeName2() & ".ini"

        GetPrivateProfileString("DB", "Provider", "System.Data.OleDb", strBuff, strBuff.Capacity, strIniPath)
        Dim objFactory As DbProviderFactory = DbProviderFactories.GetFactory(strBuff.ToString)
        ' This read overwrites the buffer, so the provider name has to be used first, as on the
        ' line above.
        GetPrivateProfileString("DB", "ConnectionString", "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strAccessFile, strBuff, strBuff.Capacity, strIniPath)

        Dim objConnection As DbConnection = objFactory.CreateConnection()
        objConnection.ConnectionString = strBuff.ToString
        objConnection.Open()
        Return objConnection
    End Function

    ''' <summary>
    ''' SQL文を実行する。戻り値：0 成功、-1 失敗（エラーはログに書く）
    ''' </summary>
    Public Function Execute_Query_OleDB(ByVal strWSQL As String, ByVal intWMode As Integer) As Integer
        Try
            ' A new connection is opened and disposed for every statement, so nothing is held
            ' between calls.
            Using objConnection As DbConnection = Open_Connection()
                Using objCommand As DbCommand = objConnection.CreateCommand()
                    objCommand.CommandText = strWSQL
                    objCommand.ExecuteNonQuery()
                End Using
            End Using
            Return 0
        Catch ex As Exception
            Write_LogData("エラー発生：SQL実行:" & ex.Message, strWSQL)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' SELECT文の結果を返す。失敗したときは Nothing（エラーはログに書く）
    ''' </summary>
    Public Function Get_DataTable_OleDB(ByVal strWSQL As String) As DataTable
        Try
            Using objConnection As DbConnection = Open_Connection()
                Using objCommand As DbCommand = objConnection.CreateCommand()
                    objCommand.CommandText = strWSQL
                    Dim objTable As New DataTable
                    ' Load reads every row before the Using blocks close the connection, so the
                    ' returned table stays usable.
                    objTable.Load(objCommand.ExecuteReader())
                    Return objTable
                End Using
            End Using
        Catch ex As Exception
            Write_LogData("エラー発生：SQL実行:" & ex.Message, strWSQL)
            Return Nothing
        End Try
    End Function
End Module
