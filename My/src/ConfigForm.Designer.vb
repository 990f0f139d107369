<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtHost = New System.Windows.Forms.TextBox()
        Me.gboHost = New System.Windows.Forms.GroupBox()
        Me.lblIssuerCN = New System.Windows.Forms.Label()
        Me.txtIssuerCN = New System.Windows.Forms.TextBox()
        Me.lblC = New System.Windows.Forms.Label()
        Me.txtC = New System.Windows.Forms.TextBox()
        Me.lblS = New System.Windows.Forms.Label()
        Me.txtS = New System.Windows.Forms.TextBox()
        Me.lblL = New System.Windows.Forms.Label()
        Me.txtL = New System.Windows.Forms.TextBox()
        Me.lblO = New System.Windows.Forms.Label()
        Me.txtO = New System.Windows.Forms.TextBox()
        Me.lblOU = New System.Windows.Forms.Label()
        Me.txtOU = New System.Windows.Forms.TextBox()
        Me.lblCN = New System.Windows.Forms.Label()
        Me.txtCN = New System.Windows.Forms.TextBox()
        Me.udbPort = New System.Windows.Forms.NumericUpDown()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lblHost = New System.Windows.Forms.Label()
        Me.btnConfig = New System.Windows.Forms.Button()
        Me.btnManual = New System.Windows.Forms.Button()
        Me.gboHost.SuspendLayout()
        CType(Me.udbPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(336, 118)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(144, 36)
        Me.btnCancel.TabIndex = 23
        Me.btnCancel.Text = "終了"
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOk.Location = New System.Drawing.Point(186, 118)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(144, 36)
        Me.btnOk.TabIndex = 22
        Me.btnOk.Text = "開始..."
        '
        'txtName
        '
        Me.txtName.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtName.Location = New System.Drawing.Point(186, 18)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(416, 31)
        Me.txtName.TabIndex = 2
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblName.Location = New System.Drawing.Point(6, 21)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(83, 24)
        Me.lblName.TabIndex = 1
        Me.lblName.Text = "名前(&I):"
        '
        'txtHost
        '
        Me.txtHost.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHost.Location = New System.Drawing.Point(186, 93)
        Me.txtHost.Name = "txtHost"
        Me.txtHost.Size = New System.Drawing.Size(416, 31)
        Me.txtHost.TabIndex = 6
        Me.txtHost.Text = "192.168.11.3"
        Me.txtHost.Visible = False
        '
        'gboHost
        '
        Me.gboHost.Controls.Add(Me.lblIssuerCN)
        Me.gboHost.Controls.Add(Me.txtIssuerCN)
        Me.gboHost.Controls.Add(Me.lblC)
        Me.gboHost.Controls.Add(Me.txtC)
        Me.gboHost.Controls.Add(Me.lblS)
        Me.gboHost.Controls.Add(Me.txtS)
        Me.gboHost.Controls.Add(Me.lblL)
        Me.gboHost.Controls.Add(Me.txtL)
        Me.gboHost.Controls.Add(Me.lblO)
        Me.gboHost.Controls.Add(Me.txtO)
        Me.gboHost.Controls.Add(Me.lblOU)
        Me.gboHost.Controls.Add(Me.txtOU)
        Me.gboHost.Controls.Add(Me.lblCN)
        Me.gboHost.Controls.Add(Me.txtCN)
        Me.gboHost.Controls.Add(Me.udbPort)
        Me.gboHost.Controls.Add(Me.lblPort)
        Me.gboHost.Controls.Add(Me.txtPassword)
        Me.gboHost.Controls.Add(Me.txtName)
        Me.gboHost.Controls.Add(Me.lblName)
        Me.gboHost.Controls.Add(Me.lblPassword)
        Me.gboHost.Controls.Add(Me.lblHost)
        Me.gboHost.Controls.Add(Me.txtHost)
        Me.gboHost.Location = New System.Drawing.Point(12, 5)
        Me.gboHost.Name = "gboHost"
        Me.gboHost.Size = New System.Drawing.Size(618, 101)
        Me.gboHost.TabIndex = 0
        Me.gboHost.TabStop = False
        '
        'lblIssuerCN
        '
        Me.lblIssuerCN.AutoSize = True
        Me.lblIssuerCN.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIssuerCN.Location = New System.Drawing.Point(6, 281)
        Me.lblIssuerCN.Name = "lblIssuerCN"
        Me.lblIssuerCN.Size = New System.Drawing.Size(116, 24)
        Me.lblIssuerCN.TabIndex = 21
        Me.lblIssuerCN.Text = "認証元(&R):"
        Me.lblIssuerCN.Visible = False
        '
        'txtIssuerCN
        '
        Me.txtIssuerCN.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtIssuerCN.Location = New System.Drawing.Point(186, 278)
        Me.txtIssuerCN.Name = "txtIssuerCN"
        Me.txtIssuerCN.Size = New System.Drawing.Size(115, 31)
        Me.txtIssuerCN.TabIndex = 22
        Me.txtIssuerCN.Text = "misavio"
        Me.txtIssuerCN.Visible = False
        '
        'lblC
        '
        Me.lblC.AutoSize = True
        Me.lblC.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblC.Location = New System.Drawing.Point(307, 244)
        Me.lblC.Name = "lblC"
        Me.lblC.Size = New System.Drawing.Size(93, 24)
        Me.lblC.TabIndex = 19
        Me.lblC.Text = "国名(&C):"
        Me.lblC.Visible = False
        '
        'txtC
        '
        Me.txtC.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtC.Location = New System.Drawing.Point(487, 241)
        Me.txtC.Name = "txtC"
        Me.txtC.Size = New System.Drawing.Size(115, 31)
        Me.txtC.TabIndex = 20
        Me.txtC.Text = "JP"
        Me.txtC.Visible = False
        '
        'lblS
        '
        Me.lblS.AutoSize = True
        Me.lblS.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblS.Location = New System.Drawing.Point(6, 244)
        Me.lblS.Name = "lblS"
        Me.lblS.Size = New System.Drawing.Size(163, 24)
        Me.lblS.TabIndex = 17
        Me.lblS.Text = "都道府県名(&S):"
        Me.lblS.Visible = False
        '
        'txtS
        '
        Me.txtS.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtS.Location = New System.Drawing.Point(186, 241)
        Me.txtS.Name = "txtS"
        Me.txtS.Size = New System.Drawing.Size(115, 31)
        Me.txtS.TabIndex = 18
        Me.txtS.Text = "Aichi"
        Me.txtS.Visible = False
        '
        'lblL
        '
        Me.lblL.AutoSize = True
        Me.lblL.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblL.Location = New System.Drawing.Point(307, 207)
        Me.lblL.Name = "lblL"
        Me.lblL.Size = New System.Drawing.Size(162, 24)
        Me.lblL.TabIndex = 15
        Me.lblL.Text = "市区町村名(&L):"
        Me.lblL.Visible = False
        '
        'txtL
        '
        Me.txtL.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtL.Location = New System.Drawing.Point(487, 204)
        Me.txtL.Name = "txtL"
        Me.txtL.Size = New System.Drawing.Size(115, 31)
        Me.txtL.TabIndex = 16
        Me.txtL.Text = "Toyohashi"
        Me.txtL.Visible = False
        '
        'lblO
        '
        Me.lblO.AutoSize = True
        Me.lblO.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblO.Location = New System.Drawing.Point(6, 207)
        Me.lblO.Name = "lblO"
        Me.lblO.Size = New System.Drawing.Size(118, 24)
        Me.lblO.TabIndex = 13
        Me.lblO.Text = "組織名(&O):"
        Me.lblO.Visible = False
        '
        'txtO
        '
        Me.txtO.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtO.Location = New System.Drawing.Point(186, 204)
        Me.txtO.Name = "txtO"
        Me.txtO.Size = New System.Drawing.Size(115, 31)
        Me.txtO.TabIndex = 14
        Me.txtO.Text = "misavio"
        Me.txtO.Visible = False
        '
        'lblOU
        '
        Me.lblOU.AutoSize = True
        Me.lblOU.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOU.Location = New System.Drawing.Point(307, 170)
        Me.lblOU.Name = "lblOU"
        Me.lblOU.Size = New System.Drawing.Size(116, 24)
        Me.lblOU.TabIndex = 11
        Me.lblOU.Text = "部門名(&U):"
        Me.lblOU.Visible = False
        '
        'txtOU
        '
        Me.txtOU.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOU.Location = New System.Drawing.Point(487, 167)
        Me.txtOU.Name = "txtOU"
        Me.txtOU.Size = New System.Drawing.Size(115, 31)
        Me.txtOU.TabIndex = 12
        Me.txtOU.Text = "it"
        Me.txtOU.Visible = False
        '
        'lblCN
        '
        Me.lblCN.AutoSize = True
        Me.lblCN.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCN.Location = New System.Drawing.Point(6, 170)
        Me.lblCN.Name = "lblCN"
        Me.lblCN.Size = New System.Drawing.Size(127, 24)
        Me.lblCN.TabIndex = 9
        Me.lblCN.Text = "サーバ名(&S):"
        Me.lblCN.Visible = False
        '
        'txtCN
        '
        Me.txtCN.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCN.Location = New System.Drawing.Point(186, 167)
        Me.txtCN.Name = "txtCN"
        Me.txtCN.Size = New System.Drawing.Size(115, 31)
        Me.txtCN.TabIndex = 10
        Me.txtCN.Text = "yume"
        Me.txtCN.Visible = False
        '
        'udbPort
        '
        Me.udbPort.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.udbPort.Location = New System.Drawing.Point(186, 130)
        Me.udbPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.udbPort.Name = "udbPort"
        Me.udbPort.Size = New System.Drawing.Size(115, 31)
        Me.udbPort.TabIndex = 8
        Me.udbPort.Value = New Decimal(New Integer() {2345, 0, 0, 0})
        Me.udbPort.Visible = False
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPort.Location = New System.Drawing.Point(6, 132)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(173, 24)
        Me.lblPort.TabIndex = 7
        Me.lblPort.Text = "接続先ポート(&N):"
        Me.lblPort.Visible = False
        '
        'txtPassword
        '
        Me.txtPassword.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPassword.Location = New System.Drawing.Point(186, 55)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(416, 31)
        Me.txtPassword.TabIndex = 4
        Me.txtPassword.Text = "aaa"
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPassword.Location = New System.Drawing.Point(6, 58)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(137, 24)
        Me.lblPassword.TabIndex = 3
        Me.lblPassword.Text = "パスワード(&P):"
        '
        'lblHost
        '
        Me.lblHost.AutoSize = True
        Me.lblHost.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHost.Location = New System.Drawing.Point(6, 96)
        Me.lblHost.Name = "lblHost"
        Me.lblHost.Size = New System.Drawing.Size(116, 24)
        Me.lblHost.TabIndex = 5
        Me.lblHost.Text = "接続先(&H):"
        Me.lblHost.Visible = False
        '
        'btnConfig
        '
        Me.btnConfig.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnConfig.Location = New System.Drawing.Point(486, 118)
        Me.btnConfig.Name = "btnConfig"
        Me.btnConfig.Size = New System.Drawing.Size(144, 36)
        Me.btnConfig.TabIndex = 24
        Me.btnConfig.Text = "詳細(&D) >>"
        Me.btnConfig.Visible = False
        '
        'btnManual
        '
        Me.btnManual.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnManual.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnManual.Location = New System.Drawing.Point(12, 118)
        Me.btnManual.Name = "btnManual"
        Me.btnManual.Size = New System.Drawing.Size(168, 36)
        Me.btnManual.TabIndex = 21
        Me.btnManual.Text = "部分開始(&P)..."
        '
        'ConfigForm
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(642, 166)
        Me.Controls.Add(Me.btnManual)
        Me.Controls.Add(Me.gboHost)
        Me.Controls.Add(Me.btnConfig)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ConfigForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "設定"
        Me.TopMost = True
        Me.gboHost.ResumeLayout(False)
        Me.gboHost.PerformLayout()
        CType(Me.udbPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtHost As System.Windows.Forms.TextBox
    Friend WithEvents gboHost As System.Windows.Forms.GroupBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblHost As System.Windows.Forms.Label
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents udbPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnConfig As System.Windows.Forms.Button
    Friend WithEvents lblC As System.Windows.Forms.Label
    Friend WithEvents txtC As System.Windows.Forms.TextBox
    Friend WithEvents lblS As System.Windows.Forms.Label
    Friend WithEvents txtS As System.Windows.Forms.TextBox
    Friend WithEvents lblL As System.Windows.Forms.Label
    Friend WithEvents txtL As System.Windows.Forms.TextBox
    Friend WithEvents lblO As System.Windows.Forms.Label
    Friend WithEvents txtO As System.Windows.Forms.TextBox
    Friend WithEvents lblOU As System.Windows.Forms.Label
    Friend WithEvents txtOU As System.Windows.Forms.TextBox
    Friend WithEvents lblCN As System.Windows.Forms.Label
    Friend WithEvents txtCN As System.Windows.Forms.TextBox
    Friend WithEvents lblIssuerCN As System.Windows.Forms.Label
    Friend WithEvents txtIssuerCN As System.Windows.Forms.TextBox
    Friend WithEvents btnManual As System.Windows.Forms.Button
End Class
