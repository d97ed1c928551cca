<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOption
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbByoto1 = New WakoComboBox7.WakoComboBox7()
        Me.cmbByoto2 = New WakoComboBox7.WakoComboBox7()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbByoto3 = New WakoComboBox7.WakoComboBox7()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbByoto4 = New WakoComboBox7.WakoComboBox7()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(387, 71)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(116, 44)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbByoto4)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.cmbByoto3)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.cmbByoto2)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cmbByoto1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(358, 215)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "病棟指定"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(387, 18)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(116, 44)
        Me.cmdSave.TabIndex = 2
        Me.cmdSave.Text = "保存(&S)"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(22, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "①"
        '
        'cmbByoto1
        '
        Me.cmbByoto1.FormattingEnabled = True
        Me.cmbByoto1.Location = New System.Drawing.Point(63, 33)
        Me.cmbByoto1.Name = "cmbByoto1"
        Me.cmbByoto1.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.cmbByoto1.OutBackColor = System.Drawing.Color.White
        Me.cmbByoto1.Size = New System.Drawing.Size(186, 23)
        Me.cmbByoto1.TabIndex = 1
        '
        'cmbByoto2
        '
        Me.cmbByoto2.FormattingEnabled = True
        Me.cmbByoto2.Location = New System.Drawing.Point(63, 71)
        Me.cmbByoto2.Name = "cmbByoto2"
        Me.cmbByoto2.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.cmbByoto2.OutBackColor = System.Drawing.Color.White
        Me.cmbByoto2.Size = New System.Drawing.Size(186, 23)
        Me.cmbByoto2.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 74)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(22, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "②"
        '
        'cmbByoto3
        '
        Me.cmbByoto3.FormattingEnabled = True
        Me.cmbByoto3.Location = New System.Drawing.Point(63, 111)
        Me.cmbByoto3.Name = "cmbByoto3"
        Me.cmbByoto3.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.cmbByoto3.OutBackColor = System.Drawing.Color.White
        Me.cmbByoto3.Size = New System.Drawing.Size(186, 23)
        Me.cmbByoto3.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(21, 114)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(22, 15)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "③"
        '
        'cmbByoto4
        '
        Me.cmbByoto4.FormattingEnabled = True
        Me.cmbByoto4.Location = New System.Drawing.Point(63, 151)
        Me.cmbByoto4.Name = "cmbByoto4"
        Me.cmbByoto4.OnBackColor = System.Drawing.Color.LemonChiffon
        Me.cmbByoto4.OutBackColor = System.Drawing.Color.White
        Me.cmbByoto4.Size = New System.Drawing.Size(186, 23)
        Me.cmbByoto4.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(21, 154)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(22, 15)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "④"
        '
        'frmOption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(511, 237)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOption"
        Me.Text = "オプション"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdCancel As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmbByoto4 As WakoComboBox7.WakoComboBox7
    Friend WithEvents Label4 As Label
    Friend WithEvents cmbByoto3 As WakoComboBox7.WakoComboBox7
    Friend WithEvents Label3 As Label
    Friend WithEvents cmbByoto2 As WakoComboBox7.WakoComboBox7
    Friend WithEvents Label2 As Label
    Friend WithEvents cmbByoto1 As WakoComboBox7.WakoComboBox7
    Friend WithEvents Label1 As Label
End Class
