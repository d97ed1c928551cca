' A settings dialog for the ORCA API connection and certificate options, kept in shared global
' variables. On Load it copies those globals into the controls. On Save it validates the interval,
' writes the values back to the globals and calls the two system-table write routines. Cancel
' closes without changing anything.
Imports WakoTextBox7
Public Class frmOption_ORCA_API

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Opens a file picker for .p12 certificates that starts in the application folder; an empty
    ''' result leaves the current file name unchanged.
    ''' </summary>
    Private Sub cmdSansyo_Click(sender As Object, e As EventArgs) Handles cmdSansyo.Click
        Dim strFileName As String = ""

        strFileName = Get_FileName("", Get_AppPath2, "証明書ファイル(*.p12)|*.p12|すべてのファイル(*.*)|*.*", "証明書ファイル")

        If strFileName.Length > 0 Then
            txtP12FileName.Text = strFileName
        End If
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click

        Dim ret As Integer
        Dim intInterval As Integer

        ' An interval that is not a whole number exits without saving anything or showing a
        ' message, and the dialog stays open.
        If Integer.TryParse(txtInterval.Text, intInterval) = False Then
            Exit Sub
        End If

        ' Host, port, user, password and interval are assigned before Put_Sys_ORCAAPI; the
        ' certificate and flag globals are assigned before Put_Sys_ORCAAPI_Cloud.
        strORCA_HOST = txtHostName.Text
        strORCA_PORT = txtPortNumber.Text
        strORCA_USER = txtUserName.Text
        strORCA_PASSWD = txtPassword.Text
        intORCA_API_Interval = intInterval

        'システムテーブル書き込み（ORCA_API）
        ret = Put_Sys_ORCAAPI()

        '証明書ファイル名、パスワードをグローバル変数に格納する
        strP12FileName = txtP12FileName.Text
        strP12Password = txtP12Password.Text
        ' The Web flag is stored as an integer 1/0, but the external flag is stored as a string
        ' "1"/"0".
        If chkWebORCA.Checked = True Then
            intWebORCA = 1
        Else
            intWebORCA = 0
        End If

        '外部ORCA設定
        If chkORCAOut.Checked = True Then
            strORCAOut = "1"
        Else
            strORCAOut = "0"
        End If

        'システムテーブル書き込み（ORCA_API_Cloud)
        ret = Put_Sys_ORCAAPI_Cloud()

        Me.Close()


    End Sub

    Private Sub frmOption_ORCA_API_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Icon = frmMain.Icon

        txtHostName.Text = strORCA_HOST
        txtPortNumber.Text = strORCA_PORT
        txtUserName.Text = strORCA_USER
        txtPassword.Text = strORCA_PASSWD
        txtInterval.Text = intORCA_API_Interval.ToString
        txtP12FileName.Text = strP12FileName
        txtP12Password.Text = strP12Password

        ' Load ticks each box only for exactly 1 or "1"; any other stored value shows it unticked.
        If intWebORCA = 1 Then
            chkWebORCA.Checked = True
        Else
            chkWebORCA.Checked = False
        End If

        If strORCAOut = "1" Then
            chkORCAOut.Checked = True
        Else
            chkORCAOut.Checked = False
        End If

    End Sub
End Class
