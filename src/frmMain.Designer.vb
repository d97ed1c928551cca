<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtMonth = New WakoTextBox7.WakoTextBox7()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtKikanStart = New WakoTextBox7.WakoTextBox7()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtKikanEnd = New WakoTextBox7.WakoTextBox7()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkHokatu = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmbKubun1 = New WakoComboBox7.WakoComboBox7()
        Me.cmbKubun2 = New WakoComboBox7.WakoComboBox7()
        Me.cmbKubun3 = New WakoComboBox7.WakoComboBox7()
        Me.cmbKubun4 = New WakoComboBox7.WakoComboBox7()
        Me.cmbKubun5 = New WakoComboBox7.WakoComboBox7()
        Me.cmbKubun6 = New WakoComboBox7.WakoComboBox7()
        Me.cmbKubun7 = New WakoComboBox7.WakoComboBox7()
        Me.dgvShinryo = New System.Windows.Forms.DataGridView()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.cmdSyukei = New System.Windows.Forms.Button()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cmdByoto = New System.Windows.Forms.Button()
        Me.cmdORCA = New System.Windows.Forms.Button()
        Me.cmdEnd = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.dgvShinryo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkHokatu)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtKikanEnd)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtKikanStart)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtMonth)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Size = New System.Drawing.Size(560, 118)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "集計条件"
        Me.GroupBox1.Name = "GroupBox1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 30)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "対象月"
        Me.Label1.Name = "Label1"
        '
        'txtMonth
        '
        Me.txtMonth.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtMonth.Location = New System.Drawing.Point(80, 27)
        Me.txtMonth.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.txtMonth.OutBackColor = System.Drawing.Color.White
        Me.txtMonth.Size = New System.Drawing.Size(90, 22)
        Me.txtMonth.TabIndex = 1
        Me.txtMonth.Name = "txtMonth"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 68)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "期間"
        Me.Label2.Name = "Label2"
        '
        'txtKikanStart
        '
        Me.txtKikanStart.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtKikanStart.Location = New System.Drawing.Point(80, 65)
        Me.txtKikanStart.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.txtKikanStart.OutBackColor = System.Drawing.Color.White
        Me.txtKikanStart.Size = New System.Drawing.Size(40, 22)
        Me.txtKikanStart.TabIndex = 3
        Me.txtKikanStart.Name = "txtKikanStart"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(126, 68)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "日 ～"
        Me.Label3.Name = "Label3"
        '
        'txtKikanEnd
        '
        Me.txtKikanEnd.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtKikanEnd.Location = New System.Drawing.Point(176, 65)
        Me.txtKikanEnd.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.txtKikanEnd.OutBackColor = System.Drawing.Color.White
        Me.txtKikanEnd.Size = New System.Drawing.Size(40, 22)
        Me.txtKikanEnd.TabIndex = 5
        Me.txtKikanEnd.Name = "txtKikanEnd"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(222, 68)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "日"
        Me.Label4.Name = "Label4"
        '
        'chkHokatu
        '
        Me.chkHokatu.AutoSize = True
        Me.chkHokatu.Location = New System.Drawing.Point(300, 29)
        Me.chkHokatu.TabIndex = 7
        Me.chkHokatu.Text = "包括分を除く"
        Me.chkHokatu.UseVisualStyleBackColor = True
        Me.chkHokatu.Name = "chkHokatu"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmbKubun7)
        Me.GroupBox2.Controls.Add(Me.cmbKubun6)
        Me.GroupBox2.Controls.Add(Me.cmbKubun5)
        Me.GroupBox2.Controls.Add(Me.cmbKubun4)
        Me.GroupBox2.Controls.Add(Me.cmbKubun3)
        Me.GroupBox2.Controls.Add(Me.cmbKubun2)
        Me.GroupBox2.Controls.Add(Me.cmbKubun1)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 136)
        Me.GroupBox2.Size = New System.Drawing.Size(560, 96)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "診療区分"
        Me.GroupBox2.Name = "GroupBox2"
        '
        'cmbKubun1
        '
        Me.cmbKubun1.FormattingEnabled = True
        Me.cmbKubun1.Location = New System.Drawing.Point(12, 24)
        Me.cmbKubun1.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.cmbKubun1.OutBackColor = System.Drawing.Color.White
        Me.cmbKubun1.Size = New System.Drawing.Size(128, 23)
        Me.cmbKubun1.TabIndex = 0
        Me.cmbKubun1.Name = "cmbKubun1"
        '
        'cmbKubun2
        '
        Me.cmbKubun2.FormattingEnabled = True
        Me.cmbKubun2.Location = New System.Drawing.Point(148, 24)
        Me.cmbKubun2.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.cmbKubun2.OutBackColor = System.Drawing.Color.White
        Me.cmbKubun2.Size = New System.Drawing.Size(128, 23)
        Me.cmbKubun2.TabIndex = 1
        Me.cmbKubun2.Name = "cmbKubun2"
        '
        'cmbKubun3
        '
        Me.cmbKubun3.FormattingEnabled = True
        Me.cmbKubun3.Location = New System.Drawing.Point(284, 24)
        Me.cmbKubun3.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.cmbKubun3.OutBackColor = System.Drawing.Color.White
        Me.cmbKubun3.Size = New System.Drawing.Size(128, 23)
        Me.cmbKubun3.TabIndex = 2
        Me.cmbKubun3.Name = "cmbKubun3"
        '
        'cmbKubun4
        '
        Me.cmbKubun4.FormattingEnabled = True
        Me.cmbKubun4.Location = New System.Drawing.Point(420, 24)
        Me.cmbKubun4.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.cmbKubun4.OutBackColor = System.Drawing.Color.White
        Me.cmbKubun4.Size = New System.Drawing.Size(128, 23)
        Me.cmbKubun4.TabIndex = 3
        Me.cmbKubun4.Name = "cmbKubun4"
        '
        'cmbKubun5
        '
        Me.cmbKubun5.FormattingEnabled = True
        Me.cmbKubun5.Location = New System.Drawing.Point(12, 60)
        Me.cmbKubun5.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.cmbKubun5.OutBackColor = System.Drawing.Color.White
        Me.cmbKubun5.Size = New System.Drawing.Size(128, 23)
        Me.cmbKubun5.TabIndex = 4
        Me.cmbKubun5.Name = "cmbKubun5"
        '
        'cmbKubun6
        '
        Me.cmbKubun6.FormattingEnabled = True
        Me.cmbKubun6.Location = New System.Drawing.Point(148, 60)
        Me.cmbKubun6.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.cmbKubun6.OutBackColor = System.Drawing.Color.White
        Me.cmbKubun6.Size = New System.Drawing.Size(128, 23)
        Me.cmbKubun6.TabIndex = 5
        Me.cmbKubun6.Name = "cmbKubun6"
        '
        'cmbKubun7
        '
        Me.cmbKubun7.FormattingEnabled = True
        Me.cmbKubun7.Location = New System.Drawing.Point(284, 60)
        Me.cmbKubun7.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.cmbKubun7.OutBackColor = System.Drawing.Color.White
        Me.cmbKubun7.Size = New System.Drawing.Size(128, 23)
        Me.cmbKubun7.TabIndex = 6
        Me.cmbKubun7.Name = "cmbKubun7"
        '
        'dgvShinryo
        '
        Me.dgvShinryo.AllowUserToAddRows = False
        Me.dgvShinryo.AllowUserToDeleteRows = False
        Me.dgvShinryo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvShinryo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvShinryo.Location = New System.Drawing.Point(12, 270)
        Me.dgvShinryo.ReadOnly = True
        Me.dgvShinryo.Size = New System.Drawing.Size(850, 330)
        Me.dgvShinryo.TabIndex = 2
        Me.dgvShinryo.Name = "dgvShinryo"
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Location = New System.Drawing.Point(12, 244)
        Me.lblCount.TabIndex = 3
        Me.lblCount.Text = ""
        Me.lblCount.Name = "lblCount"
        '
        'cmdSyukei
        '
        Me.cmdSyukei.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSyukei.Location = New System.Drawing.Point(746, 12)
        Me.cmdSyukei.Size = New System.Drawing.Size(116, 44)
        Me.cmdSyukei.TabIndex = 4
        Me.cmdSyukei.Text = "集計(&A)"
        Me.cmdSyukei.UseVisualStyleBackColor = True
        Me.cmdSyukei.Name = "cmdSyukei"
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.Location = New System.Drawing.Point(746, 62)
        Me.cmdPrint.Size = New System.Drawing.Size(116, 44)
        Me.cmdPrint.TabIndex = 5
        Me.cmdPrint.Text = "印刷(&P)"
        Me.cmdPrint.UseVisualStyleBackColor = True
        Me.cmdPrint.Name = "cmdPrint"
        '
        'cmdByoto
        '
        Me.cmdByoto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdByoto.Location = New System.Drawing.Point(746, 112)
        Me.cmdByoto.Size = New System.Drawing.Size(116, 44)
        Me.cmdByoto.TabIndex = 6
        Me.cmdByoto.Text = "病棟指定"
        Me.cmdByoto.UseVisualStyleBackColor = True
        Me.cmdByoto.Name = "cmdByoto"
        '
        'cmdORCA
        '
        Me.cmdORCA.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdORCA.Location = New System.Drawing.Point(746, 162)
        Me.cmdORCA.Size = New System.Drawing.Size(116, 44)
        Me.cmdORCA.TabIndex = 7
        Me.cmdORCA.Text = "ORCA設定"
        Me.cmdORCA.UseVisualStyleBackColor = True
        Me.cmdORCA.Name = "cmdORCA"
        '
        'cmdEnd
        '
        Me.cmdEnd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEnd.Location = New System.Drawing.Point(746, 212)
        Me.cmdEnd.Size = New System.Drawing.Size(116, 44)
        Me.cmdEnd.TabIndex = 8
        Me.cmdEnd.Text = "終了(&X)"
        Me.cmdEnd.UseVisualStyleBackColor = True
        Me.cmdEnd.Name = "cmdEnd"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(874, 612)
        Me.Controls.Add(Me.cmdEnd)
        Me.Controls.Add(Me.cmdORCA)
        Me.Controls.Add(Me.cmdByoto)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmdSyukei)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.dgvShinryo)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmMain"
        Me.Text = "診療行為別集計"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.dgvShinryo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents txtMonth As WakoTextBox7.WakoTextBox7
    Friend WithEvents Label2 As Label
    Friend WithEvents txtKikanStart As WakoTextBox7.WakoTextBox7
    Friend WithEvents Label3 As Label
    Friend WithEvents txtKikanEnd As WakoTextBox7.WakoTextBox7
    Friend WithEvents Label4 As Label
    Friend WithEvents chkHokatu As CheckBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents cmbKubun1 As WakoComboBox7.WakoComboBox7
    Friend WithEvents cmbKubun2 As WakoComboBox7.WakoComboBox7
    Friend WithEvents cmbKubun3 As WakoComboBox7.WakoComboBox7
    Friend WithEvents cmbKubun4 As WakoComboBox7.WakoComboBox7
    Friend WithEvents cmbKubun5 As WakoComboBox7.WakoComboBox7
    Friend WithEvents cmbKubun6 As WakoComboBox7.WakoComboBox7
    Friend WithEvents cmbKubun7 As WakoComboBox7.WakoComboBox7
    Friend WithEvents dgvShinryo As DataGridView
    Friend WithEvents lblCount As Label
    Friend WithEvents cmdSyukei As Button
    Friend WithEvents cmdPrint As Button
    Friend WithEvents cmdByoto As Button
    Friend WithEvents cmdORCA As Button
    Friend WithEvents cmdEnd As Button
End Class
