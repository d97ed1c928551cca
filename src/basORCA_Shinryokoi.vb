' Filters the rows held in the shared strShinryoData arrays by category and inserts each kept row
' into the 診療行為 table through generated INSERT statements, once for each of its days that falls
' inside a day window. Set_KubunData must fill the category tables first. Check_Kubun then maps
' each of up to seven selectors through Get_Kubun to a comma-delimited code list and tests a row's
' code against it. Put_Shinryo_Data reads the window from intKikanStart and intKikanEnd, which
' must be set before it runs, and adds one to intDBSaveCount for each successful insert. Get_Sys
' and Put_Sys move four ByotoCode/ByotoName pairs between the 1-based arrays and an INI file
' beside the executable.
Option Strict Off
Option Explicit On

Imports System.Text

Module basORCA_Shinryokoi
    ''' <summary>
    ''' Inclusive day-of-month window used by Put_Shinryo_Data. In the calendar branch the end day
    ''' also indexes strShinryoData_Calendar, so a day past the end of that string throws and ends
    ''' the whole run.
    ''' </summary>
    Public intKikanStart As Integer = 0
    Public intKikanEnd As Integer = 0
    ''' <summary>
    ''' Running total of inserts that Execute_Query_OleDB reported as 0. Nothing in this module
    ''' resets it, so a caller that wants a per-batch count must clear it first.
    ''' </summary>
    Public intDBSaveCount As Integer = 0
    Public intRaiin_Count As Integer = 0

    ''' <summary>
    ''' Index 0 is never filled. Entries 1 to 13 are set by Set_KubunData and scanned by Get_Kubun,
    ''' which leaves 14 to 20 spare.
    ''' </summary>
    Public strKubun(20) As String
    Public strKubunDetail(20) As String

    ''' <summary>
    ''' Slots 1 to 4 mirror the INI keys ByotoCode01..04 and ByotoName01..04, and slot 0 is not
    ''' touched by Get_Sys or Put_Sys.
    ''' </summary>
    Public strByotoCode(4) As String
    Public strByotoName(4) As String

    ''' <summary>
    ''' Returns True when row code strWPTKubun passes the selector filter. If all seven selectors
    ''' are empty, nothing is filtered; otherwise one non-empty selector whose detail list contains
    ''' the code is enough. Every selector is still tested after a match.
    ''' </summary>
    Public Function Check_Kubun(ByVal strWPTKubun As String, _
                                ByVal strWJKubun1 As String, ByVal strWJKubun2 As String, ByVal strWJKubun3 As String, _
                                ByVal strWJKubun4 As String, ByVal strWJKubun5 As String, ByVal strWJKubun6 As String, ByVal strWJKubun7 As String) As Boolean
        Check_Kubun = False
        Dim strDetail As String = ""

        Try
            If strWJKubun1.Length = 0 AndAlso _
               strWJKubun2.Length = 0 AndAlso _
               strWJKubun3.Length = 0 AndAlso _
               strWJKubun4.Length = 0 AndAlso _
               strWJKubun5.Length = 0 AndAlso _
               strWJKubun6.Length = 0 AndAlso _
               strWJKubun7.Length = 0 Then
                Check_Kubun = True
            Else
                If strWJKubun1.Length > 0 Then
                    strDetail = strKubunDetail(Get_Kubun(strWJKubun1))
                    ' Wrapping the code in commas forces a whole-entry match. For selector "20"
                    ' the list is ",21,22,23,24,25,26,27,", so code "23" matches but "2" or "3"
                    ' does not.
                    If strDetail.IndexOf("," + strWPTKubun + ",") >= 0 Then
                        Check_Kubun = True
                    End If
                End If
                If strWJKubun2.Length > 0 Then
                    strDetail = strKubunDetail(Get_Kubun(strWJKubun2))
                    If strDetail.IndexOf("," + strWPTKubun + ",") >= 0 Then
                        Check_Kubun = True
                    End If
                End If

                If strWJKubun3.Length > 0 Then
                    strDetail = strKubunDetail(Get_Kubun(strWJKubun3))
                    If strDetail.IndexOf("," + strWPTKubun + ",") >= 0 Then
                        Check_Kubun = True
                    End If
                End If
                If strWJKubun4.Length > 0 Then
                    strDetail = strKubunDetail(Get_Kubun(strWJKubun4))
                    If strDetail.IndexOf("," + strWPTKubun + ",") >= 0 Then
                        Check_Kubun = True
                    End If
                End If
                If strWJKubun5.Length > 0 Then
                    strDetail = strKubunDetail(Get_Kubun(strWJKubun5))
                    If strDetail.IndexOf("," + strWPTKubun + ",") >= 0 Then
                        Check_Kubun = True
                    End If
                End If
                If strWJKubun6.Length > 0 Then
                    strDetail = strKubunDetail(Get_Kubun(strWJKubun6))
                    If strDetail.IndexOf("," + strWPTKubun + ",") >= 0 Then
                        Check_Kubun = True
                    End If
                End If
                If strWJKubun7.Length > 0 Then
                    strDetail = strKubunDetail(Get_Kubun(strWJKubun7))
                    If strDetail.IndexOf("," + strWPTKubun + ",") >= 0 Then
                        Check_Kubun = True
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception lets the row through. This includes a selector whose first two
            ' characters are not in strKubun: Get_Kubun then returns 0, strKubunDetail(0) is
            ' Nothing, and calling IndexOf on it throws.
            Check_Kubun = True
        End Try

    End Function

    ''' <summary>
    ''' Linear search on only the first two characters of the selector, so "20abc" and "20" both
    ''' give index 5. Returns 0 when nothing matches, and also when the selector is shorter than two
    ''' characters, because Substring throws and the catch keeps the default.
    ''' </summary>
    Public Function Get_Kubun(ByVal strWWWKubun As String) As Integer
        Get_Kubun = 0
        Dim i, ret As Integer
        Try
            ' The limit of 13 matches the entries Set_KubunData fills, so adding a category there
            ' needs this bound raised too.
            i = 1 : ret = 0
            Do
                If strKubun(i) = strWWWKubun.Substring(0, 2) Then
                    Get_Kubun = i
                    Exit Do
                End If
                i = i + 1
            Loop Until i > 13
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Loads the four code/name pairs from the Option section of the INI file named after the
    ''' executable in the application folder. A missing key yields the empty default, and each value
    ''' is read into a 256-character buffer, which caps its length. Returns 0 in every case.
    ''' </summary>
    Public Function Get_Sys() As Integer

        Dim strBuff As New System.Text.StringBuilder
        Dim ret As Integer
        Dim strSystem_Name As String
        Dim strIniFilePath As String

        '-------------------------------------------------------------------------------
        'INIファイル読み込み★
        '--------------------------------------------------------------------------------
        strBuff.Capacity = 256
        strIniFilePath = Get_AppPath2()
        'フォルダ名の最後に「\」を付ける
        If strIniFilePath.EndsWith("\") = False Then
            strIniFilePath = strIniFilePath + "\"
        End If
        strSystem_Name = strIniFilePath & Get_AppExeName2() & ".ini"

        ' One buffer serves every key, so each value has to be taken out with ToString before the
        ' next call overwrites it.
        ret = GetPrivateProfileString("Option", "ByotoCode01", "", strBuff, strBuff.Capacity, strSystem_Name)
        strByotoCode(1) = strBuff.ToString
        ret = GetPrivateProfileString("Option", "ByotoCode02", "", strBuff, strBuff.Capacity, strSystem_Name)
        strByotoCode(2) = strBuff.ToString
        ret = GetPrivateProfileString("Option", "ByotoCode03", "", strBuff, strBuff.Capacity, strSystem_Name)
        strByotoCode(3) = strBuff.ToString
        ret = GetPrivateProfileString("Option", "ByotoCode04", "", strBuff, strBuff.Capacity, strSystem_Name)
        strByotoCode(4) = strBuff.ToString
        ret = GetPrivateProfileString("Option", "ByotoName01", "", strBuff, strBuff.Capacity, strSystem_Name)
        strByotoName(1) = strBuff.ToString
        ret = GetPrivateProfileString("Option", "ByotoName02", "", strBuff, strBuff.Capacity, strSystem_Name)
        strByotoName(2) = strBuff.ToString
        ret = GetPrivateProfileString("Option", "ByotoName03", "", strBuff, strBuff.Capacity, strSystem_Name)
        strByotoName(3) = strBuff.ToString
        ret = GetPrivateProfileString("Option", "ByotoName04", "", strBuff, strBuff.Capacity, strSystem_Name)
        strByotoName(4) = strBuff.ToString

        Return 0
    End Function

    ''' <summary>
    ''' Prepares text for a single-quoted SQL literal by doubling each apostrophe, so it's becomes
    ''' it''s. Nothing becomes an empty string rather than failing.
    ''' </summary>
    Private Function Sql_Text(ByVal strValue As String) As String
        If strValue Is Nothing Then
            Return ""
        End If
        Return strValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Normalises a numeric string so it can be spliced into SQL without quotes. Parsing uses
    ''' invariant culture and Float style, which accepts a sign, a decimal point, an exponent and
    ''' surrounding spaces, so " 1.50 " gives "1.50". Returns Nothing for text that is not a number,
    ''' and Put_Shinryo_Data skips the value in that case.
    ''' </summary>
    Private Function Sql_Number(ByVal strValue As String) As String
        Dim decValue As Decimal
        If strValue IsNot Nothing AndAlso _
           Decimal.TryParse(strValue, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, decValue) Then
            Return decValue.ToString(Globalization.CultureInfo.InvariantCulture)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Inserts rows for patient index intWWPT for month strWWMonth, with hyphens in the month
    ''' turned into slashes and the day appended as two digits. The result is never assigned, so it
    ''' is always 0, and progress shows only in intDBSaveCount.
    ''' </summary>
    Public Function Put_Shinryo_Data(ByVal strWWMonth As String, ByVal intWWPT As Integer, _
                                     ByVal strWKubun1 As String, ByVal strWKubun2 As String, ByVal strWKubun3 As String, _
                                     ByVal strWKubun4 As String, ByVal strWKubun5 As String, ByVal strWKubun6 As String, ByVal strWKubun7 As String) As Integer
        Dim intCount, intDayCount, intDay, intDayNo, ret As Integer
        Dim strSQL, strSQL_Value As String
        Dim strStartDay As String = ""
        Dim strSyuNum As String = Nothing
        Dim strDayGT As String = Nothing
        intCount = 0 : strSQL = "" : strSQL_Value = "" : intDayCount = 0 : intDay = 0 : intDayNo = 0
        Try
            Dim strWHokatu_Flg As String = ""
            ' When the checkbox is ticked, rows flagged in either Hokatu array are left out
            ' entirely.
            If frmMain.chkHokatu.Checked = True Then
                strWHokatu_Flg = "1"
            End If
            strSQL = "INSERT INTO 診療行為 (患者番号,病棟コード,診療月,診療日,診療区分,診療コード,診療行為名,点数薬価,単位,数量,回数)"
            For intCount = 1 To intShinryoData_Count
                If strWHokatu_Flg = "1" AndAlso _
                    (strShinryoData_Hokatu(intCount) = "1" OrElse _
                     strShinryoData_Hokatu_Zai(intCount) = "1") Then
                    GoTo NextLoop
                End If
                ' strSyuNum is both the category code tested here and the value of the numeric
                ' column, so a code that does not parse as a number is skipped even after passing
                ' the filter.
                If Check_Kubun(strShinryoData_syuNum(intCount), strWKubun1, strWKubun2, strWKubun3, strWKubun4, strWKubun5, strWKubun6, strWKubun7) = True Then
                    strSyuNum = Sql_Number(strShinryoData_syuNum(intCount))
                    If strSyuNum Is Nothing Then
                        GoTo NextLoop
                    End If
                    ' Both sides are strings, so this is a string comparison. An empty string or
                    ' "0" takes the calendar branch below, while a count such as "3" uses the
                    ' explicit day list.
                    If strShinryoData_Zai(intCount) > "0" Then
                        ' Each listed day carries its own quantity from strShinryoData_DayGT. Days
                        ' outside the window, or with a non-numeric quantity, are not inserted. A
                        ' day or count that cannot be parsed throws, and the outer catch ends the
                        ' whole run while keeping the inserts already made.
                        intDayCount = Integer.Parse(strShinryoData_Zai(intCount))
                        For intDayNo = 1 To intDayCount
                            intDay = Integer.Parse(strShinryoData_Day(intCount, intDayNo))
                            strDayGT = Sql_Number(strShinryoData_DayGT(intCount, intDayNo))
                            If intKikanStart <= intDay AndAlso intDay <= intKikanEnd AndAlso strDayGT IsNot Nothing Then
                                ' For example, month "YYYY-MM" and day 7 give "YYYY/MM/07".
                                strStartDay = strWWMonth.Replace("-", "/") & "/" & intDay.ToString("00")
                                strSQL_Value = " VALUES ('" & Sql_Text(strNyuin_Ptnum(intWWPT)) & "','" & Sql_Text(strNyuin_PtByoto(intWWPT)) & "','" & Sql_Text(strWWMonth.Replace("-", "/")) & "','" & Sql_Text(strStartDay) & "'," & _
                                            strSyuNum & ",'" & Sql_Text(strShinryoData_Code(intCount)) & "','" & Sql_Text(strShinryoData_Name(intCount)) & _
                                            "',0,'" & Sql_Text(strShinryoData_Unit_Name(intCount)) & "'," & strDayGT & ",1)"
                                ' The price column is always written as 0 and the count column as
                                ' 1. Only calls that report 0 are counted as saved.
                                ret = Execute_Query_OleDB(strSQL & strSQL_Value, 0)
                                If ret = 0 Then
                                    intDBSaveCount = intDBSaveCount + 1
                                End If
                            End If
                        Next
                    Else
                        ' Calendar positions are zero-based. With a window of 3 to 5, positions 2,
                        ' 3 and 4 are tested, and a "1" at position 3 inserts day 04 with quantity
                        ' 1.
                        For intDayNo = intKikanStart - 1 To intKikanEnd - 1
                            If strShinryoData_Calendar(intCount).Substring(intDayNo, 1) = "1" Then
                                strStartDay = strWWMonth.Replace("-", "/") & "/" & (intDayNo + 1).ToString("00")
                                strSQL_Value = " VALUES ('" & Sql_Text(strNyuin_Ptnum(intWWPT)) & "','" & Sql_Text(strNyuin_PtByoto(intWWPT)) & "','" & Sql_Text(strWWMonth.Replace("-", "/")) & "','" & Sql_Text(strStartDay) & "'," & _
                                        strSyuNum & ",'" & Sql_Text(strShinryoData_Code(intCount)) & "','" & Sql_Text(strShinryoData_Name(intCount)) & _
                                        "',0,'" & Sql_Text(strShinryoData_Unit_Name(intCount)) & "',1,1)"
                                ret = Execute_Query_OleDB(strSQL & strSQL_Value, 0)
                                If ret = 0 Then
                                    intDBSaveCount = intDBSaveCount + 1
                                End If
                            End If
                        Next
                    End If
                End If
' Skipped rows jump here so the For loop still advances to the next row.
NextLoop:
            Next
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Writes the four pairs back to the same INI path and Option section that Get_Sys reads.
    ''' Returns 0 whatever the API calls report.
    ''' </summary>
    Public Function Put_Sys() As Integer

        Dim ret As Integer
        Dim strSystem_Name As String
        Dim strIniFilePath As String

        strIniFilePath = Get_AppPath2()
        '----------------------------------------------------------------------------------
        'フォルダ名の最後に「\」を付ける
        '----------------------------------------------------------------------------------
        If strIniFilePath.EndsWith("\") = False Then
            strIniFilePath = strIniFilePath + "\"
        End If
        strSystem_Name = strIniFilePath & Get_AppExeName2() & ".ini"
        '----------------------------------------------------------------------------------
        'INIファイル書き込み
        '----------------------------------------------------------------------------------
        ret = WritePrivateProfileString("Option", "ByotoCode01", strByotoCode(1), strSystem_Name)
        ret = WritePrivateProfileString("Option", "ByotoCode02", strByotoCode(2), strSystem_Name)
        ret = WritePrivateProfileString("Option", "ByotoCode03", strByotoCode(3), strSystem_Name)
        ret = WritePrivateProfileString("Option", "ByotoCode04", strByotoCode(4), strSystem_Name)
        ret = WritePrivateProfileString("Option", "Byotoname01", strByotoName(1), strSystem_Name)
        ret = WritePrivateProfileString("Option", "Byotoname02", strByotoName(2), strSystem_Name)
        ret = WritePrivateProfileString("Option", "Byotoname03", strByotoName(3), strSystem_Name)
        ret = WritePrivateProfileString("Option", "Byotoname04", strByotoName(4), strSystem_Name)

        Return 0
    End Function

    ''' <summary>
    ''' This must run before Check_Kubun, which otherwise finds no categories. strKubun(i) is the
    ''' two-character selector and strKubunDetail(i) lists the codes it covers, each with a comma on
    ''' both sides.
    ''' </summary>
    Public Function Set_KubunData() As Integer
        Set_KubunData = 0
        Try
            strKubun(1) = "11"
            strKubun(2) = "12"
            strKubun(3) = "13"
            strKubun(4) = "14"
            strKubun(5) = "20"
            strKubun(6) = "30"
            strKubun(7) = "40"
            strKubun(8) = "50"
            strKubun(9) = "54"
            strKubun(10) = "60"
            strKubun(11) = "70"
            strKubun(12) = "80"
            strKubun(13) = "90"

            ' Each index here must stay paired with the same index in strKubun, because
            ' Check_Kubun uses the number Get_Kubun finds in strKubun to pick this list.
            strKubunDetail(1) = ",11,"
            strKubunDetail(2) = ",12,"
            strKubunDetail(3) = ",13,"
            strKubunDetail(4) = ",14,"
            strKubunDetail(5) = ",21,22,23,24,25,26,27,"
            strKubunDetail(6) = ",31,32,33,"
            strKubunDetail(7) = ",40,"
            strKubunDetail(8) = ",50,"
            strKubunDetail(9) = ",54,"
            strKubunDetail(10) = ",60,64,"
            strKubunDetail(11) = ",70,"
            strKubunDetail(12) = ",80,"
            strKubunDetail(13) = ",90,"
        Catch ex As Exception

        End Try
    End Function

End Module
