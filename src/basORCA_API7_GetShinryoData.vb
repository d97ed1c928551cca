' Fetches one patient's medical-practice data from an ORCA server's medicalgetv2 API and unpacks
' the XML reply into module-level arrays that other code reads after the call. Each fetch function
' builds its request from one of two resource templates by replacing Garrolio_ tokens. It posts
' the result as UTF-8, either over plain HTTP or over HTTPS with a client certificate, and reduces
' the reply to a string that starts with OK, NG or ERROR; most of these functions append the raw
' XML after OK. The Set_ORCA_ parsers scan that XML with plain IndexOf searches for open and close
' tags, clear and refill the shared Zai or ShinryoData arrays, and publish a count last.
' Check_ORCA_Zaiten_Toyaku and Check_Kubun_Yakuzai apply fixed code lists steered by the public
' intZaitaku and intHoukatu switches, so callers must set those switches before parsing. Host,
' port, credentials, content type, certificate file and the intWebORCA path switch are
' module-level values read here but held elsewhere.
Option Strict Off
Option Explicit On
Imports System
Imports System.Text
Imports System.Net
Imports System.IO

Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Module basORCA_API7_GetShinryoData
    ''' <summary>
    ''' Request template read from the Shinryo_Get_Base resource. Every fetch except the DenNum one
    ''' starts from this text and replaces its Garrolio_ tokens. A token that is absent from the
    ''' resource leaves the text unchanged, because Replace returns the same string when nothing
    ''' matches.
    ''' </summary>
    Private strShinryo_Base As String = My.Resources.Shinryo_Get_Base
    ''' <summary>
    ''' Second template, used only by ORCA_API_Get_Shinryo_DataDenNum. That call fills a
    ''' Garrolio_DenpyoNum token in it as well as the tokens the base template uses.
    ''' </summary>
    Private strShinryo_Base_Dennum As String = My.Resources.Shinryo_Get_Base_Dennum
    ''' <summary>
    ''' Switch read by Check_ORCA_Zaiten_Toyaku and passed by the three Set_ORCA_Shinryo_Toyaku
    ''' parsers to Check_Kubun_Yakuzai. At 1, the default, the class values 141, 142, 148 and 149
    ''' are accepted alongside the others; at 0 they are rejected.
    ''' </summary>
    Public intZaitaku As Integer = 1
    ''' <summary>
    ''' Decides which Medical_Class_code a record needs to count as a hit in
    ''' Check_ORCA_Zaiten_Toyaku. At 0, the default, the code must be blank after trimming; at any
    ''' other value it must be exactly "1".
    ''' </summary>
    Public intHoukatu As Integer = 0
    ''' <summary>
    ''' Group arrays filled by the Set_ORCA_Shinryo_Toyaku parsers, indexed 0 to 100. A group's
    ''' values sit at the same index in every array down to strZaiSuryo, and slot 0 is cleared but
    ''' never written. This array holds the slot number as text, e.g. "3" for the third group, or
    ''' "51" for the first 22x group in Set_ORCA_Shinryo_Toyaku2.
    ''' </summary>
    Public strZaiNumber(100) As String
    ''' <summary>
    ''' Raw Medical_Class of the group, exactly as read from the reply, e.g. "212".
    ''' </summary>
    Public strZaisyuNumber(100) As String
    ''' <summary>
    ''' One of the four labels chosen from the first two characters of the class, or "" when none
    ''' applies.
    ''' </summary>
    Public strZaisyuName(100) As String
    ''' <summary>
    ''' Department_Code read once from the whole reply and copied into every group of that parse, so
    ''' all groups of one reply carry the same value.
    ''' </summary>
    Public strZaiKaCode(100) As String
    ''' <summary>
    ''' The parsers always store an empty string here, because strWDoctorCode is set to "" before
    ''' their loops.
    ''' </summary>
    Public strZaiDoctorCode(100) As String
    ''' <summary>
    ''' InsuranceProvider_Class read once from the whole reply and copied into every group, like the
    ''' department code.
    ''' </summary>
    Public strZaiHoken(100) As String
    ''' <summary>
    ''' Medical_Class_Number of the group's own record, read from that record's block rather than
    ''' from the whole reply.
    ''' </summary>
    Public strZaiNisuu(100) As String
    ''' <summary>
    ''' Number of detail columns filled for each group in the two-dimensional arrays below. Readers
    ''' should stop at this count, since the clear leaves later columns as empty strings.
    ''' </summary>
    Public intZaiDetailCount(100) As Integer
    ''' <summary>
    ''' Detail tables indexed (group, item), both from 0 to 100. Items are stored from column 1 in
    ''' the order their Medication_info_child blocks appear, so a 101st item in one group overflows
    ''' and ends the parse.
    ''' </summary>
    Public strZaiSryCD(100, 100) As String
    Public strZaiSryName(100, 100) As String
    Public strZaiTaniCode(100, 100) As String
    Public strZaiTaniName(100, 100) As String
    ''' <summary>
    ''' Medication_Number of each detail item, kept as text exactly as the reply gives it; no
    ''' numeric conversion happens here.
    ''' </summary>
    Public strZaiSuryo(100, 100) As String
    ''' <summary>
    ''' Set once the parse loop completes; an exception mid-parse skips that assignment. The
    ''' single-call parsers store the group count here, while Set_ORCA_Shinryo_Toyaku2 stores the
    ''' slot of the last group written.
    ''' </summary>
    Public intZaiTotalCount As Integer
    ''' <summary>
    ''' Running counters for Set_ORCA_Shinryo_Toyaku2, which places groups in bands: the Naifuku
    ''' counter feeds slots from 1, Tonpuku from 51 and Gaiyo from 81. They persist across calls and
    ''' are reset only when that function is called with intWNumber = 1.
    ''' </summary>
    Public intSyoho_Naifuku_Count As Integer = 0
    Public intSyoho_Tonpuku_Count As Integer = 0
    Public intSyoho_Gaiyo_Count As Integer = 0
    ''' <summary>
    ''' Medication_Name text from records whose Medical_Class is 980 or 982. The single-call parsers
    ''' keep only the last such record, while Set_ORCA_Shinryo_Toyaku2 appends each one after a
    ''' space.
    ''' </summary>
    Public strBiko980 As String = ""
    Public strBiko982 As String = ""
    ''' <summary>
    ''' Per-entry arrays filled by Set_ORCA_Shinryo_Data, indexed 0 to 400 with entries from index
    ''' 1. Entry n is at index n in each array, and a 401st entry overflows and ends that parse.
    ''' </summary>
    Public strShinryoData_syuNum(400) As String
    Public strShinryoData_syuName(400) As String
    Public strShinryoData_Code(400) As String
    Public strShinryoData_Name(400) As String
    Public strShinryoData_Unit_Code(400) As String
    Public strShinryoData_Unit_Name(400) As String
    ''' <summary>
    ''' Hokatu holds the entry's Medical_Class_code and Hokatu_Zai its Medical_Inclusion_Class; both
    ''' are stored as raw text.
    ''' </summary>
    Public strShinryoData_Hokatu(400) As String
    Public strShinryoData_Hokatu_Zai(400) As String
    Public strShinryoData_Calendar(400) As String
    ''' <summary>
    ''' Number of Perform_Day_Information_child blocks found for the entry, stored as text through
    ''' the implicit conversion Option Strict Off allows, e.g. "3", or "0" when the entry had none.
    ''' </summary>
    Public strShinryoData_Zai(400) As String
    ''' <summary>
    ''' Day tables indexed (entry, n) with n from 1 to 31. Column n holds the nth Perform_Day block
    ''' in reply order, not calendar day n, so an entry with blocks for days 4 and 9 fills columns 1
    ''' and 2.
    ''' </summary>
    Public strShinryoData_Day(400, 31) As String
    Public strShinryoData_DayGT(400, 31) As String
    ''' <summary>
    ''' Number of entries stored by the last completed Set_ORCA_Shinryo_Data run. It is assigned
    ''' only after the whole reply has been scanned.
    ''' </summary>
    Public intShinryoData_Count As Integer = 0

    ''' <summary>
    ''' Scans a medicalgetv2 reply for Medical_Information_child records that contain at least one
    ''' qualifying Medical_Information2_child. It returns their Medical_Day values joined by commas
    ''' in reply order, e.g. "5,12" for Medical_Day values 5 and 12. It returns "" when nothing
    ''' qualifies or when any step throws, and duplicate days are kept as they come.
    ''' </summary>
    Public Function Check_ORCA_Zaiten_Toyaku(ByVal strWWData As String) As String
        Dim strWResult As String = ""
        Dim ii As Integer = 0
        Dim intStartPosition As Integer = 0
        Dim intEndPosition As Integer = 0
        Dim strWJson As String = ""
        Dim strWJson2 As String = ""
        Dim intWCount As Integer = 0
        Dim strWKubun As String = ""
        Dim intStartPosition2 As Integer = 0
        Dim intEndPosition2 As Integer = 0
        Dim StrWDay As String = ""
        Dim strWHitDay As String = ""
        Dim strWName2 As String = ""
        Dim strWCode2 As String = ""

        ' Holds hits at indexes 1 to 31. A 32nd qualifying record throws IndexOutOfRangeException,
        ' and the Catch turns that into an empty result for the whole call.
        Dim strWHitDays(31) As String
        Dim strWMedicalInfo As String = ""

        Try
            ' Resets intRaiin_Count, which is declared outside this module. The reset happens on
            ' every call, even one that later fails.
            intRaiin_Count = 0

            intStartPosition = 1
            ' Clears the hit list; index 0 is never used.
            For ii = 1 To 31
                strWHitDays(ii) = ""
            Next

            ' The search starts at index 1, so a tag at the very first character of the reply is
            ' not found. The close-tag search starts one past the open tag, so it cannot match at
            ' the open tag itself.
            intStartPosition = strWWData.IndexOf("<Medical_Information type=", intStartPosition)
            intEndPosition = strWWData.IndexOf("</Medical_Information>", intStartPosition + 1)
            If intStartPosition = -1 Then

            End If
            ' Cuts out the Medical_Information block, ending just before its close tag. If the
            ' open tag is missing, IndexOf has returned -1, the Substring call throws and the
            ' Catch returns "".
            strWMedicalInfo = strWWData.Substring(intStartPosition, intEndPosition - intStartPosition)

            intStartPosition = 1
            ' Each pass cuts out one child block. The next search starts at that child's close
            ' tag, so no child is found twice and the loop ends when IndexOf returns -1.
            Do
                intStartPosition = strWMedicalInfo.IndexOf("<Medical_Information_child type=", intStartPosition)
                intEndPosition = strWMedicalInfo.IndexOf("</Medical_Information_child>", intStartPosition + 1)
                If intStartPosition = -1 Then
                    Exit Do
                End If
                ' If a child's close tag is missing, intEndPosition is -1, so the length is
                ' negative and Substring throws. That ends the whole scan with "".
                strWJson = strWMedicalInfo.Substring(intStartPosition, intEndPosition - intStartPosition)

                ' The day is read once per child and kept only if one of the child's nested
                ' records qualifies.
                StrWDay = Get_XML_Key_Value(strWJson, "Medical_Day")

                strWHitDay = ""

                ' Walks the child's Medical_Information2_child records and stops at the first that
                ' qualifies. A child therefore contributes at most one day however many of its
                ' records match.
                intStartPosition2 = 1
                Do
                    intStartPosition2 = strWJson.IndexOf("<Medical_Information2_child type=", intStartPosition2)
                    intEndPosition2 = strWJson.IndexOf("</Medical_Information2_child>", intStartPosition2 + 1)
                    If intStartPosition2 = -1 Then
                        Exit Do
                    End If
                    strWJson2 = strWJson.Substring(intStartPosition2, intEndPosition2 - intStartPosition2)
                    strWKubun = Get_XML_Key_Value(strWJson2, "Medical_Class")
                    strWName2 = Get_XML_Key_Value(strWJson2, "Medical_Class2")
                    strWCode2 = Get_XML_Key_Value(strWJson2, "Medical_Class_code")

                    ' Classes 21, 22 and 23 qualify on the Medical_Class_code test alone: with
                    ' intHoukatu = 0 the code must be blank, otherwise it must be "1". For
                    ' example, class "21" with code "1" counts only when intHoukatu is not 0. Only
                    ' these exact two-character values take this branch, so a class of "210" goes
                    ' to the Else branch.
                    If strWKubun = "21" OrElse strWKubun = "22" OrElse strWKubun = "23" Then
                        If intHoukatu = 0 Then
                            If strWCode2.Trim = "" Then
                                strWHitDay = StrWDay
                                Exit Do
                            End If
                        Else
                            If strWCode2.Trim = "1" Then
                                strWHitDay = StrWDay
                                Exit Do
                            End If
                        End If
                    Else

                        ' Outside classes 21 to 23, a Medical_Class2 of "820" qualifies with no
                        ' code test, whatever intZaitaku and intHoukatu are.
                        If strWName2 = "820" Then
                            strWHitDay = StrWDay
                            Exit Do
                        End If
                        ' The Medical_Class2 values 141, 142, 148 and 149 count only with
                        ' intZaitaku = 1. They must then pass the same blank-or-"1" code test as
                        ' classes 21 to 23.
                        If intZaitaku = 1 Then
                            If strWName2 = "141" OrElse strWName2 = "142" OrElse strWName2 = "148" OrElse strWName2 = "149" Then
                                If intHoukatu = 0 Then
                                    If strWCode2.Trim = "" Then
                                        strWHitDay = StrWDay
                                        Exit Do
                                    End If
                                Else
                                    If strWCode2.Trim = "1" Then
                                        strWHitDay = StrWDay
                                        Exit Do
                                    End If
                                End If
                            End If
                        End If
                    End If
                    intStartPosition2 = intEndPosition2

                    ' Lets the UI process messages during long scans. A handler that runs here
                    ' could change intZaitaku or intHoukatu, which would alter the tests for the
                    ' remaining records.
                    System.Windows.Forms.Application.DoEvents()
                Loop
                ' Only children with a hit take a slot, so the list has no gaps and intWCount
                ' equals the number of hits.
                If strWHitDay.Length > 0 Then
                    intWCount = intWCount + 1
                    strWHitDays(intWCount) = strWHitDay
                End If
                intStartPosition = intEndPosition

                System.Windows.Forms.Application.DoEvents()
            Loop
            ' Joins the hits with commas and no trailing comma, e.g. hits A, B and C give "A,B,C";
            ' with no hits the result stays "".
            If intWCount > 0 Then
                For ii = 1 To intWCount
                    If ii = intWCount Then
                        strWResult = strWResult & strWHitDays(ii)
                    Else
                        strWResult = strWResult & strWHitDays(ii) & ","
                    End If
                Next
            Else
                strWResult = ""
            End If

        Catch ex As Exception
            strWResult = ""
        End Try
        Return strWResult

    End Function

    ''' <summary>
    ''' Returns True only when the class code exactly matches one of the listed strings. With
    ''' intWZaitaku = 0, the four 14x codes are blanked first so they fall to Case Else. For
    ''' example, ("142", 0) gives False, ("142", 1) gives True and ("210", 0) gives True. The
    ''' parameter is ByVal, so blanking it never changes the caller's variable.
    ''' </summary>
    Public Function Check_Kubun_Yakuzai(ByVal strWWKubun As String, ByVal intWZaitaku As Integer) As Boolean
        Dim blResult As Boolean = False

        Try

            If intWZaitaku = 0 Then

                If strWWKubun = "141" OrElse strWWKubun = "142" OrElse strWWKubun = "148" OrElse strWWKubun = "149" Then
                    strWWKubun = ""
                End If
            End If

            ' Any value not listed returns False, including "", a padded " 210" or a two-digit
            ' "21".
            Select Case strWWKubun
                Case "141"
                    blResult = True
                Case "142"
                    blResult = True
                Case "148"
                    blResult = True
                Case "149"
                    blResult = True
                Case "210"
                    blResult = True
                Case "211"
                    blResult = True
                Case "212"
                    blResult = True
                Case "213"
                    blResult = True
                Case "214"
                    blResult = True
                Case "290"
                    blResult = True
                Case "291"
                    blResult = True
                Case "292"
                    blResult = True
                Case "220"
                    blResult = True
                Case "221"
                    blResult = True
                Case "222"
                    blResult = True
                Case "223"
                    blResult = True
                Case "224"
                    blResult = True
                Case "230"
                    blResult = True
                Case "231"
                    blResult = True
                Case "232"
                    blResult = True
                Case "233"
                    blResult = True
                Case "234"
                    blResult = True
                Case Else
                    blResult = False
            End Select


        Catch ex As Exception
            blResult = False
        End Try
        Return blResult

    End Function

    ''' <summary>
    ''' Fetches class 02 data over plain HTTP for one patient, month, department and insurance
    ''' combination. It returns "OK" followed by the raw XML when Api_Result is 00, and "NG" for any
    ''' other result. It returns "ERROR1" after a message box if building or sending fails, and
    ''' "ERROR2" if the reply cannot be read. The in/out field is always sent empty.
    ''' </summary>
    Public Function ORCA_API_Get_Shinryo_Data(ByVal strWPTNum As String, ByVal strWMonth As String, ByVal strWKaCode As String, ByVal strWCombi As String) As String
        Dim strWResult As String = ""
        Dim strWData As String = ""
        Dim Result As System.Net.HttpWebResponse = Nothing
        Dim intWResult As Integer = 0
        Dim strWBuffer As String = ""
        Dim strWResultCode As String = ""
        Dim strWApiUrl As String = ""

        ' Shows the wait cursor while this call blocks the UI thread for the request and the
        ' one-second pause below.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try

            strWData = strShinryo_Base
            ' Tokens the caller does not supply get fixed values: Garrolio_InOut and all insurance
            ' and public-expense fields become empty, and Garrolio_For_Month becomes "1".
            strWData = strWData.Replace("Garrolio_InOut", "")
            ' Replace is literal and case-sensitive, so each token must match the resource text
            ' exactly, including the upper-case GARROLIO_Department_Code.
            strWData = strWData.Replace("Garrolio_PTID", strWPTNum)
            ' Each Replace runs on the text built so far. A caller value that itself contained a
            ' later token name would therefore be replaced again by the later call.
            strWData = strWData.Replace("Garrolio_Date", strWMonth)
            strWData = strWData.Replace("GARROLIO_Department_Code", strWKaCode)
            strWData = strWData.Replace("Garrolio_HokenCombi", strWCombi)

            strWData = strWData.Replace("Garrolio_For_Month", "1")

            strWData = strWData.Replace("Garrolio_HokenKubun", "")
            strWData = strWData.Replace("Garrolio_HokenName", "")
            strWData = strWData.Replace("Garrolio_HokenNumber", "")
            strWData = strWData.Replace("Garrolio_HokenKigo", "")
            strWData = strWData.Replace("Garrolio_HokenBango", "")
            strWData = strWData.Replace("Garrolio_KohiKubun", "")
            strWData = strWData.Replace("Garrolio_KohiName", "")
            strWData = strWData.Replace("Garrolio_KohiFNumber", "")
            strWData = strWData.Replace("Garrolio_KohiJNumber", "")

            ' intWebORCA picks the path: 0 uses /api01rv2 and 1 adds an /api prefix. Any other
            ' value leaves the URL empty, so WebRequest.Create throws and the call returns
            ' "ERROR1".
            If intWebORCA = 0 Then
                strWApiUrl = "http://" & strORCA_HOST & ":" & strORCA_PORT & "/api01rv2/medicalgetv2?class=02"
            ElseIf intWebORCA = 1 Then
                strWApiUrl = "http://" & strORCA_HOST & ":" & strORCA_PORT & "/api/api01rv2/medicalgetv2?class=02"
            End If

            Dim postDataBytes As Byte() = Encoding.UTF8.GetBytes(strWData)
            Dim req As HttpWebRequest = DirectCast(WebRequest.Create(strWApiUrl), HttpWebRequest)
            req.Method = "POST"
            req.ContentType = strORCA_CONTENT_TYPE
            ' ContentLength must be the UTF-8 byte count, not the character count. Each Japanese
            ' character takes three bytes, so a two-character value such as "入院" adds 6 to the
            ' length.
            req.ContentLength = postDataBytes.Length

            ' The credentials are sent when the server challenges for authentication.
            req.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            ' HttpWebRequest needs ContentLength set before GetRequestStream, and exactly that
            ' many bytes written; a mismatch throws and lands in the Catch.
            Dim reqStream As Stream = req.GetRequestStream()
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            intWResult = Write_LogData("API送信（診療行為）:", strWApiUrl)

            ' Blocks the calling thread for one second before waiting for the response, so every
            ' call freezes the UI for at least that long.
            System.Threading.Thread.Sleep(1000)
            ' GetResponse throws WebException on an HTTP error status. Such replies therefore end
            ' in the first Catch as "ERROR1", never as "NG".
            Result = CType(req.GetResponse(), HttpWebResponse)

            intWResult = Write_LogData("API送信結果（診療行為）:", strWResult)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return "ERROR1"
        End Try

        Try
            If Result IsNot Nothing Then

                Dim ResStream As Stream = Result.GetResponseStream()
                ' StreamReader decodes the reply as UTF-8 unless the reply starts with a
                ' byte-order mark that says otherwise.
                Dim ResReader As StreamReader = New StreamReader(ResStream)
                Dim ResString As String = ResReader.ReadToEnd()
                ' Closing the response releases the connection; the full text is already in
                ' ResString.
                Result.Close()
                strWBuffer = "<Api_Result type="
                intWResult = ResString.IndexOf(strWBuffer)
                ' The result code is the two characters that start 9 past the end of the
                ' 17-character marker; a marker at index 100 gives characters 126 and 127. If the
                ' marker is absent, IndexOf gives -1 and the read starts at index 25. A reply
                ' shorter than 27 characters then throws and returns "ERROR2".
                strWResultCode = ResString.Substring(intWResult + strWBuffer.Length + 9, 2)
                If strWResultCode = "00" Then
                    ' The XML follows the two-letter prefix, so it starts at index 2 of the
                    ' returned string.
                    strWResult = "OK" & ResString
                Else
                    strWResult = "NG"
                End If
            Else
                strWResult = "NG"
            End If

        Catch ex As Exception
            strWResult = "ERROR2"
        End Try

        Return strWResult
    End Function

    ''' <summary>
    ''' Builds the body from the base template and hands it, with strWPar as the class query value,
    ''' to the cloud or on-premises sender chosen by strWURL. A strWGainyu of "入院" or "1" sets the
    ''' in/out field to "I"; any other value leaves it empty. strWURL only chooses the sender, since
    ''' both senders build their URL from strORCA_HOST. Returns what the sender returns, or "" if
    ''' building the body throws.
    ''' </summary>
    Public Function ORCA_API_Get_Shinryo_Data_Select(ByVal strWURL As String, ByVal strWPTNum As String, ByVal strWMonth As String, ByVal strWKaCode As String, ByVal strWCombi As String, ByVal strWPar As String, ByVal strWGainyu As String) As String
        Dim strWResult As String = ""
        Dim strWData As String = ""

        Try

            strWData = strShinryo_Base

            If strWGainyu = "入院" OrElse strWGainyu = "1" Then
                strWData = strWData.Replace("Garrolio_InOut", "I")
            Else
                strWData = strWData.Replace("Garrolio_InOut", "")
            End If

            strWData = strWData.Replace("Garrolio_PTID", strWPTNum)
            strWData = strWData.Replace("Garrolio_Date", strWMonth)
            strWData = strWData.Replace("GARROLIO_Department_Code", strWKaCode)
            strWData = strWData.Replace("Garrolio_HokenCombi", strWCombi)

            strWData = strWData.Replace("Garrolio_For_Month", "1")

            strWData = strWData.Replace("Garrolio_HokenKubun", "")
            strWData = strWData.Replace("Garrolio_HokenName", "")
            strWData = strWData.Replace("Garrolio_HokenNumber", "")
            strWData = strWData.Replace("Garrolio_HokenKigo", "")
            strWData = strWData.Replace("Garrolio_HokenBango", "")
            strWData = strWData.Replace("Garrolio_KohiKubun", "")
            strWData = strWData.Replace("Garrolio_KohiName", "")
            strWData = strWData.Replace("Garrolio_KohiFNumber", "")
            strWData = strWData.Replace("Garrolio_KohiJNumber", "")

            ' Exact, case-sensitive match against three host names. Any other value, including one
            ' of these hosts with a scheme or port, goes to the on-premises sender over plain
            ' HTTP.
            If strWURL = "ap-proxy.orca-ng.org" OrElse strWURL = "weborca.cloud.orcamo.jp" OrElse strWURL = "demo-weborca.cloud.orcamo.jp" Then
                strWResult = ORCA_API_Get_Shinryo_Data_Select_Cloud(strWData, strWPar)
            Else
                strWResult = ORCA_API_Get_Shinryo_Data_Select_Onpremises(strWData, strWPar)
            End If

        Catch ex As Exception
        End Try

        Return strWResult
    End Function

    ''' <summary>
    ''' Posts a prepared body over HTTPS with a client certificate to medicalgetv2, with class =
    ''' strWPar. It returns "OK" plus the XML on result 00, and "NG：" (full-width colon) plus the
    ''' code, a hyphen and the server message on any other code. It returns "NG:NG" (ASCII colon)
    ''' without a response object, "ERROR" with no message box if the request fails, and "ERROR2" if
    ''' the reply cannot be read.
    ''' </summary>
    Public Function ORCA_API_Get_Shinryo_Data_Select_Cloud(ByVal strWData As String, ByVal strWPar As String) As String
        Dim strWResult As String = ""
        Dim Result As System.Net.HttpWebResponse = Nothing
        Dim intWResult As Integer = 0
        Dim strWBuffer As String = ""
        Dim strWResultCode As String = ""
        Dim strWErrorMsg As String = ""
        Dim strWApiUrl As String = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try

            ' This ServicePointManager setting is process-wide, so every later HTTPS request in
            ' the program offers only TLS 1.1 and TLS 1.2.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12

            ' Nothing as the callback means certificate checks use the framework's default
            ' validation. This too applies process-wide, replacing any callback set elsewhere.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = Nothing

            If intWebORCA = 0 Then
                ' Unlike the on-premises sender, any intWebORCA value other than 0 takes the /api
                ' path here, so no value leaves the URL empty.
                strWApiUrl = "https://" & strORCA_HOST & ":" & strORCA_PORT & "/api01rv2/medicalgetv2?class=" & strWPar
            Else
                strWApiUrl = "https://" & strORCA_HOST & ":" & strORCA_PORT & "/api/api01rv2/medicalgetv2?class=" & strWPar
            End If

            Dim postDataBytes As Byte() = Encoding.UTF8.GetBytes(strWData)
            Dim req As HttpWebRequest = DirectCast(WebRequest.Create(strWApiUrl), HttpWebRequest)
            req.Method = "POST"

            ' Reads the PKCS#12 file and imports its key on every call. MachineKeySet puts the
            ' private key in the machine key store and PersistKeySet keeps it there after the
            ' object goes away, so the process needs access to that store. A wrong password or
            ' missing file throws and returns "ERROR".
            Dim cert As New X509Certificate2
            cert = New X509Certificate2(ReadFileAsBytes(strP12FileName), strP12Password, X509KeyStorageFlags.MachineKeySet Or X509KeyStorageFlags.PersistKeySet)
            req.ClientCertificates.Add(cert)

            req.ContentType = strORCA_CONTENT_TYPE
            req.ContentLength = postDataBytes.Length
            req.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            ' The URL is logged before the body is written here, whereas the on-premises sender
            ' logs after writing.
            intWResult = Write_LogData("API送信結果（診療データ取得）:", strWApiUrl)

            Dim reqStream As Stream = req.GetRequestStream()
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            System.Threading.Thread.Sleep(1000)
            Result = CType(req.GetResponse(), HttpWebResponse)

            intWResult = Write_LogData("API送信結果（診療データ取得）:", strWResult)

        Catch ex As Exception
            strWResult = "ERROR"
            Return strWResult
        End Try

        Try
            If Result IsNot Nothing Then

                Dim ResStream As Stream = Result.GetResponseStream()
                Dim ResReader As StreamReader = New StreamReader(ResStream)
                Dim ResString As String = ResReader.ReadToEnd()
                Result.Close()
                strWBuffer = "<Api_Result type="
                intWResult = ResString.IndexOf(strWBuffer)
                strWResultCode = ResString.Substring(intWResult + strWBuffer.Length + 9, 2)
                If strWResultCode = "00" Then
                    strWResult = "OK" & ResString
                Else
                    ' On a non-00 code, the text of Api_Result_Message is added, so code XX with
                    ' message M gives "NG：XX-M". Callers testing for failure need to match the
                    ' "NG" prefix, because the two NG forms use different colons.
                    strWErrorMsg = Get_XML_Key_Value(ResString, "Api_Result_Message")
                    strWResult = "NG：" & strWResultCode & "-" & strWErrorMsg
                End If
            Else
                strWResult = "NG:NG"
            End If

        Catch ex As Exception
            strWResult = "ERROR2"
        End Try

        Return strWResult
    End Function

    ''' <summary>
    ''' Plain-HTTP counterpart of the cloud sender, with no TLS settings and no client certificate.
    ''' A failed request shows a message box and returns "ERROR1" instead of "ERROR". The other
    ''' result strings have the same shapes, including "NG：code-message" and "NG:NG".
    ''' </summary>
    Public Function ORCA_API_Get_Shinryo_Data_Select_Onpremises(ByVal strWData As String, ByVal strWPar As String) As String
        Dim strWResult As String = ""
        Dim Result As System.Net.HttpWebResponse = Nothing
        Dim intWResult As Integer = 0
        Dim strWBuffer As String = ""
        Dim strWResultCode As String = ""
        Dim strWErrorMsg As String = ""
        Dim strWApiUrl As String = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try

            ' Only intWebORCA values 0 and 1 yield a URL. Any other value leaves it empty, so
            ' WebRequest.Create throws and the call returns "ERROR1".
            If intWebORCA = 0 Then
                strWApiUrl = "http://" & strORCA_HOST & ":" & strORCA_PORT & "/api01rv2/medicalgetv2?class=" & strWPar
            ElseIf intWebORCA = 1 Then
                strWApiUrl = "http://" & strORCA_HOST & ":" & strORCA_PORT & "/api/api01rv2/medicalgetv2?class=" & strWPar
            End If

            Dim postDataBytes As Byte() = Encoding.UTF8.GetBytes(strWData)
            Dim req As HttpWebRequest = DirectCast(WebRequest.Create(strWApiUrl), HttpWebRequest)
            req.Method = "POST"
            req.ContentType = strORCA_CONTENT_TYPE
            req.ContentLength = postDataBytes.Length
            req.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            Dim reqStream As Stream = req.GetRequestStream()
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            intWResult = Write_LogData("API送信（診療行為）:", strWApiUrl)

            System.Threading.Thread.Sleep(1000)
            Result = CType(req.GetResponse(), HttpWebResponse)

            intWResult = Write_LogData("API送信結果（診療行為）:", strWResult)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return "ERROR1"
        End Try

        Try
            If Result IsNot Nothing Then

                Dim ResStream As Stream = Result.GetResponseStream()
                Dim ResReader As StreamReader = New StreamReader(ResStream)
                Dim ResString As String = ResReader.ReadToEnd()
                Result.Close()
                strWBuffer = "<Api_Result type="
                intWResult = ResString.IndexOf(strWBuffer)
                strWResultCode = ResString.Substring(intWResult + strWBuffer.Length + 9, 2)
                If strWResultCode = "00" Then
                    strWResult = "OK" & ResString
                Else
                    strWErrorMsg = Get_XML_Key_Value(ResString, "Api_Result_Message")
                    strWResult = "NG：" & strWResultCode & "-" & strWErrorMsg
                End If
            Else
                strWResult = "NG:NG"
            End If

        Catch ex As Exception
            strWResult = "ERROR2"
        End Try

        Return strWResult
    End Function

    ''' <summary>
    ''' The same class 02 plain-HTTP fetch as ORCA_API_Get_Shinryo_Data, except that a strWGainyu of
    ''' "入院" sets the in/out field to "I"; unlike the Select path, "1" does not. Results are "OK"
    ''' plus XML, "NG", "ERROR1" or "ERROR2".
    ''' </summary>
    Public Function ORCA_API_Get_Shinryo_Data2(ByVal strWPTNum As String, ByVal strWMonth As String, ByVal strWKaCode As String, ByVal strWCombi As String, ByVal strWGainyu As String) As String
        Dim strWResult As String = ""
        Dim strWData As String = ""
        Dim Result As System.Net.HttpWebResponse = Nothing
        Dim intWResult As Integer = 0
        Dim strWBuffer As String = ""
        Dim strWResultCode As String = ""
        Dim strWApiUrl As String = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try

            strWData = strShinryo_Base

            If strWGainyu = "入院" Then
                strWData = strWData.Replace("Garrolio_InOut", "I")
            Else
                strWData = strWData.Replace("Garrolio_InOut", "")
            End If

            strWData = strWData.Replace("Garrolio_PTID", strWPTNum)
            strWData = strWData.Replace("Garrolio_Date", strWMonth)
            strWData = strWData.Replace("GARROLIO_Department_Code", strWKaCode)
            strWData = strWData.Replace("Garrolio_HokenCombi", strWCombi)

            strWData = strWData.Replace("Garrolio_For_Month", "1")

            strWData = strWData.Replace("Garrolio_HokenKubun", "")
            strWData = strWData.Replace("Garrolio_HokenName", "")
            strWData = strWData.Replace("Garrolio_HokenNumber", "")
            strWData = strWData.Replace("Garrolio_HokenKigo", "")
            strWData = strWData.Replace("Garrolio_HokenBango", "")
            strWData = strWData.Replace("Garrolio_KohiKubun", "")
            strWData = strWData.Replace("Garrolio_KohiName", "")
            strWData = strWData.Replace("Garrolio_KohiFNumber", "")
            strWData = strWData.Replace("Garrolio_KohiJNumber", "")

            If intWebORCA = 0 Then
                strWApiUrl = "http://" & strORCA_HOST & ":" & strORCA_PORT & "/api01rv2/medicalgetv2?class=02"
            ElseIf intWebORCA = 1 Then
                strWApiUrl = "http://" & strORCA_HOST & ":" & strORCA_PORT & "/api/api01rv2/medicalgetv2?class=02"
            End If

            Dim postDataBytes As Byte() = Encoding.UTF8.GetBytes(strWData)
            Dim req As HttpWebRequest = DirectCast(WebRequest.Create(strWApiUrl), HttpWebRequest)
            req.Method = "POST"
            req.ContentType = strORCA_CONTENT_TYPE
            req.ContentLength = postDataBytes.Length

            req.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            Dim reqStream As Stream = req.GetRequestStream()
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            intWResult = Write_LogData("API送信（診療行為）:", strWApiUrl)

            System.Threading.Thread.Sleep(1000)
            Result = CType(req.GetResponse(), HttpWebResponse)

            intWResult = Write_LogData("API送信結果（診療行為）:", strWResult)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return "ERROR1"
        End Try

        Try
            If Result IsNot Nothing Then

                Dim ResStream As Stream = Result.GetResponseStream()
                Dim ResReader As StreamReader = New StreamReader(ResStream)
                Dim ResString As String = ResReader.ReadToEnd()
                Result.Close()
                strWBuffer = "<Api_Result type="
                intWResult = ResString.IndexOf(strWBuffer)
                strWResultCode = ResString.Substring(intWResult + strWBuffer.Length + 9, 2)
                If strWResultCode = "00" Then
                    strWResult = "OK" & ResString
                Else
                    strWResult = "NG"
                End If
            Else
                strWResult = "NG"
            End If

        Catch ex As Exception
            strWResult = "ERROR2"
        End Try

        Return strWResult
    End Function

    ''' <summary>
    ''' HTTPS, client-certificate version of ORCA_API_Get_Shinryo_Data, sending the same class 02
    ''' body with an empty in/out field. A request failure returns "ERROR" with no message box. Any
    ''' non-00 result comes back as plain "NG", without the server message the Select cloud path
    ''' adds.
    ''' </summary>
    Public Function ORCA_API_Get_Shinryo_Data_Cloud(ByVal strWPTNum As String, ByVal strWMonth As String, ByVal strWKaCode As String, ByVal strWCombi As String) As String
        Dim strWResult As String = ""
        Dim strWData As String = ""
        Dim Result As System.Net.HttpWebResponse = Nothing
        Dim intWResult As Integer = 0
        Dim strWBuffer As String = ""
        Dim strWResultCode As String = ""
        Dim strWApiUrl As String = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try

            strWData = strShinryo_Base
            strWData = strWData.Replace("Garrolio_InOut", "")
            strWData = strWData.Replace("Garrolio_PTID", strWPTNum)
            strWData = strWData.Replace("Garrolio_Date", strWMonth)
            strWData = strWData.Replace("GARROLIO_Department_Code", strWKaCode)
            strWData = strWData.Replace("Garrolio_HokenCombi", strWCombi)

            strWData = strWData.Replace("Garrolio_For_Month", "1")

            strWData = strWData.Replace("Garrolio_HokenKubun", "")
            strWData = strWData.Replace("Garrolio_HokenName", "")
            strWData = strWData.Replace("Garrolio_HokenNumber", "")
            strWData = strWData.Replace("Garrolio_HokenKigo", "")
            strWData = strWData.Replace("Garrolio_HokenBango", "")
            strWData = strWData.Replace("Garrolio_KohiKubun", "")
            strWData = strWData.Replace("Garrolio_KohiName", "")
            strWData = strWData.Replace("Garrolio_KohiFNumber", "")
            strWData = strWData.Replace("Garrolio_KohiJNumber", "")

            ' Changes the same process-wide TLS settings as the Select cloud sender, on every
            ' call.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12
            System.Net.ServicePointManager.ServerCertificateValidationCallback = Nothing

            If intWebORCA = 0 Then
                strWApiUrl = "https://" & strORCA_HOST & ":" & strORCA_PORT & "/api01rv2/medicalgetv2?class=02"
            Else
                strWApiUrl = "https://" & strORCA_HOST & ":" & strORCA_PORT & "/api/api01rv2/medicalgetv2?class=02"
            End If

            Dim postDataBytes As Byte() = Encoding.UTF8.GetBytes(strWData)
            Dim req As HttpWebRequest = DirectCast(WebRequest.Create(strWApiUrl), HttpWebRequest)

            req.Method = "POST"

            ' The certificate file is read and its key imported into the machine store again on
            ' each call.
            Dim cert As New X509Certificate2
            cert = New X509Certificate2(ReadFileAsBytes(strP12FileName), strP12Password, X509KeyStorageFlags.MachineKeySet Or X509KeyStorageFlags.PersistKeySet)
            req.ClientCertificates.Add(cert)

            req.ContentType = strORCA_CONTENT_TYPE
            req.ContentLength = postDataBytes.Length
            req.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            intWResult = Write_LogData("API送信結果（診療データ取得）:", strWApiUrl)

            Dim reqStream As Stream = req.GetRequestStream()
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            System.Threading.Thread.Sleep(1000)
            Result = CType(req.GetResponse(), HttpWebResponse)

            ' The second log entry is written only after GetResponse returns, so a request that
            ' throws leaves just the URL entry in the log.
            intWResult = Write_LogData("API送信結果（診療データ取得）:", strWResult)

        Catch ex As Exception
            strWResult = "ERROR"
            Return strWResult
        End Try


        Try
            If Result IsNot Nothing Then

                Dim ResStream As Stream = Result.GetResponseStream()
                Dim ResReader As StreamReader = New StreamReader(ResStream)
                Dim ResString As String = ResReader.ReadToEnd()
                Result.Close()
                strWBuffer = "<Api_Result type="
                intWResult = ResString.IndexOf(strWBuffer)
                strWResultCode = ResString.Substring(intWResult + strWBuffer.Length + 9, 2)
                If strWResultCode = "00" Then
                    strWResult = "OK" & ResString
                Else
                    strWResult = "NG"
                End If
            Else
                strWResult = "NG"
            End If

        Catch ex As Exception
            strWResult = "ERROR2"
        End Try

        Return strWResult
    End Function

    ''' <summary>
    ''' Cloud fetch of class 02 with the in/out field set to "I" when strWGainyu is "入院", and empty
    ''' otherwise. Its result strings match ORCA_API_Get_Shinryo_Data_Cloud.
    ''' </summary>
    Public Function ORCA_API_Get_Shinryo_Data_Cloud2(ByVal strWPTNum As String, ByVal strWMonth As String, ByVal strWKaCode As String, ByVal strWCombi As String, ByVal strWGainyu As String) As String
        Dim strWResult As String = ""
        Dim strWData As String = ""
        Dim Result As System.Net.HttpWebResponse = Nothing
        Dim intWResult As Integer = 0
        Dim strWBuffer As String = ""
        Dim strWResultCode As String = ""
        Dim strWApiUrl As String = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try

            strWData = strShinryo_Base

            If strWGainyu = "入院" Then
                strWData = strWData.Replace("Garrolio_InOut", "I")
            Else
                strWData = strWData.Replace("Garrolio_InOut", "")
            End If

            strWData = strWData.Replace("Garrolio_PTID", strWPTNum)
            strWData = strWData.Replace("Garrolio_Date", strWMonth)
            strWData = strWData.Replace("GARROLIO_Department_Code", strWKaCode)
            strWData = strWData.Replace("Garrolio_HokenCombi", strWCombi)

            strWData = strWData.Replace("Garrolio_For_Month", "1")

            strWData = strWData.Replace("Garrolio_HokenKubun", "")
            strWData = strWData.Replace("Garrolio_HokenName", "")
            strWData = strWData.Replace("Garrolio_HokenNumber", "")
            strWData = strWData.Replace("Garrolio_HokenKigo", "")
            strWData = strWData.Replace("Garrolio_HokenBango", "")
            strWData = strWData.Replace("Garrolio_KohiKubun", "")
            strWData = strWData.Replace("Garrolio_KohiName", "")
            strWData = strWData.Replace("Garrolio_KohiFNumber", "")
            strWData = strWData.Replace("Garrolio_KohiJNumber", "")

            ' Process-wide TLS changes, as in the other cloud fetches.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12
            System.Net.ServicePointManager.ServerCertificateValidationCallback = Nothing

            If intWebORCA = 0 Then
                strWApiUrl = "https://" & strORCA_HOST & ":" & strORCA_PORT & "/api01rv2/medicalgetv2?class=02"
            Else
                strWApiUrl = "https://" & strORCA_HOST & ":" & strORCA_PORT & "/api/api01rv2/medicalgetv2?class=02"
            End If

            Dim postDataBytes As Byte() = Encoding.UTF8.GetBytes(strWData)
            Dim req As HttpWebRequest = DirectCast(WebRequest.Create(strWApiUrl), HttpWebRequest)

            req.Method = "POST"

            Dim cert As New X509Certificate2
            cert = New X509Certificate2(ReadFileAsBytes(strP12FileName), strP12Password, X509KeyStorageFlags.MachineKeySet Or X509KeyStorageFlags.PersistKeySet)
            req.ClientCertificates.Add(cert)

            req.ContentType = strORCA_CONTENT_TYPE
            req.ContentLength = postDataBytes.Length
            req.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            intWResult = Write_LogData("API送信結果（診療データ取得）:", strWApiUrl)

            Dim reqStream As Stream = req.GetRequestStream()
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            System.Threading.Thread.Sleep(1000)
            Result = CType(req.GetResponse(), HttpWebResponse)

            intWResult = Write_LogData("API送信結果（診療データ取得）:", strWResult)

        Catch ex As Exception
            strWResult = "ERROR"
            Return strWResult
        End Try


        Try
            If Result IsNot Nothing Then

                Dim ResStream As Stream = Result.GetResponseStream()
                Dim ResReader As StreamReader = New StreamReader(ResStream)
                Dim ResString As String = ResReader.ReadToEnd()
                Result.Close()
                strWBuffer = "<Api_Result type="
                intWResult = ResString.IndexOf(strWBuffer)
                strWResultCode = ResString.Substring(intWResult + strWBuffer.Length + 9, 2)
                If strWResultCode = "00" Then
                    strWResult = "OK" & ResString
                Else
                    strWResult = "NG"
                End If
            Else
                strWResult = "NG"
            End If

        Catch ex As Exception
            strWResult = "ERROR2"
        End Try

        Return strWResult
    End Function

    ''' <summary>
    ''' Identical to ORCA_API_Get_Shinryo_Data_Cloud2 except that it asks for class 03. It returns
    ''' "OK" plus XML, "NG", "ERROR" or "ERROR2".
    ''' </summary>
    Public Function ORCA_API_Get_Shinryo_Data_Cloud3(ByVal strWPTNum As String, ByVal strWMonth As String, ByVal strWKaCode As String, ByVal strWCombi As String, ByVal strWGainyu As String) As String
        Dim strWResult As String = ""
        Dim strWData As String = ""
        Dim Result As System.Net.HttpWebResponse = Nothing
        Dim intWResult As Integer = 0
        Dim strWBuffer As String = ""
        Dim strWResultCode As String = ""
        Dim strWApiUrl As String = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try

            strWData = strShinryo_Base

            If strWGainyu = "入院" Then
                strWData = strWData.Replace("Garrolio_InOut", "I")
            Else
                strWData = strWData.Replace("Garrolio_InOut", "")
            End If

            strWData = strWData.Replace("Garrolio_PTID", strWPTNum)
            strWData = strWData.Replace("Garrolio_Date", strWMonth)
            strWData = strWData.Replace("GARROLIO_Department_Code", strWKaCode)
            strWData = strWData.Replace("Garrolio_HokenCombi", strWCombi)

            strWData = strWData.Replace("Garrolio_For_Month", "1")

            strWData = strWData.Replace("Garrolio_HokenKubun", "")
            strWData = strWData.Replace("Garrolio_HokenName", "")
            strWData = strWData.Replace("Garrolio_HokenNumber", "")
            strWData = strWData.Replace("Garrolio_HokenKigo", "")
            strWData = strWData.Replace("Garrolio_HokenBango", "")
            strWData = strWData.Replace("Garrolio_KohiKubun", "")
            strWData = strWData.Replace("Garrolio_KohiName", "")
            strWData = strWData.Replace("Garrolio_KohiFNumber", "")
            strWData = strWData.Replace("Garrolio_KohiJNumber", "")

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12
            System.Net.ServicePointManager.ServerCertificateValidationCallback = Nothing

            If intWebORCA = 0 Then
                ' The class value in the query is the only difference from Cloud2.
                strWApiUrl = "https://" & strORCA_HOST & ":" & strORCA_PORT & "/api01rv2/medicalgetv2?class=03"
            Else
                strWApiUrl = "https://" & strORCA_HOST & ":" & strORCA_PORT & "/api/api01rv2/medicalgetv2?class=03"
            End If

            Dim postDataBytes As Byte() = Encoding.UTF8.GetBytes(strWData)
            Dim req As HttpWebRequest = DirectCast(WebRequest.Create(strWApiUrl), HttpWebRequest)

            req.Method = "POST"

            Dim cert As New X509Certificate2
            cert = New X509Certificate2(ReadFileAsBytes(strP12FileName), strP12Password, X509KeyStorageFlags.MachineKeySet Or X509KeyStorageFlags.PersistKeySet)
            req.ClientCertificates.Add(cert)

            req.ContentType = strORCA_CONTENT_TYPE
            req.ContentLength = postDataBytes.Length
            req.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            intWResult = Write_LogData("API送信結果（診療データ取得）:", strWApiUrl)

            Dim reqStream As Stream = req.GetRequestStream()
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            System.Threading.Thread.Sleep(1000)
            Result = CType(req.GetResponse(), HttpWebResponse)

            intWResult = Write_LogData("API送信結果（診療データ取得）:", strWResult)

        Catch ex As Exception
            strWResult = "ERROR"
            Return strWResult
        End Try


        Try
            If Result IsNot Nothing Then

                Dim ResStream As Stream = Result.GetResponseStream()
                Dim ResReader As StreamReader = New StreamReader(ResStream)
                Dim ResString As String = ResReader.ReadToEnd()
                Result.Close()
                strWBuffer = "<Api_Result type="
                intWResult = ResString.IndexOf(strWBuffer)
                strWResultCode = ResString.Substring(intWResult + strWBuffer.Length + 9, 2)
                If strWResultCode = "00" Then
                    strWResult = "OK" & ResString
                Else
                    strWResult = "NG"
                End If
            Else
                strWResult = "NG"
            End If

        Catch ex As Exception
            strWResult = "ERROR2"
        End Try

        Return strWResult
    End Function

    ''' <summary>
    ''' Uses the Dennum template. HokenCombi is sent empty, and Garrolio_DenpyoNum carries
    ''' strWDenNum.
    ''' </summary>
    Public Function ORCA_API_Get_Shinryo_DataDenNum(ByVal strWPTNum As String, ByVal strWMonth As String, ByVal strWKaCode As String, ByVal strWCombi As String, ByVal strWDenNum As String) As String
        Dim strWResult As String = ""
        Dim strWData As String = ""
        Dim Result As System.Net.HttpWebResponse = Nothing
        Dim intWResult As Integer = 0
        Dim strWBuffer As String = ""
        Dim strWResultCode As String = ""
        Dim strWApiUrl As String = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try

            ' Sends over plain HTTP to class 02 and returns the same strings as
            ' ORCA_API_Get_Shinryo_Data ("OK" plus XML, "NG", "ERROR1", "ERROR2"); only the
            ' template and the slip-number token differ.
            strWData = strShinryo_Base_Dennum
            strWData = strWData.Replace("Garrolio_InOut", "")
            strWData = strWData.Replace("Garrolio_PTID", strWPTNum)
            strWData = strWData.Replace("Garrolio_Date", strWMonth)
            strWData = strWData.Replace("GARROLIO_Department_Code", strWKaCode)

            strWData = strWData.Replace("Garrolio_HokenCombi", "")
            strWData = strWData.Replace("Garrolio_DenpyoNum", strWDenNum)

            strWData = strWData.Replace("Garrolio_For_Month", "1")

            strWData = strWData.Replace("Garrolio_HokenKubun", "")
            strWData = strWData.Replace("Garrolio_HokenName", "")
            strWData = strWData.Replace("Garrolio_HokenNumber", "")
            strWData = strWData.Replace("Garrolio_HokenKigo", "")
            strWData = strWData.Replace("Garrolio_HokenBango", "")
            strWData = strWData.Replace("Garrolio_KohiKubun", "")
            strWData = strWData.Replace("Garrolio_KohiName", "")
            strWData = strWData.Replace("Garrolio_KohiFNumber", "")
            strWData = strWData.Replace("Garrolio_KohiJNumber", "")

            If intWebORCA = 0 Then
                strWApiUrl = "http://" & strORCA_HOST & ":" & strORCA_PORT & "/api01rv2/medicalgetv2?class=02"
            ElseIf intWebORCA = 1 Then
                strWApiUrl = "http://" & strORCA_HOST & ":" & strORCA_PORT & "/api/api01rv2/medicalgetv2?class=02"
            End If

            Dim postDataBytes As Byte() = Encoding.UTF8.GetBytes(strWData)
            Dim req As HttpWebRequest = DirectCast(WebRequest.Create(strWApiUrl), HttpWebRequest)
            req.Method = "POST"
            req.ContentType = strORCA_CONTENT_TYPE
            req.ContentLength = postDataBytes.Length

            req.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            Dim reqStream As Stream = req.GetRequestStream()
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            ' The DenNum suffix on both log labels separates these requests from the ordinary
            ' class 02 fetch in the log.
            intWResult = Write_LogData("API送信（診療行為）DenNum:", strWApiUrl)

            System.Threading.Thread.Sleep(1000)
            Result = CType(req.GetResponse(), HttpWebResponse)

            intWResult = Write_LogData("API送信結果（診療行為）DenNum:", strWResult)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return "ERROR1"
        End Try

        Try
            If Result IsNot Nothing Then

                Dim ResStream As Stream = Result.GetResponseStream()
                Dim ResReader As StreamReader = New StreamReader(ResStream)
                Dim ResString As String = ResReader.ReadToEnd()
                Result.Close()
                strWBuffer = "<Api_Result type="
                intWResult = ResString.IndexOf(strWBuffer)
                strWResultCode = ResString.Substring(intWResult + strWBuffer.Length + 9, 2)
                If strWResultCode = "00" Then
                    strWResult = "OK" & ResString
                Else
                    strWResult = "NG"
                End If
            Else
                strWResult = "NG"
            End If

        Catch ex As Exception
            strWResult = "ERROR2"
        End Try

        Return strWResult
    End Function

    ''' <summary>
    ''' Plain-HTTP class 02 fetch used for the medication check, with the same body as
    ''' ORCA_API_Get_Shinryo_Data. A failed request returns "ERROR" silently instead of showing a
    ''' message box, and only the URL is logged. Results are "OK" plus XML, "NG", "ERROR" or
    ''' "ERROR2".
    ''' </summary>
    Public Function ORCA_API_Get_Shinryo_Toyaku_Check(ByVal strWPTNum As String, ByVal strWMonth As String, ByVal strWKaCode As String, ByVal strWCombi As String) As String
        Dim strWResult As String = ""
        Dim intResult As Integer = 0
        Dim strWData As String = ""
        Dim intResult2 As Integer = 0
        Dim Result As System.Net.HttpWebResponse = Nothing
        Dim intWResult As Integer = 0
        Dim strWBuffer As String = ""
        Dim strWResultCode As String = ""
        Dim strWApiUrl As String = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try

            strWData = strShinryo_Base
            strWData = strWData.Replace("Garrolio_InOut", "")
            strWData = strWData.Replace("Garrolio_PTID", strWPTNum)
            strWData = strWData.Replace("Garrolio_Date", strWMonth)
            strWData = strWData.Replace("GARROLIO_Department_Code", strWKaCode)
            strWData = strWData.Replace("Garrolio_HokenCombi", strWCombi)

            strWData = strWData.Replace("Garrolio_For_Month", "1")

            strWData = strWData.Replace("Garrolio_HokenKubun", "")
            strWData = strWData.Replace("Garrolio_HokenName", "")
            strWData = strWData.Replace("Garrolio_HokenNumber", "")
            strWData = strWData.Replace("Garrolio_HokenKigo", "")
            strWData = strWData.Replace("Garrolio_HokenBango", "")
            strWData = strWData.Replace("Garrolio_KohiKubun", "")
            strWData = strWData.Replace("Garrolio_KohiName", "")
            strWData = strWData.Replace("Garrolio_KohiFNumber", "")
            strWData = strWData.Replace("Garrolio_KohiJNumber", "")

            ' Any intWebORCA other than 0 takes the /api path here, whereas in
            ' ORCA_API_Get_Shinryo_Data only 1 does.
            If intWebORCA = 0 Then
                strWApiUrl = "http://" & strORCA_HOST & ":" & strORCA_PORT & "/api01rv2/medicalgetv2?class=02"
            Else
                strWApiUrl = "http://" & strORCA_HOST & ":" & strORCA_PORT & "/api/api01rv2/medicalgetv2?class=02"
            End If

            Dim postDataBytes As Byte() = Encoding.UTF8.GetBytes(strWData)
            Dim req As HttpWebRequest = DirectCast(WebRequest.Create(strWApiUrl), HttpWebRequest)
            req.Method = "POST"
            req.ContentType = strORCA_CONTENT_TYPE
            req.ContentLength = postDataBytes.Length
            req.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            ' The URL is logged under the medication-check label before the body is written.
            intResult2 = Write_LogData("API送信結果（診療データ投薬チェック）:", strWApiUrl)

            Dim reqStream As Stream = req.GetRequestStream()
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            System.Threading.Thread.Sleep(1000)
            Result = CType(req.GetResponse(), HttpWebResponse)

        Catch ex As Exception
            intResult = 0
            strWResult = "ERROR"
            Return strWResult
        End Try


        Try
            If Result IsNot Nothing Then

                Dim ResStream As Stream = Result.GetResponseStream()
                Dim ResReader As StreamReader = New StreamReader(ResStream)
                Dim ResString As String = ResReader.ReadToEnd()
                Result.Close()
                strWBuffer = "<Api_Result type="
                intWResult = ResString.IndexOf(strWBuffer)
                strWResultCode = ResString.Substring(intWResult + strWBuffer.Length + 9, 2)
                If strWResultCode = "00" Then
                    strWResult = "OK" & ResString
                Else
                    intResult = 0
                    strWResult = "NG"
                End If
            Else
                intResult = 0
                strWResult = "NG"
            End If
        Catch ex As Exception
            strWResult = "ERROR2"
            intResult = 0
        End Try

        Return strWResult
    End Function

    ''' <summary>
    ''' Same as ORCA_API_Get_Shinryo_Toyaku_Check, except that the in/out field is "I" when
    ''' strWGainyu is "入院" and empty otherwise.
    ''' </summary>
    Public Function ORCA_API_Get_Shinryo_Toyaku_Check2(ByVal strWPTNum As String, ByVal strWMonth As String, ByVal strWKaCode As String, ByVal strWCombi As String, ByVal strWGainyu As String) As String
        Dim strWResult As String = ""
        Dim intResult As Integer = 0
        Dim strWData As String = ""
        Dim intResult2 As Integer = 0
        Dim Result As System.Net.HttpWebResponse = Nothing
        Dim intWResult As Integer = 0
        Dim strWBuffer As String = ""
        Dim strWResultCode As String = ""
        Dim strWApiUrl As String = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try

            strWData = strShinryo_Base

            If strWGainyu = "入院" Then
                strWData = strWData.Replace("Garrolio_InOut", "I")
            Else
                strWData = strWData.Replace("Garrolio_InOut", "")
            End If

            strWData = strWData.Replace("Garrolio_PTID", strWPTNum)
            strWData = strWData.Replace("Garrolio_Date", strWMonth)
            strWData = strWData.Replace("GARROLIO_Department_Code", strWKaCode)
            strWData = strWData.Replace("Garrolio_HokenCombi", strWCombi)

            strWData = strWData.Replace("Garrolio_For_Month", "1")

            strWData = strWData.Replace("Garrolio_HokenKubun", "")
            strWData = strWData.Replace("Garrolio_HokenName", "")
            strWData = strWData.Replace("Garrolio_HokenNumber", "")
            strWData = strWData.Replace("Garrolio_HokenKigo", "")
            strWData = strWData.Replace("Garrolio_HokenBango", "")
            strWData = strWData.Replace("Garrolio_KohiKubun", "")
            strWData = strWData.Replace("Garrolio_KohiName", "")
            strWData = strWData.Replace("Garrolio_KohiFNumber", "")
            strWData = strWData.Replace("Garrolio_KohiJNumber", "")

            If intWebORCA = 0 Then
                strWApiUrl = "http://" & strORCA_HOST & ":" & strORCA_PORT & "/api01rv2/medicalgetv2?class=02"
            Else
                strWApiUrl = "http://" & strORCA_HOST & ":" & strORCA_PORT & "/api/api01rv2/medicalgetv2?class=02"
            End If

            Dim postDataBytes As Byte() = Encoding.UTF8.GetBytes(strWData)
            Dim req As HttpWebRequest = DirectCast(WebRequest.Create(strWApiUrl), HttpWebRequest)
            req.Method = "POST"
            req.ContentType = strORCA_CONTENT_TYPE
            req.ContentLength = postDataBytes.Length
            req.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            intResult2 = Write_LogData("API送信結果（診療データ投薬チェック）:", strWApiUrl)

            Dim reqStream As Stream = req.GetRequestStream()
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            System.Threading.Thread.Sleep(1000)
            Result = CType(req.GetResponse(), HttpWebResponse)

        Catch ex As Exception
            intResult = 0
            strWResult = "ERROR"
            Return strWResult
        End Try


        Try
            If Result IsNot Nothing Then

                Dim ResStream As Stream = Result.GetResponseStream()
                Dim ResReader As StreamReader = New StreamReader(ResStream)
                Dim ResString As String = ResReader.ReadToEnd()
                Result.Close()
                strWBuffer = "<Api_Result type="
                intWResult = ResString.IndexOf(strWBuffer)
                strWResultCode = ResString.Substring(intWResult + strWBuffer.Length + 9, 2)
                If strWResultCode = "00" Then
                    strWResult = "OK" & ResString
                Else
                    intResult = 0
                    strWResult = "NG"
                End If
            Else
                intResult = 0
                strWResult = "NG"
            End If
        Catch ex As Exception
            strWResult = "ERROR2"
            intResult = 0
        End Try

        Return strWResult
    End Function


    ''' <summary>
    ''' HTTPS, client-certificate version of the medication-check fetch. It makes the same
    ''' process-wide TLS changes and returns "OK" plus XML, "NG", "ERROR" or "ERROR2".
    ''' </summary>
    Public Function ORCA_API_Get_Shinryo_Toyaku_Check_Cloud(ByVal strWPTNum As String, ByVal strWMonth As String, ByVal strWKaCode As String, ByVal strWCombi As String) As String
        Dim strWResult As String = ""
        Dim intResult As Integer = 0
        Dim strWData As String = ""
        Dim intResult2 As Integer = 0
        Dim Result As System.Net.HttpWebResponse = Nothing
        Dim intWResult As Integer = 0
        Dim strWBuffer As String = ""
        Dim strWResultCode As String = ""
        Dim strWApiUrl As String = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try

            strWData = strShinryo_Base
            strWData = strWData.Replace("Garrolio_InOut", "")
            strWData = strWData.Replace("Garrolio_PTID", strWPTNum)
            strWData = strWData.Replace("Garrolio_Date", strWMonth)
            strWData = strWData.Replace("GARROLIO_Department_Code", strWKaCode)
            strWData = strWData.Replace("Garrolio_HokenCombi", strWCombi)

            strWData = strWData.Replace("Garrolio_For_Month", "1")

            strWData = strWData.Replace("Garrolio_HokenKubun", "")
            strWData = strWData.Replace("Garrolio_HokenName", "")
            strWData = strWData.Replace("Garrolio_HokenNumber", "")
            strWData = strWData.Replace("Garrolio_HokenKigo", "")
            strWData = strWData.Replace("Garrolio_HokenBango", "")
            strWData = strWData.Replace("Garrolio_KohiKubun", "")
            strWData = strWData.Replace("Garrolio_KohiName", "")
            strWData = strWData.Replace("Garrolio_KohiFNumber", "")
            strWData = strWData.Replace("Garrolio_KohiJNumber", "")

            ' Process-wide settings, reapplied on each call.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12
            System.Net.ServicePointManager.ServerCertificateValidationCallback = Nothing

            If intWebORCA = 0 Then
                strWApiUrl = "https://" & strORCA_HOST & ":" & strORCA_PORT & "/api01rv2/medicalgetv2?class=02"
            Else
                strWApiUrl = "https://" & strORCA_HOST & ":" & strORCA_PORT & "/api/api01rv2/medicalgetv2?class=02"
            End If

            Dim postDataBytes As Byte() = Encoding.UTF8.GetBytes(strWData)
            Dim req As HttpWebRequest = DirectCast(WebRequest.Create(strWApiUrl), HttpWebRequest)
            req.Method = "POST"

            Dim cert As New X509Certificate2
            cert = New X509Certificate2(ReadFileAsBytes(strP12FileName), strP12Password, X509KeyStorageFlags.MachineKeySet Or X509KeyStorageFlags.PersistKeySet)
            req.ClientCertificates.Add(cert)

            req.ContentType = strORCA_CONTENT_TYPE
            req.ContentLength = postDataBytes.Length
            req.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            intResult2 = Write_LogData("API送信結果（診療データ投薬チェック）:", strWApiUrl)

            Dim reqStream As Stream = req.GetRequestStream()
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            System.Threading.Thread.Sleep(1000)
            Result = CType(req.GetResponse(), HttpWebResponse)

        Catch ex As Exception
            intResult = 0
            strWResult = "ERROR"
            Return strWResult
        End Try


        Try
            If Result IsNot Nothing Then

                Dim ResStream As Stream = Result.GetResponseStream()
                Dim ResReader As StreamReader = New StreamReader(ResStream)
                Dim ResString As String = ResReader.ReadToEnd()
                Result.Close()
                strWBuffer = "<Api_Result type="
                intWResult = ResString.IndexOf(strWBuffer)
                strWResultCode = ResString.Substring(intWResult + strWBuffer.Length + 9, 2)
                If strWResultCode = "00" Then
                    strWResult = "OK" & ResString
                Else
                    intResult = 0
                    strWResult = "NG"
                End If
            Else
                intResult = 0
                strWResult = "NG"
            End If
        Catch ex As Exception
            strWResult = "ERROR2"
            intResult = 0
        End Try

        Return strWResult
    End Function

    ''' <summary>
    ''' Cloud medication-check fetch whose in/out field follows strWGainyu, where "入院" gives "I".
    ''' Otherwise identical to ORCA_API_Get_Shinryo_Toyaku_Check_Cloud.
    ''' </summary>
    Public Function ORCA_API_Get_Shinryo_Toyaku_Check_Cloud2(ByVal strWPTNum As String, ByVal strWMonth As String, ByVal strWKaCode As String, ByVal strWCombi As String, ByVal strWGainyu As String) As String
        Dim strWResult As String = ""
        Dim intResult As Integer = 0
        Dim strWData As String = ""
        Dim intResult2 As Integer = 0
        Dim Result As System.Net.HttpWebResponse = Nothing
        Dim intWResult As Integer = 0
        Dim strWBuffer As String = ""
        Dim strWResultCode As String = ""
        Dim strWApiUrl As String = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try

            strWData = strShinryo_Base

            If strWGainyu = "入院" Then
                strWData = strWData.Replace("Garrolio_InOut", "I")
            Else
                strWData = strWData.Replace("Garrolio_InOut", "")
            End If

            strWData = strWData.Replace("Garrolio_PTID", strWPTNum)
            strWData = strWData.Replace("Garrolio_Date", strWMonth)
            strWData = strWData.Replace("GARROLIO_Department_Code", strWKaCode)
            strWData = strWData.Replace("Garrolio_HokenCombi", strWCombi)

            strWData = strWData.Replace("Garrolio_For_Month", "1")

            strWData = strWData.Replace("Garrolio_HokenKubun", "")
            strWData = strWData.Replace("Garrolio_HokenName", "")
            strWData = strWData.Replace("Garrolio_HokenNumber", "")
            strWData = strWData.Replace("Garrolio_HokenKigo", "")
            strWData = strWData.Replace("Garrolio_HokenBango", "")
            strWData = strWData.Replace("Garrolio_KohiKubun", "")
            strWData = strWData.Replace("Garrolio_KohiName", "")
            strWData = strWData.Replace("Garrolio_KohiFNumber", "")
            strWData = strWData.Replace("Garrolio_KohiJNumber", "")

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12
            System.Net.ServicePointManager.ServerCertificateValidationCallback = Nothing

            If intWebORCA = 0 Then
                strWApiUrl = "https://" & strORCA_HOST & ":" & strORCA_PORT & "/api01rv2/medicalgetv2?class=02"
            Else
                strWApiUrl = "https://" & strORCA_HOST & ":" & strORCA_PORT & "/api/api01rv2/medicalgetv2?class=02"
            End If

            Dim postDataBytes As Byte() = Encoding.UTF8.GetBytes(strWData)
            Dim req As HttpWebRequest = DirectCast(WebRequest.Create(strWApiUrl), HttpWebRequest)
            req.Method = "POST"

            Dim cert As New X509Certificate2
            cert = New X509Certificate2(ReadFileAsBytes(strP12FileName), strP12Password, X509KeyStorageFlags.MachineKeySet Or X509KeyStorageFlags.PersistKeySet)
            req.ClientCertificates.Add(cert)

            req.ContentType = strORCA_CONTENT_TYPE
            req.ContentLength = postDataBytes.Length
            req.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            intResult2 = Write_LogData("API送信結果（診療データ投薬チェック）:", strWApiUrl)

            Dim reqStream As Stream = req.GetRequestStream()
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            System.Threading.Thread.Sleep(1000)
            Result = CType(req.GetResponse(), HttpWebResponse)

        Catch ex As Exception
            intResult = 0
            strWResult = "ERROR"
            Return strWResult
        End Try


        Try
            If Result IsNot Nothing Then

                Dim ResStream As Stream = Result.GetResponseStream()
                Dim ResReader As StreamReader = New StreamReader(ResStream)
                Dim ResString As String = ResReader.ReadToEnd()
                Result.Close()
                strWBuffer = "<Api_Result type="
                intWResult = ResString.IndexOf(strWBuffer)
                strWResultCode = ResString.Substring(intWResult + strWBuffer.Length + 9, 2)
                If strWResultCode = "00" Then
                    strWResult = "OK" & ResString
                Else
                    intResult = 0
                    strWResult = "NG"
                End If
            Else
                intResult = 0
                strWResult = "NG"
            End If
        Catch ex As Exception
            strWResult = "ERROR2"
            intResult = 0
        End Try

        Return strWResult
    End Function

    ''' <summary>
    ''' Plain-HTTP fetch of class 04. On result 00 the reply goes to Set_ORCA_Shinryo_Zaiten and
    ''' only "OK" is returned, so the caller never receives the XML. Otherwise the result is "NG",
    ''' "ERROR1" after a message box, or "ERROR2".
    ''' </summary>
    Public Function ORCA_API_Get_Shinryo_Zaiten(ByVal strWPTNum As String, ByVal strWMonth As String, ByVal strWKaCode As String, ByVal strWCombi As String) As String
        Dim strWResult As String = ""
        Dim strWData As String = ""
        Dim Result As System.Net.HttpWebResponse = Nothing
        Dim intWResult As Integer = 0
        Dim intWCount As Integer = 0
        Dim strWBuffer As String = ""
        Dim strWResultCode As String = ""
        Dim strWApiUrl As String = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try

            strWData = strShinryo_Base
            strWData = strWData.Replace("Garrolio_InOut", "")
            ' The token order differs from the other builders, but this has no effect because no
            ' token name contains another.
            strWData = strWData.Replace("Garrolio_For_Month", "1")
            strWData = strWData.Replace("Garrolio_PTID", strWPTNum)
            strWData = strWData.Replace("Garrolio_Date", strWMonth)
            strWData = strWData.Replace("GARROLIO_Department_Code", strWKaCode)
            strWData = strWData.Replace("Garrolio_HokenCombi", strWCombi)
            strWData = strWData.Replace("Garrolio_HokenKubun", "")
            strWData = strWData.Replace("Garrolio_HokenName", "")
            strWData = strWData.Replace("Garrolio_HokenNumber", "")
            strWData = strWData.Replace("Garrolio_HokenKigo", "")
            strWData = strWData.Replace("Garrolio_HokenBango", "")
            strWData = strWData.Replace("Garrolio_KohiKubun", "")
            strWData = strWData.Replace("Garrolio_KohiName", "")
            strWData = strWData.Replace("Garrolio_KohiFNumber", "")
            strWData = strWData.Replace("Garrolio_KohiJNumber", "")

            If intWebORCA = 0 Then
                strWApiUrl = "http://" & strORCA_HOST & ":" & strORCA_PORT & "/api01rv2/medicalgetv2?class=04"
            ElseIf intWebORCA = 1 Then
                strWApiUrl = "http://" & strORCA_HOST & ":" & strORCA_PORT & "/api/api01rv2/medicalgetv2?class=04"
            End If

            Dim postDataBytes As Byte() = Encoding.UTF8.GetBytes(strWData)
            Dim req As HttpWebRequest = DirectCast(WebRequest.Create(strWApiUrl), HttpWebRequest)
            req.Method = "POST"
            req.ContentType = strORCA_CONTENT_TYPE
            req.ContentLength = postDataBytes.Length
            req.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            Dim reqStream As Stream = req.GetRequestStream()
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            intWResult = Write_LogData("API送信（診療剤点数）:", strWApiUrl)

            System.Threading.Thread.Sleep(1000)
            Result = CType(req.GetResponse(), HttpWebResponse)

            intWResult = Write_LogData("API送信結果（診療剤点数）:", strWResult)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return "ERROR1"
        End Try

        Try
            If Result IsNot Nothing Then

                Dim ResStream As Stream = Result.GetResponseStream()
                Dim ResReader As StreamReader = New StreamReader(ResStream)
                Dim ResString As String = ResReader.ReadToEnd()
                Result.Close()
                strWBuffer = "<Api_Result type="
                intWResult = ResString.IndexOf(strWBuffer)
                strWResultCode = ResString.Substring(intWResult + strWBuffer.Length + 9, 2)
                If strWResultCode = "00" Then
                    ' The parser's return value goes into intWCount. What the caller sees depends
                    ' only on the result code.
                    intWCount = Set_ORCA_Shinryo_Zaiten(ResString)
                    strWResult = "OK"
                Else
                    strWResult = "NG"
                End If
            Else
                strWResult = "NG"
            End If

        Catch ex As Exception
            strWResult = "ERROR2"
        End Try

        Return strWResult
    End Function

    ''' <summary>
    ''' HTTPS fetch of class 04. On result 00 it runs Check_ORCA_Zaiten_Toyaku over the reply and
    ''' returns "OK" followed by that function's day list, e.g. "OK5,12" for Medical_Day values 5
    ''' and 12. Other results are "NG", "ERROR" or "ERROR2".
    ''' </summary>
    Public Function ORCA_API_Get_Shinryo_Zaiten_Cloud(ByVal strWPTNum As String, ByVal strWMonth As String, ByVal strWKaCode As String, ByVal strWCombi As String) As String
        Dim strWResult As String = ""
        Dim strWData As String = ""
        Dim Result As System.Net.HttpWebResponse = Nothing
        Dim intWResult As Integer = 0
        Dim strWBuffer As String = ""
        Dim strWResultCode As String = ""
        Dim strWApiUrl As String = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try

            strWData = strShinryo_Base
            strWData = strWData.Replace("Garrolio_InOut", "")
            strWData = strWData.Replace("Garrolio_PTID", strWPTNum)
            strWData = strWData.Replace("Garrolio_Date", strWMonth)
            strWData = strWData.Replace("GARROLIO_Department_Code", strWKaCode)
            strWData = strWData.Replace("Garrolio_HokenCombi", strWCombi)

            strWData = strWData.Replace("Garrolio_For_Month", "1")

            strWData = strWData.Replace("Garrolio_HokenKubun", "")
            strWData = strWData.Replace("Garrolio_HokenName", "")
            strWData = strWData.Replace("Garrolio_HokenNumber", "")
            strWData = strWData.Replace("Garrolio_HokenKigo", "")
            strWData = strWData.Replace("Garrolio_HokenBango", "")
            strWData = strWData.Replace("Garrolio_KohiKubun", "")
            strWData = strWData.Replace("Garrolio_KohiName", "")
            strWData = strWData.Replace("Garrolio_KohiFNumber", "")
            strWData = strWData.Replace("Garrolio_KohiJNumber", "")

            ' Process-wide TLS settings, as in the other cloud fetches.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12
            System.Net.ServicePointManager.ServerCertificateValidationCallback = Nothing

            If intWebORCA = 0 Then
                strWApiUrl = "https://" & strORCA_HOST & ":" & strORCA_PORT & "/api01rv2/medicalgetv2?class=04"
            Else
                strWApiUrl = "https://" & strORCA_HOST & ":" & strORCA_PORT & "/api/api01rv2/medicalgetv2?class=04"
            End If

            Dim postDataBytes As Byte() = Encoding.UTF8.GetBytes(strWData)
            Dim req As HttpWebRequest = DirectCast(WebRequest.Create(strWApiUrl), HttpWebRequest)
            req.Method = "POST"

            Dim cert As New X509Certificate2
            cert = New X509Certificate2(ReadFileAsBytes(strP12FileName), strP12Password, X509KeyStorageFlags.MachineKeySet Or X509KeyStorageFlags.PersistKeySet)
            req.ClientCertificates.Add(cert)

            req.ContentType = strORCA_CONTENT_TYPE
            req.ContentLength = postDataBytes.Length
            req.Credentials = New NetworkCredential(strORCA_USER, strORCA_PASSWD)

            intWResult = Write_LogData("API送信結果（診療剤点数）:", strWApiUrl)

            Dim reqStream As Stream = req.GetRequestStream()
            reqStream.Write(postDataBytes, 0, postDataBytes.Length)
            reqStream.Close()

            System.Threading.Thread.Sleep(1000)
            Result = CType(req.GetResponse(), HttpWebResponse)

            intWResult = Write_LogData("API送信結果（診療剤点数）:", strWResult)

        Catch ex As Exception
            strWResult = "ERROR"
            Return strWResult
        End Try


        Try
            If Result IsNot Nothing Then

                Dim ResStream As Stream = Result.GetResponseStream()
                Dim ResReader As StreamReader = New StreamReader(ResStream)
                Dim ResString As String = ResReader.ReadToEnd()
                Result.Close()
                strWBuffer = "<Api_Result type="
                intWResult = ResString.IndexOf(strWBuffer)
                strWResultCode = ResString.Substring(intWResult + strWBuffer.Length + 9, 2)
                If strWResultCode = "00" Then
                    ' Check_ORCA_Zaiten_Toyaku catches its own errors and returns "". A reply it
                    ' cannot scan therefore still yields a bare "OK" here, the same as a reply
                    ' with no hits.
                    strWResult = Check_ORCA_Zaiten_Toyaku(ResString)
                    strWResult = "OK" & strWResult
                Else
                    strWResult = "NG"
                End If
            Else
                strWResult = "NG"
            End If

        Catch ex As Exception
            strWResult = "ERROR2"
        End Try

        Return strWResult
    End Function

    ''' <summary>
    ''' Clears all ShinryoData arrays, then stores each Medical_List_Information_child block as one
    ''' entry from index 1, with its Perform_Day_Information_child blocks as columns from 1. Always
    ''' returns 0, so success shows only through intShinryoData_Count. An exception such as a 401st
    ''' entry, a 32nd day block or a missing close tag is logged, leaves the count at 0 and keeps
    ''' the entries stored before it.
    ''' </summary>
    Public Function Set_ORCA_Shinryo_Data(ByVal strWWData As String) As Integer
        Dim ii As Integer = 0
        Dim jj As Integer = 0
        Dim intStartPosition As Integer = 0
        Dim intEndPosition As Integer = 0
        Dim intZaiCount As Integer = 0
        Dim intDayCount As Integer = 0
        Dim strJson As String = ""
        Dim strJson2 As String = ""
        Dim intStartPosition2 As Integer = 0
        Dim intEndPosition2 As Integer = 0
        Dim intResult2 As Integer = 0

        Try
            ' Clears the full 0 to 400 range, so entries from a longer earlier reply cannot linger
            ' after a shorter one.
            For ii = 0 To 400
                strShinryoData_syuNum(ii) = ""
                strShinryoData_syuName(ii) = ""
                strShinryoData_Code(ii) = ""
                strShinryoData_Name(ii) = ""
                strShinryoData_Unit_Code(ii) = ""
                strShinryoData_Unit_Name(ii) = ""
                strShinryoData_Hokatu(ii) = ""
                strShinryoData_Hokatu_Zai(ii) = ""
                strShinryoData_Calendar(ii) = ""
                strShinryoData_Zai(ii) = ""
                For jj = 0 To 31
                    strShinryoData_Day(ii, jj) = ""
                    strShinryoData_DayGT(ii, jj) = ""
                Next

            Next
            intShinryoData_Count = 0
            intStartPosition = 1
            intZaiCount = 0
            intDayCount = 0
            Do
                ' Searches the whole reply rather than a cut-out block, so list children are
                ' collected wherever they appear. The search starts at index 1.
                intStartPosition = strWWData.IndexOf("<Medical_List_Information_child type=", intStartPosition)
                intEndPosition = strWWData.IndexOf("</Medical_List_Information_child>", intStartPosition + 1)
                If intStartPosition = -1 Then
                    Exit Do
                End If
                ' Incremented before the cut, so entry numbers start at 1.
                intZaiCount = intZaiCount + 1
                strJson = strWWData.Substring(intStartPosition, intEndPosition - intStartPosition)

                strShinryoData_syuNum(intZaiCount) = Get_XML_Key_Value(strJson, "Medical_Class")
                strShinryoData_syuName(intZaiCount) = Get_XML_Key_Value(strJson, "Medical_Class_Name")
                strShinryoData_Code(intZaiCount) = Get_XML_Key_Value(strJson, "Medication_Code")
                strShinryoData_Name(intZaiCount) = Get_XML_Key_Value(strJson, "Medication_Name")
                strShinryoData_Unit_Code(intZaiCount) = Get_XML_Key_Value(strJson, "Unit_Code")
                strShinryoData_Unit_Name(intZaiCount) = Get_XML_Key_Value(strJson, "Unit_Code_Name")
                strShinryoData_Hokatu(intZaiCount) = Get_XML_Key_Value(strJson, "Medical_Class_code")
                strShinryoData_Hokatu_Zai(intZaiCount) = Get_XML_Key_Value(strJson, "Medical_Inclusion_Class")
                strShinryoData_Calendar(intZaiCount) = Get_XML_Key_Value(strJson, "Perform_Calendar")

                ' Each entry's day search restarts at index 1 of that entry's own block.
                intStartPosition2 = 1
                Do
                    intStartPosition2 = strJson.IndexOf("<Perform_Day_Information_child type=", intStartPosition2)
                    intEndPosition2 = strJson.IndexOf("</Perform_Day_Information_child>", intStartPosition2 + 1)
                    If intStartPosition2 = -1 Then
                        Exit Do
                    End If
                    strJson2 = strJson.Substring(intStartPosition2, intEndPosition2 - intStartPosition2)
                    intDayCount = intDayCount + 1
                    strShinryoData_Day(intZaiCount, intDayCount) = Get_XML_Key_Value(strJson2, "Perform_Day")
                    strShinryoData_DayGT(intZaiCount, intDayCount) = Get_XML_Key_Value(strJson2, "Perform_Day_Number")
                    intStartPosition2 = intEndPosition2
                Loop
                ' Both branches store the day count, converted implicitly from Integer to String,
                ' e.g. "0" for none or "3" for three blocks.
                If intDayCount = 0 Then
                    strShinryoData_Zai(intZaiCount) = 0
                Else
                    strShinryoData_Zai(intZaiCount) = intDayCount
                End If
                ' Reset so the next entry fills its day columns from 1 again.
                intDayCount = 0
                intStartPosition = intEndPosition
            Loop
            ' Published last, so readers see the new count only after every entry has been stored.
            intShinryoData_Count = intZaiCount

        Catch ex As Exception
            ' Errors are logged, not rethrown, and the caller still gets 0.
            intResult2 = Write_LogData("診療データセット　エラー:", ex.Message)
        End Try
        Return 0

    End Function

    ''' <summary>
    ''' Clears the Zai arrays and remarks, then walks the records of the reply's Medical_Information
    ''' block. Each record whose class passes Check_Kubun_Yakuzai becomes one group from index 1,
    ''' and its Medication_info_child blocks become detail columns. Records with class 980 or 982
    ''' set the matching remark. Any exception ends the parse silently; groups stored so far remain
    ''' but intZaiTotalCount stays 0. Always returns 0.
    ''' </summary>
    Public Function Set_ORCA_Shinryo_Toyaku(ByVal strWWData As String) As Integer
        Dim ii As Integer = 0
        Dim jj As Integer = 0
        Dim intStartPosition As Integer = 0
        Dim intEndPosition As Integer = 0
        Dim strWEachData As String = ""
        Dim strWDetailData As String = ""
        Dim intZaiCount As Integer = 0
        Dim intDayCount As Integer = 0
        Dim intStartPosition2 As Integer = 0
        Dim intEndPosition2 As Integer = 0

        Dim strWKubun As String = ""
        Dim strWDepartCode As String = ""
        Dim strWDepartName As String = ""
        Dim strWDoctorCode As String = ""
        Dim strWHoken As String = ""
        Dim strWSyoho As String = ""
        Dim strWSyohoWork As String = ""
        Dim strWYakkyu As String = ""

        Try

            ' Clears indexes 0 to 100 in both dimensions, so a shorter reply leaves no groups or
            ' details from an earlier one.
            For ii = 0 To 100
                strZaiNumber(ii) = ""
                strZaisyuNumber(ii) = ""
                strZaisyuName(ii) = ""
                strZaiKaCode(ii) = ""
                strZaiDoctorCode(ii) = ""
                strZaiHoken(ii) = ""
                strZaiNisuu(ii) = ""
                intZaiDetailCount(ii) = 0

                For jj = 0 To 100
                    strZaiSryCD(ii, jj) = ""
                    strZaiSryName(ii, jj) = ""
                    strZaiTaniCode(ii, jj) = ""
                    strZaiTaniName(ii, jj) = ""
                    strZaiSuryo(ii, jj) = ""
                Next

            Next
            strBiko980 = ""
            strBiko982 = ""

            intZaiTotalCount = 0

            ' intStartPosition is still 0 here, so the block search covers the whole reply. A
            ' missing block makes Substring throw, which ends the parse.
            intStartPosition = strWWData.IndexOf("<Medical_Information type=", intStartPosition)
            intEndPosition = strWWData.IndexOf("</Medical_Information>", intStartPosition + 1)
            If intStartPosition = -1 Then
            End If
            strWSyoho = strWWData.Substring(intStartPosition, intEndPosition - intStartPosition)

            ' From here on, positions are relative to the cut-out block.
            intStartPosition = 1
            intZaiCount = 0

            ' Department and insurance values are read once from the whole reply and copied to
            ' every group.
            strWDepartCode = Get_XML_Key_Value(strWWData, "Department_Code")
            strWDepartName = Get_XML_Key_Value(strWWData, "Department_Name")
            strWDoctorCode = ""
            strWHoken = Get_XML_Key_Value(strWWData, "InsuranceProvider_Class")

            Do
                intStartPosition = strWSyoho.IndexOf("<Medical_Information_child type=", intStartPosition)
                intEndPosition = strWSyoho.IndexOf("</Medical_Information_child>", intStartPosition + 1)
                If intStartPosition = -1 Then
                    Exit Do
                End If
                strWEachData = strWSyoho.Substring(intStartPosition, intEndPosition - intStartPosition)
                strWKubun = Get_XML_Key_Value(strWEachData, "Medical_Class")

                ' intZaitaku decides whether the 14x classes count as drug groups here.
                If Check_Kubun_Yakuzai(strWKubun, intZaitaku) = True Then

                    strWSyohoWork = Get_XML_Key_Value(strWEachData, "Medication_Code")
                    ' Medication_Code must be at least 8 characters long, since a shorter value
                    ' makes Substring throw and ends the parse. Records whose code starts with
                    ' 63001000 are printed to debug output and skipped without using a group
                    ' number.
                    If strWSyohoWork.Substring(0, 8) = "63001000" Then
                        Debug.Print(strWSyohoWork)
                    Else
                        intZaiCount = intZaiCount + 1
                        strZaiNumber(intZaiCount) = intZaiCount.ToString
                        strZaisyuNumber(intZaiCount) = strWKubun
                        ' The first two characters of the class choose the label: 14, 21 or 29, 22
                        ' and 23 each map to one label, and anything else maps to "". For example,
                        ' class "212" is labelled 内服 and "231" 外用.
                        If strWKubun.Substring(0, 2) = "14" Then
                            strWYakkyu = "在宅"
                        ElseIf strWKubun.Substring(0, 2) = "21" OrElse strWKubun.Substring(0, 2) = "29" Then
                            strWYakkyu = "内服"
                        ElseIf strWKubun.Substring(0, 2) = "22" Then
                            strWYakkyu = "頓服"
                        ElseIf strWKubun.Substring(0, 2) = "23" Then
                            strWYakkyu = "外用"
                        Else
                            strWYakkyu = ""
                        End If
                        strZaisyuName(intZaiCount) = strWYakkyu
                        strZaiKaCode(intZaiCount) = strWDepartCode
                        strZaiDoctorCode(intZaiCount) = strWDoctorCode
                        strZaiHoken(intZaiCount) = strWHoken

                        strZaiNisuu(intZaiCount) = Get_XML_Key_Value(strWEachData, "Medical_Class_Number")

                        intDayCount = 0
                        intStartPosition2 = 0
                        intEndPosition2 = 0
                        intStartPosition2 = 1
                        ' Details are stored in reply order from column 1. A 101st detail, or a
                        ' 101st group, overflows the arrays and ends the parse.
                        Do
                            intStartPosition2 = strWEachData.IndexOf("<Medication_info_child type=", intStartPosition2)
                            intEndPosition2 = strWEachData.IndexOf("</Medication_info_child>", intStartPosition2 + 1)
                            If intStartPosition2 = -1 Then
                                Exit Do
                            End If
                            strWDetailData = strWEachData.Substring(intStartPosition2, intEndPosition2 - intStartPosition2)
                            intDayCount = intDayCount + 1
                            strZaiSryCD(intZaiCount, intDayCount) = Get_XML_Key_Value(strWDetailData, "Medication_Code")
                            strZaiSryName(intZaiCount, intDayCount) = Get_XML_Key_Value(strWDetailData, "Medication_Name")
                            strZaiTaniCode(intZaiCount, intDayCount) = Get_XML_Key_Value(strWDetailData, "Unit_Code")
                            strZaiTaniName(intZaiCount, intDayCount) = Get_XML_Key_Value(strWDetailData, "Unit_Code_Name")
                            strZaiSuryo(intZaiCount, intDayCount) = Get_XML_Key_Value(strWDetailData, "Medication_Number")
                            intStartPosition2 = intEndPosition2

                            System.Windows.Forms.Application.DoEvents()
                        Loop
                        ' Readers use this count to know how many detail columns of the group are
                        ' filled.
                        intZaiDetailCount(intZaiCount) = intDayCount
                    End If

                Else
                    ' Non-drug records are checked only for remarks. Because this is plain
                    ' assignment, the last 980 or 982 record in the reply wins.
                    If strWKubun = "980" Then
                        strBiko980 = Get_XML_Key_Value(strWEachData, "Medication_Name")
                    ElseIf strWKubun = "982" Then
                        strBiko982 = Get_XML_Key_Value(strWEachData, "Medication_Name")
                    End If

                End If
                intStartPosition = intEndPosition

                ' Keeps the UI responsive. Event handlers that run here can see the arrays partly
                ' filled and intZaiTotalCount still at 0.
                System.Windows.Forms.Application.DoEvents()
            Loop
            ' Published after the loop, so it equals the number of groups stored once parsing
            ' completes.
            intZaiTotalCount = intZaiCount

        Catch ex As Exception

        End Try

        Return 0

    End Function

    ''' <summary>
    ''' Banded, accumulating version of Set_ORCA_Shinryo_Toyaku for merging several replies. A call
    ''' with intWNumber = 1 clears the arrays, remarks and band counters; other calls add to what is
    ''' already there. Groups go to slots by class: 14x and 21x/29x share the band from 1, 22x
    ''' starts at 51 and 23x at 81. Remarks are appended instead of replaced. Always returns 0.
    ''' </summary>
    Public Function Set_ORCA_Shinryo_Toyaku2(ByVal strWWData As String, ByVal intWNumber As Integer) As Integer
        Dim ii As Integer = 0
        Dim jj As Integer = 0
        Dim intStartPosition As Integer = 0
        Dim intEndPosition As Integer = 0
        Dim strWEachData As String = ""
        Dim strWDetailData As String = ""
        Dim intZaiCount As Integer = 0
        Dim intDayCount As Integer = 0
        Dim intStartPosition2 As Integer = 0
        Dim intEndPosition2 As Integer = 0

        Dim strWKubun As String = ""
        Dim strWDepartCode As String = ""
        Dim strWDepartName As String = ""
        Dim strWDoctorCode As String = ""
        Dim strWHoken As String = ""
        Dim strWSyoho As String = ""
        Dim strWSyohoWork As String = ""
        Dim strWYakkyu As String = ""
        Dim intWstart As Integer = 0

        Try

            ' Only the first call of a series should pass 1, because passing 1 again discards the
            ' groups already merged.
            If intWNumber = 1 Then

                For ii = 0 To 100
                    strZaiNumber(ii) = ""
                    strZaisyuNumber(ii) = ""
                    strZaisyuName(ii) = ""
                    strZaiKaCode(ii) = ""
                    strZaiDoctorCode(ii) = ""
                    strZaiHoken(ii) = ""
                    strZaiNisuu(ii) = ""
                    intZaiDetailCount(ii) = 0

                    For jj = 0 To 100
                        strZaiSryCD(ii, jj) = ""
                        strZaiSryName(ii, jj) = ""
                        strZaiTaniCode(ii, jj) = ""
                        strZaiTaniName(ii, jj) = ""
                        strZaiSuryo(ii, jj) = ""
                    Next

                Next
                strBiko980 = ""
                strBiko982 = ""

                intZaiTotalCount = 0
                intSyoho_Naifuku_Count = 0
                intSyoho_Tonpuku_Count = 0
                intSyoho_Gaiyo_Count = 0
            End If
            ' The block search starts at 0 here, as in the single-call parser, and a missing block
            ' ends the parse.
            intStartPosition = strWWData.IndexOf("<Medical_Information type=", intStartPosition)
            intEndPosition = strWWData.IndexOf("</Medical_Information>", intStartPosition + 1)
            If intStartPosition = -1 Then
            End If
            strWSyoho = strWWData.Substring(intStartPosition, intEndPosition - intStartPosition)

            intStartPosition = 1
            intZaiCount = 0

            strWDepartCode = Get_XML_Key_Value(strWWData, "Department_Code")
            strWDepartName = Get_XML_Key_Value(strWWData, "Department_Name")
            strWDoctorCode = ""
            strWHoken = Get_XML_Key_Value(strWWData, "InsuranceProvider_Class")
            Do
                intStartPosition = strWSyoho.IndexOf("<Medical_Information_child type=", intStartPosition)
                intEndPosition = strWSyoho.IndexOf("</Medical_Information_child>", intStartPosition + 1)
                If intStartPosition = -1 Then
                    Exit Do
                End If
                strWEachData = strWSyoho.Substring(intStartPosition, intEndPosition - intStartPosition)
                strWKubun = Get_XML_Key_Value(strWEachData, "Medical_Class")

                If Check_Kubun_Yakuzai(strWKubun, intZaitaku) = True Then
                    strWSyohoWork = Get_XML_Key_Value(strWEachData, "Medication_Code")
                    If strWSyohoWork.Substring(0, 8) = "63001000" Then
                        Debug.Print(strWSyohoWork)
                    Else
                        ' Worked example for a fresh series: classes 212, 222 and 213, in that
                        ' order, land in slots 1, 51 and 2. The bands hold 50, 30 and 20 groups. A
                        ' 51st Naifuku group takes slot 51 and a 31st Tonpuku group takes slot 81,
                        ' landing in the next band. A 21st Gaiyo group needs slot 101 and throws.
                        If strWKubun.Substring(0, 2) = "14" Then
                            strWYakkyu = "在宅"
                            intSyoho_Naifuku_Count = intSyoho_Naifuku_Count + 1
                            intWstart = 0 + intSyoho_Naifuku_Count
                        ElseIf strWKubun.Substring(0, 2) = "21" OrElse strWKubun.Substring(0, 2) = "29" Then
                            strWYakkyu = "内服"
                            intSyoho_Naifuku_Count = intSyoho_Naifuku_Count + 1
                            intWstart = 0 + intSyoho_Naifuku_Count
                        ElseIf strWKubun.Substring(0, 2) = "22" Then
                            strWYakkyu = "頓服"
                            intSyoho_Tonpuku_Count = intSyoho_Tonpuku_Count + 1
                            intWstart = 50 + intSyoho_Tonpuku_Count
                        ElseIf strWKubun.Substring(0, 2) = "23" Then
                            strWYakkyu = "外用"
                            intSyoho_Gaiyo_Count = intSyoho_Gaiyo_Count + 1
                            intWstart = 80 + intSyoho_Gaiyo_Count
                        Else
                            strWYakkyu = ""
                        End If

                        ' Check_Kubun_Yakuzai passes only classes starting with 14, 21, 22, 23 or
                        ' 29, so one of the branches above has always set intWstart for this
                        ' record.
                        intZaiCount = intWstart
                        ' The slot number is stored as text, e.g. "51" for the first 22x group, so
                        ' it shows the band rather than the order of arrival.
                        strZaiNumber(intZaiCount) = intZaiCount.ToString
                        strZaisyuNumber(intZaiCount) = strWKubun
                        strZaisyuName(intZaiCount) = strWYakkyu
                        strZaiKaCode(intZaiCount) = strWDepartCode
                        strZaiDoctorCode(intZaiCount) = strWDoctorCode
                        strZaiHoken(intZaiCount) = strWHoken
                        strZaiNisuu(intZaiCount) = Get_XML_Key_Value(strWEachData, "Medical_Class_Number")

                        intDayCount = 0
                        intStartPosition2 = 0
                        intEndPosition2 = 0
                        intStartPosition2 = 1
                        Do
                            intStartPosition2 = strWEachData.IndexOf("<Medication_info_child type=", intStartPosition2)
                            intEndPosition2 = strWEachData.IndexOf("</Medication_info_child>", intStartPosition2 + 1)
                            If intStartPosition2 = -1 Then
                                Exit Do
                            End If
                            strWDetailData = strWEachData.Substring(intStartPosition2, intEndPosition2 - intStartPosition2)
                            intDayCount = intDayCount + 1
                            strZaiSryCD(intZaiCount, intDayCount) = Get_XML_Key_Value(strWDetailData, "Medication_Code")
                            strZaiSryName(intZaiCount, intDayCount) = Get_XML_Key_Value(strWDetailData, "Medication_Name")
                            strZaiTaniCode(intZaiCount, intDayCount) = Get_XML_Key_Value(strWDetailData, "Unit_Code")
                            strZaiTaniName(intZaiCount, intDayCount) = Get_XML_Key_Value(strWDetailData, "Unit_Code_Name")
                            strZaiSuryo(intZaiCount, intDayCount) = Get_XML_Key_Value(strWDetailData, "Medication_Number")
                            intStartPosition2 = intEndPosition2

                            System.Windows.Forms.Application.DoEvents()
                        Loop
                        intZaiDetailCount(intZaiCount) = intDayCount
                    End If

                Else
                    If strWKubun = "980" Then
                        ' Appending adds a leading space even before the first remark, so one
                        ' record with text T gives " T". The text accumulates across calls until a
                        ' call with intWNumber = 1 clears it.
                        strBiko980 = strBiko980 & " " & Get_XML_Key_Value(strWEachData, "Medication_Name")
                    ElseIf strWKubun = "982" Then
                        strBiko982 = strBiko982 & " " & Get_XML_Key_Value(strWEachData, "Medication_Name")
                    End If

                End If
                intStartPosition = intEndPosition

                System.Windows.Forms.Application.DoEvents()
            Loop
            ' intZaiTotalCount becomes the slot of the last group written, not a count. In the
            ' example above (slots 1, 51, 2) it ends at 2 although slot 51 is filled, so readers
            ' need to scan the bands rather than stop at this value. A reply with no drug groups
            ' leaves the previous value.
            If intZaiCount <> 0 Then
                intZaiTotalCount = intZaiCount
            End If


        Catch ex As Exception

        End Try

        Return 0

    End Function

    ''' <summary>
    ''' Single-call parser like Set_ORCA_Shinryo_Toyaku, with an in/out filter in StrWIngai that
    ''' keeps all records or none. With "院内", the loop stops before the first record if 処方箋 appears
    ''' anywhere in the Medical_Information block. With "院外", it stops if 処方箋 appears nowhere. Any
    ''' other value applies no filter. Always returns 0.
    ''' </summary>
    Public Function Set_ORCA_Shinryo_Toyaku_Ingai(ByVal strWWData As String, StrWIngai As String) As Integer
        Dim ii As Integer = 0
        Dim jj As Integer = 0
        Dim intStartPosition As Integer = 0
        Dim intEndPosition As Integer = 0
        Dim strWEachData As String = ""
        Dim strWDetailData As String = ""
        Dim intZaiCount As Integer = 0
        Dim intDayCount As Integer = 0
        Dim intStartPosition2 As Integer = 0
        Dim intEndPosition2 As Integer = 0

        Dim strWKubun As String = ""
        Dim strWDepartCode As String = ""
        Dim strWDepartName As String = ""
        Dim strWDoctorCode As String = ""
        Dim strWHoken As String = ""
        Dim strWSyoho As String = ""
        Dim strWSyohoWork As String = ""
        Dim strWYakkyu As String = ""

        Try


            For ii = 0 To 100
                strZaiNumber(ii) = ""
                strZaisyuNumber(ii) = ""
                strZaisyuName(ii) = ""
                strZaiKaCode(ii) = ""
                strZaiDoctorCode(ii) = ""
                strZaiHoken(ii) = ""
                strZaiNisuu(ii) = ""
                intZaiDetailCount(ii) = 0

                For jj = 0 To 100
                    strZaiSryCD(ii, jj) = ""
                    strZaiSryName(ii, jj) = ""
                    strZaiTaniCode(ii, jj) = ""
                    strZaiTaniName(ii, jj) = ""
                    strZaiSuryo(ii, jj) = ""
                Next

            Next
            strBiko980 = ""
            strBiko982 = ""

            intZaiTotalCount = 0
            intStartPosition = strWWData.IndexOf("<Medical_Information type=", intStartPosition)
            intEndPosition = strWWData.IndexOf("</Medical_Information>", intStartPosition + 1)
            If intStartPosition = -1 Then
            End If
            strWSyoho = strWWData.Substring(intStartPosition, intEndPosition - intStartPosition)

            intStartPosition = 1
            intZaiCount = 0

            strWDepartCode = Get_XML_Key_Value(strWWData, "Department_Code")
            strWDepartName = Get_XML_Key_Value(strWWData, "Department_Name")
            strWDoctorCode = ""
            strWHoken = Get_XML_Key_Value(strWWData, "InsuranceProvider_Class")
            Do
                intStartPosition = strWSyoho.IndexOf("<Medical_Information_child type=", intStartPosition)
                intEndPosition = strWSyoho.IndexOf("</Medical_Information_child>", intStartPosition + 1)
                If intStartPosition = -1 Then
                    Exit Do
                End If
                ' The test looks at strWSyoho, which does not change inside the loop, so its
                ' outcome is the same on every pass and decides the whole parse.
                If StrWIngai = "院内" Then
                    If strWSyoho.IndexOf("処方箋") >= 0 Then
                        Exit Do
                    End If
                ElseIf StrWIngai = "院外" Then
                    If strWSyoho.IndexOf("処方箋") = -1 Then
                        Exit Do
                    End If
                End If
                ' From here on, each record is handled exactly as in Set_ORCA_Shinryo_Toyaku:
                ' groups numbered from 1, with the same 8-character code rule and 63001000 skip.
                strWEachData = strWSyoho.Substring(intStartPosition, intEndPosition - intStartPosition)
                strWKubun = Get_XML_Key_Value(strWEachData, "Medical_Class")

                If Check_Kubun_Yakuzai(strWKubun, intZaitaku) = True Then

                    strWSyohoWork = Get_XML_Key_Value(strWEachData, "Medication_Code")
                    If strWSyohoWork.Substring(0, 8) = "63001000" Then
                        Debug.Print(strWSyohoWork)
                    Else
                        ' Group numbers are consecutive from 1, with no banding, because this
                        ' parser clears everything on each call.
                        intZaiCount = intZaiCount + 1
                        strZaiNumber(intZaiCount) = intZaiCount.ToString
                        strZaisyuNumber(intZaiCount) = strWKubun
                        If strWKubun.Substring(0, 2) = "14" Then
                            strWYakkyu = "在宅"
                        ElseIf strWKubun.Substring(0, 2) = "21" OrElse strWKubun.Substring(0, 2) = "29" Then
                            strWYakkyu = "内服"
                        ElseIf strWKubun.Substring(0, 2) = "22" Then
                            strWYakkyu = "頓服"
                        ElseIf strWKubun.Substring(0, 2) = "23" Then
                            strWYakkyu = "外用"
                        Else
                            strWYakkyu = ""
                        End If
                        strZaisyuName(intZaiCount) = strWYakkyu
                        strZaiKaCode(intZaiCount) = strWDepartCode
                        strZaiDoctorCode(intZaiCount) = strWDoctorCode
                        strZaiHoken(intZaiCount) = strWHoken
                        strZaiNisuu(intZaiCount) = Get_XML_Key_Value(strWEachData, "Medical_Class_Number")

                        intDayCount = 0
                        intStartPosition2 = 0
                        intEndPosition2 = 0
                        intStartPosition2 = 1
                        Do
                            intStartPosition2 = strWEachData.IndexOf("<Medication_info_child type=", intStartPosition2)
                            intEndPosition2 = strWEachData.IndexOf("</Medication_info_child>", intStartPosition2 + 1)
                            If intStartPosition2 = -1 Then
                                Exit Do
                            End If
                            strWDetailData = strWEachData.Substring(intStartPosition2, intEndPosition2 - intStartPosition2)
                            intDayCount = intDayCount + 1
                            strZaiSryCD(intZaiCount, intDayCount) = Get_XML_Key_Value(strWDetailData, "Medication_Code")
                            strZaiSryName(intZaiCount, intDayCount) = Get_XML_Key_Value(strWDetailData, "Medication_Name")
                            strZaiTaniCode(intZaiCount, intDayCount) = Get_XML_Key_Value(strWDetailData, "Unit_Code")
                            strZaiTaniName(intZaiCount, intDayCount) = Get_XML_Key_Value(strWDetailData, "Unit_Code_Name")
                            strZaiSuryo(intZaiCount, intDayCount) = Get_XML_Key_Value(strWDetailData, "Medication_Number")
                            intStartPosition2 = intEndPosition2

                            System.Windows.Forms.Application.DoEvents()
                        Loop
                        intZaiDetailCount(intZaiCount) = intDayCount
                    End If

                Else
                    If strWKubun = "980" Then
                        ' As in Set_ORCA_Shinryo_Toyaku, the last matching remark in the reply
                        ' wins.
                        strBiko980 = Get_XML_Key_Value(strWEachData, "Medication_Name")
                    ElseIf strWKubun = "982" Then
                        strBiko982 = Get_XML_Key_Value(strWEachData, "Medication_Name")
                    End If

                End If
                intStartPosition = intEndPosition

                System.Windows.Forms.Application.DoEvents()
            Loop
            ' Stays 0 when the in/out filter stopped the loop before the first record, even though
            ' the reply held drug records.
            intZaiTotalCount = intZaiCount

        Catch ex As Exception

        End Try

        Return 0

    End Function

    Public Function Set_ORCA_Shinryo_Zaiten(ByVal strWData As String) As Integer
        Try

        Catch ex As Exception
            Return 0
        End Try

        Return 0

    End Function

End Module
