Imports System.Net.NetworkInformation
Imports Microsoft.Win32
Imports System.Reflection


Module basKariPass7
    '───────────────────────────────────
    'クラス名:　basKariPass7
    '機能　　:　仮パスワードを返却する
    '───────────────────────────────────
    Public intDedbugMode As Integer = 0                  'デバッグモード設定

    Public strMemberHP As String                         '会員情報
    Public strProductID1 As String                       '商品コード管理情報
    Public strProductID2 As String                       '商品コード管理情報
    Public intPassHoushiki As Integer                    'パスワード方式
    ''' <summary>
    ''' Set to 1 by Check_PassWord on a match and to 0 when it throws; early rejections leave it
    ''' unchanged.
    ''' </summary>
    Public intUserComplet As Integer                     '完全登録フラグ ( 0=未 ,1=登録 ) : 20121031
    Public intFreeDay As Integer                         '無料期限
    Public strPassMsg As String                          'パスワードメッセージ
    Public strPassMsg2 As String                         'パスワードメッセージ中期間:年月日
    Public lngNoPassEnd As Int32                         'パスワード無処理終了時間(分) : 20130506

    '************************************************************
    '関数名　：　Create_Pass
    '　　　　：　 ユーザーＩＤから仮パスワード作成
    '引渡し　：　strWUID   : ユーザーＩＤ
    '引渡し　：　intW1     : 先頭生成文字数
    '引渡し　：　intW2     : 後部生成文字数
    '************************************************************
    Public Function Create_Pass(ByRef strWUID As String, ByRef intW1 As Integer, ByRef intW2 As Integer) As String
        Dim strWPass As String = ""

        Dim strWChar As String
        Dim strWChar2 As String
        Dim strWPassNo As String
        Dim strRet As String

        Dim intCnt As Integer
        Dim intW As Integer
        Dim intWP As Integer
        Dim intWCode As Integer
        Dim intWPP As Integer
        Dim W As Integer

        '数値、英字を1文字ずつ変換
        intCnt = strWUID.Length
        ' The transformed ID is built in a space-filled buffer of the same length, one position at
        ' a time with Mid.
        strWPassNo = Space(intCnt)
        For intW = 1 To intCnt
            strWChar = strWUID.Substring(intW - 1, 1)
            ' Digits become 9 minus themselves, e.g. 3 gives 6; any other character becomes the
            ' next character code, with "Z" alone kept, so "a" gives "b" and "Z" stays "Z".
            If IsNumeric(strWChar) Then
                '数値 -> 9との差の数値
                intWP = Convert.ToInt32(strWChar)
                intWCode = 9 - intWP
                strRet = intWCode.ToString.Trim()
                Mid(strWPassNo, intW, 1) = strRet.Substring(0, 1)
            Else
                '英字 ->　次の文字 ( Z はそのまま )
                intWPP = 1
                If strWChar = "Z" Then
                    intWPP = 0
                End If
                strRet = Chr(Asc(strWChar) + intWPP)
                Mid(strWPassNo, intW, 1) = strRet.Substring(0, 1)
            End If
        Next

        '仮パス生成
        strWChar = ""
        strWChar2 = ""
        strRet = ""

        '先頭文字加算
        For W = 1 To intW1
            ' Each prefix character is Chr(65 + 0..9), one of A to J, drawn from Rnd.
            strWChar = strWChar & Chr(65 + Int(Rnd() * 10))
        Next

        '大文字加算
        For W = 1 To intW2
            ' Each suffix character is Chr(67 + 0..9), one of C to L.
            strWChar2 = strWChar2 & Chr(67 + Int(Rnd() * 10))
        Next

        Dim intWWx As Integer = strWPassNo.Length
        ' The transformed ID is reversed. Example: ID "A1Z" becomes "B8Z", reversed "Z8B"; with
        ' intW1 = 2 and intW2 = 1 the result looks like "DAZ8BG".
        For W = intWWx To 1 Step -1
            strRet = strRet & strWPassNo.Substring(W - 1, 1)
        Next

        strWPass = strWChar & strRet & strWChar2

        ' Assigning to the function name sets the return value.
        Create_Pass = strWPass

    End Function

    '************************************************************
    '　関数名　：　Check_PassWord
    '　機能　：　ユーザーＩＤとパスワードの整合
    '　引数　：　strWUID    ユーザーＩＤ (in)
    '　　  　：　strWUPass  パスワード (in)
    '　戻り値：　0=整合  1=エラー : 20121031
    '　機能説明：　
    '　備考　：　
    '************************************************************
    Public Function Check_PassWord(ByRef strWUID As String, ByRef strWUPass As String) As Integer

        ' Starts as 1 so any path that does not finish the loop reports a mismatch.
        Dim intRetCode As Integer = 1

        Dim strWU1 As String
        Dim strWU2 As String

        Try
            Dim intWCnt As Integer = strWUID.Length

            If strWUPass.Length = 0 Then Return 1
            ' The password must be exactly as long as the ID, with no prefix or suffix characters,
            ' and positions are compared in the same order, not reversed.
            If strWUID.Length <> strWUPass.Length Then Return 1

            Dim intWWCnt As Integer = intWCnt

            For intW As Integer = 1 To intWWCnt
                strWU1 = strWUID.Substring(intW - 1, 1)
                strWU2 = strWUPass.Substring(intW - 1, 1)
                ' Digit positions match when both digits add up to 9, e.g. 3 in the ID with 6 in
                ' the password; a non-digit password character here makes Convert.ToInt32 throw,
                ' which the Catch turns into 1.
                If IsNumeric(strWU1) Then
                    '数値 -> 9との差の数値
                    Dim intWW1 As Integer = Convert.ToInt32(strWU1)
                    Dim intWW2 As Integer = Convert.ToInt32(strWU2)
                    If (intWW1 + intWW2) <> 9 Then Return 1

                Else
                    '英字 ->　次の文字 ( Z はそのまま )
                    Dim intWWPP As Integer = 1
                    If strWU1 = "Z" Then
                        intWWPP = 0
                    End If
                    ' Other positions need the next character code, with "Z" matched only by "Z".
                    ' Example: ID "A1Z" passes with "B8Z" and fails with "B7Z".
                    If strWU2 <> Chr(Asc(strWU1) + intWWPP) Then
                        Return 1
                    End If
                End If

            Next

            intUserComplet = 1
            intRetCode = 0

        Catch ex As Exception
            ' Any exception, including a Nothing argument, yields 1 and clears intUserComplet.
            intRetCode = 1
            intUserComplet = 0
        End Try

        Check_PassWord = intRetCode

    End Function

    '***********************************************************
    '関数名　：　Get_MacNumber
    '            パソコンのＭＡＣアドレスをネットワークアダプターから取得する
    '***********************************************************
    Public Function Get_MacNumber() As String
        Dim strW As String = ""

        Dim properties As IPGlobalProperties
        Dim adapters As NetworkInterface()
        Dim p As NetworkInterface
        Dim strwMAC As String

        properties = IPGlobalProperties.GetIPGlobalProperties()
        adapters = NetworkInterface.GetAllNetworkInterfaces()

        ' Takes the first Ethernet adapter whose name equals one of the three listed names,
        ' returning its address as hex digits with no separators; "" if none matches.
        For Each p In adapters
            If p.NetworkInterfaceType = NetworkInterfaceType.Ethernet Then
                If p.Name = "ローカル エリア接続" Or p.Name = "イーサネット" Or p.Name = "Ethernet0" Then
                    strwMAC = p.GetPhysicalAddress().ToString()
                    strW = strwMAC
                    Exit For
                End If
            End If
        Next

        Get_MacNumber = strW


    End Function

    Public Function Get_MacNumber2() As String
        Dim strW As String = ""

        Dim adapters As NetworkInterface()
        Dim p As NetworkInterface
        Dim strwMAC As String

        adapters = NetworkInterface.GetAllNetworkInterfaces()

        For Each p In adapters
            ' Takes the first adapter reported as Up, of any type, in the order
            ' GetAllNetworkInterfaces returns them; "" if none is up.
            If p.OperationalStatus = OperationalStatus.Up Then
                strwMAC = p.GetPhysicalAddress().ToString()
                strW = strwMAC
                Exit For
            End If
        Next

        Get_MacNumber2 = strW

    End Function
    '********************************************************
    '　関数名　：　Get_UserNumber
    '　機能　：　レジストリからユーザー ＩＤを取得する
    '********************************************************
    Public Function Get_UserNumber() As String

        Dim strWNumber As String = ""
        Dim strW As String
        Dim strwAppName As String

        Try
            '実行ファイル名取得
            strwAppName = System.Reflection.Assembly.GetExecutingAssembly().Location
            '実行フォルダー取得
            strW = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
            ' Example: a path ending in \Tool.exe leaves "Tool", giving the key
            ' Software\Tool\UserData under HKEY_CURRENT_USER.
            strwAppName = strwAppName.Replace(strW & "\", "")
            strwAppName = strwAppName.Replace(".EXE", "")
            strwAppName = strwAppName.Replace(".exe", "")

            Dim objReg As Microsoft.Win32.RegistryKey
            '値の取得（カレントユーザー）
            objReg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\" & strwAppName & "\UserData", True)
            ' A missing key is not an error; the result is "".
            If objReg Is Nothing Then
                strWNumber = ""
            Else
                ' The second argument is returned when the value is absent.
                strWNumber = objReg.GetValue("UserData", "") 'デフォルト値が存在しない場合は""を返す
                objReg.Close()
            End If

        Catch ex As Exception
            ' Any failure, such as denied registry access, also gives "".
            strWNumber = ""
        End Try

        Get_UserNumber = strWNumber

    End Function

    '********************************************************
    '　関数名　：　Put_UserNumber
    '　機能　：　レジストリにユーザー ＩＤを書き込む
    '********************************************************
    Public Sub Put_UserNumber(ByRef strWData As String)

        Dim strwAppName As String = ""
        Dim strW As String = ""

        Try
            '実行ファイル名取得
            strwAppName = System.Reflection.Assembly.GetExecutingAssembly().Location
            '実行フォルダー取得
            strW = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
            ' Same name derivation as Get_UserNumber, so both use the same key.
            strwAppName = strwAppName.Replace(strW & "\", "")
            strwAppName = strwAppName.Replace(".EXE", "")
            strwAppName = strwAppName.Replace(".exe", "")

            ' CreateSubKey opens the key or creates it if missing, so the first write works on a
            ' fresh account.
            Dim objReg As Microsoft.Win32.RegistryKey
            'キーを開く
            objReg = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\" & strwAppName & "\UserData")
            '値を書き込む
            objReg.SetValue("UserData", strWData)
            objReg.Close()

        Catch ex As Exception
            ' Errors are swallowed; the caller gets no sign that the write failed.
            strW = ""
        End Try

    End Sub

End Module
