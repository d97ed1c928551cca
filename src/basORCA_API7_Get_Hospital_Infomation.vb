Imports System.Net
Imports System.Text
Imports System.IO

Module basORCA_API7_Get_Hospital_Infomation

    ''' <summary>
    ''' Only Set_ORCA_HospitalData fills these hospital fields. The two institution fetch functions
    ''' blank address, name, both doctor fields, phone and fax before they check the status. Code,
    ''' prefecture code and zip keep their old values until a successful parse clears and refills
    ''' them.
    ''' </summary>
    Public strHospitalCode As String = ""
    Public strHospitalKenCode As String = ""
    Public strHospitalZip As String = ""
    Public strHospitalAddress As String = ""
    Public strHospitalName As String = ""
    Public strHospitalDoctor1 As String = ""
    Public strHospitalDoctor2 As String = ""
    Public strHospitalTel As String = ""
    Public strHospitalFax As String = ""

    ''' <summary>
    ''' Request body template, read from the project resources when the module is initialised. Each
    ''' request function copies it and applies Replace, which returns new strings, so the template
    ''' stays unchanged between calls.
    ''' </summary>
    Private strHospital_Base As String = My.Resources.Hospital_Infomation_Get_Base
    ''' <summary>
    ''' The department tables are parallel arrays that share one index: entry n of code, name and
    ''' receipt code describe the same department. An upper bound of 100 gives indexes 0 to 100, but
    ''' only 1 to intHospital_KaCount are used.
    ''' </summary>
    Public strHospital_Kacode(100) As String
    Public strHospital_KaName(100) As String
    Public strHospital_ReceiptKacode(100) As String
    ''' <summary>
    ''' Number of valid department entries. Set_ORCA_HospitalKaData resets it to 0 before parsing,
    ''' and it is the upper limit of the lookup loop in Get_ORCA_KaName_From_Code.
    ''' </summary>
    Public intHospital_KaCount As Integer = 0

    ''' <summary>
    ''' The doctor tables are parallel arrays indexed 1 to intHospital_DoctorCount. Unlike the
    ''' department arrays they can grow past 100, because Set_ORCA_HospitalDoctorData extends them
    ''' with ReDim Preserve.
    ''' </summary>
    Public strHospital_Doctorcode(100) As String
    Public strHospital_DoctorName(100) As String
    ''' <summary>
    ''' ORCA_API_Get_Hospital_Doctor_Data resets this to 0, not the parser. Calling
    ''' Set_ORCA_HospitalDoctorData on its own therefore appends after whatever the tables already
    ''' hold.
    ''' </summary>
    Public intHospital_DoctorCount As Integer = 0

    Public Function Get_ORCA_KaName_From_Code(ByVal strWCode As String) As String

        ' Linear search of the department table for the first entry whose code equals strWCode
        ' exactly. It returns that entry's name, or an empty string when nothing matches or no
        ' departments are loaded, since a count of 0 makes the loop run zero times.
        Dim strWKaName As String = ""
        Dim intWICnt As Integer = 0

        For intWICnt = 1 To intHospital_KaCount
            If strHospital_Kacode(intWICnt) = strWCode Then
                strWKaName = strHospital_KaName(intWICnt)
                Exit For
            End If
        Next

        Return strWKaName

    End Function

    '職員情報（医師）取得API呼出
    Public Function ORCA_API_Get_Hospital_Doctor() As String

        ' Sends the doctor list request over plain HTTP and returns the raw response body. The
        ' other possible results are markers: "ERROR1" when building or sending fails, "NG" when
        ' there is no response object, and "ERROR2" when reading the body fails. Callers must tell
        ' these apart from XML.
        Dim strWResult As String = ""
        Dim intLogResult As Integer = 0
        Dim strWAPIData As String = ""


        ' レスポンスデータ
        Dim httpWebRes As HttpWebResponse = Nothing

        ' 通信用URL
        Dim strWAPPURL As String = ""
        Dim objEncoding As Encoding

        ' Shows the wait cursor while the request blocks the calling thread.
        Cursor.Current = Cursors.WaitCursor

        Try

            strWAPIData = strHospital_Base

            ' Makes the template a doctor request by replacing every "04" with "02". This runs
            ' before the date is inserted, so digits in today's date are never rewritten. The same
            ' class value is sent in the URL query.
            strWAPIData = strWAPIData.Replace("04", "02")
            strWAPIData = strWAPIData.Replace("WAKO_DATE", Date.Today.ToString("yyyy-MM-dd"))

            ' intWebORCA chooses the URL path: 0 gives the path without the "/api" prefix and 1
            ' adds it. Any other value leaves the URL empty, WebRequest.Create throws, and the
            ' Catch returns "ERROR1".
            If basORCA_API7.intWebORCA = 0 Then
                strWAPPURL = "http://" + basORCA_API7.strORCA_HOST + ":" + strORCA_PORT + "/api01rv2/system01lstv2?class=02"
            ElseIf basORCA_API7.intWebORCA = 1 Then
                strWAPPURL = "http://" + basORCA_API7.strORCA_HOST + ":" + strORCA_PORT + "/api/api01rv2/system01lstv2?class=02"
            End If


            objEncoding = System.Text.Encoding.UTF8

            ' バイト配列に変換
            Dim postDataBytes() As Byte = objEncoding.GetBytes(strWAPIData)

            ' リクエスト作成
            Dim httpWebReq As HttpWebRequest = WebRequest.Create(strWAPPURL)

            httpWebReq.Method = "POST"
            httpWebReq.ContentType = strORCA_CONTENT_TYPE
            ' ContentLength must be the byte count after UTF-8 encoding, not the character count,
            ' and it must be set before GetRequestStream is called. Japanese text takes several
            ' bytes per character, so the two counts differ.
            httpWebReq.ContentLength = postDataBytes.Length

            httpWebReq.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            ' リクエストのストリームに書き込む
            Dim reqStream As Stream = httpWebReq.GetRequestStream()
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            ' Closing the request stream completes the body so that GetResponse can send it and
            ' wait for the reply.
            reqStream.Close()

            intLogResult = basLogWrite7.Write_LogData("API送信（医師取得）:", strWAPPURL)

            ' Pauses the calling thread for one second after the body is written and before the
            ' response is requested.
            System.Threading.Thread.Sleep(1000)

            ' GetResponse throws for HTTP error statuses as well as network failures, so those
            ' cases end in the Catch below and not in the "NG" branch.
            httpWebRes = CType(httpWebReq.GetResponse(), HttpWebResponse)

            intLogResult = basLogWrite7.Write_LogData("API送信結果（医師取得）:", strWResult)

        Catch ex As Exception
            ' A request failure shows the exception text in a dialog and returns early, so the
            ' second Try runs only after a response was obtained.
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return "ERROR1"
        End Try

        Try
            If Not httpWebRes Is Nothing Then

                Dim resStream As Stream = httpWebRes.GetResponseStream()
                Dim sr As New StreamReader(resStream)
                ' Reads the whole body with StreamReader's default UTF-8 decoding. Closing the
                ' response releases the connection.
                strWResult = sr.ReadToEnd()
                httpWebRes.Close()

            Else
                strWResult = "NG"
            End If

        Catch ex As Exception
            strWResult = "ERROR2"
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return strWResult

    End Function

    '職員情報（医師）取得API呼出
    Public Function ORCA_API_Get_Hospital_Doctor_Cloud() As String

        ' HTTPS version of the doctor request for the listed hosts: the same body and class, plus
        ' TLS settings and a client certificate. Unlike the plain version, a request failure
        ' returns "ERROR" without a dialog.
        Dim strWResult As String = ""
        Dim intLogResult As Integer = 0
        Dim strWAPIData As String = ""

        ' レスポンスデータ
        Dim httpWebRes As HttpWebResponse = Nothing

        ' 通信用URL
        Dim strWAPPURL As String = ""
        Dim objEncoding As Encoding
        Dim strWResult2 As String = ""

        Cursor.Current = Cursors.WaitCursor

        Try

            strWAPIData = strHospital_Base

            strWAPIData = strWAPIData.Replace("04", "02")
            strWAPIData = strWAPIData.Replace("WAKO_DATE", Date.Today.ToString("yyyy-MM-dd"))

            ' .NET Framework 4.7で規定是正されるバージョンへの対応
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12
            ' Both assignments change process-wide ServicePointManager settings. Every later
            ' HttpWebRequest in the program, not only this one, uses TLS 1.1 or 1.2 and the
            ' basSSL7 validation callback.
            Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf basSSL7.OnRemoteCertificateValidationCallback

            ' Here every nonzero intWebORCA value takes the "/api" path, whereas the plain HTTP
            ' functions accept only 0 or 1.
            If basORCA_API7.intWebORCA = 0 Then
                strWAPPURL = "https://" + basORCA_API7.strORCA_HOST + ":" + strORCA_PORT + "/api01rv2/system01lstv2?class=02"
            Else
                strWAPPURL = "https://" + basORCA_API7.strORCA_HOST + ":" + strORCA_PORT + "/api/api01rv2/system01lstv2?class=02"
            End If

            objEncoding = System.Text.Encoding.UTF8
            '' バイト配列に変換　UTF8文字列をバイトデータに変換して返す
            Dim postDataBytes() As Byte = objEncoding.GetBytes(strWAPIData)

            ' リクエスト作成　Create(Uri)ー＞初期化した HttpWebRequest インスタンスを返す
            Dim httpWebReq As HttpWebRequest = WebRequest.Create(strWAPPURL)

            httpWebReq.Method = "POST"

            Dim X509Cert2 As New System.Security.Cryptography.X509Certificates.X509Certificate2
            Dim bCert() As Byte
            '公開鍵認証開始
            bCert = basNetKyoutu7.ReadFileAsBytes(strP12FileName)
            ' Loads the PKCS#12 file named by strP12FileName with its password. MachineKeySet puts
            ' the private key in the machine key store instead of the user profile, and
            ' PersistKeySet keeps it there afterwards. An unreadable file or a wrong password
            ' throws, and the Catch returns "ERROR".
            X509Cert2 = New System.Security.Cryptography.X509Certificates.X509Certificate2(bCert, strP12Password, System.Security.Cryptography.X509Certificates.X509KeyStorageFlags.MachineKeySet Or System.Security.Cryptography.X509Certificates.X509KeyStorageFlags.PersistKeySet)
            httpWebReq.ClientCertificates.Add(X509Cert2)
            httpWebReq.ContentType = strORCA_CONTENT_TYPE
            httpWebReq.ContentLength = postDataBytes.Length
            httpWebReq.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            intLogResult = basLogWrite7.Write_LogData("API送信結果（医師取得）:", strWAPPURL)

            ' リクエストのストリームに書き込む
            Dim reqStream As Stream = httpWebReq.GetRequestStream()
            'バイト列書込
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            System.Threading.Thread.Sleep(1000)

            httpWebRes = CType(httpWebReq.GetResponse(), HttpWebResponse)

            intLogResult = basLogWrite7.Write_LogData("API送信結果（医師取得）:", strWResult)

        Catch ex As Exception
            strWResult = "ERROR"
            Return strWResult
        End Try

        Try
            strWResult2 = ""
            If Not httpWebRes Is Nothing Then

                Dim resStream As Stream = httpWebRes.GetResponseStream()
                Dim sr As New StreamReader(resStream)
                'XMLデータ取得
                strWResult = sr.ReadToEnd()
                httpWebRes.Close()

            Else
                strWResult = "NG"
            End If

            ' Logs the full response body, or "NG", so the received XML can be inspected
            ' afterwards.
            intLogResult = basLogWrite7.Write_LogData("医師情報取得結果:", strWResult)

        Catch ex As Exception
            strWResult = "ERROR2"
            intLogResult = basLogWrite7.Write_LogData("医師情報取得エラー:", ex.Message)
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return strWResult

    End Function

    '職員情報（医師）取得API呼出
    Public Function ORCA_API_Get_Hospital_Doctor_Data() As Integer

        ' Rebuilds the doctor tables: clears them, fetches through the HTTPS or plain function,
        ' checks the status code and parses. The return value is 0 on every path. Results reach
        ' callers only through the doctor arrays and intHospital_DoctorCount.
        Dim intReturn As Integer = 0
        Dim intLogResult As Integer = 0
        Dim strWResult As String = ""
        Dim intWICnt As Integer = 0
        Dim strWRetcode As String = ""
        Dim strWTypeData As String = ""
        Dim intWPtr As Integer = 0

        Try

            ' Clears indexes 1 to 100 only. Entries above 100 added by an earlier ReDim Preserve
            ' keep their text, but the count reset below puts them outside the valid range.
            For intWICnt = 1 To 100
                strHospital_Doctorcode(intWICnt) = ""
                strHospital_DoctorName(intWICnt) = ""
            Next

            intHospital_DoctorCount = 0

            '0006addStart

            If Not (strORCA_HOST <> "ap-proxy.orca-ng.org" _
            AndAlso strORCA_HOST <> "sms.orca-ng.org" _
            AndAlso strORCA_HOST <> "sms.orca.orcamo.jp/rpc/" _
            AndAlso strORCA_HOST <> "ap-proxy.glorca.orcamo.jp" _
            AndAlso strORCA_HOST <> "weborca.cloud.orcamo.jp") _
            OrElse strORCA_HOST = "demo-weborca.cloud.orcamo.jp" Then
                ' The HTTPS function is chosen when strORCA_HOST equals one of the five listed
                ' host names or the separate demo host, because Not(all unequal) means "equals at
                ' least one". Any other host uses plain HTTP.
                strWResult = ORCA_API_Get_Hospital_Doctor_Cloud()
            Else
                strWResult = ORCA_API_Get_Hospital_Doctor()
            End If

            ' The status is read at a fixed offset: the 17 characters of this marker plus 9 more.
            ' With the marker at index 40, the two characters at 66 and 67 are read.
            strWTypeData = "<Api_Result type="
            intWPtr = strWResult.IndexOf(strWTypeData)

            ' If the marker is absent, IndexOf returns -1 and the read starts at 25. For a short
            ' marker reply such as "ERROR1" or "NG" this throws, and the Catch shows the message
            ' with the tables left empty.
            strWRetcode = strWResult.Substring(intWPtr + strWTypeData.Length + 9, 2)
            ' Only status "00" is parsed. Any other code leaves the tables cleared with a count of
            ' 0.
            If strWRetcode = "00" Then
                intLogResult = Set_ORCA_HospitalDoctorData(strWResult)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return intReturn
    End Function

    '医療機関情報取得API呼出
    Public Function ORCA_API_Get_Hospital_Infomation() As String

        ' Fetches the institution record over plain HTTP and parses it into the module fields when
        ' the status is "00". It returns "OK"; "NG" for no response or a non-"00" status; "ERROR1"
        ' when the request fails; or "ERROR2" when reading or parsing fails.
        Dim strWResult As String = ""
        Dim intLogResult As Integer = 0
        Dim strWAPIData As String = ""

        Dim intWPtr As Integer = 0

        ' レスポンスデータ
        Dim httpWebRes As HttpWebResponse = Nothing

        ' 通信用URL
        Dim strWAPPURL As String = ""

        Cursor.Current = Cursors.WaitCursor

        Try

            strWAPIData = strHospital_Base

            ' Apart from the date the template is sent unchanged, so this request carries the
            ' class value already in the template, matching the "04" in the query string.
            strWAPIData = strWAPIData.Replace("WAKO_DATE", Date.Today.ToString("yyyy-MM-dd"))

            Dim objEncoding As Encoding

            If basORCA_API7.intWebORCA = 0 Then
                strWAPPURL = "http://" + basORCA_API7.strORCA_HOST + ":" + strORCA_PORT + "/api01rv2/system01lstv2?class=04"
            ElseIf basORCA_API7.intWebORCA = 1 Then
                strWAPPURL = "http://" + basORCA_API7.strORCA_HOST + ":" + strORCA_PORT + "/api/api01rv2/system01lstv2?class=04"
            End If


            objEncoding = System.Text.Encoding.UTF8

            ' バイト配列に変換
            Dim postDataBytes() As Byte = objEncoding.GetBytes(strWAPIData)

            ' リクエスト作成
            Dim httpWebReq As HttpWebRequest = WebRequest.Create(strWAPPURL)

            httpWebReq.Method = "POST"
            httpWebReq.ContentType = strORCA_CONTENT_TYPE
            httpWebReq.ContentLength = postDataBytes.Length

            httpWebReq.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            ' リクエストのストリームに書き込む
            Dim reqStream As Stream = httpWebReq.GetRequestStream()
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            intLogResult = basLogWrite7.Write_LogData("API送信（医療機関情報取得）:", strWAPPURL)

            System.Threading.Thread.Sleep(1000)

            httpWebRes = CType(httpWebReq.GetResponse(), HttpWebResponse)

            intLogResult = basLogWrite7.Write_LogData("API送信結果（医療機関取得）:", strWResult)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return "ERROR1"
        End Try

        Try
            If Not httpWebRes Is Nothing Then

                Dim resStream As Stream = httpWebRes.GetResponseStream()
                Dim sr As New StreamReader(resStream)
                'XMLデータ取得
                Dim Xml As String
                Xml = sr.ReadToEnd()
                httpWebRes.Close()

                ' These six fields are blanked before the status check. After a non-"00" reply,
                ' callers see empty values here instead of the previous hospital's data.
                strHospitalAddress = ""
                strHospitalName = ""
                strHospitalDoctor1 = ""
                strHospitalDoctor2 = ""
                strHospitalTel = ""
                strHospitalFax = ""

                Dim strWTypeData As String = "<Api_Result type="
                Dim strWStatusCode As String
                intWPtr = Xml.IndexOf(strWTypeData)

                strWStatusCode = Xml.Substring(intWPtr + strWTypeData.Length + 9, 2)
                ' Set_ORCA_HospitalData catches and shows its own errors, so "OK" is returned even
                ' when a field could not be extracted.
                If strWStatusCode = "00" Then
                    intLogResult = Set_ORCA_HospitalData(Xml)
                    strWResult = "OK"
                Else
                    strWResult = "NG"
                End If
            Else
                strWResult = "NG"
            End If

        Catch ex As Exception
            strWResult = "ERROR2"
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return strWResult

    End Function

    '医療機関情報取得API呼出
    Public Function ORCA_API_Get_Hospital_Infomation_Cloud() As String

        ' HTTPS counterpart of ORCA_API_Get_Hospital_Infomation, with TLS settings and a client
        ' certificate. When the request fails it shows a dialog and returns "ERROR"; otherwise it
        ' returns "OK", "NG" or "ERROR2" in the same way.
        Dim strWResult As String = ""
        Dim intLogResult As Integer = 0
        Dim strWAPIData As String = ""

        ' レスポンスデータ
        Dim httpWebRes As HttpWebResponse = Nothing
        Dim intWPtr As Integer = 0

        ' 通信用URL
        Dim strWAPPURL As String = ""
        Dim objEncoding As Encoding

        Cursor.Current = Cursors.WaitCursor

        Try

            strWAPIData = strHospital_Base

            strWAPIData = strWAPIData.Replace("WAKO_DATE", Date.Today.ToString("yyyy-MM-dd"))

            ' .NET Framework 4.7で規定是正されるバージョンへの対応
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12
            Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf basSSL7.OnRemoteCertificateValidationCallback

            ' This uses ElseIf, so a value other than 0 or 1 leaves the URL empty and the request
            ' fails into the Catch.
            If basORCA_API7.intWebORCA = 0 Then
                strWAPPURL = "https://" + basORCA_API7.strORCA_HOST + ":" + strORCA_PORT + "/api01rv2/system01lstv2?class=04" '本番
            ElseIf basORCA_API7.intWebORCA = 1 Then
                strWAPPURL = "https://" + basORCA_API7.strORCA_HOST + ":" + strORCA_PORT + "/api/api01rv2/system01lstv2?class=04" 'デモ（glorca）
            End If

            objEncoding = System.Text.Encoding.UTF8
            '' バイト配列に変換　UTF8文字列をバイトデータに変換して返す
            Dim postDataBytes() As Byte = objEncoding.GetBytes(strWAPIData)

            ' リクエスト作成　Create(Uri)ー＞初期化した HttpWebRequest インスタンスを返す
            Dim httpWebReq As HttpWebRequest = WebRequest.Create(strWAPPURL)

            httpWebReq.Method = "POST"

            Dim X509Cert2 As New System.Security.Cryptography.X509Certificates.X509Certificate2
            Dim bCert() As Byte

            bCert = basNetKyoutu7.ReadFileAsBytes(strP12FileName)
            X509Cert2 = New System.Security.Cryptography.X509Certificates.X509Certificate2(bCert, strP12Password, System.Security.Cryptography.X509Certificates.X509KeyStorageFlags.MachineKeySet Or System.Security.Cryptography.X509Certificates.X509KeyStorageFlags.PersistKeySet)
            httpWebReq.ClientCertificates.Add(X509Cert2)

            httpWebReq.ContentType = strORCA_CONTENT_TYPE
            httpWebReq.ContentLength = postDataBytes.Length
            httpWebReq.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            intLogResult = basLogWrite7.Write_LogData("API送信結果（医療機関取得）:", strWAPPURL)

            ' リクエストのストリームに書き込む
            Dim reqStream As Stream = httpWebReq.GetRequestStream()
            'バイト列書込
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            System.Threading.Thread.Sleep(1000)

            httpWebRes = CType(httpWebReq.GetResponse(), HttpWebResponse)

            intLogResult = basLogWrite7.Write_LogData("API送信結果（医療機関取得）:", strWResult)

        Catch ex As Exception
            strWResult = "ERROR"
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return strWResult
        End Try

        Try
            If Not httpWebRes Is Nothing Then

                Dim resStream As Stream = httpWebRes.GetResponseStream()
                Dim sr As New StreamReader(resStream)
                'XMLデータ取得
                Dim Xml As String
                Xml = sr.ReadToEnd()
                httpWebRes.Close()

                strHospitalAddress = ""
                strHospitalName = ""
                strHospitalDoctor1 = ""
                strHospitalDoctor2 = ""
                strHospitalTel = ""
                strHospitalFax = ""

                Dim strWTypeData As String = "<Api_Result type="
                Dim strWStatusCode As String
                intWPtr = Xml.IndexOf(strWTypeData)

                strWStatusCode = Xml.Substring(intWPtr + strWTypeData.Length + 9, 2)
                If strWStatusCode = "00" Then
                    intLogResult = Set_ORCA_HospitalData(Xml)
                    strWResult = "OK"
                Else
                    strWResult = "NG"
                End If
            Else
                strWResult = "NG"
            End If

        Catch ex As Exception
            strWResult = "ERROR2"
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return strWResult

    End Function

    '診療科情報取得API呼出

    Public Function ORCA_API_Get_Hospital_Ka() As String

        ' Department request over plain HTTP, with class "01" in both the body and the query. On
        ' status "00" the department tables are rebuilt. On any other outcome they keep their old
        ' contents, because only Set_ORCA_HospitalKaData clears them.
        Dim strWResult As String = ""
        Dim intLogResult As Integer = 0
        Dim strWAPIData As String = ""

        Dim intWPtr As Integer = 0

        ' レスポンスデータ
        Dim httpWebRes As HttpWebResponse = Nothing

        ' 通信用URL
        Dim strWAPPURL As String = ""

        Cursor.Current = Cursors.WaitCursor

        Try

            strWAPIData = strHospital_Base

            ' "04" is replaced with "01" before the date goes in, which keeps the date's digits
            ' out of the replacement.
            strWAPIData = strWAPIData.Replace("04", "01")
            strWAPIData = strWAPIData.Replace("WAKO_DATE", Date.Today.ToString("yyyy-MM-dd"))

            Dim objEncoding As Encoding

            If basORCA_API7.intWebORCA = 0 Then
                strWAPPURL = "http://" + basORCA_API7.strORCA_HOST + ":" + strORCA_PORT + "/api01rv2/system01lstv2?class=01"
            ElseIf basORCA_API7.intWebORCA = 1 Then
                strWAPPURL = "http://" + basORCA_API7.strORCA_HOST + ":" + strORCA_PORT + "/api/api01rv2/system01lstv2?class=01"
            End If

            objEncoding = System.Text.Encoding.UTF8

            ' バイト配列に変換
            Dim postDataBytes() As Byte = objEncoding.GetBytes(strWAPIData)

            ' リクエスト作成
            Dim httpWebReq As HttpWebRequest = WebRequest.Create(strWAPPURL)

            httpWebReq.Method = "POST"
            httpWebReq.ContentType = strORCA_CONTENT_TYPE
            httpWebReq.ContentLength = postDataBytes.Length

            httpWebReq.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            ' リクエストのストリームに書き込む
            Dim reqStream As Stream = httpWebReq.GetRequestStream()
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            intLogResult = basLogWrite7.Write_LogData("API送信（診療科取得）:", strWAPPURL)

            System.Threading.Thread.Sleep(1000)

            httpWebRes = CType(httpWebReq.GetResponse(), HttpWebResponse)

            intLogResult = basLogWrite7.Write_LogData("API送信結果（診療科取得）:", strWResult)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return "ERROR1"
        End Try

        Try
            If Not httpWebRes Is Nothing Then

                Dim resStream As Stream = httpWebRes.GetResponseStream()
                Dim sr As New StreamReader(resStream)
                'XMLデータ取得
                Dim Xml As String
                Xml = sr.ReadToEnd()
                httpWebRes.Close()

                Dim strWTypeData As String = "<Api_Result type="
                Dim strWStatusCode As String
                intWPtr = Xml.IndexOf(strWTypeData)

                strWStatusCode = Xml.Substring(intWPtr + strWTypeData.Length + 9, 2)
                If strWStatusCode = "00" Then
                    intLogResult = Set_ORCA_HospitalKaData(Xml)
                    strWResult = "OK"
                Else
                    strWResult = "NG"
                End If
            Else
                strWResult = "NG"
            End If

        Catch ex As Exception
            strWResult = "ERROR2"
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return strWResult


    End Function

    '診療科情報取得API呼出
    Public Function ORCA_API_Get_Hospital_Ka_Cloud() As String

        ' HTTPS department request. A request failure returns "ERROR" with no dialog; after a
        ' response is read, the outcome and the full XML are logged together.
        Dim strWResult As String = ""
        Dim intLogResult As Integer = 0
        Dim strWAPIData As String = ""

        ' レスポンスデータ
        Dim httpWebRes As HttpWebResponse = Nothing
        Dim intWPtr As Integer = 0

        ' 通信用URL
        Dim strWAPPURL As String = ""
        Dim objEncoding As Encoding
        Dim strWResult2 As String = ""

        Cursor.Current = Cursors.WaitCursor

        Try

            strWAPIData = strHospital_Base

            strWAPIData = strWAPIData.Replace("04", "01")
            strWAPIData = strWAPIData.Replace("WAKO_DATE", Date.Today.ToString("yyyy-MM-dd"))

            ' .NET Framework 4.7で規定是正されるバージョンへの対応
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12
            Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf basSSL7.OnRemoteCertificateValidationCallback

            If basORCA_API7.intWebORCA = 0 Then
                strWAPPURL = "https://" + basORCA_API7.strORCA_HOST + ":" + strORCA_PORT + "/api01rv2/system01lstv2?class=01" '本番
            Else
                strWAPPURL = "https://" + basORCA_API7.strORCA_HOST + ":" + strORCA_PORT + "/api/api01rv2/system01lstv2?class=01" 'デモ（glorca）
            End If

            objEncoding = System.Text.Encoding.UTF8
            '' バイト配列に変換　UTF8文字列をバイトデータに変換して返す
            Dim postDataBytes() As Byte = objEncoding.GetBytes(strWAPIData)

            ' リクエスト作成　Create(Uri)ー＞初期化した HttpWebRequest インスタンスを返す
            Dim httpWebReq As HttpWebRequest = WebRequest.Create(strWAPPURL)

            httpWebReq.Method = "POST"

            Dim X509Cert2 As New System.Security.Cryptography.X509Certificates.X509Certificate2
            Dim bCert() As Byte
            '公開鍵認証開始
            bCert = basNetKyoutu7.ReadFileAsBytes(strP12FileName)
            X509Cert2 = New System.Security.Cryptography.X509Certificates.X509Certificate2(bCert, strP12Password, System.Security.Cryptography.X509Certificates.X509KeyStorageFlags.MachineKeySet Or System.Security.Cryptography.X509Certificates.X509KeyStorageFlags.PersistKeySet)
            httpWebReq.ClientCertificates.Add(X509Cert2)
            httpWebReq.ContentType = strORCA_CONTENT_TYPE
            httpWebReq.ContentLength = postDataBytes.Length
            httpWebReq.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            intLogResult = basLogWrite7.Write_LogData("API送信結果（診療科取得）:", strWAPPURL)

            ' リクエストのストリームに書き込む
            Dim reqStream As Stream = httpWebReq.GetRequestStream()
            'バイト列書込
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            System.Threading.Thread.Sleep(1000)

            httpWebRes = CType(httpWebReq.GetResponse(), HttpWebResponse)

            intLogResult = basLogWrite7.Write_LogData("API送信結果（診療科取得）:", strWResult)

        Catch ex As Exception
            strWResult = "ERROR"
            Return strWResult
        End Try

        Try
            strWResult2 = ""
            If Not httpWebRes Is Nothing Then

                Dim resStream As Stream = httpWebRes.GetResponseStream()
                Dim sr As New StreamReader(resStream)
                'XMLデータ取得
                Dim Xml As String
                Xml = sr.ReadToEnd()
                httpWebRes.Close()

                '0004
                strWResult2 = Xml

                ' strWResult2 already holds the whole XML at this point, so the log line below
                ' records it whether or not the status is "00".
                Dim strWTypeData As String = "<Api_Result type="
                Dim strWStatusCode As String
                intWPtr = Xml.IndexOf(strWTypeData)

                strWStatusCode = Xml.Substring(intWPtr + strWTypeData.Length + 9, 2)
                If strWStatusCode = "00" Then
                    intLogResult = Set_ORCA_HospitalKaData(Xml)
                    strWResult = "OK"
                Else
                    strWResult = "NG"
                End If
            Else
                strWResult = "NG"
            End If

            ' The caption carries "OK" or "NG" and the value is the raw body. strWResult2 stays
            ' empty when no response object was received.
            intLogResult = basLogWrite7.Write_LogData("診療科情報取得結果:" + strWResult, strWResult2)

        Catch ex As Exception
            strWResult = "ERROR2"
            intLogResult = basLogWrite7.Write_LogData("診療科情報取得エラー:", ex.Message)
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return strWResult

    End Function

    '診療科情報取得API呼出
    Public Function ORCA_API_Get_Hospital_Ka_Data() As Integer

        ' Uses the same host test as the doctor function to choose the HTTPS or plain department
        ' request, and discards the returned text. Callers see the outcome only through the
        ' department tables. intReturn is never assigned, so 0 is returned.
        Dim intReturn As Integer
        Dim strWResult As String = ""

        '0002
        Try

            '0006addStart
            If Not (strORCA_HOST <> "ap-proxy.orca-ng.org" _
            AndAlso strORCA_HOST <> "sms.orca-ng.org" _
            AndAlso strORCA_HOST <> "sms.orca.orcamo.jp/rpc/" _
            AndAlso strORCA_HOST <> "ap-proxy.glorca.orcamo.jp" _
            AndAlso strORCA_HOST <> "weborca.cloud.orcamo.jp") _
            OrElse strORCA_HOST = "demo-weborca.cloud.orcamo.jp" Then
                strWResult = ORCA_API_Get_Hospital_Ka_Cloud()
            Else
                strWResult = ORCA_API_Get_Hospital_Ka()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return intReturn
    End Function

    Public Function Set_ORCA_HospitalData(ByVal strWData As String) As Integer
        ' Each field is the text between the end of its opening marker and the start of its
        ' closing tag, found by plain string search over the whole reply.
        Dim intReturn As Integer = 0
        Dim intWDataPtrStart As Integer = 0
        Dim intWDataPtrEnd As Integer = 0
        Dim strWFind As String = ""

        Try

            ' All nine fields are cleared first. If one extraction throws, that field and every
            ' field after it stay empty, because the Catch ends the method.
            strHospitalAddress = ""
            strHospitalName = ""
            strHospitalDoctor1 = ""
            strHospitalDoctor2 = ""
            strHospitalTel = ""
            strHospitalFax = ""
            strHospitalCode = ""
            strHospitalKenCode = ""
            strHospitalZip = ""

            strWFind = "<Institution_Code type="
            intWDataPtrStart = strWData.IndexOf(strWFind)
            intWDataPtrEnd = strWData.IndexOf("</Institution_Code>")
            ' Content starts at the opening marker index plus the marker length (23 here) plus 9.
            ' The length is the closing index minus that start. With the marker at 100 and the
            ' closing tag at 140, content starts at 132 and is 8 characters long.
            strHospitalCode = strWData.Substring(intWDataPtrStart + strWFind.Length + 9, intWDataPtrEnd - intWDataPtrStart - (strWFind.Length + 9))

            strWFind = "<Prefectures_Number type="
            intWDataPtrStart = strWData.IndexOf(strWFind)
            intWDataPtrEnd = strWData.IndexOf("</Prefectures_Number>")
            strHospitalKenCode = strWData.Substring(intWDataPtrStart + strWFind.Length + 9, intWDataPtrEnd - intWDataPtrStart - (strWFind.Length + 9))

            strWFind = "<Institution_WholeName type="
            intWDataPtrStart = strWData.IndexOf(strWFind)
            intWDataPtrEnd = strWData.IndexOf("</Institution_WholeName>")
            strHospitalName = strWData.Substring(intWDataPtrStart + strWFind.Length + 9, intWDataPtrEnd - intWDataPtrStart - (strWFind.Length + 9))

            strWFind = "<Administrator_WholeName type="
            intWDataPtrStart = strWData.IndexOf(strWFind)
            ' Some closing searches leave out the final ">" or trailing letters. IndexOf still
            ' matches them as prefixes of the full closing tag, so the computed end is the same.
            intWDataPtrEnd = strWData.IndexOf("</Administrator_WholeName")
            strHospitalDoctor1 = strWData.Substring(intWDataPtrStart + strWFind.Length + 9, intWDataPtrEnd - intWDataPtrStart - (strWFind.Length + 9))

            strWFind = "<WholeAddress type="
            intWDataPtrStart = strWData.IndexOf(strWFind)
            intWDataPtrEnd = strWData.IndexOf("</WholeAddress")
            strHospitalAddress = strWData.Substring(intWDataPtrStart + strWFind.Length + 9, intWDataPtrEnd - intWDataPtrStart - (strWFind.Length + 9))

            strWFind = "<Address_ZipCode type="
            intWDataPtrStart = strWData.IndexOf(strWFind)
            intWDataPtrEnd = strWData.IndexOf("</Address_ZipCode")
            strHospitalZip = strWData.Substring(intWDataPtrStart + strWFind.Length + 9, intWDataPtrEnd - intWDataPtrStart - (strWFind.Length + 9))

            strWFind = "<PhoneNumber type="
            intWDataPtrStart = strWData.IndexOf(strWFind)
            intWDataPtrEnd = strWData.IndexOf("</PhoneNumbe")
            strHospitalTel = strWData.Substring(intWDataPtrStart + strWFind.Length + 9, intWDataPtrEnd - intWDataPtrStart - (strWFind.Length + 9))

            strWFind = "<FaxNumber type="
            intWDataPtrStart = strWData.IndexOf(strWFind)
            intWDataPtrEnd = strWData.IndexOf("</FaxNumber")
            strHospitalFax = strWData.Substring(intWDataPtrStart + strWFind.Length + 9, intWDataPtrEnd - intWDataPtrStart - (strWFind.Length + 9))

        Catch ex As Exception
            ' A missing tag makes IndexOf return -1 and Substring throw. The dialog is shown and
            ' the method still returns 0.
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return intReturn

    End Function

    Public Function Set_ORCA_HospitalDoctorData(ByVal strWData As String) As Integer

        ' Walks the reply element by element, appends each doctor's code and full name after any
        ' existing entries, and returns the resulting count, or 0 when an exception occurs.
        Dim intReturn As Integer = 0
        Dim intWDataPtr As Integer = 0
        Dim intWDataPtrStart As Integer = 0
        Dim intWDataPtrEnd As Integer = 0
        Dim strWData2 As String = ""

        Try

            ' Searching starts at index 1. Each later search starts at the previous element's
            ' closing tag, so the elements are visited once each, in document order.
            intWDataPtrStart = 1

            Do
                intWDataPtr = strWData.IndexOf("<Physician_Information_child type=", intWDataPtrStart)
                ' The closing tag is searched from just after the opening one, so the slice below
                ' covers exactly one element. If no closing tag follows, the length is negative
                ' and Substring throws into the Catch.
                intWDataPtrEnd = strWData.IndexOf("</Physician_Information_child", intWDataPtr + 1)
                ' The end search above runs even when no opening tag was found, but the loop exits
                ' here before that result is used.
                If intWDataPtr = -1 Then
                    Exit Do
                End If

                strWData2 = strWData.Substring(intWDataPtr, intWDataPtrEnd - intWDataPtr)

                intHospital_DoctorCount = intHospital_DoctorCount + 1
                ' Grows both arrays together to the new count so they stay parallel. For example,
                ' the 101st doctor raises the upper bound from 100 to 101.
                If intHospital_DoctorCount > UBound(strHospital_Doctorcode) Then
                    ReDim Preserve strHospital_Doctorcode(intHospital_DoctorCount)
                    ReDim Preserve strHospital_DoctorName(intHospital_DoctorCount)
                End If
                ' Get_XML_Key_Value reads the named value from this single element's text, so
                ' values from other doctors cannot be picked up.
                strHospital_Doctorcode(intHospital_DoctorCount) = basNetKyoutu7.Get_XML_Key_Value(strWData2, "Code")
                strHospital_DoctorName(intHospital_DoctorCount) = basNetKyoutu7.Get_XML_Key_Value(strWData2, "WholeName")

                intWDataPtrStart = intWDataPtrEnd
                ' Lets the window process pending messages between elements, keeping the UI
                ' responsive during a long parse.
                Application.DoEvents()
            Loop

            intReturn = intHospital_DoctorCount

        Catch ex As Exception
            ' On failure this returns 0, but entries already added and the raised count stay in
            ' the module arrays.
            intReturn = 0
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return intReturn

    End Function

    Public Function Set_ORCA_HospitalKaData(ByVal strWData As String) As Integer

        ' Rebuilds the department tables from the reply with the same scanning scheme as the
        ' doctor parser, and returns the number of departments found.
        Dim intReturn As Integer = 0
        Dim intWDataPtr As Integer = 0
        Dim intWDataPtrStart As Integer = 0
        Dim intWDataPtrEnd As Integer = 0
        Dim strWData2 As String = ""

        Try

            ' Unlike the doctor parser, this one clears its own tables and count, so a direct call
            ' starts from an empty table.
            For intWICnt1 = 1 To 100
                strHospital_Kacode(intWICnt1) = ""
                strHospital_KaName(intWICnt1) = ""
                strHospital_ReceiptKacode(intWICnt1) = ""
            Next

            intHospital_KaCount = 0

            intWDataPtrStart = 1

            Do
                intWDataPtr = strWData.IndexOf("<Department_Information_child type=", intWDataPtrStart)
                intWDataPtrEnd = strWData.IndexOf("</Department_Information_child", intWDataPtr + 1)
                If intWDataPtr = -1 Then
                    Exit Do
                End If

                strWData2 = strWData.Substring(intWDataPtr, intWDataPtrEnd - intWDataPtr)

                ' These arrays are never grown, so the table holds at most 100 departments. A
                ' further element raises an exception, which the Catch below handles.
                intHospital_KaCount = intHospital_KaCount + 1
                strHospital_Kacode(intHospital_KaCount) = basNetKyoutu7.Get_XML_Key_Value(strWData2, "Code")
                strHospital_ReceiptKacode(intHospital_KaCount) = basNetKyoutu7.Get_XML_Key_Value(strWData2, "Receipt_Code")
                strHospital_KaName(intHospital_KaCount) = basNetKyoutu7.Get_XML_Key_Value(strWData2, "WholeName")
                intWDataPtrStart = intWDataPtrEnd
                Application.DoEvents()
            Loop

            ' On success the count of parsed departments is returned; the same number is left in
            ' intHospital_KaCount for lookups.
            intReturn = intHospital_KaCount

        Catch ex As Exception
            intReturn = 0
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return intReturn

    End Function

End Module
