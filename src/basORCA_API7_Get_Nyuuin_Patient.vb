Option Explicit On

Imports System.IO
Imports System.Net
Imports System.Data
Imports System.Windows.Forms
Imports System.Text
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Security.Cryptography

''' <summary>
''' Module-level arrays and the count are shared state. The list functions below fill them, and
''' other code reads them afterwards. The arrays are parallel, so one index means the same patient
''' in every array.
''' </summary>
Module basORCA_API7_Get_Nyuuin_Patient

    ''' <summary>
    ''' Request body for the parameterless list calls, read from the project resources.
    ''' ORCA_API_Get_Nyuin_Patient and ORCA_API_Get_Nyuin_Patient_Cloud post it unchanged.
    ''' </summary>
    Dim strNyuuin_Get_Base As String = My.Resources.Nyuin_Get_Base
    Public strNyuuin_Get_Base3 As String = My.Resources.Nyuin_Get_Base3
    ''' <summary>
    ''' Request template for one patient record. The literal tokens GARROLIO_PTNUM and GARROLIO_DATE
    ''' stand where the patient ID and admission date go, so this text must have them replaced
    ''' before it is posted.
    ''' </summary>
    Public strNyuuin_Patient As String = "<data><private_objects type=""record""><Patient_ID type=""string"">GARROLIO_PTNUM</Patient_ID><Admission_Date type=""string"">GARROLIO_DATE</Admission_Date></private_objects></data>"

    ''' <summary>
    ''' Declared with upper bound 200, so each array has 201 slots (0 to 200). The parsing code
    ''' fills slots from 1 upward and leaves slot 0 untouched.
    ''' </summary>
    Public strNyuin_Ptnum(200) As String
    Public strNyuin_PtName(200) As String
    Public strNyuin_PtKana(200) As String
    Public strNyuin_PtSex(200) As String
    Public strNyuin_PtBirth(200) As String
    Public strNyuin_PtByoto(200) As String
    Public strNyuin_PtRoom(200) As String
    Public strNyuin_PtStart(200) As String
    Public strNyuin_PtEnd(200) As String
    Public strNyuin_PtKaCode(200) As String
    Public strNyuin_PtKaName(200) As String
    Public strNyuin_PtDoctorCode(200) As String
    Public strNyuin_PtDoctorName(200) As String
    Public strNyuin_PtHokenCombi(200) As String
    Public strNyuin_PtHokenNum(200) As String

    ''' <summary>
    ''' Number of records filled by the last Set_ORCA_Nyuin_Patient run. Valid data is in slots 1
    ''' through this value. Set_ORCA_Nyuin_Patient_Tandoku writes slot 1 but does not change this
    ''' count.
    ''' </summary>
    Public intNyuin_PTCount As Integer = 0

    ''' <summary>
    ''' Posts strNyuuin_Get_Base over plain HTTP to the hsfindv3 endpoint and returns a
    ''' status-prefixed string. A failure while sending gives "ERROR1" after a message box. A
    ''' failure while reading gives "ERROR2". With no response object the result is "NG"; otherwise
    ''' it is "OK" or "NG" followed by the full response body.
    ''' </summary>
    Public Function ORCA_API_Get_Nyuin_Patient() As String

        Dim strResult As String = ""
        Dim strResponseString As String = ""

        Dim intReturn As Integer = 0
        Dim strRequest As String = ""

        Dim intResult As Integer = 0
        Dim strWkey As String = ""
        Dim strWResult As String = ""

        Dim objStreamBody As Stream
        Dim objWebResponse As HttpWebResponse = Nothing

        Dim strUrl As String = ""

        Cursor.Current = Cursors.WaitCursor
        Try

            strRequest = strNyuuin_Get_Base

            ' intWebORCA chooses the path layout. A value of 1 adds an extra "/api" segment in
            ' front of the same endpoint path that 0 uses.
            If intWebORCA = 0 Then
                strUrl = "http://" + strORCA_HOST + ":" + strORCA_PORT + "/orca36/hsfindv3"
            ElseIf intWebORCA = 1 Then
                strUrl = "http://" + strORCA_HOST + ":" + strORCA_PORT + "/api/orca36/hsfindv3"
            End If

            ' The body is encoded as UTF-8 before sending, so ContentLength must be the byte
            ' count, not the character count. Multi-byte characters would otherwise make the
            ' declared length too short.
            Dim byteDatas As Byte() = Encoding.UTF8.GetBytes(strRequest)

            Dim objWebRequest As HttpWebRequest = CType(HttpWebRequest.Create(strUrl), HttpWebRequest)
            Dim objStream As Stream
            objWebRequest.Method = "POST"
            objWebRequest.ContentType = strORCA_CONTENT_TYPE
            objWebRequest.ContentLength = byteDatas.Length
            ' The credentials come from the shared user and password settings. HttpWebRequest
            ' supplies them when the server challenges for authentication.
            objWebRequest.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            ''リクエスト用Streamオブジェクト取得
            objStream = objWebRequest.GetRequestStream()

            ''Stremにデータ書き込み
            objStream.Write(byteDatas, 0, byteDatas.Length)

            ''Stream閉じる
            objStream.Close()

            intReturn = Write_LogData("API送信（入院患者一覧取得）:", strUrl)
            ''リクエスト送信とレスポンス取得
            System.Threading.Thread.Sleep(1000)
            ' GetResponse sends the request and blocks until headers arrive. It is preceded by a
            ' one-second pause on the calling thread, so every call takes at least a second.
            objWebResponse = CType(objWebRequest.GetResponse, HttpWebResponse)
            intReturn = Write_LogData("API送信結果（入院患者一覧取得）:", strResult)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return "ERROR1"
        End Try

        Try
            ' Reads the whole body as text, then closes the response to release the connection
            ' before the body is inspected.
            If objWebResponse IsNot Nothing Then         ' 結果があれば
                objStreamBody = objWebResponse.GetResponseStream()
                Dim objStreamReader As New StreamReader(objStreamBody)
                strResponseString = objStreamReader.ReadToEnd()
                objWebResponse.Close()

                strWkey = "<Api_Result type="
                intResult = strResponseString.IndexOf(strWkey)
                ' The offset skips the 17-character key and then 9 more characters. With the
                ' attribute written as type="string">, that is exactly the closing quote, string,
                ' quote and >, so the two characters taken are the start of the result value. For
                ' example, <Api_Result type="string">00</Api_Result> yields "00".
                strWResult = strResponseString.Substring(intResult + strWkey.Length + 9, 2)
                ' Only a result code of "00" counts as success. Any other code still returns the
                ' body, but prefixed with "NG" so callers can read the error details.
                If strWResult = "00" Then
                    strResult = "OK" + strResponseString
                Else
                    strResult = "NG" + strResponseString
                End If

            Else
                strResult = "NG"
            End If

        Catch ex As Exception
            strResult = "ERROR2"
        End Try

        Return strResult

    End Function

    ''' <summary>
    ''' Same flow as ORCA_API_Get_Nyuin_Patient, but the caller supplies the request body in
    ''' strWData. A failure while reading the response is also written to the log before "ERROR2" is
    ''' returned.
    ''' </summary>
    Public Function ORCA_API_Get_Nyuin_Patient3(strWData As String) As String

        Dim strResult As String = ""
        Dim strResponseString As String = ""

        Dim intReturn As Integer = 0
        Dim intResult As Integer = 0
        Dim strWkey As String = ""
        Dim strWResult As String = ""

        Dim objStreamBody As Stream
        Dim objWebResponse As HttpWebResponse = Nothing

        Dim strUrl As String = ""

        Cursor.Current = Cursors.WaitCursor
        Try

            If intWebORCA = 0 Then
                strUrl = "http://" + strORCA_HOST + ":" + strORCA_PORT + "/orca36/hsfindv3"
            ElseIf intWebORCA = 1 Then
                strUrl = "http://" + strORCA_HOST + ":" + strORCA_PORT + "/api/orca36/hsfindv3"
            End If

            ' Whatever text the caller passes is sent as is. This function does no template
            ' substitution or validation.
            Dim byteDatas As Byte() = Encoding.UTF8.GetBytes(strWData)

            Dim objWebRequest As HttpWebRequest = CType(HttpWebRequest.Create(strUrl), HttpWebRequest)
            Dim objStream As Stream
            objWebRequest.Method = "POST"
            objWebRequest.ContentType = strORCA_CONTENT_TYPE
            objWebRequest.ContentLength = byteDatas.Length
            '20200217203242 st ////////////////////////////////////////////////////////

            objWebRequest.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)
            '20200217203242 ed ////////////////////////////////////////////////////////


            'リクエスト用Streamオブジェクト取得
            objStream = objWebRequest.GetRequestStream()

            ''Stremにデータ書き込み
            objStream.Write(byteDatas, 0, byteDatas.Length)

            ''Stream閉じる
            objStream.Close()

            intReturn = Write_LogData("API送信（入院患者一覧取得）:", strUrl)

            ''リクエスト送信とレスポンス取得
            System.Threading.Thread.Sleep(1000)
            objWebResponse = CType(objWebRequest.GetResponse, HttpWebResponse)
            intReturn = Write_LogData("API送信結果（入院患者一覧取得）:", strResult)


        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return "ERROR1"
        End Try

        Try
            If objWebResponse IsNot Nothing Then         ' 結果があれば
                objStreamBody = objWebResponse.GetResponseStream()
                Dim objStreamReader As New StreamReader(objStreamBody)
                strResponseString = objStreamReader.ReadToEnd()
                objWebResponse.Close()

                strWkey = "<Api_Result type="
                intResult = strResponseString.IndexOf(strWkey)
                strWResult = strResponseString.Substring(intResult + strWkey.Length + 9, 2)
                If strWResult = "00" Then
                    strResult = "OK" + strResponseString
                Else
                    strResult = "NG" + strResponseString
                End If

            Else
                strResult = "NG"
            End If

        Catch ex As Exception
            strResult = "ERROR2"
            intReturn = Write_LogData("エラーAPI送信結果（入院患者一覧取得）:", ex.Message)
        End Try

        Return strResult

    End Function

    ''' <summary>
    ''' HTTPS variant of the parameterless list call. It presents a client certificate loaded from
    ''' strP12FileName and sends the same strNyuuin_Get_Base body. A failure while sending is only
    ''' logged and returns "ERROR" without a message box, which differs from the plain-HTTP
    ''' version's "ERROR1".
    ''' </summary>
    Public Function ORCA_API_Get_Nyuin_Patient_Cloud() As String

        Dim strResult As String = ""
        Dim strResponseString As String = ""

        Dim intReturn As Integer = 0
        Dim strWData As String = ""

        Dim objStreamBody As Stream
        Dim objWebResponse As HttpWebResponse = Nothing

        Dim intResult As Integer = 0
        Dim strWkey As String = ""
        Dim strWResult As String = ""

        Dim strUrl As String = ""

        Cursor.Current = Cursors.WaitCursor
        Try

            strWData = strNyuuin_Get_Base

            '20210904165427 st ////////////////////////////////////////////

            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 Or SecurityProtocolType.Tls11

            ' ServicePointManager settings are process-wide, so the protocol list and the
            ' validation callback also apply to every later HTTPS request in the application, not
            ' only this one.
            ServicePointManager.ServerCertificateValidationCallback = AddressOf OnRemoteCertificateValidationCallback

            '20210904165427 ed ////////////////////////////////////////////


            If intWebORCA = 0 Then
                strUrl = "https://" + strORCA_HOST + ":" + strORCA_PORT + "/orca36/hsfindv3"
            ElseIf intWebORCA = 1 Then
                strUrl = "https://" + strORCA_HOST + ":" + strORCA_PORT + "/api/orca36/hsfindv3"
            End If

            Dim byteDatas As Byte() = Encoding.UTF8.GetBytes(strWData)
            Dim objWebRequest As HttpWebRequest = CType(HttpWebRequest.Create(strUrl), HttpWebRequest)
            Dim objStream As Stream = Nothing

            objWebRequest.Method = "POST"

            '20210904165527 st ////////////////////////////////////////////

            Dim strAPI_Cert As New X509Certificate2


            ' The PKCS#12 file is read and decoded again on every call using strP12Password.
            ' MachineKeySet stores the private key in the machine key store and PersistKeySet
            ' keeps it there after the certificate object is released. A missing file or wrong
            ' password throws here and ends in the "ERROR" return.
            strAPI_Cert = New X509Certificate2(ReadFileAsBytes(strP12FileName), strP12Password, X509KeyStorageFlags.MachineKeySet Or X509KeyStorageFlags.PersistKeySet)


            ' The certificate has to be attached before GetRequestStream opens the connection,
            ' because it is offered during the TLS handshake.
            objWebRequest.ClientCertificates.Add(strAPI_Cert)

            '20210904165527 ed ////////////////////////////////////////////


            objWebRequest.ContentType = strORCA_CONTENT_TYPE
            objWebRequest.ContentLength = byteDatas.Length
            '20200312152721 st ////////////////////////////////////////////////////////
            'CLOUDで接続するように変更

            objWebRequest.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)
            '20200312152721 ed ////////////////////////////////////////////////////////

            intReturn = Write_LogData("API送信結果（入院患者一覧取得）:", strUrl)
            ''リクエスト用Streamオブジェクト取得
            objStream = objWebRequest.GetRequestStream()
            ''Stremにデータ書き込み
            objStream.Write(byteDatas, 0, byteDatas.Length)

            ''Stream閉じる
            objStream.Close()

            ''リクエスト送信とレスポンス取得
            System.Threading.Thread.Sleep(1000)
            objWebResponse = CType(objWebRequest.GetResponse, HttpWebResponse)

            intReturn = Write_LogData("API送信結果（入院患者一覧取得）:", strResult)

        Catch ex As Exception

            strResult = "ERROR"


            intReturn = Write_LogData("API送信結果（入院患者一覧取得）:エラー発生  ", ex.Message)

            Return strResult
        End Try


        Try
            If objWebResponse IsNot Nothing Then         ' 結果があれば
                objStreamBody = objWebResponse.GetResponseStream()
                Dim objStreamReader As New StreamReader(objStreamBody)
                strResponseString = objStreamReader.ReadToEnd()
                objWebResponse.Close()

                strWkey = "<Api_Result type="
                intResult = strResponseString.IndexOf(strWkey)
                strWResult = strResponseString.Substring(intResult + strWkey.Length + 9, 2)
                If strWResult = "00" Then
                    strResult = "OK" + strResponseString
                Else
                    strResult = "NG" + strResponseString
                End If

            Else
                strResult = "NG"
            End If
        Catch ex As Exception
            strResult = "ERROR2"

        End Try

        Return strResult

    End Function

    ''' <summary>
    ''' Caller-supplied-body version of the HTTPS list call. It sets up protocols, the callback, the
    ''' client certificate and credentials exactly as ORCA_API_Get_Nyuin_Patient_Cloud does, and it
    ''' also logs failures while reading the response.
    ''' </summary>
    Public Function ORCA_API_Get_Nyuin_Patient_Cloud3(strWData As String) As String

        Dim strResult As String = ""
        Dim strResponseString As String = ""

        Dim intReturn As Integer = 0

        Dim objStreamBody As Stream
        Dim objWebResponse As HttpWebResponse = Nothing

        Dim intResult As Integer = 0
        Dim strWkey As String = ""
        Dim strWResult As String = ""

        Dim strUrl As String = ""

        Cursor.Current = Cursors.WaitCursor
        Try

            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 Or SecurityProtocolType.Tls11

            ServicePointManager.ServerCertificateValidationCallback = AddressOf OnRemoteCertificateValidationCallback

            If intWebORCA = 0 Then
                strUrl = "https://" + strORCA_HOST + ":" + strORCA_PORT + "/orca36/hsfindv3"
            ElseIf intWebORCA = 1 Then
                strUrl = "https://" + strORCA_HOST + ":" + strORCA_PORT + "/api/orca36/hsfindv3"
            End If

            Dim byteDatas As Byte() = Encoding.UTF8.GetBytes(strWData)
            Dim objWebRequest As HttpWebRequest = CType(HttpWebRequest.Create(strUrl), HttpWebRequest)
            Dim objStream As Stream = Nothing

            objWebRequest.Method = "POST"


            Dim strAPI_Cert As New X509Certificate2


            strAPI_Cert = New X509Certificate2(ReadFileAsBytes(strP12FileName), strP12Password, X509KeyStorageFlags.MachineKeySet Or X509KeyStorageFlags.PersistKeySet)


            objWebRequest.ClientCertificates.Add(strAPI_Cert)

            objWebRequest.ContentType = strORCA_CONTENT_TYPE
            objWebRequest.ContentLength = byteDatas.Length
            '20200312152721 st ////////////////////////////////////////////////////////
            'CLOUDで接続するように変更

            objWebRequest.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)
            '20200312152721 ed ////////////////////////////////////////////////////////

            intReturn = Write_LogData("API送信結果（入院患者一覧取得）:", strUrl)
            ''リクエスト用Streamオブジェクト取得
            objStream = objWebRequest.GetRequestStream()
            ''Stremにデータ書き込み
            objStream.Write(byteDatas, 0, byteDatas.Length)

            ''Stream閉じる
            objStream.Close()

            ''リクエスト送信とレスポンス取得
            System.Threading.Thread.Sleep(1000)
            objWebResponse = CType(objWebRequest.GetResponse, HttpWebResponse)

            intReturn = Write_LogData("API送信結果（入院患者一覧取得）:", strResult)

        Catch ex As Exception

            strResult = "ERROR"


            intReturn = Write_LogData("API送信結果（入院患者一覧取得）:エラー発生  ", ex.Message)

            Return strResult
        End Try


        Try
            If objWebResponse IsNot Nothing Then         ' 結果があれば
                objStreamBody = objWebResponse.GetResponseStream()
                Dim objStreamReader As New StreamReader(objStreamBody)
                strResponseString = objStreamReader.ReadToEnd()
                objWebResponse.Close()

                strWkey = "<Api_Result type="
                intResult = strResponseString.IndexOf(strWkey)
                strWResult = strResponseString.Substring(intResult + strWkey.Length + 9, 2)
                If strWResult = "00" Then
                    strResult = "OK" + strResponseString
                Else
                    strResult = "NG" + strResponseString
                End If

            Else
                strResult = "NG"
            End If
        Catch ex As Exception
            strResult = "ERROR2"

            intReturn = Write_LogData("API送信結果（入院患者一覧取得）:エラー発生  ", ex.Message)
        End Try

        Return strResult

    End Function

    ''' <summary>
    ''' Dispatcher for the list query. It picks the HTTPS or plain-HTTP sender based on strWURL.
    ''' When the result starts with "OK", it parses the result into the shared arrays. The raw
    ''' result string is returned either way, so callers can check its prefix as well.
    ''' </summary>
    Public Function ORCA_API_Get_Nyuin_Patient_Select3(strWURL As String, strWData As String) As String

        Dim strResult As String = ""

        Dim intReturn As Integer = 0

        Try
            ' An exact, case-sensitive match against three fixed host names selects the
            ' certificate-based HTTPS path. Any other value, including a host with a port or
            ' different casing, goes over plain HTTP.
            If strWURL = "ap-proxy.orca-ng.org" OrElse strWURL = "weborca.cloud.orcamo.jp" OrElse strWURL = "demo-weborca.cloud.orcamo.jp" Then
                strResult = ORCA_API_Get_Nyuin_Patient_Cloud3(strWData)
            Else
                strResult = ORCA_API_Get_Nyuin_Patient3(strWData)
            End If

            ' Results such as "NG", "ERROR", "ERROR1" and "ERROR2" leave the shared arrays as they
            ' were. A result shorter than two characters throws, and the exception is logged
            ' below.
            If strResult.Substring(0, 2) = "OK" Then
                intReturn = Set_ORCA_Nyuin_Patient(strResult)
            End If
        Catch ex As Exception
            intReturn = Write_LogData("API送信エラー（入院患者一覧取得）:", ex.Message)
        End Try

        Return strResult

    End Function

    ''' <summary>
    ''' Single-patient query against the hsptinfv2 endpoint over plain HTTP, using the caller's
    ''' body. It returns the same status-prefixed strings as the list senders.
    ''' </summary>
    Public Function ORCA_API_Get_Nyuin_Patient_Tandoku(strWData As String) As String

        Dim strResult As String = ""
        Dim strResponseString As String = ""

        Dim intReturn As Integer = 0
        Dim intResult As Integer = 0
        Dim strWkey As String = ""
        Dim strWResult As String = ""

        Dim objStreamBody As Stream
        Dim objWebResponse As HttpWebResponse = Nothing

        Dim strUrl As String = ""
        Cursor.Current = Cursors.WaitCursor
        Try

            ' This uses a different endpoint from the list functions (hsptinfv2 instead of
            ' hsfindv3) but the same intWebORCA rule: a value of 1 adds the extra "/api" prefix.
            If intWebORCA = 0 Then
                strUrl = "http://" + strORCA_HOST + ":" + strORCA_PORT + "/api01rv2/hsptinfv2"
            ElseIf intWebORCA = 1 Then
                strUrl = "http://" + strORCA_HOST + ":" + strORCA_PORT + "/api/api01rv2/hsptinfv2"
            End If

            Dim byteDatas As Byte() = Encoding.UTF8.GetBytes(strWData)

            Dim objWebRequest As HttpWebRequest = CType(HttpWebRequest.Create(strUrl), HttpWebRequest)
            Dim objStream As Stream
            objWebRequest.Method = "POST"
            objWebRequest.ContentType = strORCA_CONTENT_TYPE
            objWebRequest.ContentLength = byteDatas.Length
            '20200217203242 st ////////////////////////////////////////////////////////

            objWebRequest.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)
            '20200217203242 ed ////////////////////////////////////////////////////////


            ''リクエスト用Streamオブジェクト取得
            objStream = objWebRequest.GetRequestStream()

            ''Stremにデータ書き込み
            objStream.Write(byteDatas, 0, byteDatas.Length)

            ''Stream閉じる
            objStream.Close()

            intReturn = Write_LogData("API送信（入院患者単独取得）:", strUrl)

            ''リクエスト送信とレスポンス取得
            System.Threading.Thread.Sleep(1000)
            objWebResponse = CType(objWebRequest.GetResponse, HttpWebResponse)
            intReturn = Write_LogData("API送信結果（入院患者単独取得）:", strResult)


        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return "ERROR1"
        End Try

        Try
            If objWebResponse IsNot Nothing Then         ' 結果があれば
                objStreamBody = objWebResponse.GetResponseStream()
                Dim objStreamReader As New StreamReader(objStreamBody)
                strResponseString = objStreamReader.ReadToEnd()
                objWebResponse.Close()

                strWkey = "<Api_Result type="
                intResult = strResponseString.IndexOf(strWkey)
                strWResult = strResponseString.Substring(intResult + strWkey.Length + 9, 2)
                If strWResult = "00" Then
                    strResult = "OK" + strResponseString
                Else
                    strResult = "NG" + strResponseString
                End If

            Else
                strResult = "NG"
            End If

        Catch ex As Exception
            strResult = "ERROR2"
            intReturn = Write_LogData("エラーAPI送信結果（入院患者単独取得）:", ex.Message)
        End Try

        Return strResult

    End Function

    ''' <summary>
    ''' HTTPS and client-certificate version of the single-patient query. On a failure while
    ''' sending, it logs and returns "ERROR", matching the other HTTPS senders.
    ''' </summary>
    Public Function ORCA_API_Get_Nyuin_Patient_Tandoku_Cloud(strWData As String) As String

        Dim strResult As String = ""
        Dim strResponseString As String = ""

        Dim intReturn As Integer = 0
        Dim objStreamBody As Stream
        Dim objWebResponse As HttpWebResponse = Nothing

        Dim intResult As Integer = 0
        Dim strWkey As String = ""
        Dim strWResult As String = ""

        Dim strUrl As String = ""

        Cursor.Current = Cursors.WaitCursor
        Try


            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 Or SecurityProtocolType.Tls11

            ServicePointManager.ServerCertificateValidationCallback = AddressOf OnRemoteCertificateValidationCallback

            If intWebORCA = 0 Then
                strUrl = "https://" + strORCA_HOST + ":" + strORCA_PORT + "/api01rv2/hsptinfv2"
            ElseIf intWebORCA = 1 Then
                strUrl = "https://" + strORCA_HOST + ":" + strORCA_PORT + "/api/api01rv2/hsptinfv2"
            End If

            Dim byteDatas As Byte() = Encoding.UTF8.GetBytes(strWData)
            Dim objWebRequest As HttpWebRequest = CType(HttpWebRequest.Create(strUrl), HttpWebRequest)
            Dim objStream As Stream = Nothing

            objWebRequest.Method = "POST"

            '20210904165527 st ////////////////////////////////////////////

            Dim strAPI_Cert As New X509Certificate2


            strAPI_Cert = New X509Certificate2(ReadFileAsBytes(strP12FileName), strP12Password, X509KeyStorageFlags.MachineKeySet Or X509KeyStorageFlags.PersistKeySet)


            objWebRequest.ClientCertificates.Add(strAPI_Cert)

            '20210904165527 ed ////////////////////////////////////////////


            objWebRequest.ContentType = strORCA_CONTENT_TYPE
            objWebRequest.ContentLength = byteDatas.Length

            '20200312152606 st ////////////////////////////////////////////////////////
            'CLOUDで接続するように変更

            objWebRequest.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)
            '20200312152606 ed ////////////////////////////////////////////////////////

            intReturn = Write_LogData("API送信結果（入院患者単独取得）:", strUrl)

            ''リクエスト用Streamオブジェクト取得
            objStream = objWebRequest.GetRequestStream()
            ''Stremにデータ書き込み
            objStream.Write(byteDatas, 0, byteDatas.Length)

            ''Stream閉じる
            objStream.Close()

            ''リクエスト送信とレスポンス取得
            System.Threading.Thread.Sleep(1000)
            objWebResponse = CType(objWebRequest.GetResponse, HttpWebResponse)
            intReturn = Write_LogData("API送信結果（入院患者単独取得）:", strResult)


        Catch ex As Exception
            strResult = "ERROR"
            intReturn = Write_LogData("API送信結果（入院患者単独取得）:エラー発生  ", ex.Message)
            Return strResult
        End Try

        Try
            If objWebResponse IsNot Nothing Then         ' 結果があれば
                objStreamBody = objWebResponse.GetResponseStream()
                Dim objStreamReader As New StreamReader(objStreamBody)
                strResponseString = objStreamReader.ReadToEnd()
                objWebResponse.Close()
                strWkey = "<Api_Result type="
                intResult = strResponseString.IndexOf(strWkey)
                strWResult = strResponseString.Substring(intResult + strWkey.Length + 9, 2)
                If strWResult = "00" Then
                    strResult = "OK" + strResponseString
                Else
                    strResult = "NG" + strResponseString
                End If
            Else
                strResult = "NG"
            End If
        Catch ex As Exception
            strResult = "ERROR2"
        End Try

        Return strResult

    End Function

    ''' <summary>
    ''' Dispatcher for the single-patient query. It uses the same host match as
    ''' ORCA_API_Get_Nyuin_Patient_Select3. On an "OK" result it calls
    ''' Set_ORCA_Nyuin_Patient_Tandoku, which fills only slot 1 of the shared arrays.
    ''' </summary>
    Public Function ORCA_API_Get_Nyuin_Patient_Tandoku_Select(strWURL As String, strWData As String) As String

        Dim strResult As String = ""

        Dim intReturn As Integer = 0

        Try
            If strWURL = "ap-proxy.orca-ng.org" OrElse strWURL = "weborca.cloud.orcamo.jp" OrElse strWURL = "demo-weborca.cloud.orcamo.jp" Then
                strResult = ORCA_API_Get_Nyuin_Patient_Tandoku_Cloud(strWData)
            Else
                strResult = ORCA_API_Get_Nyuin_Patient_Tandoku(strWData)
            End If

            ' The prefix check here works the same way as in the list dispatcher. The "OK" marker
            ' stays at the front of the string passed on, and the parser ignores it because it
            ' searches for tag names.
            If strResult.Substring(0, 2) = "OK" Then
                intReturn = Set_ORCA_Nyuin_Patient_Tandoku(strResult)
            End If
        Catch ex As Exception
            intReturn = Write_LogData("API送信エラー（入院患者単独取得）:", ex.Message)
        End Try

        Return strResult

    End Function

    ''' <summary>
    ''' Splits a list response into records and loads them into the parallel arrays starting at slot
    ''' 1. It returns the record count, or 0 if an exception occurs, and writes the count to the
    ''' log. All slots are cleared first, so records from an earlier, longer response cannot remain.
    ''' </summary>
    Public Function Set_ORCA_Nyuin_Patient(strWData As String) As Integer


        Dim intReturn As Integer = 0
        Dim intResult As Integer = 0
        Dim intStart As Integer = 0
        Dim intEndResult As Integer = 0

        Dim strSource As String = ""
        Dim intLogReturn As Integer = 0


        Try

            ' Clearing covers slots 1 to 200 in all fifteen arrays, so any slot beyond the new
            ' count reads as an empty string.
            For intWork = 1 To 200
                strNyuin_Ptnum(intWork) = ""
                strNyuin_PtName(intWork) = ""
                strNyuin_PtKana(intWork) = ""
                strNyuin_PtSex(intWork) = ""
                strNyuin_PtBirth(intWork) = ""
                strNyuin_PtByoto(intWork) = ""
                strNyuin_PtRoom(intWork) = ""
                strNyuin_PtStart(intWork) = ""
                strNyuin_PtEnd(intWork) = ""
                strNyuin_PtKaCode(intWork) = ""
                strNyuin_PtKaName(intWork) = ""
                strNyuin_PtDoctorCode(intWork) = ""
                strNyuin_PtDoctorName(intWork) = ""
                strNyuin_PtHokenCombi(intWork) = ""
                strNyuin_PtHokenNum(intWork) = ""

            Next intWork

            intNyuin_PTCount = 0
            ' The search starts at character 1, not 0. Any leading text, such as the two-character
            ' "OK" prefix added by the senders, is skipped. No record tag can start at position 0
            ' in that case anyway.
            intStart = 1

            Do
                ' Each pass looks for the next record's opening tag. The closing tag is searched
                ' from one character past it, so a record's end is always found after its own
                ' start.
                intResult = strWData.IndexOf("<Result_child type=", intStart)
                intEndResult = strWData.IndexOf("</Result_child", intResult + 1)

                ' The loop ends as soon as no further opening tag exists. A response with no
                ' records therefore leaves the count at 0.
                If intResult = -1 Then
                    Exit Do
                End If

                ' The block runs from the opening tag up to, but not including, the closing tag.
                ' For example, an opening at 120 and a closing at 900 give 780 characters. Keeping
                ' each lookup inside one block stops field values from being taken from a
                ' neighbouring record.
                strSource = strWData.Substring(intResult, intEndResult - intResult)

                intNyuin_PTCount = intNyuin_PTCount + 1

                ' Each field is read from the record block by tag name with Get_XML_Key_Value. The
                ' same counter value is used for all fifteen arrays, so they stay aligned by
                ' index.
                strNyuin_Ptnum(intNyuin_PTCount) = Get_XML_Key_Value(strSource, "Patient_ID")
                strNyuin_PtName(intNyuin_PTCount) = Get_XML_Key_Value(strSource, "WholeName")
                strNyuin_PtKana(intNyuin_PTCount) = Get_XML_Key_Value(strSource, "WholeName_inKana")
                strNyuin_PtSex(intNyuin_PTCount) = Get_XML_Key_Value(strSource, "Sex")
                strNyuin_PtBirth(intNyuin_PTCount) = Get_XML_Key_Value(strSource, "Birth_Date")
                strNyuin_PtByoto(intNyuin_PTCount) = Get_XML_Key_Value(strSource, "Ward_Number")
                strNyuin_PtRoom(intNyuin_PTCount) = Get_XML_Key_Value(strSource, "Room_Number")
                strNyuin_PtStart(intNyuin_PTCount) = Get_XML_Key_Value(strSource, "Admission_Date")
                strNyuin_PtEnd(intNyuin_PTCount) = Get_XML_Key_Value(strSource, "Discharge_Date")
                strNyuin_PtKaCode(intNyuin_PTCount) = Get_XML_Key_Value(strSource, "Department_Code")
                strNyuin_PtKaName(intNyuin_PTCount) = Get_XML_Key_Value(strSource, "Department_Name")
                strNyuin_PtDoctorCode(intNyuin_PTCount) = Get_XML_Key_Value(strSource, "Physician_Code")
                strNyuin_PtDoctorName(intNyuin_PTCount) = Get_XML_Key_Value(strSource, "Physician_WholeName")
                strNyuin_PtHokenCombi(intNyuin_PTCount) = Get_XML_Key_Value(strSource, "Insurance_Combination_Number")
                strNyuin_PtHokenNum(intNyuin_PTCount) = Get_XML_Key_Value(strSource, "InsuranceProvider_Number")

                ' The next search resumes at the closing tag just found. That position cannot
                ' match the opening tag text, so the scan moves forward and each record is read
                ' once.
                intStart = intEndResult
                ' DoEvents lets the window process pending messages during a long response. Event
                ' handlers can run in the middle of this loop while the shared arrays are only
                ' partly filled.
                Application.DoEvents()
            Loop

            intReturn = intNyuin_PTCount

            intLogReturn = Write_LogData("API送信結果（入院患者一覧分割） ", "入院患者取得件数=" + intNyuin_PTCount.ToString)

        Catch ex As Exception
            intLogReturn = Write_LogData("API送信結果（入院患者一覧分割）:エラー発生  ", ex.Message)
        End Try

        Return intReturn

    End Function

    ''' <summary>
    ''' Loads a single-patient response into slot 1 of five of the arrays: ID, name, kana, sex and
    ''' birth date. The other arrays and intNyuin_PTCount are left as they were.
    ''' </summary>
    Public Function Set_ORCA_Nyuin_Patient_Tandoku(strWData As String) As Integer

        Dim intReturn As Integer = 0

        Try
            ' The five slots are emptied first so that a value from an earlier patient is not left
            ' if the lookup fails part way. Any exception is swallowed silently.
            strNyuin_Ptnum(1) = ""
            strNyuin_PtName(1) = ""
            strNyuin_PtKana(1) = ""
            strNyuin_PtSex(1) = ""
            strNyuin_PtBirth(1) = ""

            strNyuin_Ptnum(1) = Get_XML_Key_Value(strWData, "Patient_ID")
            strNyuin_PtName(1) = Get_XML_Key_Value(strWData, "WholeName")
            strNyuin_PtKana(1) = Get_XML_Key_Value(strWData, "WholeName_inKana")
            strNyuin_PtSex(1) = Get_XML_Key_Value(strWData, "Sex")
            strNyuin_PtBirth(1) = Get_XML_Key_Value(strWData, "Birth_Date")
        Catch ex As Exception

        End Try

        ' The return value is always 0 whatever the response contained. Callers must read slot 1
        ' to see what was loaded.
        Return intReturn

    End Function

End Module
