Option Strict Off
Option Explicit On

Imports System.Net
Imports System.IO
Imports System.Text

Module basORCA_API7_Get_Byoto

    Private strAPI_Get_Byoto As String = "<data><private_objects type=""record""><Request_Number type=""string"">WAKO_NUM</Request_Number><Base_Date type=""string"">WAKO_DATE</Base_Date><Ward_Number type=""string""></Ward_Number><Room_Number type=""string""></Room_Number></private_objects></data>"

    Private strAPI_Get_Byoto_Room As String = "<data><private_objects type=""record""><Request_Number type=""string"">WAKO_NUM</Request_Number><Base_Date type=""string"">WAKO_DATE</Base_Date><Ward_Number type=""string"">WAKO_Byoto</Ward_Number><Room_Number type=""string""></Room_Number></private_objects></data>"

    Public strByoto_Number(50) As String
    Public strByoto_Name(50) As String
    Public strByoto_Name_Mini(50) As String
    Public intByoto_Count As Integer = 0

    Public strRoomNum(200) As String
    Public strRoomName(200) As String
    Public intRoomTeiin(200) As Integer
    Public intRoom_Count As Integer = 0

    Public Function ORCA_API_Get_Byoto(ByVal strWData As String) As String
        Const WC_SUB_NAME = "ORCA_API_Get_Byoto"

        Dim strWResult As String = ""



        Dim lngTimes As Integer = 0



        '戻り値を格納するWebResponseを宣言
        Dim myHttpWebRes As HttpWebResponse = Nothing

        Dim wwkWebORCA_url As String = ""

        Cursor.Current = Cursors.WaitCursor

        Try

            If intWebORCA = 0 Then
                wwkWebORCA_url = "http://" & strORCA_HOST & ":" & strORCA_PORT & "/" & "api01rv2/hsconfwardv2"
            ElseIf intWebORCA = 1 Then
                wwkWebORCA_url = "http://" & strORCA_HOST & ":" & strORCA_PORT & "/" & "api/api01rv2/hsconfwardv2"
            End If

            '送信する文字列をUTF-8のバイト列に変換
            Dim data As Byte() = Encoding.UTF8.GetBytes(strWData)

            '送信の準備
            'WebRequestを作成。WebORCA-待機中のURI
            Dim myHttpWebReq = DirectCast(WebRequest.Create(wwkWebORCA_url), HttpWebRequest)
            'メソッドにPOSTを指定
            myHttpWebReq.Method = "POST"

            'ContentType プロパティを設定
            myHttpWebReq.ContentType = strORCA_CONTENT_TYPE
            'ContentLength プロパティを設定
            myHttpWebReq.ContentLength = data.Length

            myHttpWebReq.Credentials = New System.Net.NetworkCredential(strORCA_USER, strORCA_PASSWD)

            '送信するデータをリクエストのストリームに書き込む
            Dim myStream = myHttpWebReq.GetRequestStream()
            myStream.Write(data, 0, data.Length)
            myStream.Close()

            lngTimes = Write_LogData("API送信（病棟情報取得）:", wwkWebORCA_url)

            System.Threading.Thread.Sleep(1000)

            '応答データを受信するためのWebResponseを取得
            myHttpWebRes = DirectCast(myHttpWebReq.GetResponse(), HttpWebResponse)


        Catch ex As Exception

            lngTimes = Write_LogData("エラー発生：API送信（病棟情報取得）:", ex.Message)

            Return "ERROR1"

        End Try

        Try


            'myHttpWebResがNothingでない場合、受信開始
            If Not (myHttpWebRes Is Nothing) Then
                '応答データを受信するためのStreamを取得
                Dim myStream = myHttpWebRes.GetResponseStream()
                'Streamを効率的に読み取るためStreamReaderを作成
                Dim myStreamReader As StreamReader = New StreamReader(myStream)
                '読み取りを行う
                Dim body As String = myStreamReader.ReadToEnd()
                myHttpWebRes.Close()

                lngTimes = Write_LogData("API送信結果（病棟情報取得）:", body)

                strWResult = Get_XML_Key_Value(body, "Api_Result")

                '中間データ１（先頭２バイト）／Api_Result
                Return strWResult & body

            Else

                Return "NG "

            End If

        Catch ex As Exception

            lngTimes = Write_LogData("エラー発生：API送信（病棟情報取得）:", ex.Message)

            Return "ERR"

        End Try


    End Function


    Public Function ORCA_API_Get_Byoto_Cloud(ByVal strWData As String) As String
        Const WC_SUB_NAME = "ORCA_API_Get_Byoto_Cloud"

        Dim strWResult As String = ""


        Dim lngTimes As Integer = 0

        Cursor.Current = Cursors.WaitCursor

        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12 '追加
        ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf OnRemoteCertificateValidationCallback)

        Dim wwkWebORCA_url As String = ""

        If intWebORCA = 0 Then
            wwkWebORCA_url = "https://" & strORCA_HOST & ":" & strORCA_PORT & "/" & "api01rv2/hsconfwardv2"
        ElseIf intWebORCA = 1 Then
            wwkWebORCA_url = "https://" & strORCA_HOST & ":" & strORCA_PORT & "/" & "api/api01rv2/hsconfwardv2"
        End If

        Dim data As Byte() = Encoding.UTF8.GetBytes(strWData)

        '送信の準備
        'WebRequestを作成。WebORCA-待機中のURI
        Dim myHttpWebReq As HttpWebRequest = Nothing

        myHttpWebReq = DirectCast(WebRequest.Create(wwkWebORCA_url), HttpWebRequest)
        'メソッドにPOSTを指定
        myHttpWebReq.Method = "POST"

        Dim macert As New System.Security.Cryptography.X509Certificates.X509Certificate2
        macert = New System.Security.Cryptography.X509Certificates.X509Certificate2(ReadFileAsBytes(strP12FileName), strP12Password, System.Security.Cryptography.X509Certificates.X509KeyStorageFlags.PersistKeySet Or System.Security.Cryptography.X509Certificates.X509KeyStorageFlags.MachineKeySet)
        myHttpWebReq.ClientCertificates.Add(macert)

        'ContentType プロパティを設定
        myHttpWebReq.ContentType = strORCA_CONTENT_TYPE

        'ContentLength プロパティを設定
        myHttpWebReq.ContentLength = data.Length
        myHttpWebReq.Credentials = New System.Net.NetworkCredential(strORCA_USER, strORCA_PASSWD)

        Dim myHttpWebRes As HttpWebResponse = Nothing

        Try


            '送信するデータをリクエストのストリームに書き込む
            Dim myStream = myHttpWebReq.GetRequestStream()
            myStream.Write(data, 0, data.Length)
            myStream.Close()
            lngTimes = Write_LogData("API送信（病棟情報取得）:", strWData)

            System.Threading.Thread.Sleep(100)

            '応答データを受信するためのWebResponseを取得
            myHttpWebRes = DirectCast(myHttpWebReq.GetResponse(), HttpWebResponse)


        Catch Ex As System.Net.WebException

            If Ex.Status = WebExceptionStatus.ProtocolError Then

                Dim r As HttpWebResponse = CType(Ex.Response, HttpWebResponse)

                Dim intSC As Integer = r.StatusCode

                r.Close()

            Else
                Console.WriteLine(Ex.Message)
            End If

            lngTimes = Write_LogData("API送信エラー（病棟情報取得）:", Ex.Message)

        End Try

        Try

            Cursor.Current = Cursors.WaitCursor

            'myHttpWebResがNothingでない場合、受信開始
            If Not (myHttpWebRes Is Nothing) Then
                '応答データを受信するためのStreamを取得
                Dim myStream = myHttpWebRes.GetResponseStream()
                'Streamを効率的に読み取るためStreamReaderを作成
                Dim myStreamReader As StreamReader = New StreamReader(myStream)
                '読み取りを行う
                Dim body As String = myStreamReader.ReadToEnd()
                myHttpWebRes.Close()

                strWResult = Get_XML_Key_Value(body, "Api_Result")

                ORCA_API_Get_Byoto_Cloud = strWResult & body

            Else

                ORCA_API_Get_Byoto_Cloud = "NG "

            End If
        Catch ex As Exception

            ORCA_API_Get_Byoto_Cloud = "ERR"

            lngTimes = Write_LogData("API送信エラー（病棟情報取得）:", ex.Message)

        End Try

        myHttpWebReq = Nothing

    End Function

    Public Function ORCA_API_Get_Byoto_Select(ByVal strWURL As String, ByVal strWWDate As String) As String

        Const WC_SUB_NAME = "ORCA_API_Get_Byoto_Select"

        Dim strWData As String = ""
        Dim strWResult As String = ""

        Dim lngTimes As Integer = 0

        Try

            strWData = strAPI_Get_Byoto

            strWData = strWData.Replace("WAKO_NUM", "1")
            strWData = strWData.Replace("WAKO_DATE", strWWDate)

            If strWURL = "ap-proxy.orca-ng.org" OrElse strWURL = "weborca.cloud.orcamo.jp" OrElse strWURL = "demo-weborca.cloud.orcamo.jp" Then
                strWResult = ORCA_API_Get_Byoto_Cloud(strWData)
            Else
                strWResult = ORCA_API_Get_Byoto(strWData)
            End If

            lngTimes = Set_ByotoData(strWResult)

        Catch ex As Exception

            lngTimes = Write_LogData("API送信エラー（病棟情報取得）:", ex.Message)

        End Try

        Return strWResult

    End Function

    Public Function ORCA_API_Get_Room(ByVal strWData As String) As String
        Const WC_SUB_NAME = "ORCA_API_Get_Room"

        Dim strWResult As String = ""



        Dim lngTimes As Integer = 0



        '戻り値を格納するWebResponseを宣言
        Dim myHttpWebRes As HttpWebResponse = Nothing

        Dim wwkWebORCA_url As String = ""

        Cursor.Current = Cursors.WaitCursor

        Try

            If intWebORCA = 0 Then
                wwkWebORCA_url = "http://" & strORCA_HOST & ":" & strORCA_PORT & "/" & "api01rv2/hsconfwardv2"
            ElseIf intWebORCA = 1 Then
                wwkWebORCA_url = "http://" & strORCA_HOST & ":" & strORCA_PORT & "/" & "api/api01rv2/hsconfwardv2"
            End If

            '送信する文字列をUTF-8のバイト列に変換
            Dim data As Byte() = Encoding.UTF8.GetBytes(strWData)

            '送信の準備
            'WebRequestを作成。WebORCA-待機中のURI
            Dim myHttpWebReq = DirectCast(WebRequest.Create(wwkWebORCA_url), HttpWebRequest)
            'メソッドにPOSTを指定
            myHttpWebReq.Method = "POST"

            'ContentType プロパティを設定
            myHttpWebReq.ContentType = strORCA_CONTENT_TYPE
            'ContentLength プロパティを設定
            myHttpWebReq.ContentLength = data.Length

            myHttpWebReq.Credentials = New System.Net.NetworkCredential(strORCA_USER, strORCA_PASSWD)

            '送信するデータをリクエストのストリームに書き込む
            Dim myStream = myHttpWebReq.GetRequestStream()
            myStream.Write(data, 0, data.Length)
            myStream.Close()

            lngTimes = Write_LogData("API送信（病室情報取得）:", wwkWebORCA_url)

            System.Threading.Thread.Sleep(1000)

            '応答データを受信するためのWebResponseを取得
            myHttpWebRes = DirectCast(myHttpWebReq.GetResponse(), HttpWebResponse)


        Catch ex As Exception

            lngTimes = Write_LogData("エラー発生：API送信（病室情報取得）:", ex.Message)

            Return "ERROR1"

        End Try

        Try


            'myHttpWebResがNothingでない場合、受信開始
            If Not (myHttpWebRes Is Nothing) Then
                '応答データを受信するためのStreamを取得
                Dim myStream = myHttpWebRes.GetResponseStream()
                'Streamを効率的に読み取るためStreamReaderを作成
                Dim myStreamReader As StreamReader = New StreamReader(myStream)
                '読み取りを行う
                Dim body As String = myStreamReader.ReadToEnd()
                myHttpWebRes.Close()

                lngTimes = Write_LogData("API送信結果（病室情報取得）:", body)

                strWResult = Get_XML_Key_Value(body, "Api_Result")

                '中間データ１（先頭２バイト）／Api_Result
                Return strWResult & body

            Else

                Return "NG "

            End If

        Catch ex As Exception

            lngTimes = Write_LogData("エラー発生：API送信（病室情報取得）:", ex.Message)

            Return "ERR"

        End Try


    End Function


    Public Function ORCA_API_Get_Room_Cloud(ByVal strWData As String) As String
        Const WC_SUB_NAME = "ORCA_API_Get_Room_Cloud"

        Dim strWResult As String = ""


        Dim lngTimes As Integer = 0

        Cursor.Current = Cursors.WaitCursor

        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12 '追加
        ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf OnRemoteCertificateValidationCallback)

        Dim wwkWebORCA_url As String = ""

        If intWebORCA = 0 Then
            wwkWebORCA_url = "https://" & strORCA_HOST & ":" & strORCA_PORT & "/" & "api01rv2/hsconfwardv2"
        ElseIf intWebORCA = 1 Then
            wwkWebORCA_url = "https://" & strORCA_HOST & ":" & strORCA_PORT & "/" & "api/api01rv2/hsconfwardv2"
        End If

        Dim data As Byte() = Encoding.UTF8.GetBytes(strWData)

        '送信の準備
        'WebRequestを作成。WebORCA-待機中のURI
        Dim myHttpWebReq As HttpWebRequest = Nothing

        myHttpWebReq = DirectCast(WebRequest.Create(wwkWebORCA_url), HttpWebRequest)
        'メソッドにPOSTを指定
        myHttpWebReq.Method = "POST"

        Dim macert As New System.Security.Cryptography.X509Certificates.X509Certificate2
        macert = New System.Security.Cryptography.X509Certificates.X509Certificate2(ReadFileAsBytes(strP12FileName), strP12Password, System.Security.Cryptography.X509Certificates.X509KeyStorageFlags.PersistKeySet Or System.Security.Cryptography.X509Certificates.X509KeyStorageFlags.MachineKeySet)
        myHttpWebReq.ClientCertificates.Add(macert)

        'ContentType プロパティを設定
        myHttpWebReq.ContentType = strORCA_CONTENT_TYPE

        'ContentLength プロパティを設定
        myHttpWebReq.ContentLength = data.Length
        myHttpWebReq.Credentials = New System.Net.NetworkCredential(strORCA_USER, strORCA_PASSWD)

        Dim myHttpWebRes As HttpWebResponse = Nothing

        Try


            '送信するデータをリクエストのストリームに書き込む
            Dim myStream = myHttpWebReq.GetRequestStream()
            myStream.Write(data, 0, data.Length)
            myStream.Close()
            lngTimes = Write_LogData("API送信（病室情報取得）:", strWData)

            System.Threading.Thread.Sleep(100)

            '応答データを受信するためのWebResponseを取得
            myHttpWebRes = DirectCast(myHttpWebReq.GetResponse(), HttpWebResponse)


        Catch Ex As System.Net.WebException

            If Ex.Status = WebExceptionStatus.ProtocolError Then

                Dim r As HttpWebResponse = CType(Ex.Response, HttpWebResponse)

                Dim intSC As Integer = r.StatusCode

                r.Close()

            Else
                Console.WriteLine(Ex.Message)
            End If

            lngTimes = Write_LogData("API送信エラー（病室情報取得）:", Ex.Message)

        End Try

        Try

            Cursor.Current = Cursors.WaitCursor

            'myHttpWebResがNothingでない場合、受信開始
            If Not (myHttpWebRes Is Nothing) Then
                '応答データを受信するためのStreamを取得
                Dim myStream = myHttpWebRes.GetResponseStream()
                'Streamを効率的に読み取るためStreamReaderを作成
                Dim myStreamReader As StreamReader = New StreamReader(myStream)
                '読み取りを行う
                Dim body As String = myStreamReader.ReadToEnd()
                myHttpWebRes.Close()

                strWResult = Get_XML_Key_Value(body, "Api_Result")

                ORCA_API_Get_Room_Cloud = strWResult & body

            Else

                ORCA_API_Get_Room_Cloud = "NG "

            End If
        Catch ex As Exception

            ORCA_API_Get_Room_Cloud = "ERR"

            lngTimes = Write_LogData("API送信エラー（病室情報取得）:", ex.Message)

        End Try

        myHttpWebReq = Nothing

    End Function

    Public Function ORCA_API_Get_Room_Select(ByVal strWURL As String, ByVal strWWDate As String, ByVal strWByoto As String) As String

        Const WC_SUB_NAME = "ORCA_API_Get_Room_Select"

        Dim strWData As String = ""
        Dim strWResult As String = ""

        Dim lngTimes As Integer = 0

        Try

            strWData = strAPI_Get_Byoto_Room

            strWData = strWData.Replace("WAKO_NUM", "2")
            strWData = strWData.Replace("WAKO_DATE", strWWDate)
            strWData = strWData.Replace("WAKO_Byoto", strWByoto)

            If strWURL = "ap-proxy.orca-ng.org" OrElse strWURL = "weborca.cloud.orcamo.jp" OrElse strWURL = "demo-weborca.cloud.orcamo.jp" Then
                strWResult = ORCA_API_Get_Room_Cloud(strWData)
            Else
                strWResult = ORCA_API_Get_Room(strWData)
            End If

            lngTimes = Set_RoomData(strWResult)

        Catch ex As Exception

            lngTimes = Write_LogData("API送信エラー（病室情報取得）:", ex.Message)

        End Try

        Return strWResult

    End Function


    Public Function Set_ByotoData(ByVal strWData As String) As Integer
        Const WC_SUB_NAME = "Set_ByotoData"

        Dim lngST As Integer = 0
        Dim lngED As Integer = 0

        Dim strWSData As String = ""

        Dim LNG_Start As Integer = 0

        Dim lngStart As Integer = 0

        Try

            For lngST = 1 To 50
                strByoto_Number(lngST) = ""
                strByoto_Name(lngST) = ""
                strByoto_Name_Mini(lngST) = ""
            Next

            intByoto_Count = 0

            If strWData.Substring(0, 2) = "00" Then

                LNG_Start = 1

                Do

                    lngST = strWData.IndexOf("<Ward_Configuration_child type=", LNG_Start)
                    lngED = strWData.IndexOf("</Ward_Configuration_child", lngST + 1)

                    If lngST = -1 Then
                        Exit Do
                    End If

                    strWSData = strWData.Substring(lngST, lngED - lngST)

                    intByoto_Count = intByoto_Count + 1

                    lngStart = strWSData.IndexOf("<Ward_Number type=", 0)
                    strByoto_Number(intByoto_Count) = Get_XML_Key_Value_StartAdd(strWSData, "Data", lngStart)
                    lngStart = strWSData.IndexOf("<Ward_Name type=", lngStart)
                    strByoto_Name(intByoto_Count) = Get_XML_Key_Value_StartAdd(strWSData, "Data", lngStart)
                    lngStart = strWSData.IndexOf("<Ward_Short_Name type=", lngStart)
                    strByoto_Name_Mini(intByoto_Count) = Get_XML_Key_Value_StartAdd(strWSData, "Data", lngStart)

                    LNG_Start = lngED

                    Application.DoEvents()


                Loop

            End If

            Set_ByotoData = intByoto_Count

        Catch ex As Exception

            Set_ByotoData = Write_LogData("分割時エラー（病棟情報取得）:", ex.Message)
            Set_ByotoData = 0

        End Try

    End Function

    Public Function Set_RoomData(ByVal strWData As String) As Integer
        Const WC_SUB_NAME = "Set_RoomData"

        Dim lngST As Integer = 0
        Dim lngED As Integer = 0

        Dim strWSData As String = ""

        Dim LNG_Start As Integer = 0

        Dim lngStart As Integer = 0

        Try

            For lngST = 1 To 200

                strRoomNum(lngST) = ""
                strRoomName(lngST) = ""
                intRoomTeiin(lngST) = 0

            Next

            intRoom_Count = 0

            If strWData.Substring(0, 2) = "00" Then

                LNG_Start = 1

                Do

                    lngST = strWData.IndexOf("<Room_Configuration_child type=", LNG_Start)
                    lngED = strWData.IndexOf("</Room_Configuration_child", lngST + 1)

                    If lngST = -1 Then
                        Exit Do
                    End If

                    strWSData = strWData.Substring(lngST, lngED - lngST)

                    intRoom_Count = intRoom_Count + 1

                    lngStart = strWSData.IndexOf("<Room_Number type=", 0)
                    strRoomNum(intRoom_Count) = Get_XML_Key_Value_StartAdd(strWSData, "Data", lngStart)
                    lngStart = strWSData.IndexOf("<Room_Type type=", lngStart)
                    strRoomName(intRoom_Count) = Get_XML_Key_Value_StartAdd(strWSData, "Name", lngStart)
                    lngStart = strWSData.IndexOf("<Bed_Numbers type=", lngStart)
                    intRoomTeiin(intRoom_Count) = CInt(Get_XML_Key_Value_StartAdd(strWSData, "Data", lngStart))

                    LNG_Start = lngED

                    Application.DoEvents()


                Loop

            End If

            Set_RoomData = intRoom_Count

        Catch ex As Exception

            Set_RoomData = Write_LogData("分割時エラー（病室情報取得）:", ex.Message)
            Set_RoomData = 0

        End Try

    End Function
End Module
