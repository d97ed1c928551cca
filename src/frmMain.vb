Option Strict Off

''' <summary>
''' メイン画面。対象月・期間・診療区分を指定して入院患者の診療行為を集計する。
''' </summary>
Public Class frmMain

    ''' <summary>
    ''' Settings load first because later steps use the ORCA host and the ward slots; a failure is
    ''' only logged and the form still opens. Each of the seven selectors gets the same list, with a
    ''' blank item first for no category.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim ret As Integer
        Try
            ret = Get_Sys_ORCAAPI()
            ret = Get_Sys_ORCAAPI_Cloud()
            ret = Get_Sys()
        Catch ex As Exception
            ret = Write_LogData("エラー発生：設定読み込み:", ex.Message)
        End Try
        ret = Set_KubunData()
        For Each objComb As WakoComboBox7.WakoComboBox7 In {cmbKubun1, cmbKubun2, cmbKubun3, cmbKubun4, cmbKubun5, cmbKubun6, cmbKubun7}
            objComb.Items.Add("")
            objComb.Items.Add("11-初診")
            objComb.Items.Add("12-再診")
            objComb.Items.Add("13-医学管理")
            objComb.Items.Add("14-在宅医療")
            objComb.Items.Add("20-投薬")
            objComb.Items.Add("30-注射")
            objComb.Items.Add("40-処置")
            objComb.Items.Add("50-手術")
            objComb.Items.Add("54-麻酔")
            objComb.Items.Add("60-検査")
            objComb.Items.Add("70-画像診断")
            objComb.Items.Add("80-その他")
            objComb.Items.Add("90-入院")
        Next
        txtMonth.Text = Date.Today.ToString("yyyy-MM")
        txtKikanStart.Text = "1"
        ' The period defaults to the whole current month, e.g. days 1 to 30 in November.
        txtKikanEnd.Text = Date.DaysInMonth(Date.Today.Year, Date.Today.Month).ToString
    End Sub

    Private Sub cmdSyukei_Click(sender As Object, e As EventArgs) Handles cmdSyukei.Click
        Dim ret As Integer
        Dim strResult As String
        Dim strMonth As String = txtMonth.Text

        ' The check runs before the work table is touched. Per the tests it gives 1 for two empty
        ' boxes, 2 for an empty or non-numeric one, 3 when the start is after the end, and -1 for
        ' a decimal such as 1.5, which lands in Case Else.
        ret = Check_KikanDay(txtKikanStart.Text, txtKikanEnd.Text)
        If ret <> 0 Then
            Select Case ret
                Case 1
                    strErrorMessage = "期間の開始日と終了日を入力してください。"
                Case 2
                    strErrorMessage = "期間の開始日と終了日は数字で入力してください。"
                Case 3
                    strErrorMessage = "期間の開始日が終了日より後になっています。"
                Case Else
                    strErrorMessage = "期間の開始日と終了日は整数で入力してください。"
            End Select
            MessageBox.Show(strErrorMessage, "期間の指定", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' These shared fields also carry the period into Put_Shinryo_Data and the print header.
        intKikanStart = Integer.Parse(txtKikanStart.Text)
        intKikanEnd = Integer.Parse(txtKikanEnd.Text)

        Try
            Cursor.Current = Cursors.WaitCursor
            '作業テーブルを空にする
            ret = Execute_Query_OleDB("DELETE FROM 診療行為", 0)
            intDBSaveCount = 0

            '対象月の入院患者
            Dim dtFirst As Date = Date.ParseExact(strMonth & "-01", "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            ' The template gets the first and last day of the month, e.g. 2026-11-01 and
            ' 2026-11-30 from AddMonths(1).AddDays(-1).
            strResult = ORCA_API_Get_Nyuin_Patient_Select3(strORCA_HOST, strNyuuin_Get_Base3.Replace("WAKO_START_DATE", dtFirst.ToString("yyyy-MM-dd")).Replace("WAKO_END_DATE", dtFirst.AddMonths(1).AddDays(-1).ToString("yyyy-MM-dd")))
            If strResult.StartsWith("OK") = False Then
                ' The cursor is reset here because Exit Sub skips the reset after the Try block.
                Cursor.Current = Cursors.Default
                MessageBox.Show("入院患者を取得できませんでした。" & vbCrLf & strResult, "集計", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            '指定病棟の患者の診療行為を作業テーブルへ
            Dim blnAllByoto As Boolean = (strByotoCode(1) & strByotoCode(2) & strByotoCode(3) & strByotoCode(4)).Length = 0
            For i As Integer = 1 To intNyuin_PTCount
                If blnAllByoto OrElse Array.IndexOf(strByotoCode, strNyuin_PtByoto(i), 1) > 0 Then
                    strResult = ORCA_API_Get_Shinryo_Data_Select(strORCA_HOST, strNyuin_Ptnum(i), strMonth, strNyuin_PtKaCode(i), strNyuin_PtHokenCombi(i), "03", "入院")
                    If strResult.StartsWith("OK") Then
                        ' Set_ORCA_Shinryo_Data must come first, because it fills the shared
                        ' arrays that Put_Shinryo_Data writes to the work table for patient i. A
                        ' failed request only skips that patient.
                        ret = Set_ORCA_Shinryo_Data(strResult)
                        ret = Put_Shinryo_Data(strMonth, i, cmbKubun1.Text, cmbKubun2.Text, cmbKubun3.Text, cmbKubun4.Text, cmbKubun5.Text, cmbKubun6.Text, cmbKubun7.Text)
                    End If
                End If
            Next

            '診療行為別の合計
            dgvShinryo.DataSource = Get_DataTable_OleDB("SELECT 診療区分, 診療コード, 診療行為名, 単位, SUM(数量) AS 数量合計, SUM(回数) AS 回数合計 FROM 診療行為 " &
                                                        "GROUP BY 診療区分, 診療コード, 診療行為名, 単位 ORDER BY 診療区分, 診療コード")
            ' The grid gets no rows if the summary query fails, since Get_DataTable_OleDB then
            ' returns Nothing.
            lblCount.Text = "入院患者 " & intNyuin_PTCount.ToString & " 名　保存 " & intDBSaveCount.ToString & " 件"
        Catch ex As Exception
            ret = Write_LogData("エラー発生：集計:", ex.Message)
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub cmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
        Dim strKubunList As New List(Of String)
        Dim strByotoList As New List(Of String)
        For Each objComb As WakoComboBox7.WakoComboBox7 In {cmbKubun1, cmbKubun2, cmbKubun3, cmbKubun4, cmbKubun5, cmbKubun6, cmbKubun7}
            If objComb.Text.Length > 0 Then strKubunList.Add(objComb.Text)
        Next
        For i As Integer = 1 To 4
            If strByotoCode(i).Length > 0 Then strByotoList.Add(strByotoCode(i) & "-" & strByotoName(i))
        Next

        '帳票の見出し（セル,値）
        objDataGridView = dgvShinryo
        ' Each entry is a cell and its text, such as E2 with 20-投薬 60-検査. The period is the one
        ' from the last 集計 run, not the current text in the boxes.
        strExcelPrintData(1) = "B2," & txtMonth.Text
        strExcelPrintData(2) = "B3," & intKikanStart.ToString & "日～" & intKikanEnd.ToString & "日"
        strExcelPrintData(3) = "E2," & If(strKubunList.Count = 0, "全区分", String.Join(" ", strKubunList))
        strExcelPrintData(4) = "E3," & If(strByotoList.Count = 0, "全病棟", String.Join(" ", strByotoList))
        intExcelPrintdataCount = 4
        frmIchiranPrint.ShowDialog()
    End Sub

    Private Sub cmdByoto_Click(sender As Object, e As EventArgs) Handles cmdByoto.Click
        ' Wards are fetched for today before the dialog opens. The form is disposed by hand
        ' because ShowDialog doesn't dispose it on close.
        ORCA_API_Get_Byoto_Select(strORCA_HOST, Date.Today.ToString("yyyy-MM-dd"))
        Dim objWork As New frmOption
        objWork.ShowDialog()
        objWork.Dispose()
    End Sub

    Private Sub cmdORCA_Click(sender As Object, e As EventArgs) Handles cmdORCA.Click
        frmOption_ORCA_API.ShowDialog()
    End Sub

    Private Sub cmdEnd_Click(sender As Object, e As EventArgs) Handles cmdEnd.Click
        Me.Close()
    End Sub
End Class
