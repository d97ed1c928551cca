''' <summary>
''' Turns the short result codes returned by the API into Japanese messages, with one function per
''' kind of request: patient registration, a patient/department/doctor check, a monthly look-up
''' involving insurance combinations and month counts, and appointments. Each function matches the
''' code against its own If/ElseIf table, so the same code can mean different things in different
''' functions. A code missing from a table becomes a generic "その他エラー" message with the code
''' appended, and an empty code gives an empty message.
''' </summary>
Module basORCA_API7_Error_MSG

    ''' <summary>
    ''' Matching is exact and case-sensitive, so "k0", or "01" with a trailing space, falls through
    ''' to the generic message. A Nothing argument throws on .Length before any comparison.
    ''' </summary>
    Public Function Get_Error_Code_Kanjya(ByVal strWWCode As String) As String

        Dim strMSG As String = ""

        ' This guard makes an empty code return an empty string instead of "その他エラー" with nothing
        ' appended, so an empty result means the code was empty.
        If strWWCode.Length > 0 Then
            ' Numeric codes run in groups: 01–05 for missing required fields, 10–18 for number,
            ' name and date checks, 20–33 for contact details and full-width text, 39–43 for
            ' registration, 50–53 for updates, 60–63 for insurance, 81–83 for deletion and 89–99
            ' for processing and transmission.
            If strWWCode = "01" Then
                strMSG = "患者番号未設定"
            ElseIf strWWCode = "02" Then
                strMSG = "患者氏名未設定"
            ElseIf strWWCode = "03" Then
                strMSG = "患者カナ氏名未設定"
            ElseIf strWWCode = "04" Then
                strMSG = "生年月日未設定"
            ElseIf strWWCode = "05" Then
                strMSG = "性別未設定"
            ElseIf strWWCode = "10" Then
                strMSG = "該当患者番号なし"
            ElseIf strWWCode = "11" Then
                strMSG = "患者番号の自動採番はできません"
            ElseIf strWWCode = "12" Then
                strMSG = "患者番号構成誤り"
            ElseIf strWWCode = "13" Then
                strMSG = "患者番号登録済み"
            ElseIf strWWCode = "14" Then
                strMSG = "漢字氏名は全角で入力して下さい"
            ElseIf strWWCode = "15" Then
                strMSG = "カナ氏名は全角で入力して下さい"
            ElseIf strWWCode = "16" Then
                strMSG = "性別は１：男２：女で入力して下さい"
            ElseIf strWWCode = "17" Then
                strMSG = "生年月日暦日エラー"
            ElseIf strWWCode = "18" Then
                strMSG = "患者番号採番エラー"
            ElseIf strWWCode = "20" Then
                strMSG = "郵便番号エラー"
            ElseIf strWWCode = "21" Then
                strMSG = "勤務先郵便番号エラー"
            ElseIf strWWCode = "22" Then
                strMSG = "自宅電話番号エラー"
            ElseIf strWWCode = "23" Then
                strMSG = "連絡先電話番号エラー"
            ElseIf strWWCode = "24" Then
                strMSG = "勤務先電話番号エラー"
            ElseIf strWWCode = "25" Then
                strMSG = "携帯電話番号エラー"
            ElseIf strWWCode = "26" Then
                strMSG = "FAX番号エラー"
            ElseIf strWWCode = "27" Then
                strMSG = "電子メールアドレスエラー"
            ElseIf strWWCode = "28" Then
                strMSG = "職業エラー"
            ElseIf strWWCode = "29" Then
                strMSG = "禁忌全角エラー"
            ElseIf strWWCode = "30" Then
                strMSG = "アレルギー全角エラー"
            ElseIf strWWCode = "31" Then
                strMSG = "感染症全角エラー"
            ElseIf strWWCode = "32" Then
                strMSG = "記号全角エラー"
            ElseIf strWWCode = "33" Then
                strMSG = "番号全角エラー"
            ElseIf strWWCode = "39" Then
                strMSG = "労災・自賠責保険は登録できません"
            ElseIf strWWCode = "40" Then
                strMSG = "患者番号採番ができません"
            ElseIf strWWCode = "41" Then
                strMSG = "システム管理更新エラー"
            ElseIf strWWCode = "42" Then
                strMSG = "患者番号登録エラー"
            ElseIf strWWCode = "43" Then
                strMSG = "患者番号登録済みエラー"
            ElseIf strWWCode = "50" Then
                strMSG = "患者登録内容が一致しません。更新できません"
            ElseIf strWWCode = "51" Then
                strMSG = "患者情報更新エラー"
            ElseIf strWWCode = "52" Then
                strMSG = "旧姓履歴登録エラー"
            ElseIf strWWCode = "53" Then
                strMSG = "更新区分エラー"
            ElseIf strWWCode = "60" Then
                strMSG = "患者登録内容が一致しません。処理できません"
            ElseIf strWWCode = "61" Then
                strMSG = "保険・公費の設定がありません"
            ElseIf strWWCode = "62" Then
                strMSG = "同じ内容の保険が登録済みです。処理できません"
            ElseIf strWWCode = "63" Then
                strMSG = "「公費種類番号」　「公費名称」　同じ内容の公費があります。処理できません"
            ElseIf strWWCode = "81" Then
                strMSG = "患者登録内容が一致しません。削除できません"
            ElseIf strWWCode = "82" Then
                strMSG = "患者情報以外のデータが登録済みです。削除できません"
            ElseIf strWWCode = "83" Then
                strMSG = "削除処理エラー"
            ElseIf strWWCode = "89" Then
                strMSG = "エラー８９"
            ElseIf strWWCode = "90" Then
                strMSG = "他端末使用中"
            ElseIf strWWCode = "91" Then
                strMSG = "処理区分未設定"
            ElseIf strWWCode = "97" Then
                strMSG = "送信内容に誤りがあります"
            ElseIf strWWCode = "98" Then
                strMSG = "送信内容の読込ができませんでした"
            ElseIf strWWCode = "99" Then
                strMSG = "ユーザID未登録"
            ElseIf strWWCode = "H1" Then
                strMSG = "患者保険・公費に関するエラーH1"
            ElseIf strWWCode = "P1" Then
                strMSG = "患者基本情報に関するエラーP1"
            ElseIf strWWCode = "P2" Then
                strMSG = "患者保険・公費に関するエラーP2"

            ElseIf strWWCode = "K0" Then
                strMSG = "同一患者の登録があります"
            ElseIf strWWCode = "K1" Then
                strMSG = "自動採番の患者番号が最大値です"
            ElseIf strWWCode = "K2" Then
                ' The message ends with a space, which is kept in the returned text.
                strMSG = "郵便番号は存在しませんK2 "
            ElseIf strWWCode = "K3" Then
                strMSG = "保険の種類を変更しました"
            ElseIf strWWCode = "K4" Then
                strMSG = "保険組合せが２０件以上存在します"
            Else
                ' Example: "77" has no entry, so the result is "その他エラー77".
                strMSG = "その他エラー" & strWWCode
            End If

        End If

        ' Empty only for empty input; otherwise the result is always non-empty.
        Get_Error_Code_Kanjya = strMSG
        Exit Function

    End Function

    ''' <summary>
    ''' Knows only three codes. For example, "10", which Get_Error_Code_Kanjya maps to a missing
    ''' patient, comes out here as "その他エラー10".
    ''' </summary>
    Public Function Get_Error_Code_Shinryo(ByVal strWWCode As String) As String

        Dim strMSG As String = ""

        ' Same empty-code guard as the other translators: empty in, empty out.
        If strWWCode.Length > 0 Then
            If strWWCode = "01" Then
                strMSG = "患者番号未設定"
            ElseIf strWWCode = "02" Then
                strMSG = "診療科未設定"
            ElseIf strWWCode = "03" Then
                strMSG = "ドクター未設定"
            Else
                strMSG = "その他エラー" & strWWCode
            End If

        End If

        Get_Error_Code_Shinryo = strMSG
        Exit Function

    End Function
    ''' <summary>
    ''' Covers codes for patient and department checks, calendar-date validity, insurance
    ''' combination numbers, a 150-item limit and the month count.
    ''' </summary>
    Public Function Get_Error_Code_Shinryo_Getuji(ByVal strWWCode As String) As String

        Dim strMSG As String = ""

        If strWWCode.Length > 0 Then
            If strWWCode = "01" Then
                strMSG = "患者番号未設定"
            ElseIf strWWCode = "02" Then
                strMSG = "診療科未設定"
            ElseIf strWWCode = "10" Then
                strMSG = "患者番号に該当する患者が存在しません"
            ElseIf strWWCode = "11" Then
                strMSG = "診療日が暦日ではありません"
            ElseIf strWWCode = "12" Then
                strMSG = "保険組合せ番号の設定が違います"
            ElseIf strWWCode = "13" Then
                strMSG = "診療科が存在しません"
            ElseIf strWWCode = "14" Then
                strMSG = "対象が１５０件以上存在します"
            ElseIf strWWCode = "15" Then
                strMSG = "対象がありません"
            ElseIf strWWCode = "16" Then
                ' The message states the accepted month values: 0 to 12, or 99.
                strMSG = "月数は０～１２、９９を設定して下さい"
            ElseIf strWWCode = "20" Then
                strMSG = "該当する保険組合せがありません"
            ElseIf strWWCode = "21" Then
                strMSG = "対象の保険組合せが５件以上あります"
            ElseIf strWWCode = "89" Then
                ' Here 89 means the system date could not be obtained, whereas in
                ' Get_Error_Code_Kanjya the same code carries only a placeholder text.
                strMSG = "システム日付が取得できません"
            ElseIf strWWCode = "90" Then
                strMSG = "他端末使用中"
            ElseIf strWWCode = "91" Then
                strMSG = "処理区分未設定"
            ElseIf strWWCode = "97" Then
                strMSG = "送信内容に誤りがあります"
            ElseIf strWWCode = "98" Then
                strMSG = "送信内容の読込ができませんでした"

            Else
                strMSG = "その他エラー" & strWWCode
            End If

        End If

        Get_Error_Code_Shinryo_Getuji = strMSG
        Exit Function

    End Function
    ''' <summary>
    ''' Covers appointment look-ups: a missing or unknown patient, an invalid date, a 50-item limit
    ''' and no matches. It has no entry for 91, so "91" gives the generic message.
    ''' </summary>
    Public Function Get_Error_Code_Yoyaku(ByVal strWWCode As String) As String

        Dim strMSG As String = ""

        If strWWCode.Length > 0 Then
            If strWWCode = "01" Then
                strMSG = "患者番号未設定"
            ElseIf strWWCode = "10" Then
                strMSG = "患者番号に該当する患者が存在しません"
            ElseIf strWWCode = "11" Then
                strMSG = "予約日が暦日ではありません"
            ElseIf strWWCode = "20" Then
                strMSG = "予約対象件数が５０件以上あります"
            ElseIf strWWCode = "21" Then
                strMSG = "対象の予約はありませんでした"
            ElseIf strWWCode = "90" Then
                strMSG = "他端末使用中"
            ElseIf strWWCode = "97" Then
                strMSG = "送信内容に誤りがあります"
            ElseIf strWWCode = "98" Then
                strMSG = "送信内容の読込ができませんでした"

            Else
                ' Example: "99", which Get_Error_Code_Kanjya maps to an unregistered user ID,
                ' becomes "その他エラー99" here.
                strMSG = "その他エラー" & strWWCode
            End If

        End If

        Get_Error_Code_Yoyaku = strMSG
        Exit Function

    End Function

End Module
