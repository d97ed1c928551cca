' Shared helpers for a Windows Forms program: date shifting and Japanese-era formatting,
' spreadsheet cell addresses, character-class and number checks, file and folder housekeeping,
' dialog wrappers, reflection lookup of form controls, SQL LIKE fragments and a daily CSV log.
' Many routines report failure as a return code or an empty string, while those without a Try let
' exceptions reach the caller. Log_Write names the file after the day of the month, and
' Put_LogData_MonthInDay appends to it under log\yyyy\MM beside the assembly located by
' Get_AppPath2. Delete_Files and Log_Delete report through Log_Write, and Log_Delete prunes that
' same tree. Get_CommandLine also fills the shared strStartUpCommand field.
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports WakoComboBox7
Imports System.Drawing.Printing

Module basNetKyoutu7
    'string機能-------------------------------------------------------------------------------

    ''起動パラメータ（コマンドライン）
    Public strStartUpCommand As String = ""

    ''このマシーンのコンピュータ名を取得
    Public strMyMachineName As String = System.Net.Dns.GetHostName.Replace("-", "")


    ''' <summary>
    ''' エクセルセル-> デフォルト　A1 -> A9
    ''' </summary>
    ''' <param name="strWCell"></param>
    ''' <param name="intWAdd"></param>
    ''' <returns></returns>
    Public Function Add_Cell(strWCell As String, intWAdd As Integer) As String
        Dim strWData As String = ""
        Dim intWData As Integer = 0
        Dim intWLength As Integer = 0

        Dim strWCellWork As String = ""
        Dim strCellWork2 As String = ""

        Try
            intWLength = strWCell.Length
            ' The column part is one letter when the second character is a digit and two letters
            ' otherwise, and the rest is parsed as the row. So "B7" with 3 gives "B10", and "AA12"
            ' with -2 gives "AA10". Nothing keeps the row positive, so "A1" with -5 gives "A-4". A
            ' one-character address, a three-letter column such as "AAA1" (its remainder "A1"
            ' fails to parse) or a Nothing argument all land in the Catch and return "".
            strCellWork2 = strWCell.Substring(1, 1)
            If Regex.IsMatch(strCellWork2, "^[0-9]+$") = True Then
                strWCellWork = strWCell.Substring(0, 1)
                intWData = Integer.Parse(strWCell.Substring(1, intWLength - 1))
            Else
                strWCellWork = strWCell.Substring(0, 2)
                intWData = Integer.Parse(strWCell.Substring(2, intWLength - 2))
            End If
            strWData = strWCellWork & (intWData + intWAdd).ToString
        Catch ex As Exception
            strWData = ""
        End Try
        Return strWData
    End Function


    ''' <summary>
    ''' //日付　yyyy/mm/dd　加算
    ''' </summary>
    ''' <param name="strWDate">yyyy/mm/dd</param>
    ''' <param name="intWAdd">加算日数</param>
    ''' <returns></returns>
    Public Function Add_Day(strWDate As String, intWAdd As Integer) As String
        Dim strWData As String = ""
        Dim dtWWrk As Date

        ' Date.Parse uses the current culture, and nothing here catches its exception, so
        ' unparsable text reaches the caller. "2024/01/31" with 1 gives "2024/02/01". In the
        ' output format "/" stands for the culture's date separator, so slashes appear only under
        ' a culture that uses them.
        dtWWrk = Date.Parse(strWDate).AddDays(intWAdd)

        strWData = dtWWrk.ToString("yyyy/MM/dd")
        Return strWData
    End Function

    ''' <summary>
    ''' //月加算->月の１日
    ''' </summary>
    ''' <param name="strWDate">yyyy/mm/dd</param>
    ''' <param name="intWAdd">month</param>
    ''' <returns></returns>
    Public Function Add_Month(strWDate As String, intWAdd As Integer) As String
        Dim strWWork As String
        Dim dtWWork As Date
        Try
            ' The day is always forced to 01, which also hides AddMonths clamping: "2024/01/31"
            ' plus 1 becomes 2024/02/29 and is returned as "2024/02/01". If parsing fails, a
            ' warning box is shown and the unassigned strWWork is returned, which is Nothing.
            dtWWork = Date.Parse(strWDate).AddMonths(intWAdd)
            strWWork = dtWWork.ToString("yyyy/MM/01")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Return strWWork
    End Function

    ''' <summary>
    ''' 日付の月加算
    ''' </summary>
    ''' <param name="strWDate">yyyy/MM/dd</param>
    ''' <param name="intWAdd"></param>
    ''' <param name="strWFormat">yyyy/MM/dd  yyyy/MM</param>
    ''' <returns></returns>
    Public Function Add_Month2(strWDate As String, intWAdd As Integer, strWFormat As String) As String
        Dim strWWork As String
        Dim dtWWork As Date
        Try
            ' This works like Add_Month, except that the caller picks the format and the day is
            ' kept, clamped by AddMonths to the target month's length. For example, "2024/03/31"
            ' with -1 and "yyyyMM" gives "202402", and with "dd" it gives "29". Log_Delete relies
            ' on both of these forms. On a parse or format error a warning is shown and Nothing is
            ' returned.
            dtWWork = Date.Parse(strWDate).AddMonths(intWAdd)
            strWWork = dtWWork.ToString(strWFormat)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Return strWWork
    End Function

    ''' <summary>
    ''' //プリンタ名をコンボボックスに
    ''' </summary>
    ''' <param name="objComb"></param>
    ''' <returns></returns>
    Public Function Add_PrinterName2WAKOComb(ByVal objComb As WakoComboBox7.WakoComboBox7) As Integer

        Dim intWcnt As Integer = 0
        ' Printer names are appended without clearing the combo box first, so calling this twice
        ' lists every printer twice. The return value is only the number added by this call, which
        ' is 0 when no printer is installed.
        For Each stPrinterName As String In PrinterSettings.InstalledPrinters
            objComb.Items.Add(stPrinterName)
            intWcnt += 1
        Next
        Return intWcnt

    End Function

    ''' <summary>
    ''' //年齢を返す
    ''' </summary>
    Public Function Age(ByVal dtBirthDate As DateTime,
                    ByVal dtWDate As DateTime) As Integer

        Dim dtWol As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        Dim intWRetAge As Integer = -1

        Try
            '西暦を使用する
            Threading.Thread.CurrentThread.CurrentCulture =
                System.Globalization.CultureInfo.InvariantCulture

            ' DateDiff with "yyyy" counts calendar-year boundaries, which is just the difference
            ' of the two year numbers, and the If below takes one off when the birthday has not
            ' yet come round in dtWDate's year. Born 2000/05/10: on 2024/05/09 the count is 24,
            ' DateSerial gives 2024/05/10, which is later, so 23 is returned; on 2024/05/10 it
            ' stays 24. A 29 February birthday rolls to 1 March in a non-leap year through
            ' DateSerial, so 2023/02/28 gives 22.
            If IsNothing(dtBirthDate) = True OrElse IsNothing(dtWDate) Then
                intWRetAge = -1
            Else
                ' 一旦年齢算出
                intWRetAge = Integer.Parse(DateDiff("yyyy",
                                           dtBirthDate,
                                        dtWDate,
                                        FirstDayOfWeek.Sunday,
                                        FirstWeekOfYear.Jan1))

                '誕生日を年の開始とするDate型データを作成し比較
                '誕生日以前なら、1歳分マイナス
                If dtWDate < (DateSerial(dtWDate.Year,
                                       dtBirthDate.Month,
                                       dtBirthDate.Day)) Then

                    intWRetAge = intWRetAge - 1
                End If
            End If
        Catch ex As Exception
            intWRetAge = -1
        End Try

        ' The caller's culture, saved in dtWol before the change, is restored here after the Try,
        ' so it comes back whether or not an exception was caught. Any failure leaves -1 as the
        ' result.
        Threading.Thread.CurrentThread.CurrentCulture = dtWol
        Return intWRetAge
    End Function

    ''' <summary>
    ''' 月齢を返す 2か月以上２年未満
    ''' </summary>
    ''' <param name="dtWData"></param>
    ''' <param name="dtWData2"></param>
    ''' <returns></returns>
    Public Function AgeMonth(ByVal dtWData As Date, ByVal dtWData2 As Date) As Integer
        Dim intWret As Integer = 0
        Dim intWWork As Integer = 0

        Try
            ' DateDiff with "m" counts the month boundaries crossed, which is one too many when
            ' the start's day of month is later than the end's, hence the -1. Mod 12 then drops
            ' whole years: 2023/01/20 to 2024/03/10 gives 14, then 13, then 1. With the end before
            ' the start the count is negative: -3 becomes -2 after the +1 and stays -2 through
            ' Mod, which keeps the sign. Exceptions give 0.
            intWWork = CInt(DateDiff("m", dtWData, dtWData2, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
            If (DatePart("d", dtWData, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) >
                DatePart("d", dtWData2, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)) Then
                intWWork -= 1
            End If

            If intWWork < 0 Then intWWork += 1
            intWret = intWWork Mod 12

        Catch ex As Exception
            intWret = 0
        End Try

        Return intWret
    End Function

    ''' <summary>
    ''' 期間日数算出
    ''' </summary>
    ''' <param name="dtWStartDay"></param>
    ''' <param name="dtWEndDay"></param>
    ''' <returns></returns>
    Function Calc_Days(dtWStartDay As Date, dtWEndDay As Date) As Integer
        Dim intWret As Integer

        ' Both ends count, so the same day gives 1, and 2024/04/01 to 2024/04/30 gives 30.
        ' TotalDays includes any time of day, and Convert.ToInt32 rounds to the nearest whole
        ' number (ties to even), so times on the two dates can move the result by one. An end
        ' before the start gives 0 or a negative count.
        intWret = Convert.ToInt32((dtWEndDay - dtWStartDay).TotalDays) + 1

        Return intWret
    End Function

    ''' <summary>
    ''' //文字の種類　1 - カタカナ　2 - ひらがな  3 - 漢字  0 - 分からない
    ''' </summary>
    ''' <param name="strWData"></param>
    ''' <returns></returns>
    Function Check_CharacterSet7(strWData As String) As Integer
        Dim intWData As Integer = 0
        ' Each pattern uses *, so an empty string matches the first test and returns 1. A string
        ' must lie wholly in one Unicode block to be classed. Mixed text, half-width katakana
        ' (outside the Katakana block), Latin letters and ideographs outside the CJK Unified
        ' Ideographs block all give 0. The long vowel mark belongs to the Katakana block, so
        ' hiragana written with it, such as "らーめん", gives 0.
        If Regex.IsMatch(strWData, "^\p{IsKatakana}*$") = True Then
            intWData = 1
        ElseIf Regex.IsMatch(strWData, "^\p{IsHiragana}*$") = True Then
            intWData = 2
        ElseIf Regex.IsMatch(strWData, "^\p{IsCJKUnifiedIdeographs}*$") = True Then
            intWData = 3
        End If
        Return intWData
    End Function

    ''' <summary>
    ''' 期間チェック
    ''' </summary>
    ''' <param name="strWDay1"></param>
    ''' <param name="strWDay2"></param>
    ''' <returns></returns>
    Public Function Check_KikanDay(strWDay1 As String, strWDay2 As String) As Integer
        Dim intWRet As Integer = 0
        Dim intWDay1 As Integer = 0
        Dim intWDay2 As Integer = 0

        Try
            ' The result codes are as follows. 1 means both values are empty. 2 means either value
            ' is not numeric; one empty and one filled also lands here, because IsNumeric("") is
            ' False. 3 means the first exceeds the second. 0 means the range is in order, equal
            ' values included. -1 comes from the Catch, for instance for "1.5", which IsNumeric
            ' accepts but Integer.Parse rejects, or for a Nothing argument.
            If strWDay1.Length = 0 AndAlso strWDay2.Length = 0 Then
                Return 1
            End If
            If IsNumeric(strWDay1) = False OrElse IsNumeric(strWDay2) = False Then
                Return 2
            End If

            intWDay1 = Integer.Parse(strWDay1)
            intWDay2 = Integer.Parse(strWDay2)
            If intWDay1 > intWDay2 Then
                Return 3
            End If

            intWRet = 0
        Catch ex As Exception
            intWRet = -1
        End Try

        Return intWRet
    End Function


    ''' <summary>
    ''' 色選択
    ''' </summary>
    ''' <param name="objWColor"></param>
    ''' <returns></returns>
    Public Function Choose_Color(ByVal objWColor As Color) As Color
        Dim objWork As System.Windows.Forms.ColorDialog
        objWork = New ColorDialog
        ' Preloading the return value with the incoming colour means that Cancel returns it
        ' unchanged.
        Choose_Color = objWColor

        objWork.Color = objWColor    '初期選択色
        objWork.FullOpen = True     '色の作製ボタンの表示
        objWork.AnyColor = True     '基本色にない色を利用可能
        objWork.SolidColorOnly = True  '単色のみ
        ''カスタムカラー
        objWork.CustomColors =
            New Integer() {&H8040FF, &HFF8040, &H80FF40, &H4080FF}
        objWork.ShowHelp = True     'ヘルプボタンを表示

        ' ShowDialog is modal, so this call blocks until the user closes the dialog. The dialog is
        ' disposed before the result is returned.
        If objWork.ShowDialog() = DialogResult.OK Then
            Choose_Color = objWork.Color
        End If
        objWork.Dispose()

        Return Choose_Color
    End Function

    ''' <summary>
    ''' // JISー＞ＵＴＦ
    ''' </summary>
    ''' <param name="strData">対象データ</param>
    ''' <returns></returns>
    Public Function Convert_JIS7(strData As String) As String
        Dim intWCnt As Integer
        Dim straWork As String
        Dim strWret As String
        Dim intWPos As Integer
        Dim intLen As Integer
        Dim intWData As Integer
        Dim strWork As String

        Dim strZenWork As String =
        " ｡｢｣､･ｦｧｨｩｪｫｬｭｮｯｰｱｲｳｴｵｶｷｸｹｺｻｼｽｾ" & _
        "ｿﾀﾁﾂﾃﾄﾅﾆﾇﾈﾉﾊﾋﾌﾍﾎﾏﾐﾑﾒﾓﾔﾕﾖﾗﾘﾙﾚﾛﾜﾝﾞﾟ"
        Dim strData2 As String
        Convert_JIS7 = ""

        If strData.Length = 0 Then
            Return strData
        End If

        strWret = ""
        strData2 = ""
        intLen = strData.Length
        For intWCnt = 1 To intLen

            straWork = strData.Substring(intWCnt - 1, 1)
            ' Each character is replaced by the one whose code is its 1-based position in
            ' strZenWork plus 31. The leading space is position 1 and gives code 32, a space; "｡"
            ' is position 2 and gives 33, "!"; the last entry "ﾟ" is position 64 and gives 95,
            ' "_". A character not in the table gives position 0 and code 31, a control character.
            ' Convert_JIS7toSJIS applies the reverse mapping.
            intWPos = InStr(strZenWork, straWork, CompareMethod.Binary)
            If intWPos = 0 Then
                intWPos = 0
            End If
            intWData = intWPos
            strWork = Convert.ToChar(intWData + 31)
            strData2 &= strWork
        Next
        strWret = strData2
        Convert_JIS7 = strWret

        Return strWret
    End Function

    ''' <summary>
    ''' // JISー＞半角カタカナ
    ''' </summary>
    ''' <param name="strData">対象データ</param>
    ''' <returns></returns>
    Public Function Convert_JIS7toSJIS(strData As String) As String
        Dim intWCnt As Integer
        Dim straWork As String
        Dim strWret As String
        Dim intLen As Integer
        Dim intWData As Integer

        Dim strZenWork As String =
        " ｡｢｣､･ｦｧｨｩｪｫｬｭｮｯｰｱｲｳｴｵｶｷｸｹｺｻｼｽｾ" & _
        "ｿﾀﾁﾂﾃﾄﾅﾆﾇﾈﾉﾊﾋﾌﾍﾎﾏﾐﾑﾒﾓﾔﾕﾖﾗﾘﾙﾚﾛﾜﾝﾞﾟ"
        Dim strData2 As String
        Convert_JIS7toSJIS = ""

        If strData.Length = 0 Then
            Return strData
        End If

        strWret = ""
        strData2 = ""
        intLen = strData.Length
        For intWCnt = 1 To intLen

            straWork = strData.Substring(intWCnt - 1, 1)
            ' Asc gives the character's code, and that code minus 32 indexes strZenWork: "!" (33)
            ' gives index 1, "｡", and "A" (65) gives index 33, "ﾁ". Codes below 32 are clamped to
            ' index 0, the space. The table has 64 entries, so codes from 96 upward, lower-case
            ' letters included, make Substring throw, and nothing here catches that.
            intWData = Asc(straWork)
            intWData -= 32
            If intWData < 0 Then intWData = 0
            strData2 &= strZenWork.Substring(intWData, 1)
        Next
        strWret = strData2
        Convert_JIS7toSJIS = strWret

        Return strWret
    End Function

    ''' <summary>
    ''' UTF->SJIS
    ''' </summary>
    ''' <param name="strWData"></param>
    ''' <returns></returns>
    Public Function Convert_UTF2SJIS(strWData As String) As String
        Dim Work As System.Text.Encoding
        Dim WorkMoto As System.Text.Encoding
        Convert_UTF2SJIS = ""
        WorkMoto = System.Text.Encoding.UTF8
        ' The round trip through code page 932 still yields a .NET string. It only changes
        ' characters that the code page cannot encode, which come back as whatever the encoding's
        ' default fallback produces.
        Work = System.Text.Encoding.GetEncoding(932)

        Dim GotUTF As Byte() = Work.GetBytes(strWData)
        Convert_UTF2SJIS = Work.GetString(GotUTF)

        Return Convert_UTF2SJIS
    End Function


    ''' <summary>
    ''' YYYYMMDD -> YYYY/MM/DD 形式に変換
    ''' </summary>
    ''' <param name="strwData">対象データ</param>
    ''' <param name="strwFormat">空白の場合yyyy/MM/dd</param>
    ''' <returns>空白の場合""を返す</returns>
    Public Function ConvertData_YYYYMMDD(strwData As String, strwFormat As String) As String
        Dim strwRet As String = ""
        Dim strwWork As String = ""
        Dim strwFormat2 As String = ""

        If strwData.Length = 0 Then
            Return ""
        End If
        If strwFormat.Length = 0 Then
            strwFormat2 = "yyyy/MM/dd"
        Else
            strwFormat2 = strwFormat
        End If

        ' The input must start with eight characters of year, month and day; anything after the
        ' eighth is ignored. "20240401" with "" gives "2024/04/01", and with "yyyy年M月" gives
        ' "2024年4月". Substring and Date.Parse errors are not caught, so short or invalid text
        ' throws to the caller.
        strwWork = strwData.Substring(0, 4) & "/" &
                                strwData.Substring(4, 2) & "/" & strwData.Substring(6, 2)
        strwRet = Date.Parse(strwWork).ToString(strwFormat2)

        Return strwRet
    End Function

    ''' <summary>
    ''' YYYYMMDD -> YYYY/MM/DD 形式に変換 和暦に
    ''' </summary>
    ''' <param name="strwData">対象データ</param>
    ''' <param name="intwFlag">1-> "H25年09月25日"</param>
    ''' <returns>空白の場合""を返す</returns>
    Public Function ConvertData_YYYYMMDD_Wareki(strwData As String, intwFlag As Integer) As String
        Dim dtwDt As Date
        Dim strwRet As String = ""
        Dim strwWork As String = ""

        Dim cal As JapaneseCalendar = New JapaneseCalendar()
        Dim waname() As String = {"明治", "大正", "昭和", "平成", "令和"}
        Dim wastr() As String = {"M", "T", "S", "H", "R"}
        Dim stWGengou As String = ""

        ConvertData_YYYYMMDD_Wareki = ""

        If strwData.Length = 0 Then
            Return ""
        End If

        strwWork = strwData.Substring(0, 4) & "/" &
                                        strwData.Substring(4, 2) & "/" & strwData.Substring(6, 2)
        dtwDt = Date.Parse(strwWork)
        ' GetEra numbers the eras from 1 in the order of waname and wastr, hence the -1. Flags 1,
        ' 4 and 5 give kanji era names with an unpadded year: "20240401" gives "令和6年4月1日", flag 4
        ' adds the current culture's short weekday in brackets, and flag 5 stops at the month.
        ' Flag 2 gives "R6/4/1", and every other flag gives "R06/04/01". Dates before the Meiji
        ' era fall outside JapaneseCalendar and throw.
        If intwFlag = 1 Then
            stWGengou = waname(cal.GetEra(dtwDt) - 1)
            stWGengou &= cal.GetYear(dtwDt).ToString & "年" & dtwDt.ToString("M月d日")
        ElseIf intwFlag = 4 Then
            stWGengou = waname(cal.GetEra(dtwDt) - 1)
            stWGengou &= cal.GetYear(dtwDt).ToString & "年" & dtwDt.ToString("M月d日(ddd)")
        ElseIf intwFlag = 5 Then
            stWGengou = waname(cal.GetEra(dtwDt) - 1)
            stWGengou &= cal.GetYear(dtwDt).ToString & "年" & dtwDt.ToString("M月")

        Else
            stWGengou = wastr(cal.GetEra(dtwDt) - 1)
            If intwFlag = 2 Then
                stWGengou &= cal.GetYear(dtwDt).ToString & "/" & dtwDt.ToString("M/d")
            Else
                stWGengou &= cal.GetYear(dtwDt).ToString("D2") & "/" & dtwDt.ToString("MM/dd")
            End If
        End If
        strwRet = stWGengou

        Return strwRet
    End Function


    ''' <summary>
    ''' "H25年09月25日"-"25/09/25"
    ''' </summary>
    ''' <param name="dtWork"></param>
    ''' <param name="intWFlag">0->25/09/25 2-> H25年09月25 1->25年09月 3->25年6月25日</param>
    ''' <returns></returns>
    Function Convert_Date_Wareki(dtWork As Date, intWFlag As Integer) As String
        Dim strWWareki As String = ""
        Dim strWret As String = ""
        Dim intWWork As Integer = 0
        Dim intWWork2 As Integer = 0

        Dim cal As JapaneseCalendar = New JapaneseCalendar()
        Dim waname() As String = {"明治", "大正", "昭和", "平成", "令和"}
        Dim wastr() As String = {"M", "T", "S", "H", "R"}

        '0->25/09/25 2-> H25年09月25
        intWWork = Year(dtWork)
        intWWork2 = Month(dtWork)

        Select Case intWFlag
            Case 1, 5, 6, 8
                ' Reiwa is decided here from the year and month, not by JapaneseCalendar: from May
                ' 2019 the era year is the western year minus 2018. So 2019/05/01 is year 1 and
                ' 2024 is year 6, while 2019/04/30 goes through the calendar and comes out as
                ' Heisei 31. Flag 1 gives "令和6年4月1日" and flag 5 gives "令和6年4月". Flag 6 adds the
                ' current culture's short weekday in brackets, and flag 8 adds the time, as in
                ' "令和6年4月1日 9時5分".
                If (intWWork = 2019 AndAlso intWWork2 >= 5) OrElse intWWork > 2019 Then
                    strWWareki = "令和"
                    strWret = (intWWork - 2018).ToString
                Else
                    strWWareki = waname(cal.GetEra(dtWork) - 1)
                    strWret = cal.GetYear(dtWork).ToString
                End If


                If intWFlag = 1 Then
                    strWWareki = strWWareki & strWret & "年" & dtWork.ToString("M月d日")
                ElseIf intWFlag = 5 Then
                    strWWareki = strWWareki & strWret & "年" & dtWork.ToString("M月")
                ElseIf intWFlag = 6 Then
                    strWWareki = strWWareki & strWret & "年" & dtWork.ToString("M月d日(ddd)")
                ElseIf intWFlag = 8 Then
                    strWWareki = strWWareki & strWret & "年" & dtWork.ToString("M月d日 H時m分")
                End If

            Case Else
                ' Letter forms pad the year to two digits, except for flag 2. For 2024/04/15, flag
                ' 2 gives "R6/4/15", flag 3 gives "R06/04/15" and flag 4 gives "R06/04/01" with
                ' the day forced to 01. Flag 7 appends the current culture's short weekday in
                ' brackets. Any other flag, 0 included, matches none of the branches below and
                ' returns only the era letter, such as "R".
                If (intWWork = 2019 AndAlso intWWork2 >= 5) OrElse intWWork > 2019 Then
                    strWWareki = "R"
                    strWret = (intWWork - 2018).ToString("00")
                    If intWFlag = 2 Then
                        strWret = (intWWork - 2018).ToString
                    End If
                Else
                    strWWareki = wastr(cal.GetEra(dtWork) - 1)
                    strWret = cal.GetYear(dtWork).ToString("D2")
                    If intWFlag = 2 Then
                        strWret = cal.GetYear(dtWork).ToString
                    End If
                End If

                If intWFlag = 2 Then
                    strWWareki = strWWareki & strWret & "/" & dtWork.ToString("M/d")
                ElseIf intWFlag = 3 Then
                    strWWareki = strWWareki & strWret & "/" & dtWork.ToString("MM/dd")
                ElseIf intWFlag = 4 Then
                    strWWareki = strWWareki & strWret & "/" & dtWork.ToString("MM/01")
                ElseIf intWFlag = 7 Then
                    strWWareki = strWWareki & strWret & "/" & dtWork.ToString("MM/dd(ddd)")
                End If

        End Select

        Return strWWareki
    End Function


    ''' <summary>
    ''' 漢字-＞カナ　カナー＞漢字
    ''' </summary>
    ''' <param name="strWDate"></param>
    ''' <param name="intWFlag">1漢字-＞カナ　0 カナー＞漢字</param>
    ''' <returns></returns>
    Public Function Convert_Date_Wareki_KanjiKana(strWDate As String, intWFlag As Integer) As String
        Dim strWWork As String = ""
        Try
            ' Every occurrence in the text is replaced, not just a leading era. With flag 1,
            ' "平成31年4月30日" becomes "H31年4月30日"; with any other flag, "H31/04/30" becomes
            ' "平成31/04/30". Any other capital M, T, S, H or R in the text is expanded too. The
            ' inserted kanji contain none of those letters, so the replacements cannot chain. A
            ' Nothing input ends in the Catch and gives "".
            If intWFlag = 1 Then
                strWWork = strWDate.Replace("明治", "M")
                strWWork = strWWork.Replace("大正", "T")
                strWWork = strWWork.Replace("昭和", "S")
                strWWork = strWWork.Replace("平成", "H")
                strWWork = strWWork.Replace("令和", "R")
            Else
                strWWork = strWDate.Replace("M", "明治")
                strWWork = strWWork.Replace("T", "大正")
                strWWork = strWWork.Replace("S", "昭和")
                strWWork = strWWork.Replace("H", "平成")
                strWWork = strWWork.Replace("R", "令和")
            End If
        Catch ex As Exception
            strWWork = ""
        End Try
        Return strWWork
    End Function

    ''' <summary>
    ''' "H25年09月"-"25/09/25"
    ''' </summary>
    ''' <param name="dtWork"></param>
    ''' <param name="intWFlag">0->R1/09 1->R106</param>
    ''' <returns></returns>
    Function Convert_Date_WarekiMonth(dtWork As Date, intWFlag As Integer) As String
        Dim strWWareki As String = ""
        Dim cal As JapaneseCalendar = New JapaneseCalendar()
        Dim waname() As String = {"明治", "大正", "昭和", "平成", "令和"}
        Dim wastr() As String = {"M", "T", "S", "H", "R"}
        Dim intWWork As Integer = 0
        Dim intWWork2 As Integer = 0

        intWWork = Year(dtWork)
        intWWork2 = Month(dtWork)

        ' Reiwa is again decided from May 2019 onward as the western year minus 2018. Flag 1 gives
        ' kanji forms in which the Reiwa year is padded to two digits but earlier eras are not:
        ' 2024/05 gives "令和06年5月", and 2018/05 gives "平成30年5月". Flag 2 gives unpadded letter forms
        ' such as "R6/5"; every other flag gives "R06/05" or "H30/05".
        If intWFlag = 1 Then
            If (intWWork = 2019 AndAlso intWWork2 >= 5) OrElse intWWork > 2019 Then
                strWWareki = "令和" & (intWWork - 2018).ToString("00") & "年" & intWWork2.ToString & "月"
            Else
                strWWareki = waname(cal.GetEra(dtWork) - 1)
                strWWareki = strWWareki & cal.GetYear(dtWork).ToString & "年" & dtWork.ToString("M月")
            End If
        Else
            If (intWWork = 2019 AndAlso intWWork2 >= 5) OrElse intWWork > 2019 Then
                If intWFlag = 2 Then
                    strWWareki = "R" & (intWWork - 2018).ToString & "/" & intWWork2.ToString
                Else
                    strWWareki = "R" & (intWWork - 2018).ToString("00") & "/" & intWWork2.ToString("00")
                End If
            Else
                strWWareki = wastr(cal.GetEra(dtWork) - 1)
                If intWFlag = 2 Then
                    strWWareki = strWWareki & cal.GetYear(dtWork).ToString & "/" & dtWork.ToString("M")
                Else
                    strWWareki = strWWareki & cal.GetYear(dtWork).ToString("D2") & "/" & dtWork.ToString("MM")
                End If
            End If
        End If
        Return strWWareki
    End Function

    ''' <summary>
    ''' "2"->M
    ''' </summary>
    ''' <param name="strWSex">ORCA 1-男 2-女</param>
    ''' <param name="intWFlag">0->M"1->男</param>
    ''' <returns></returns>
    Public Function Convert_Sex_ORCA(strWSex As String, intWFlag As Integer) As String
        Dim strWret As String = ""

        ' Only the exact text "1" counts as male; "2", an empty string or anything else gives the
        ' female value. Flag 0 picks the letter, and any other flag picks the kanji.
        If strWSex = "1" Then
            If intWFlag = 0 Then
                strWret = "M"
            Else
                strWret = "男"
            End If
        ElseIf intWFlag = 0 Then
            strWret = "F"
        Else
            strWret = "女"
        End If

        Return strWret
    End Function
    '------1-File------------------------------------------------------------------------

    ''' <summary>
    ''' フォルダーを作成する。
    ''' </summary>
    ''' <param name="strWForder">フルパス</param>
    ''' <returns>0->OK 1->error</returns>
    Public Function Create_Forder(strWForder As String) As Integer
        Dim intWRet As Integer = 0

        Try
            ' This returns 0 both when the folder already exists and when it is created, and
            ' CreateDirectory also creates any missing parent folders. Any exception, such as an
            ' invalid path or denied access, gives 1.
            If Not Directory.Exists(strWForder) Then
                Directory.CreateDirectory(strWForder & "\")
            End If
        Catch ex As Exception
            intWRet = 1
        End Try
        Return intWRet
    End Function

    '/// <summary>
    '/// マスタでないフォルダー名を作成年/月　or 年/月/日
    '/// </summary>
    '/// <param name="intwFlag">1->yyyy/MM/dd 2->yyyy/MM</param>
    '/// <returns>フォルダー名</returns>
    Public Function CreateForderName2Date(intwFlag As Integer) As String
        Dim strwForder As String = ""

        ' The result is a relative path built from today's date with backslashes. On 2024/04/01,
        ' flag 1 gives "2024\04\01" and any other flag gives "2024\04". Put_LogData_MonthInDay
        ' uses the month form to place log files.
        If intwFlag = 1 Then
            strwForder = Date.Today.ToString("yyyy") & "\" & Date.Today.ToString("MM") & "\" & Date.Today.ToString("dd")
        Else
            strwForder = Date.Today.ToString("yyyy") & "\" & Date.Today.ToString("MM")
        End If
        Return strwForder
    End Function


    ''' <summary>
    ''' 指定月以外のファイルを削除
    ''' </summary>
    ''' <param name="strWForder"></param>
    ''' <param name="strWExtension">"csv","png"等</param>
    ''' <param name="intWMonth">1-> 1カ月前</param>
    ''' <returns></returns>
    Public Function Delete_Files(strWForder As String, strWExtension As String, intWMonth As Integer) As Integer
        Dim intWRet As Integer = 0
        Dim cdt As Date
        Dim intWCnt As Integer = 0

        ' The cutoff is the current time minus intWMonth months, so 1 on 2024/04/15 10:00 deletes
        ' matching files created at or before 2024/03/15 10:00. Only the folder itself is
        ' searched, not its subfolders.
        cdt = DateTime.Now.AddMonths(intWMonth * -1)

        Try
            intWRet = Log_Write("ファイル削除開始", strWForder & "の" & cdt.ToString & "以前の作成ファイルが対象")
            For Each f In Directory.EnumerateFiles(strWForder, "*." & strWExtension)
                If File.GetCreationTime(f) <= cdt Then
                    File.Delete(f)
                    intWCnt += 1
                End If
            Next
        Catch ex As Exception
            ' An error stops the loop where it occurred, and files already deleted stay counted.
            ' The return value is that count, not a status; intWRet only receives Log_Write's
            ' result.
            intWRet = Log_Write("エラー(Delete_Files)", ex.Message)
        End Try
        intWRet = Log_Write("ファイル削除終了", intWCnt.ToString & "個のファイルを削除しました。")
        Return intWCnt
    End Function


    ''' <summary>
    ''' // ファイル複写
    ''' </summary>
    ''' <param name="strwFrom">From File</param>
    ''' <param name="strwTo">To File </param>
    ''' <returns>0 -> OK  1->error</returns>
    Public Function File_Copy(strwFrom As String, strwTo As String) As Integer

        Try
            ' The third argument allows an existing target to be overwritten. Any failure, such as
            ' a missing source or a locked target, gives 1.
            File.Copy(strwFrom, strwTo, True)
            Return 0

        Catch ex As Exception
            Return 1
        End Try

    End Function

    ''' <summary>
    ''' //ファイルが存在しているか？
    ''' </summary>
    ''' <param name="strWFileName"></param>
    ''' <returns>存在している -> true 存在していない false</returns>
    Public Function File_Found(strWFileName As String) As Boolean
        If File.Exists(strWFileName) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' ファイル削除
    ''' </summary>
    ''' <param name="strWFileName">フルパス</param>
    ''' <returns>true -> delete / false ... error / ない時はTrue</returns>
    Public Function File_Found_Delete(strWFileName As String) As Boolean
        Dim intWRet As Integer = 0

        Try
            If File.Exists(strWFileName) = True Then
                ' A missing file is not an error, so True means the file is now absent, whether or
                ' not it was there before. False comes only when Delete throws.
                File.Delete(strWFileName)
            Else
            End If
        Catch ex As Exception
            intWRet = 1
        End Try
        Return If(intWRet = 0, True, False)
    End Function

    ''' <summary>
    ''' //ファイル移動
    ''' </summary>
    ''' <param name="strwFrom">From File</param>
    ''' <param name="strwTo">To File </param>
    ''' <returns>0 -> OK  1->error</returns>
    Public Function File_Move(strwFrom As String, strwTo As String) As Integer

        Try
            ' This File.Move call has no overwrite option, so an existing target makes it throw
            ' and the result is 1.
            File.Move(strwFrom, strwTo)
            Return 0
        Catch ex As Exception
            Return 1
        End Try

    End Function

    ''' <summary>
    ''' This looks up a member of the form's class by name, first as a property and then as a field,
    ''' public or not. DeclaredOnly limits the search to members declared on the form's own type, so
    ''' controls declared on a base form are not found. Controls declared WithEvents, which VB
    ''' exposes as properties, are found by the first lookup. The result is Nothing when neither
    ''' lookup succeeds, and Get_ControlArrayByName relies on that to stop.
    ''' </summary>
    Public Function FindControlByFieldName(ByVal frm As Form, ByVal name As String) As Object
        Dim typ As System.Type = frm.GetType()
        'プロパティから探す
        Dim pi As System.Reflection.PropertyInfo = typ.GetProperty(name,
            System.Reflection.BindingFlags.Instance Or
            System.Reflection.BindingFlags.NonPublic Or
            System.Reflection.BindingFlags.Public Or
            System.Reflection.BindingFlags.DeclaredOnly)
        If pi IsNot Nothing Then
            Return pi.GetValue(frm, Nothing)
        End If
        'フィールドから探す
        Dim fi As System.Reflection.FieldInfo = typ.GetField(name,
            System.Reflection.BindingFlags.Instance Or
            System.Reflection.BindingFlags.NonPublic Or
            System.Reflection.BindingFlags.Public Or
            System.Reflection.BindingFlags.DeclaredOnly)
        If fi Is Nothing Then
            Return Nothing
        End If
        Return fi.GetValue(frm)
    End Function

    '// アプリケーションEXE NAMEのみ
    Public Function Get_AppExeName2() As String
        Dim str As String = ""

        ' This returns the name of the running executable without its folder or extension, so
        ' "C:\app\Sample.exe" gives "Sample".
        str = System.IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath)
        Return str
    End Function
    Public Function Get_AppPath2() As String
        ' This returns the folder holding the executing assembly, with no trailing backslash.
        ' Log_Write and Log_Delete append "\log" to it to find the log tree.
        Return System.IO.Path.GetDirectoryName(
        System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    '/// <summary>
    '/// //エクセルのデータのみ取り出す
    '/// </summary>
    '/// <param name="strWData"></param>
    '/// <returns></returns>
    Function Get_Cell_Value(strWData As String) As String
        Dim strWork As String = "" '対象データ
        Dim strWretu As String = ""
        Dim intCnt As Integer = 0
        Dim intI As Integer = 0

        Try
            If strWData.Length > 0 Then
                ''//数値の位置を探す
                intCnt = strWData.Length - 1
                ' The loop scans for the first digit and everything before it is returned, so
                ' "AB12" gives "AB" and "12" gives "". With no digit the loop runs out, leaving
                ' intI equal to the length, so the whole string is returned. An empty string skips
                ' the scan and gives "".
                For intI = 0 To intCnt
                    strWretu = strWData.Substring(intI, 1)
                    If (strWretu >= "0") AndAlso (strWretu <= "9") Then Exit For
                Next
                strWork = strWData.Substring(0, intI)
            End If
        Catch ex As Exception
            strWork = ""
        End Try
        Return strWork
    End Function

    ''' <summary>
    ''' //起動パラメータを取り出す
    ''' </summary>
    ''' <returns></returns>
    Public Function Get_CommandLine() As String
        Dim strWData As String = ""
        Dim stWindows As String
        ' Each argument is followed by a space, so the result has a trailing space, and quotes
        ' around arguments that contain spaces are not restored. The joined text is also stored in
        ' strStartUpCommand for other code to read.
        For Each stWindows In My.Application.CommandLineArgs
            strWData &= stWindows & " "
        Next
        strStartUpCommand = strWData
        Return strWData
    End Function

    ''' <summary>
    ''' //連番フォーム上の配列名からコントロールを全て取得
    ''' </summary>
    ''' <param name="frm"></param>
    ''' <param name="name"></param>
    ''' <returns></returns>
    Public Function Get_ControlArrayByName(ByVal frm As Form, ByVal name As String) As Object
        Dim list As System.Collections.ArrayList =
            New System.Collections.ArrayList()
        Dim i As Integer = 1
        ' This looks up name & "1", name & "2" and so on in order, stopping at the first missing
        ' number, so a gap hides every later control: with txtA1, txtA2 and txtA4, only the first
        ' two are returned. The array's element type is the first control's type, so a later
        ' control of another type makes ToArray throw. Nothing is returned when the first name
        ' does not exist.
        While True
            Dim c As Object = FindControlByFieldName(frm, name & i.ToString())
            i += 1
            If c Is Nothing Then
                Exit While
            End If
            list.Add(c)
        End While
        If list.Count = 0 Then
            Return Nothing
        End If
        Return list.ToArray(list(0).GetType())
    End Function


    ''' <summary>
    ''' テキストファイルを一行づつ取り出す
    ''' </summary>
    ''' <param name="strWTextFileName">フルパス</param>
    ''' <returns>読み込んだデータ　（String）</returns>
    Public Function Get_File_Text_toString(strWTextFileName As String) As String
        Dim strWRet As String = ""
        Try
            ' This reads the whole file in one piece, with StreamReader's default encoding
            ' detection (UTF-8 unless a byte-order mark says otherwise). A missing or unreadable
            ' file returns "", the same as an empty file.
            Dim sr As StreamReader = New StreamReader(strWTextFileName)
            strWRet = sr.ReadToEnd()
            sr.Close()
        Catch ex As Exception
            strWRet = ""
        End Try

        Return strWRet
    End Function

    ''' <summary>
    ''' //ファイル名をもらう
    ''' </summary>
    ''' <param name="strWFileName">フルパスファイル名</param>
    ''' <param name="strWPath">初期フルパス：MyDocuments "の場合Temp</param>
    '''<param name="strWFilter">"XML files (*.xml)|*.xml"</param>
    '''<param name="strWTitle">タイトル処理名</param>'''
    ''' <returns></returns>
    Public Function Get_FileName(strWFileName As String,
                                strWPath As String,
                                strWFilter As String,
                                strWTitle As String) As String
        Dim strWRet As String

        Try
            Dim ofd As OpenFileDialog = New OpenFileDialog()

            ' The result is the chosen path, or "" on Cancel or on an error; an error is also
            ' shown in a message box. Because CheckFileExists is off, a typed name that does not
            ' exist is still returned, and only its folder has to exist.
            Get_FileName = ""
            ofd.FileName = strWFileName
            '初期表示するディレクトリを指定
            ofd.InitialDirectory = strWPath
            'オプション設定
            '[ファイルの種類]に表示する選択肢を指定する
            ofd.Filter = strWFilter
            '[ファイルの種類]ではじめに選択されるものを指定する
            ofd.FilterIndex = 1
            'タイトルを設定する
            ofd.Title = strWTitle
            'ダイアログを閉じる前に現在のディレクトリを復元するようにする
            ofd.RestoreDirectory = True
            '存在しないファイルの名前が指定されても警告を表示しない
            ofd.CheckFileExists = False
            '存在しないパスが指定されたとき警告を表示する
            'デフォルトでTrueなので指定する必要はない
            ofd.CheckPathExists = True
            '複数のファイルを選択しないようにする
            ofd.Multiselect = False
            '読み取り専用ファイルを開くチェックボックスを表示
            ofd.ShowReadOnly = True
            ofd.ReadOnlyChecked = True
            ''変な文字列ならば警告する
            ofd.ValidateNames = True
            ''ダイアログを表示する
            If ofd.ShowDialog() = DialogResult.OK Then
                'OKボタンがクリックされたとき、文字列を返す
                strWRet = ofd.FileName

            Else
                strWRet = ""
            End If

            ofd.Dispose()
        Catch ex As Exception
            MessageBox.Show("エラー発生：" & ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            strWRet = ""
        End Try
        Get_FileName = strWRet

        Return strWRet
    End Function

    '/// <summary>
    '/// "ファイル名.拡張子"を返す
    '/// </summary>
    '/// <param name="strWorkFull"></param>
    '/// <returns></returns>
    Function Get_FileNameInFullPath7(strWorkFull As String) As String
        Dim intWorkPosa As Integer = 0
        Dim straWork As String
        Dim straWork2 As String = ""
        Dim intWorkIvironmenl As Integer = 0

        ''//パス名を取得
        intWorkIvironmenl = strWorkFull.Length
        ' The loop scans backwards for the last backslash and what follows it is returned:
        ' "C:\data\a.csv" gives "a.csv". A path without a backslash, or one that ends in one,
        ' gives "".
        For intWorkPosa = intWorkIvironmenl To 1 Step -1
            straWork = strWorkFull.Substring(intWorkPosa - 1, 1)
            If straWork = "\" Then
                straWork2 = strWorkFull.Substring(intWorkPosa, intWorkIvironmenl - intWorkPosa)
                Exit For
            End If
        Next

        Return straWork2
    End Function

    '/// <summary>
    '/// URLよりファイル名を取得
    '/// </summary>
    '/// <param name="strwFullURL">フルURL</param>
    '/// <returns>ファイル名（拡張子含む）</returns>
    Function Get_FileNameInURL7(strwFullURL As String) As String
        Dim intWorkPosa As Integer = 0
        Dim straWork As String
        Dim straWork2 As String = ""
        Dim intWorkIvironmenl As Integer = 0

        ''//パス名を取得
        intWorkIvironmenl = strwFullURL.Length
        ' This is the same backward scan, on "/": "files/2024/a.csv" gives "a.csv". A query string
        ' stays attached, so "a/b.csv?v=1" gives "b.csv?v=1", and text without "/" gives "".
        For intWorkPosa = intWorkIvironmenl To 1 Step -1
            straWork = strwFullURL.Substring(intWorkPosa - 1, 1)
            If straWork = "/" Then
                straWork2 = strwFullURL.Substring(intWorkPosa, intWorkIvironmenl - intWorkPosa)
                Exit For
            End If
        Next

        Return straWork2
    End Function

    '/// <summary>
    '/// リストボックスに指定フォルダ内のファイルを作成
    '/// </summary>
    '/// <param name="strWForder">フォルダ名</param>
    '/// <param name="strWFilter">検索条件</param>
    '/// <param name="objListBox">対象リストボックス</param>
    Public Sub Get_Files_AddListbox(strWForder As String, strWFilter As String, ByRef objListBox As ListBox)
        Dim fes() As String

        ' This searches every subfolder and lists full paths, replacing whatever the list box
        ' held. A missing folder or a denied subfolder throws to the caller before the list box is
        ' cleared.
        fes = Directory.GetFiles(strWForder, strWFilter, SearchOption.AllDirectories)
        objListBox.Items.Clear()
        objListBox.Items.AddRange(fes)
    End Sub

    ''' <summary>
    ''' フォルダー名をもらう
    ''' </summary>
    ''' <param name="strwTitle">表示タイトル</param>
    ''' <param name="strwDefault">デフォルト　フォルダー名</param>
    ''' <returns>選択されたフォルダ</returns>
    Public Function Get_Forder(ByVal strwTitle As String,
                               ByVal strwDefault As String) As String

        Dim fbd As New FolderBrowserDialog

        ' A backslash is appended to the default path before it is given to the dialog. Cancel
        ' returns "", and OK returns SelectedPath as the dialog reports it.
        fbd.SelectedPath = strwDefault & "\"
        '「新しいフォルダー」ボタンを表示する
        fbd.ShowNewFolderButton = True
        'ダイアログの説明を設定する
        fbd.Description = strwTitle

        If fbd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Return fbd.SelectedPath  ''選択されたフォルダを返す
        Else
            Return ""
        End If
    End Function

    '/// <summary>
    '/// フルパスより、パス名取り出し
    '/// </summary>
    '/// <param name="strWFullFileName">フルパス名</param>
    '/// <returns></returns>
    Function Get_Forder_FullPath(strWFullFileName As String) As String
        Dim intWorkPosa As Integer = 0
        Dim straWork As String
        Dim straWork2 As String = ""
        Dim intWorkIvironmenl As Integer = 0

        ''//パス名を取得
        intWorkIvironmenl = strWFullFileName.Length
        ' This returns the text before the last backslash, without the backslash: "C:\data\a.csv"
        ' gives "C:\data", and "C:\a.csv" gives "C:". Text without a backslash gives "".
        For intWorkPosa = intWorkIvironmenl To 1 Step -1
            straWork = strWFullFileName.Substring(intWorkPosa - 1, 1)
            If straWork = "\" Then
                straWork2 = strWFullFileName.Substring(0, intWorkPosa - 1)
                Exit For
            End If
        Next

        Return straWork2
    End Function

    '/// <summary>
    '/// //月末日付を返す。
    '/// </summary>
    '/// <param name="strwDate">日付</param>
    '/// <returns></returns>
    Public Function Get_GetumatuDay(strwDate As String) As String
        ' Day 1 of the following month minus one day is the month's last day. DateSerial rolls
        ' month 13 into January, so 2024/12/15 gives "2024/12/31", and 2024/02/10 gives
        ' "2024/02/29". Unparsable text throws from Convert.ToDateTime, while Nothing converts to
        ' DateTime.MinValue and yields "0001/01/31".
        Dim dtwDayIn As Date = Convert.ToDateTime(strwDate)
        Dim dtwLast As Date
        ''//月末日付を取得
        dtwLast = DateSerial(dtwDayIn.Year, dtwDayIn.Month + 1, 1).AddDays(-1)

        Return dtwLast.ToString("yyyy/MM/dd")
    End Function

    ''' <summary>
    ''' This reads one value from an INI file. The buffer holds 1024 characters and one fewer is
    ''' offered to the call, so longer values come back cut short. A return of 0, meaning nothing
    ''' was copied, gives strDefault, as does any exception; a key that exists with an empty value
    ''' therefore also yields strDefault.
    ''' </summary>
    Private Function GetProfileString(strAppName As String, strKeyName As String, strDefault As String, strwIniFileName As String) As String
        '
        '説明 : ＩＮＩファイルから文字列データを取り出す
        '引数 : strAppName (In)アプリケーション名
        '     : strKeyName  (In)キー名
        '     : strDefault  (In)省略時設定値
        '戻値 : Integer 取り出した文字列データ

        Dim strRetVal As String
        Try
            Dim sb As New System.Text.StringBuilder(1024)

            '最大取得文字数
            Dim Ret As Integer
            Ret = GetPrivateProfileString(strAppName, strKeyName, strDefault, sb, sb.Capacity - 1, strwIniFileName)
            If Ret <= 0 Then
                Return strDefault
            Else
                strRetVal = sb.ToString()
            End If

        Catch ex As Exception
            Return strDefault
        End Try

        Return strRetVal
    End Function

    ''' <summary>
    ''' //曜日を英語で返す
    ''' </summary>
    ''' <param name="datData">日付</param>
    ''' <returns>エラーの場合""を返す</returns>
    Public Function Get_Yobi_Alph(datData As Date) As String
        Dim strWRet As String = ""

        Try
            Dim ciWork As New System.Globalization.CultureInfo("en-US")
            ' The day name is formatted with the en-US culture whatever the current culture is, so
            ' 2024/04/01 gives "Monday".
            strWRet = datData.ToString("dddd", ciWork)
        Catch ex As Exception
            strWRet = ""
        End Try

        Return strWRet
    End Function

    '/// <summary>
    '/// //指定CheckBoxの値を取り出す
    '/// </summary>
    '/// <param name="objWork"></param>
    '/// <returns></returns>
    Public Function Get_Value2CheckBox(objWork As CheckBox) As Integer
        Dim intWRet As Integer = 0

        Try
            ' A Nothing checkbox throws inside the Try, and the Catch leaves the 0, so it reads as
            ' unchecked.
            If objWork.Checked = True Then
                intWRet = 1
            Else
                intWRet = 0
            End If

        Catch ex As Exception

        End Try
        Return intWRet
    End Function

    ''' <summary>
    ''' This takes the text between "&lt;key type=" and "&lt;/key&gt;". The start skips the key,
    ''' plus one for "&lt;", and then 15 more characters, exactly the length of '
    ''' type="string"&gt;', so it only lines up when the type value has six characters. For &lt;name
    ''' type="string"&gt;ABC&lt;/name&gt; the value starts at 5 + 15 = 20 and ends at 23, giving
    ''' "ABC". The first occurrence is used, and a missing key gives "". A missing closing tag makes
    ''' the length negative, which the Catch turns into "".
    ''' </summary>
    Public Function Get_XML_Key_Value(strWXML As String, strWKey As String) As String
        Dim strWRet As String = ""
        Dim intWStart As Integer = 0
        Dim intWEnd As Integer = 0
        Dim intWLen As Integer = strWKey.Length + 1

        Try
            intWStart = strWXML.IndexOf("<" & strWKey & " type=")
            intWEnd = strWXML.IndexOf("</" & strWKey & ">")
            If intWStart >= 0 Then
                strWRet = strWXML.Substring(intWLen + intWStart + 15, (intWEnd - (intWLen + intWStart + 15)))
            End If

        Catch ex As Exception
            strWRet = ""
        End Try
        Return strWRet
    End Function

    ''' <summary>
    ''' //XMLデータより、キーの値を抜き取る--開始位置指定
    ''' </summary>
    ''' <param name="strWXML"></param>
    ''' <param name="strWKey"></param>
    ''' <param name="intWStart"></param>
    ''' <returns></returns>
    Public Function Get_XML_Key_Value_StartAdd(strWXML As String, strWKey As String, intWStart As Integer) As String
        Dim strWRet As String = ""
        Dim intWStart1 As Integer = 0
        Dim intWEnd As Integer = 0
        Dim intWLen As Integer = strWKey.Length + 1

        Try
            ' This is the same extraction as Get_XML_Key_Value, but the search starts at
            ' intWStart, so repeated elements can be read one by one by moving the start past the
            ' previous one. The closing tag is matched as "</key" without ">". Both searches begin
            ' at intWStart, so the first closing tag after that point has to belong to the element
            ' that was found.
            intWStart1 = strWXML.IndexOf("<" & strWKey & " type=", intWStart)
            intWEnd = strWXML.IndexOf("</" & strWKey, intWStart)
            If intWStart1 >= 0 Then
                strWRet = strWXML.Substring(intWLen + intWStart1 + 15, (intWEnd - (intWLen + intWStart1 + 15)))
            End If

        Catch ex As Exception
            strWRet = ""
        End Try
        Return strWRet
    End Function

    ''' <summary>
    ''' 0の場合　空白にする
    ''' </summary>
    ''' <param name="intWData"></param>
    ''' <returns></returns>
    Public Function IntZero2Space(intWData As Integer) As String
        Dim strWWork As String = ""
        ' Only 0 becomes "", and negative numbers keep their sign.
        If intWData <> 0 Then
            strWWork = intWData.ToString
        End If

        Return strWWork

    End Function

    ''' <summary>
    ''' 和暦　YYYY/MM/DD または YY/MM/DD　判定処理
    ''' </summary>
    ''' <param name="strWDate"></param>
    ''' <param name="intWFlag">1->YY/MM/DD 0->YYYY/MM/DD</param>
    ''' <returns></returns>
    Public Function Is_Date_Wareki(strWDate As String, intWFlag As Integer) As Boolean
        Dim bolWRet As Boolean = False
        Dim strWWork As String = ""
        Dim strWDate2 As String = ""
        Dim strWDate3 As String = ""

        Try
            strWWork = strWDate
            ' With flag 1, a "令和YY/MM/DD" value is turned into a western date before checking:
            ' "令和06/04/01" becomes "2024/04/01". Other text goes to IsDate unchanged. Any
            ' exception makes the result False.
            If strWDate.Substring(0, 2) = "令和" Then
                If intWFlag = 1 Then
                    ' Flag 1 reads the era year at offsets 2 to 3 and the "MM/DD" part at offsets
                    ' 5 to 9; any other flag reads offsets 1 to 2 and 4 to 8. A string shorter
                    ' than those offsets need, or shorter than two characters, fails in the same
                    ' way. IsDate then judges the rebuilt text in the current culture.
                    strWDate2 = strWDate.Substring(5, 5)
                    strWDate3 = strWDate.Substring(2, 2)
                Else
                    strWDate2 = strWDate.Substring(4, 5)
                    strWDate3 = strWDate.Substring(1, 2)
                End If
                strWWork = (Integer.Parse(strWDate3) + 2018).ToString & "/" & strWDate2
            End If
            bolWRet = IsDate(strWWork)
        Catch ex As Exception
            bolWRet = False
        End Try
        Return bolWRet
    End Function

    '〇 【カタカナ 半角又は 全角】 の判定
    Public Function Is_KatakanaAll(strWTarget As String) As Boolean
        ' This accepts the Katakana block plus the phonetic extensions U+31F0 to U+31FF, the
        ' voiced and semi-voiced sound marks U+3099 to U+309C, and half-width katakana from U+FF65
        ' on. The + means an empty string gives False, and one character outside these ranges, a
        ' space included, also gives False.
        If Regex.IsMatch(strWTarget, "^[\p{IsKatakana}\u31F0-\u31FF\u3099-\u309C\uFF65-\uFF9F]+$") = True Then
            Return True
        Else
            Return False
        End If
    End Function

    '/// <summary>
    '/// // カタカナ　半角
    '/// </summary>
    '/// <param name="strWTarget">対象データ</param>
    '/// <returns>true->OK</returns>
    Function Is_KatakanaHalf_7(strWTarget As String) As Boolean
        ' Full-width Katakana-block characters pass here as well as half-width ones from U+FF65.
        ' The half-width punctuation U+FF61 to U+FF64 does not pass, and an empty string gives
        ' False.
        If Regex.IsMatch(strWTarget, "^[\p{IsKatakana}\uFF65-\uFF9F]+$") = True Then
            Return True
        Else
            Return False
        End If
    End Function

    '/// <summary>
    '/// // カタカナ・空白・"(",")"の場合 true
    '/// </summary>
    '/// <param name="strWTarget">対象データ</param>
    '/// <returns></returns>
    Function Is_KatakanaHalf2_7(strWTarget As String) As Boolean
        ' This adds the ASCII space and round brackets to the same set; a full-width space or
        ' full-width brackets still fail.
        If Regex.IsMatch(strWTarget, "^[\p{IsKatakana}\uFF65-\uFF9F\ \(\)]+$") = True Then
            Return True
        Else
            Return False
        End If
    End Function

    '/// <summary>
    '/// //数値かいなか調査する
    '/// </summary>
    '/// <param name="stWTarget">対象データ</param>
    '/// <returns>true=数値 false-普通のString</returns>
    Public Function Is_Numeric(stWTarget As String) As Boolean
        ' NumberStyles.Any with no provider uses the current culture. It accepts signs, thousands
        ' separators, a decimal point, exponents, currency symbols, surrounding spaces and
        ' bracketed negatives, so "(1,234)" and " 1e3 " both count as numeric. Nothing gives False
        ' rather than throwing.
        Return Double.TryParse(
              stWTarget,
              System.Globalization.NumberStyles.Any,
              Nothing, 0)
    End Function

    ''' <summary>
    ''' 数値―＞０以上　65535以下なら　true
    ''' </summary>
    ''' <param name="strWTarget"></param>
    ''' <returns></returns>
    Public Function Is_Numeric_Integer(strWTarget As String) As Boolean
        Dim bolWRet As Boolean = False
        Dim intWork As Integer = 0

        Try
            ' Integer.Parse accepts surrounding spaces and a sign but no decimal point, so "1.0"
            ' and anything beyond the Integer range land in the Catch. The bounds 0 and 65535 are
            ' both accepted.
            intWork = Integer.Parse(strWTarget)
            If intWork < 0 OrElse intWork > 65535 Then
                bolWRet = False
            Else
                bolWRet = True
            End If

        Catch ex As Exception
            bolWRet = False
        End Try

        Return bolWRet
    End Function

    '/// <summary>
    '/// //指定名のラベルを返す
    '/// </summary>
    '/// <param name="objParent">対象データ</param>
    '/// <param name="strName">控えのコントロールの名称</param>
    '/// <returns></returns>
    Public Function Label(objParent As Object, strName As String) As System.Windows.Forms.Label
        ' The lookup on Controls is late-bound, so objParent only needs a Controls collection with
        ' a string indexer. The Windows Forms indexer matches names regardless of case and returns
        ' Nothing when none matches, which passes through CType. A matching control that is not a
        ' Label makes the cast throw.
        Return CType(objParent.Controls(strName), System.Windows.Forms.Label)
    End Function

    ''' <summary>
    ''' //ログファイルの削除
    ''' </summary>
    ''' <param name="intHoldMonth">保持月</param>
    ''' <returns>0 OK / -1 .. ERROR</returns>
    Function Log_Delete(intHoldMonth As Integer) As Integer
        Dim stWLog_Forder As String = Get_AppPath2() & "\log"
        Dim stMonth4 As String = ""
        Dim enumDirectories As IEnumerable(Of String)
        ' stHoldForder is the yyyyMM of the date intHoldMonth months back, and intFileDelete is
        ' that date's day of month minus 2, floored at 0 below. On 2024/04/15 with 1 they are
        ' "202403" and 13. The round trip through Date.Today.ToString and the Date.Parse inside
        ' Add_Month2 depends on the current culture.
        Dim stHoldForder As String = Add_Month2(Date.Today.ToString, intHoldMonth * -1, "yyyyMM")
        Dim intFileDelete As Integer = Integer.Parse(Add_Month2(Date.Today.ToString, intHoldMonth * -1, "dd")) - 2
        Dim intWret As Integer = 0
        Dim strWFirst As String = ""
        Dim intWCnt As Integer = 0


        Try
            If intFileDelete < 0 Then intFileDelete = 0

            enumDirectories = Directory.EnumerateDirectories(stWLog_Forder, "*", SearchOption.AllDirectories)
            For Each stWFolder As String In enumDirectories
                Debug.Print(stWFolder)
                stMonth4 = stWFolder.Replace(stWLog_Forder & "\", "")
                ' Folder paths under log\ are made relative here. A year folder such as "2024" has
                ' four characters and is skipped, while "2024\03" becomes "202403" and is compared
                ' as text with stHoldForder. Older months are deleted whole, together with their
                ' files. The cutoff month loses its daily files from 01.csv up to intFileDelete
                ' (01.csv to 13.csv in the example), and later months are kept. Year folders
                ' themselves are never removed.
                If stMonth4.Length <> 4 Then
                    stMonth4 = stMonth4.Replace("\", "")
                    If stMonth4 < stHoldForder Then
                        Directory.Delete(stWFolder, True)
                        intWret = Log_Write("ログ削除実行", "対象フォルダ―：" & stWFolder)
                    ElseIf stMonth4 = stHoldForder Then   ''指定月--->ファイルを削除
                        stMonth4 = stMonth4
                        Debug.Print(stMonth4 & "は、ファイル単位で考える")
                        For intWCnt = 1 To intFileDelete
                            strWFirst = stWFolder & "\" & intWCnt.ToString("00") & ".csv"
                            If File.Exists(strWFirst) = True Then
                                File.Delete(strWFirst)
                                intWret = Log_Write("ログ削除実行", "対象ファイル：" & strWFirst)
                            End If
                        Next
                    Else
                        Debug.Print(stMonth4 & "は、フォルダ―毎残す")
                    End If

                End If
            Next
        Catch ex As Exception
            intWret = Log_Write("エラー発声：ログ削除実行", ex.Message)
            Return -1
        End Try
        ' A failure, such as a missing log folder, is written to the log and returns -1.
        Return 0
    End Function

    ''' <summary>
    ''' /// ログファイル書き込み　7 MONTH
    ''' </summary>
    ''' <param name="strWData">書き込みデータ</param>
    ''' <param name="strWData2">書き込みデータ</param>
    ''' <returns>0</returns>
    Function Log_Write(strWData As String, strWData2 As String) As Integer
        Dim strFolder As String = Get_AppPath2() & "\log"
        ' The file is named after today's day of month, such as "05.csv", and
        ' Put_LogData_MonthInDay puts it in that month's folder, so each month folder holds at
        ' most 31 files. An empty first argument skips writing, and the result is always 0.
        Dim strWFileName As String = Date.Today.Day.ToString("00")

        If strWData.Length > 0 Then
            Put_LogData_MonthInDay(strFolder, strWFileName & ".csv", strWData, strWData2)
        End If

        Log_Write = 0
        Return Log_Write
    End Function

    '/// <summary>
    '/// /// ログファイル書き込み　7
    '/// </summary>
    '/// <param name="strWForder"></param>
    '/// <param name="strWFileName"></param>
    '/// <param name="strWData"></param>
    '/// <param name="strWData2"></param>
    Public Sub Put_LogData_MonthInDay(strWForder As String, strWFileName As String, strWData As String, strWData2 As String)
        Dim strWFolder1 As String = ""
        Dim strWFolder2 As String = ""

        Try
            ''//フォルダは「年」「月」で作成する。
            strWFolder1 = CreateForderName2Date(2)
            ' The target folder is strWForder\yyyy\MM for today, created with any missing parents
            ' on first use. Any error, such as a locked file or missing rights, is swallowed by
            ' the empty Catch, so logging never throws to its caller and a failed write leaves no
            ' trace.
            strWFolder2 = strWForder & "\" & strWFolder1
            If Directory.Exists(strWFolder2) = False Then
                Directory.CreateDirectory(strWFolder2 & "\")
            End If
            strWFolder2 = strWFolder2 & "\" & strWFileName
            ' Each call opens the file in append mode, writes one line and closes it: a timestamp
            ' to the millisecond, the assembly name, then the two texts. Commas or line breaks
            ' inside the texts are written as they are, so they add columns or lines to the CSV.
            ' Encoding.Default depends on the runtime: it is the system ANSI code page on .NET
            ' Framework and UTF-8 on newer .NET.
            Dim sw2 As New StreamWriter(strWFolder2, True, System.Text.Encoding.Default)
            sw2.Write(Date.Now.ToString("yyyy/MM/dd HH:mm:ss.fff") & "," & My.Application.Info.AssemblyName & "," & strWData & "," & strWData2 & vbCrLf)
            sw2.Close()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' This writes one INI key through WritePrivateProfileString, whose nonzero return means
    ''' success. Any exception is turned into False.
    ''' </summary>
    Public Function WriteProfileString(strAppName As String, strKeyName As String, strSet As String, strwIniFileName As String) As Boolean

        '説明 : ＩＮＩファイルに文字列データを書き込む
        '引数 : strAppName (In)アプリケーション名
        '     : strKeyName  (In)キー名
        '     : strSet      (In)設定値
        '戻値 : 成功 : True
        '     : 失敗 : False

        Dim Ret As Integer
        Try

            '書き込み
            Ret = WritePrivateProfileString(strAppName, strKeyName, strSet, strwIniFileName)
            If Ret > 0 Then Return True
            Return False
        Catch
            Return False
        End Try
    End Function

    ''フォルダー検索
    Function Search_Forder(strWForder As String) As Boolean

        ''/// フォルダー検索
        ''最後の\は不要
        Dim blWork As Boolean = False
        Try
            ' Directory.Exists answers False for a missing folder and also for Nothing, an invalid
            ' path or a folder the process cannot access, so False does not prove that the folder
            ' is absent.
            blWork = Directory.Exists(strWForder)
        Catch ex As Exception

        End Try
        Return blWork
    End Function

    ''' <summary>
    ''' This puts a backslash before each ;, #, = and :, so "a=b;c" becomes "a\=b\;c". The inserted
    ''' backslash is not in the list, so later passes cannot escape it again. ResetEscape removes
    ''' these prefixes.
    ''' </summary>
    Private Function SetEscape(strSet As String) As String
        Dim strEscape As String = ";#=:"
        Dim strSetDesti As String = strSet
        Dim intCnt As Integer
        Dim strItem As String

        Try
            For intCnt = 0 To strEscape.Length - 1
                strItem = strEscape.Substring(intCnt, 1)
                strSetDesti = strSetDesti.Replace(strItem, "\" & strItem)
            Next
            Return strSetDesti
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' ファイル名をもらう
    ''' </summary>
    ''' <param name="strWFileName">フルパスファイル名</param>
    ''' <param name="strWPath">初期フルパス：MyDocuments の場合Temp</param>
    ''' <param name="strWFilter">"XML files (*.xml)|*.xml"</param>
    ''' <param name="strWTitle">"保存ダイアログのタイトル"</param>
    ''' <returns></returns>
    Public Function Save_FileName(strWFileName As String,
                                  strWPath As String,
                                  strWFilter As String,
                                  strWTitle As String) As String
        Dim strWRet As String = ""
        ' The result is the chosen path, or "" on Cancel. OverwritePrompt makes the dialog ask
        ' before an existing file can be chosen, so a non-empty result may name a file the user
        ' agreed to replace; nothing is written here.
        Dim ofd As SaveFileDialog = New SaveFileDialog()

        'デフォルトファイル名
        ofd.FileName = strWFileName
        '初期表示するディレクトリを指定
        ofd.InitialDirectory = strWPath
        'オプション設定
        '[ファイルの種類]に表示する選択肢を指定する
        ofd.Filter = strWFilter
        '[ファイルの種類]ではじめに選択されるものを指定する
        ofd.FilterIndex = 1

        'タイトルを設定する
        ofd.Title = strWTitle
        'ダイアログを閉じる前に現在のディレクトリを復元するようにする
        ofd.RestoreDirectory = True
        '既に存在するファイル名を指定したとき警告する
        'デフォルトでTrueなので指定する必要はない
        ofd.OverwritePrompt = True
        '・存在しないパスが指定されたとき警告を出す
        'デフォルトでTrueなので指定する必要はない
        ofd.CheckPathExists = True

        'ダイアログを表示する
        If ofd.ShowDialog() = DialogResult.OK Then
            'OKボタンがクリックされたとき、ファイル名を返す
            strWRet = ofd.FileName
        Else
            strWRet = ""
        End If

        Return strWRet
    End Function

    ''' <summary>
    ''' コンボボックスにFontをセット
    ''' </summary>
    ''' <param name="objWork"></param>
    Sub Set_Font2Comb(ByVal objWork As System.Windows.Forms.ComboBox)

        Dim f As FontFamily
        ' Every installed font family name is appended without clearing the list first.
        ' Set_Font2Comb_wako runs the same loop for a WakoComboBox7.
        For Each f In FontFamily.Families
            objWork.Items.Add(f.Name)
        Next f

    End Sub


    Sub Set_Font2Comb_wako(ByVal objWork As WakoComboBox7.WakoComboBox7)

        Dim f As FontFamily
        For Each f In FontFamily.Families
            objWork.Items.Add(f.Name)
        Next f

    End Sub

    ''' <summary>
    ''' //Mouse Icon -> Wait -> Normal
    ''' </summary>
    ''' <param name="intWSecond">秒数</param>
    ''' <returns></returns>
    Public Function Sleep_Time(intWSecond As Integer) As Integer
        Dim intWRet As Integer = 0
        Dim intWMilSecond As Integer

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Thread.Sleep blocks the calling thread, so on the UI thread the form neither repaints
        ' nor responds for the whole wait. VB checks the multiplication, so more than 2147483
        ' seconds throws OverflowException, and a negative count makes Sleep throw. The result is
        ' always 0.
        intWMilSecond = (intWSecond * 1000)
        System.Threading.Thread.Sleep(intWMilSecond)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Return intWRet
    End Function

    ''' <summary>
    ''' //Mouse Icon -> Wait -> Normal
    ''' </summary>
    ''' <param name="intWSecond">ミリ秒数</param>
    ''' <returns></returns>
    Public Function Sleep_Time_mm(intWSecond As Integer) As Integer
        Dim intWRet As Integer = 0

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The argument is already in milliseconds. -1 waits forever, and other negative values
        ' throw.
        System.Threading.Thread.Sleep(intWSecond)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Return intWRet

    End Function

    ''' <summary>
    ''' 空白の場合 0 にする
    ''' </summary>
    ''' <param name="strWData"></param>
    ''' <returns></returns>
    Public Function Space2Zero(strWData As String) As String
        Dim strWWork As String = ""

        ' The result is always trimmed: "  12 " gives "12", and "   " gives "0". Nothing makes
        ' Trim throw.
        strWWork = strWData.Trim
        If strWData.Trim.Length = 0 Then
            strWWork = "0"
        End If
        Return strWWork

    End Function

    '/// <summary>
    '/// //SQLの比較条件をCOLLATE　2017用にする
    '/// </summary>
    '/// <param name="strWData"></param>
    '/// <returns></returns>
    Public Function SQL_COLLATE2017(strWData As String) As String
        Dim strWret As String = ""

        Try
            ' Only the condition that follows a column name is returned, with single quotes
            ' doubled: "は" gives " Like 'は%' or カナ氏名 Like 'ば%' or カナ氏名 Like 'ぱ%'". Extra terms are
            ' added only for the listed hiragana, and they always name the カナ氏名 column, whatever
            ' column the caller put before the fragment. The ORs come without brackets, so a
            ' caller that joins this with AND has to bracket it.
            strWret = " Like '" & Replace(strWData, "'", "''") & "%'"
            If strWData = "か" Then
                strWret &= " or カナ氏名 Like 'が%'"
            ElseIf strWData = "き" Then
                strWret &= " or カナ氏名 Like 'ぎ%'"
            ElseIf strWData = "く" Then
                strWret &= " or カナ氏名 Like 'ぐ%'"
            ElseIf strWData = "け" Then
                strWret &= " or カナ氏名 Like 'げ%'"
            ElseIf strWData = "こ" Then
                strWret &= " or カナ氏名 Like 'ご%'"
            ElseIf strWData = "さ" Then
                strWret &= " or カナ氏名 Like 'ざ%'"
            ElseIf strWData = "し" Then
                strWret &= " or カナ氏名 Like 'じ%'"
            ElseIf strWData = "す" Then
                strWret &= " or カナ氏名 Like 'ず%'"
            ElseIf strWData = "せ" Then
                strWret &= " or カナ氏名 Like 'ぜ%'"
            ElseIf strWData = "そ" Then
                strWret &= " or カナ氏名 Like 'ぞ%'"
            ElseIf strWData = "た" Then
                strWret &= " or カナ氏名 Like 'だ%'"
            ElseIf strWData = "ち" Then
                strWret &= " or カナ氏名 Like 'ぢ%'"
            ElseIf strWData = "つ" Then
                strWret &= " or カナ氏名 Like 'づ%'"
            ElseIf strWData = "て" Then
                strWret &= " or カナ氏名 Like 'で%'"
            ElseIf strWData = "と" Then
                strWret &= " or カナ氏名 Like 'ど%'"
            ElseIf strWData = "は" Then
                strWret &= " or カナ氏名 Like 'ば%' or カナ氏名 Like 'ぱ%'"
            ElseIf strWData = "ひ" Then
                strWret &= " or カナ氏名 Like 'び%' or カナ氏名 Like 'ぴ%'"
            ElseIf strWData = "ふ" Then
                strWret &= " or カナ氏名 Like 'ぶ%' or カナ氏名 Like 'ぷ%'"
            ElseIf strWData = "へ" Then
                strWret &= " or カナ氏名 Like 'べ%' or カナ氏名 Like 'ぺ%'"
            ElseIf strWData = "ほ" Then
                strWret &= " or カナ氏名 Like 'ぼ%' or カナ氏名 Like 'ぽ%'"
            Else

            End If

        Catch ex As Exception

        End Try
        Return strWret
    End Function


    '/// <summary>
    '/// //SQLの比較条件をCOLLATE　2017用にする SHIFT-JISの半角カナを扱う
    '/// </summary>
    '/// <param name="strWData"></param>
    '/// <returns></returns>
    Public Function SQL_COLLATE2017_2(strWData As String, strWFieldName As String) As String
        Dim strWret As String = ""

        Try
            ' This version takes the column name for the extra terms and inserts it as given, so
            ' "か" with field F gives " Like 'か%' or F Like 'が%'". Errors are shown in a message
            ' box, and the text built so far is returned.
            strWret = " Like '" & Replace(strWData, "'", "''") & "%'"
            If strWData = "か" Then
                strWret &= " or " & strWFieldName & " Like 'が%'"
            ElseIf strWData = "き" Then
                strWret &= " or " & strWFieldName & " Like 'ぎ%'"
            ElseIf strWData = "く" Then
                strWret &= " or " & strWFieldName & " Like 'ぐ%'"
            ElseIf strWData = "け" Then
                strWret &= " or " & strWFieldName & " Like 'げ%'"
            ElseIf strWData = "こ" Then
                strWret &= " or " & strWFieldName & " Like 'ご%'"
            ElseIf strWData = "さ" Then
                strWret &= " or " & strWFieldName & " Like 'ざ%'"
            ElseIf strWData = "し" Then
                strWret &= " or " & strWFieldName & " Like 'じ%'"
            ElseIf strWData = "す" Then
                strWret &= " or " & strWFieldName & " Like 'ず%'"
            ElseIf strWData = "せ" Then
                strWret &= " or " & strWFieldName & " Like 'ぜ%'"
            ElseIf strWData = "そ" Then
                strWret &= " or " & strWFieldName & " Like 'ぞ%'"
            ElseIf strWData = "た" Then
                strWret &= " or " & strWFieldName & " Like 'だ%'"
            ElseIf strWData = "ち" Then
                strWret &= " or " & strWFieldName & " Like 'ぢ%'"
            ElseIf strWData = "つ" Then
                strWret &= " or " & strWFieldName & " Like 'づ%'"
            ElseIf strWData = "て" Then
                strWret &= " or " & strWFieldName & " Like 'で%'"
            ElseIf strWData = "と" Then
                strWret &= " or " & strWFieldName & " Like 'ど%'"
            ElseIf strWData = "は" Then
                strWret &= " or " & strWFieldName & " Like 'ば%' or " & strWFieldName & " Like 'ぱ%'"
            ElseIf strWData = "ひ" Then
                strWret &= " or " & strWFieldName & " Like 'び%' or " & strWFieldName & " Like 'ぴ%'"
            ElseIf strWData = "ふ" Then
                strWret &= " or " & strWFieldName & " Like 'ぶ%' or " & strWFieldName & " Like 'ぷ%'"
            ElseIf strWData = "へ" Then
                strWret &= " or " & strWFieldName & " Like 'べ%' or " & strWFieldName & " Like 'ぺ%'"
            ElseIf strWData = "ほ" Then
                strWret &= " or " & strWFieldName & " Like 'ぼ%' or " & strWFieldName & " Like 'ぽ%'"
            Else

            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Return strWret
    End Function

    ''/// <summary>
    ''/// //バックアップ用のファイルをbyte に読み込む
    ''/// </summary>
    ''/// <param name="strWFileName">FULL FILE NAME</param>
    ''/// <returns></returns>
    Public Function ReadFileAsBytes(ByVal strWFileName As String) As Byte()
        Using fs As New FileStream(strWFileName, FileMode.Open, FileAccess.Read)
            'ファイルを開く
            'バイト型配列に読み込む
            Dim files As Byte() = New Byte(CInt(fs.Length) - 1) {}
            fs.Read(files, 0, files.Length)
            Return files
        End Using
    End Function

    ''' <summary>
    ''' This removes the backslash that SetEscape put before ;, #, = and :, turning "a\=b\;c" back
    ''' into "a=b;c". Other backslashes are left alone.
    ''' </summary>
    Private Function ResetEscape(strSet As String) As String
        Dim strEscape As String = ";#=:"
        Dim strSetDesti As String = strSet
        Dim intCnt As Integer
        Dim strItem As String

        Try
            For intCnt = 0 To strEscape.Length - 1
                strItem = strEscape.Substring(intCnt, 1)
                strSetDesti = strSetDesti.Replace("\" & strItem, strItem)
            Next
            Return strSetDesti
        Catch
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' 別ソフト起動
    ''' </summary>
    ''' <param name="strWFileName"></param>
    ''' <param name="strWCommand"></param>
    ''' <param name="intWSize">1-> Minimize </param>
    ''' <returns></returns>
    Public Function Start_Process(strWFileName As String, strWCommand As String, intWSize As Integer) As Integer
        Dim intWret As Integer = 0

        Try
            Dim hInfo As New System.Diagnostics.ProcessStartInfo()
            hInfo.FileName = strWFileName
            hInfo.Arguments = strWCommand
            ' Any other value keeps the normal window style.
            If intWSize = 1 Then hInfo.WindowStyle = ProcessWindowStyle.Minimized

            ' Does not wait for the process to finish. A start failure returns -1.
            Dim hProcess As System.Diagnostics.Process =
                        System.Diagnostics.Process.Start(hInfo)
            ' The Process object is only disposed, which releases the handle without stopping the
            ' program that was started.
            If hProcess IsNot Nothing Then hProcess.Dispose()

        Catch ex As Exception
            intWret = -1
        End Try

        Return intWret
    End Function

End Module
