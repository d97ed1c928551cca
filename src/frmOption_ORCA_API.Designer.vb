<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOption_ORCA_API
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtInterval = New WakoTextBox7.WakoTextBox7()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtPassword = New WakoTextBox7.WakoTextBox7()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtUserName = New WakoTextBox7.WakoTextBox7()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtPortNumber = New WakoTextBox7.WakoTextBox7()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtHostName = New WakoTextBox7.WakoTextBox7()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkWebORCA = New System.Windows.Forms.CheckBox()
        Me.txtP12Password = New WakoTextBox7.WakoTextBox7()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmdSansyo = New System.Windows.Forms.Button()
        Me.txtP12FileName = New WakoTextBox7.WakoTextBox7()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkORCAOut = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtInterval)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtPassword)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtUserName)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtPortNumber)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtHostName)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 15)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(416, 233)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "仕様設定"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(110, 176)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(227, 15)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "※WebORCAクラウドの場合、APIキー"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(110, 124)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(261, 15)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "※WebORCAクラウドの場合、ORCAMO ID"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(201, 203)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 15)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "秒 (1-60）"
        '
        'txtInterval
        '
        Me.txtInterval.BackColor = System.Drawing.Color.White
        Me.txtInterval.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtInterval.Location = New System.Drawing.Point(113, 200)
        Me.txtInterval.Name = "txtInterval"
        Me.txtInterval.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.txtInterval.OutBackColor = System.Drawing.Color.White
        Me.txtInterval.Size = New System.Drawing.Size(61, 22)
        Me.txtInterval.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 203)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(89, 15)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "API監視間隔"
        '
        'txtPassword
        '
        Me.txtPassword.BackColor = System.Drawing.Color.White
        Me.txtPassword.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtPassword.Location = New System.Drawing.Point(88, 151)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.txtPassword.OutBackColor = System.Drawing.Color.White
        Me.txtPassword.Size = New System.Drawing.Size(310, 22)
        Me.txtPassword.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 154)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 15)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "パスワード"
        '
        'txtUserName
        '
        Me.txtUserName.BackColor = System.Drawing.Color.White
        Me.txtUserName.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtUserName.Location = New System.Drawing.Point(88, 97)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.txtUserName.OutBackColor = System.Drawing.Color.White
        Me.txtUserName.Size = New System.Drawing.Size(207, 22)
        Me.txtUserName.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 100)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 15)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "ユーザー名"
        '
        'txtPortNumber
        '
        Me.txtPortNumber.BackColor = System.Drawing.Color.White
        Me.txtPortNumber.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtPortNumber.Location = New System.Drawing.Point(88, 65)
        Me.txtPortNumber.Name = "txtPortNumber"
        Me.txtPortNumber.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.txtPortNumber.OutBackColor = System.Drawing.Color.White
        Me.txtPortNumber.Size = New System.Drawing.Size(103, 22)
        Me.txtPortNumber.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "ポート番号"
        '
        'txtHostName
        '
        Me.txtHostName.BackColor = System.Drawing.Color.White
        Me.txtHostName.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtHostName.Location = New System.Drawing.Point(88, 31)
        Me.txtHostName.Name = "txtHostName"
        Me.txtHostName.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.txtHostName.OutBackColor = System.Drawing.Color.White
        Me.txtHostName.Size = New System.Drawing.Size(224, 22)
        Me.txtHostName.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "ホスト名"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(436, 25)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(109, 42)
        Me.cmdSave.TabIndex = 1
        Me.cmdSave.Text = "保存(&S)"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(436, 102)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(109, 42)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkORCAOut)
        Me.GroupBox2.Controls.Add(Me.chkWebORCA)
        Me.GroupBox2.Controls.Add(Me.txtP12Password)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.cmdSansyo)
        Me.GroupBox2.Controls.Add(Me.txtP12FileName)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 255)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(531, 183)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "クラウド関連設定"
        '
        'chkWebORCA
        '
        Me.chkWebORCA.AutoSize = True
        Me.chkWebORCA.Location = New System.Drawing.Point(11, 154)
        Me.chkWebORCA.Name = "chkWebORCA"
        Me.chkWebORCA.Size = New System.Drawing.Size(157, 19)
        Me.chkWebORCA.TabIndex = 5
        Me.chkWebORCA.Text = "WebORCAで運用する"
        Me.chkWebORCA.UseVisualStyleBackColor = True
        '
        'txtP12Password
        '
        Me.txtP12Password.BackColor = System.Drawing.Color.White
        Me.txtP12Password.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtP12Password.Location = New System.Drawing.Point(11, 117)
        Me.txtP12Password.Name = "txtP12Password"
        Me.txtP12Password.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.txtP12Password.OutBackColor = System.Drawing.Color.White
        Me.txtP12Password.Size = New System.Drawing.Size(302, 22)
        Me.txtP12Password.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 99)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 15)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "パスワード"
        '
        'cmdSansyo
        '
        Me.cmdSansyo.Location = New System.Drawing.Point(442, 78)
        Me.cmdSansyo.Name = "cmdSansyo"
        Me.cmdSansyo.Size = New System.Drawing.Size(83, 41)
        Me.cmdSansyo.TabIndex = 2
        Me.cmdSansyo.Text = "参照(&B)"
        Me.cmdSansyo.UseVisualStyleBackColor = True
        '
        'txtP12FileName
        '
        Me.txtP12FileName.BackColor = System.Drawing.Color.White
        Me.txtP12FileName.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtP12FileName.Location = New System.Drawing.Point(11, 50)
        Me.txtP12FileName.Name = "txtP12FileName"
        Me.txtP12FileName.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.txtP12FileName.OutBackColor = System.Drawing.Color.White
        Me.txtP12FileName.Size = New System.Drawing.Size(514, 22)
        Me.txtP12FileName.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 32)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(195, 15)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "証明書ファイル(PKCS#12形式)"
        '
        'chkORCAOut
        '
        Me.chkORCAOut.AutoSize = True
        Me.chkORCAOut.Location = New System.Drawing.Point(242, 154)
        Me.chkORCAOut.Name = "chkORCAOut"
        Me.chkORCAOut.Size = New System.Drawing.Size(161, 19)
        Me.chkORCAOut.TabIndex = 6
        Me.chkORCAOut.Text = "外部ORCAに接続する"
        Me.chkORCAOut.UseVisualStyleBackColor = True
        '
        'frmOption_ORCA_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(555, 440)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOption_ORCA_API"
        Me.Text = "ORCA_APIの設定"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label6 As Label
    Friend WithEvents txtInterval As WakoTextBox7.WakoTextBox7
    Friend WithEvents Label5 As Label
    Friend WithEvents txtPassword As WakoTextBox7.WakoTextBox7
    Friend WithEvents Label4 As Label
    Friend WithEvents txtUserName As WakoTextBox7.WakoTextBox7
    Friend WithEvents Label3 As Label
    Friend WithEvents txtPortNumber As WakoTextBox7.WakoTextBox7
    Friend WithEvents Label2 As Label
    Friend WithEvents txtHostName As WakoTextBox7.WakoTextBox7
    Friend WithEvents Label1 As Label
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents txtP12Password As WakoTextBox7.WakoTextBox7
    Friend WithEvents Label8 As Label
    Friend WithEvents cmdSansyo As Button
    Friend WithEvents txtP12FileName As WakoTextBox7.WakoTextBox7
    Friend WithEvents Label7 As Label
    Friend WithEvents chkWebORCA As CheckBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents chkORCAOut As CheckBox
End Class
