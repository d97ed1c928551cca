Option Strict Off

''' <summary>
''' メイン画面。対象月・期間・診療区分を指定して入院患者の診療行為を集計する。
''' </summary>
Public Class frmMain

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
        txtKikanEnd.Text = Date.DaysInMonth(Date.Today.Year, Date.Today.Month).ToString
    End Sub

    Private Sub cmdByoto_Click(sender As Object, e As EventArgs) Handles cmdByoto.Click
        Dim strResult As String = ORCA_API_Get_Byoto_Select(strORCA_HOST, Date.Today.ToString("yyyy-MM-dd"))
        frmOption.ShowDialog()
    End Sub

    Private Sub cmdORCA_Click(sender As Object, e As EventArgs) Handles cmdORCA.Click
        frmOption_ORCA_API.ShowDialog()
    End Sub

    Private Sub cmdEnd_Click(sender As Object, e As EventArgs) Handles cmdEnd.Click
        Me.Close()
    End Sub
End Class
