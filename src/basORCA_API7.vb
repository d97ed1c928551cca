''' <summary>
''' Holds the API connection settings as shared module fields. It loads them from an INI file beside
''' the executable, which carries the executable's name, and saves them back to it; it also fills a
''' combo box with a fixed list of coded categories. Get_Sys_ORCAAPI and Get_Sys_ORCAAPI_Cloud read
''' the [Option] section into the fields. Put_Sys_ORCAAPI and Put_Sys_ORCAAPI_Cloud write the same
''' fields under the same keys, so loading, editing the fields and saving round-trips the settings.
''' Check_Cloud reads strORCA_HOST, so its answer means something only after the host has been
''' loaded or set.
''' </summary>
Module basORCA_API7

    'ユーザー情報　WebORCACloud
    Public strORCA_HOST As String
    Public strORCA_PORT As String
    Public strORCA_USER As String
    Public strORCA_PASSWD As String
    Public strORCA_CONTENT_TYPE As String = "application/xml"
    Public intORCA_Send_Complete As Integer = 0
    ''' <summary>
    ''' Starts at 1, but Get_Sys_ORCAAPI replaces it with the Interval entry, or with 10 when the
    ''' key is absent.
    ''' </summary>
    Public intORCA_API_Interval As Integer = 1

    Public strP12FileName As String
    Public strP12Password As String
    Public intWebORCA As Integer = 0
    ''' <summary>
    ''' Kept as text, but Get_Sys_ORCAAPI_Cloud stores it only after an integer round trip, so once
    ''' loaded it holds canonical integer text.
    ''' </summary>
    Public strORCAOut As String = "0"

    ''' <summary>
    ''' One shared instance for the whole program; WithEvents lets procedures attach to its events
    ''' with Handles clauses.
    ''' </summary>
    Public WithEvents sslCreator As New SslStreamCreator7()
    ''' <summary>
    ''' Clears existing items first, so calling it twice still leaves thirteen entries rather than
    ''' twenty-six. Each entry is a two-digit code, a hyphen and a label, so the code is the first
    ''' two characters. Always returns 0.
    ''' </summary>
    Public Function Add_ShinryoKubun(ByVal objComb As WakoComboBox7.WakoComboBox7) As Integer
        objComb.Items.Clear()
        objComb.Items.Add("10-診察関係")
        objComb.Items.Add("20-投薬全般")
        objComb.Items.Add("21-内服薬")
        objComb.Items.Add("22-頓服薬")
        objComb.Items.Add("23-外用薬")
        objComb.Items.Add("30-注射")
        objComb.Items.Add("40-処置")
        objComb.Items.Add("50-手術")
        objComb.Items.Add("60-検査")
        objComb.Items.Add("70-画像診断")
        objComb.Items.Add("80-その他")
        objComb.Items.Add("90-入院")
        objComb.Items.Add("99-自費")

        Add_ShinryoKubun = 0
        Exit Function

    End Function
    ''' <summary>
    ''' Returns 1 when strORCA_HOST exactly and case-sensitively equals one of six fixed host names,
    ''' and 0 otherwise.
    ''' </summary>
    Public Function Check_Cloud() As Integer
        Check_Cloud = 0

        Try

            ' The negated AndAlso chain is True only when the host matches one of the first five
            ' names, and the OrElse adds a sixth. Example: "localhost" differs from all five, so
            ' Not(...) is False; it is not the sixth either, so the result is 0.
            If Not (strORCA_HOST <> "ap-proxy.orca-ng.org" _
                AndAlso strORCA_HOST <> "sms.orca-ng.org" _
                AndAlso strORCA_HOST <> "sms.orca.orcamo.jp/rpc/" _
                AndAlso strORCA_HOST <> "ap-proxy.glorca.orcamo.jp" _
                AndAlso strORCA_HOST <> "weborca.cloud.orcamo.jp") _
                OrElse strORCA_HOST = "demo-weborca.cloud.orcamo.jp" Then
                Check_Cloud = 1
            Else
                Check_Cloud = 0
            End If


        Catch ex As Exception
            ' An exception gives the same answer as an unmatched host.
            Check_Cloud = 0
        End Try

        Exit Function
    End Function
    ''' <summary>
    ''' Reads five keys from the [Option] section into the connection fields, falling back to a
    ''' default for each key that is missing.
    ''' </summary>
    Public Function Get_Sys_ORCAAPI() As Integer
        Dim strTemp As New System.Text.StringBuilder
        Dim intRet As Integer
        Dim strKey As String = ""
        Dim strIniPath As String


        strTemp.Capacity = 256

        Dim strAppPath As String = Get_AppPath2()
        ' Adds a separator only when one is missing. For example, "C:\App" with an executable name
        ' "Foo" gives "C:\App\Foo.ini", and "C:\App\" does not become "C:\App\\Foo.ini".
        If strAppPath.EndsWith("\") = False Then strAppPath = strAppPath & "\"
        strIniPath = strAppPath & Get_AppExeName2() & ".ini"

        strKey = "API_HOST"
        ' The buffer size passed is 256, so a longer value comes back cut short. The same
        ' StringBuilder is reused for every key, and each value is copied out with ToString before
        ' the next read.
        intRet = GetPrivateProfileString("Option", strKey, "localhost", strTemp, strTemp.Capacity, strIniPath)
        strORCA_HOST = strTemp.ToString

        strKey = "API_PORT"
        intRet = GetPrivateProfileString("Option", strKey, "8000", strTemp, strTemp.Capacity, strIniPath)
        strORCA_PORT = strTemp.ToString

        strKey = "API_USER"
        intRet = GetPrivateProfileString("Option", strKey, "", strTemp, strTemp.Capacity, strIniPath)
        strORCA_USER = strTemp.ToString

        strKey = "API_PASSWD"
        intRet = GetPrivateProfileString("Option", strKey, "", strTemp, strTemp.Capacity, strIniPath)
        strORCA_PASSWD = strTemp.ToString

        strKey = "Interval"
        intRet = GetPrivateProfileString("Option", strKey, "10", strTemp, strTemp.Capacity, strIniPath)
        ' Integer.Parse throws on empty or non-numeric text. With no Try here, the exception
        ' leaves the method after the four string fields have already been updated.
        intORCA_API_Interval = Integer.Parse(strTemp.ToString)

        Get_Sys_ORCAAPI = 0
        Exit Function

    End Function
    ''' <summary>
    ''' Reads the certificate file name, its password and two numeric flags from the same file. It
    ''' is independent of Get_Sys_ORCAAPI, so each reader must be called to fill its own fields.
    ''' </summary>
    Public Function Get_Sys_ORCAAPI_Cloud() As Integer
        Dim strTemp As New System.Text.StringBuilder
        Dim intRet As Integer
        Dim strKey As String = ""
        Dim strIniPath As String

        strTemp.Capacity = 256

        Dim strAppPath As String = Get_AppPath2()
        If strAppPath.EndsWith("\") = False Then strAppPath = strAppPath & "\"
        strIniPath = strAppPath & Get_AppExeName2() & ".ini"


        strKey = "API_Cloud_P12FileName"
        intRet = GetPrivateProfileString("Option", strKey, "", strTemp, strTemp.Capacity, strIniPath)
        strP12FileName = strTemp.ToString

        strKey = "API_Cloud_P12Password"
        intRet = GetPrivateProfileString("Option", strKey, "", strTemp, strTemp.Capacity, strIniPath)
        strP12Password = strTemp.ToString

        strKey = "WebORCA"
        intRet = GetPrivateProfileString("Option", strKey, "0", strTemp, strTemp.Capacity, strIniPath)
        ' Same parse rule as Interval: a non-numeric entry throws out of the method.
        intWebORCA = Integer.Parse(strTemp.ToString)

        strKey = "ORCA_Out"
        intRet = GetPrivateProfileString("Option", strKey, "0", strTemp, strTemp.Capacity, strIniPath)
        ' Parsing and converting back normalises the text. For example, " 01" parses to 1 and is
        ' stored as "1".
        strORCAOut = CStr(Integer.Parse(strTemp.ToString))

        Get_Sys_ORCAAPI_Cloud = 0
        Exit Function

    End Function

    ''' <summary>
    ''' Writes back the five fields that Get_Sys_ORCAAPI reads, under the same keys. The results of
    ''' WritePrivateProfileString are ignored, so it returns 0 whatever happens.
    ''' </summary>
    Public Function Put_Sys_ORCAAPI() As Integer
        Dim intRet As Integer
        Dim strKey As String = ""
        Dim strIniPath As String


        Dim strAppPath As String = Get_AppPath2()
        If strAppPath.EndsWith("\") = False Then strAppPath = strAppPath & "\"
        strIniPath = strAppPath & Get_AppExeName2() & ".ini"

        strKey = "API_HOST"
        intRet = WritePrivateProfileString("Option", strKey, strORCA_HOST, strIniPath)

        strKey = "API_PORT"
        intRet = WritePrivateProfileString("Option", strKey, strORCA_PORT, strIniPath)

        strKey = "API_USER"
        intRet = WritePrivateProfileString("Option", strKey, strORCA_USER, strIniPath)

        strKey = "API_PASSWD"
        intRet = WritePrivateProfileString("Option", strKey, strORCA_PASSWD, strIniPath)

        strKey = "Interval"
        ' Written as plain integer text so that Integer.Parse in Get_Sys_ORCAAPI can read it back.
        intRet = WritePrivateProfileString("Option", strKey, intORCA_API_Interval.ToString.Trim, strIniPath)

        Put_Sys_ORCAAPI = 0
        Exit Function


    End Function
    ''' <summary>
    ''' Counterpart of Get_Sys_ORCAAPI_Cloud with the same four keys. It also ignores write results
    ''' and returns 0.
    ''' </summary>
    Public Function Put_Sys_ORCAAPI_Cloud() As Integer
        Dim intRet As Integer
        Dim strKey As String = ""
        Dim strIniPath As String


        Dim strAppPath As String = Get_AppPath2()
        If strAppPath.EndsWith("\") = False Then strAppPath = strAppPath & "\"
        strIniPath = strAppPath & Get_AppExeName2() & ".ini"

        strKey = "API_Cloud_P12FileName"
        intRet = WritePrivateProfileString("Option", strKey, strP12FileName, strIniPath)

        strKey = "API_Cloud_P12Password"
        intRet = WritePrivateProfileString("Option", strKey, strP12Password, strIniPath)

        strKey = "WebORCA"
        intRet = WritePrivateProfileString("Option", strKey, intWebORCA.ToString, strIniPath)

        strKey = "ORCA_Out"
        intRet = WritePrivateProfileString("Option", strKey, strORCAOut, strIniPath)

        Put_Sys_ORCAAPI_Cloud = 0
        Exit Function

    End Function


End Module
