<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExeSql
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
        Me.btnExe = New System.Windows.Forms.Button()
        Me.btnSel1 = New System.Windows.Forms.Button()
        Me.txtSQL = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnEnd = New System.Windows.Forms.Button()
        Me.lblMess = New System.Windows.Forms.Label()
        Me.lblSQL = New System.Windows.Forms.Label()
        Me.lblDSN = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtLOG = New System.Windows.Forms.TextBox()
        Me.btnSel2 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDSN = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'btnExe
        '
        Me.btnExe.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExe.ForeColor = System.Drawing.Color.Blue
        Me.btnExe.Location = New System.Drawing.Point(213, 230)
        Me.btnExe.Name = "btnExe"
        Me.btnExe.Size = New System.Drawing.Size(156, 51)
        Me.btnExe.TabIndex = 0
        Me.btnExe.Text = "実行"
        Me.btnExe.UseVisualStyleBackColor = True
        '
        'btnSel1
        '
        Me.btnSel1.Location = New System.Drawing.Point(398, 8)
        Me.btnSel1.Name = "btnSel1"
        Me.btnSel1.Size = New System.Drawing.Size(63, 35)
        Me.btnSel1.TabIndex = 2
        Me.btnSel1.Text = "参照"
        Me.btnSel1.UseVisualStyleBackColor = True
        Me.btnSel1.Visible = False
        '
        'txtSQL
        '
        Me.txtSQL.Location = New System.Drawing.Point(31, 85)
        Me.txtSQL.Name = "txtSQL"
        Me.txtSQL.Size = New System.Drawing.Size(430, 19)
        Me.txtSQL.TabIndex = 2
        Me.txtSQL.Text = "txtSQL"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(36, 69)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 12)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "SQLフォルダ"
        '
        'btnEnd
        '
        Me.btnEnd.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnEnd.ForeColor = System.Drawing.Color.Red
        Me.btnEnd.Location = New System.Drawing.Point(398, 230)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(63, 51)
        Me.btnEnd.TabIndex = 8
        Me.btnEnd.Text = "終了"
        Me.btnEnd.UseVisualStyleBackColor = True
        '
        'lblMess
        '
        Me.lblMess.AutoSize = True
        Me.lblMess.Location = New System.Drawing.Point(36, 208)
        Me.lblMess.Name = "lblMess"
        Me.lblMess.Size = New System.Drawing.Size(41, 12)
        Me.lblMess.TabIndex = 9
        Me.lblMess.Text = "lbMess"
        '
        'lblSQL
        '
        Me.lblSQL.AutoSize = True
        Me.lblSQL.Location = New System.Drawing.Point(36, 186)
        Me.lblSQL.Name = "lblSQL"
        Me.lblSQL.Size = New System.Drawing.Size(38, 12)
        Me.lblSQL.TabIndex = 11
        Me.lblSQL.Text = "lblSQL"
        '
        'lblDSN
        '
        Me.lblDSN.AutoSize = True
        Me.lblDSN.Location = New System.Drawing.Point(36, 164)
        Me.lblDSN.Name = "lblDSN"
        Me.lblDSN.Size = New System.Drawing.Size(40, 12)
        Me.lblDSN.TabIndex = 12
        Me.lblDSN.Text = "lblDSN"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(36, 117)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 12)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "LOGフォルダ"
        '
        'txtLOG
        '
        Me.txtLOG.Location = New System.Drawing.Point(31, 133)
        Me.txtLOG.Name = "txtLOG"
        Me.txtLOG.Size = New System.Drawing.Size(430, 19)
        Me.txtLOG.TabIndex = 3
        Me.txtLOG.Text = "txtLOG"
        '
        'btnSel2
        '
        Me.btnSel2.Location = New System.Drawing.Point(398, 45)
        Me.btnSel2.Name = "btnSel2"
        Me.btnSel2.Size = New System.Drawing.Size(63, 35)
        Me.btnSel2.TabIndex = 13
        Me.btnSel2.Text = "参照"
        Me.btnSel2.UseVisualStyleBackColor = True
        Me.btnSel2.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(36, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 12)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "DSN名"
        '
        'txtDSN
        '
        Me.txtDSN.Location = New System.Drawing.Point(31, 39)
        Me.txtDSN.Name = "txtDSN"
        Me.txtDSN.Size = New System.Drawing.Size(143, 19)
        Me.txtDSN.TabIndex = 1
        Me.txtDSN.Text = "txtDSN"
        '
        'frmExeSql
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(480, 299)
        Me.Controls.Add(Me.txtDSN)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtLOG)
        Me.Controls.Add(Me.btnSel2)
        Me.Controls.Add(Me.lblDSN)
        Me.Controls.Add(Me.lblSQL)
        Me.Controls.Add(Me.lblMess)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtSQL)
        Me.Controls.Add(Me.btnSel1)
        Me.Controls.Add(Me.btnExe)
        Me.Name = "frmExeSql"
        Me.Text = "SQL実行（指定ＤＳＮのみ実行）"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnExe As Button
    Friend WithEvents btnSel1 As Button
    Friend WithEvents txtSQL As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents btnEnd As Button
    Friend WithEvents lblMess As Label
    Friend WithEvents lblSQL As Label
    Friend WithEvents lblDSN As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txtLOG As TextBox
    Friend WithEvents btnSel2 As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents txtDSN As TextBox
End Class
