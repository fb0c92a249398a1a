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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkMute = New System.Windows.Forms.CheckBox()
        Me.btnDic = New System.Windows.Forms.Button()
        Me.btnReserve = New System.Windows.Forms.Button()
        Me.lblUserId = New System.Windows.Forms.Label()
        Me.txtUserId = New System.Windows.Forms.TextBox()
        Me.btnDebug2 = New System.Windows.Forms.Button()
        Me.btnBrowser = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnBuyInfo = New System.Windows.Forms.Button()
        Me.btnImpLic = New System.Windows.Forms.Button()
        Me.btnBuy = New System.Windows.Forms.Button()
        Me.btnDebug = New System.Windows.Forms.Button()
        Me.btnSettings = New System.Windows.Forms.Button()
        Me.lstMessage = New System.Windows.Forms.ListBox()
        Me.tmrBrowse = New System.Windows.Forms.Timer(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.tmrWatch = New System.Windows.Forms.Timer(Me.components)
        Me.toolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkMute)
        Me.Panel1.Controls.Add(Me.btnDic)
        Me.Panel1.Controls.Add(Me.btnReserve)
        Me.Panel1.Controls.Add(Me.lblUserId)
        Me.Panel1.Controls.Add(Me.txtUserId)
        Me.Panel1.Controls.Add(Me.btnDebug2)
        Me.Panel1.Controls.Add(Me.btnBrowser)
        Me.Panel1.Controls.Add(Me.lblStatus)
        Me.Panel1.Controls.Add(Me.btnBuyInfo)
        Me.Panel1.Controls.Add(Me.btnImpLic)
        Me.Panel1.Controls.Add(Me.btnBuy)
        Me.Panel1.Controls.Add(Me.btnDebug)
        Me.Panel1.Controls.Add(Me.btnSettings)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(458, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(115, 287)
        Me.Panel1.TabIndex = 1
        '
        'chkMute
        '
        Me.chkMute.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMute.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.chkMute.Location = New System.Drawing.Point(6, 39)
        Me.chkMute.Name = "chkMute"
        Me.chkMute.Size = New System.Drawing.Size(98, 37)
        Me.chkMute.TabIndex = 12
        Me.chkMute.Text = "一時停止"
        Me.chkMute.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkMute.UseVisualStyleBackColor = False
        '
        'btnDic
        '
        Me.btnDic.Image = CType(resources.GetObject("btnDic.Image"), System.Drawing.Image)
        Me.btnDic.Location = New System.Drawing.Point(57, 247)
        Me.btnDic.Name = "btnDic"
        Me.btnDic.Size = New System.Drawing.Size(47, 39)
        Me.btnDic.TabIndex = 11
        Me.toolTip1.SetToolTip(Me.btnDic, "ユーザー辞書")
        Me.btnDic.UseVisualStyleBackColor = True
        '
        'btnReserve
        '
        Me.btnReserve.Image = My.Resources.Resources.imgList
        Me.btnReserve.Location = New System.Drawing.Point(6, 247)
        Me.btnReserve.Name = "btnReserve"
        Me.btnReserve.Size = New System.Drawing.Size(47, 39)
        Me.btnReserve.TabIndex = 6
        Me.toolTip1.SetToolTip(Me.btnReserve, "予約語一覧")
        Me.btnReserve.UseVisualStyleBackColor = True
        '
        'lblUserId
        '
        Me.lblUserId.AutoSize = True
        Me.lblUserId.Location = New System.Drawing.Point(9, 79)
        Me.lblUserId.Name = "lblUserId"
        Me.lblUserId.Size = New System.Drawing.Size(56, 12)
        Me.lblUserId.TabIndex = 8
        Me.lblUserId.Text = "ユーザーID"
        '
        'txtUserId
        '
        Me.txtUserId.Location = New System.Drawing.Point(6, 94)
        Me.txtUserId.Name = "txtUserId"
        Me.txtUserId.ReadOnly = True
        Me.txtUserId.Size = New System.Drawing.Size(98, 19)
        Me.txtUserId.TabIndex = 1
        '
        'btnDebug2
        '
        Me.btnDebug2.Location = New System.Drawing.Point(6, 183)
        Me.btnDebug2.Name = "btnDebug2"
        Me.btnDebug2.Size = New System.Drawing.Size(45, 23)
        Me.btnDebug2.TabIndex = 10
        Me.btnDebug2.Text = "Dbg"
        Me.btnDebug2.UseVisualStyleBackColor = True
        Me.btnDebug2.Visible = False
        '
        'btnBrowser
        '
        Me.btnBrowser.Image = My.Resources.Resources.imgChrome
        Me.btnBrowser.Location = New System.Drawing.Point(6, 202)
        Me.btnBrowser.Name = "btnBrowser"
        Me.btnBrowser.Size = New System.Drawing.Size(47, 39)
        Me.btnBrowser.TabIndex = 5
        Me.toolTip1.SetToolTip(Me.btnBrowser, "ブラウザ起動")
        Me.btnBrowser.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.Location = New System.Drawing.Point(6, 4)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(98, 32)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = "------"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnBuyInfo
        '
        Me.btnBuyInfo.Location = New System.Drawing.Point(6, 115)
        Me.btnBuyInfo.Name = "btnBuyInfo"
        Me.btnBuyInfo.Size = New System.Drawing.Size(98, 23)
        Me.btnBuyInfo.TabIndex = 2
        Me.btnBuyInfo.Text = "振込情報"
        Me.btnBuyInfo.UseVisualStyleBackColor = True
        '
        'btnImpLic
        '
        Me.btnImpLic.Location = New System.Drawing.Point(6, 163)
        Me.btnImpLic.Name = "btnImpLic"
        Me.btnImpLic.Size = New System.Drawing.Size(98, 23)
        Me.btnImpLic.TabIndex = 4
        Me.btnImpLic.Text = "ライセンス認証"
        Me.btnImpLic.UseVisualStyleBackColor = True
        '
        'btnBuy
        '
        Me.btnBuy.Location = New System.Drawing.Point(6, 139)
        Me.btnBuy.Name = "btnBuy"
        Me.btnBuy.Size = New System.Drawing.Size(98, 23)
        Me.btnBuy.TabIndex = 3
        Me.btnBuy.Text = "購入申込"
        Me.btnBuy.UseVisualStyleBackColor = True
        '
        'btnDebug
        '
        Me.btnDebug.Location = New System.Drawing.Point(57, 183)
        Me.btnDebug.Name = "btnDebug"
        Me.btnDebug.Size = New System.Drawing.Size(47, 23)
        Me.btnDebug.TabIndex = 9
        Me.btnDebug.Text = "詳細"
        Me.btnDebug.UseVisualStyleBackColor = True
        Me.btnDebug.Visible = False
        '
        'btnSettings
        '
        Me.btnSettings.Image = CType(resources.GetObject("btnSettings.Image"), System.Drawing.Image)
        Me.btnSettings.Location = New System.Drawing.Point(57, 202)
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Size = New System.Drawing.Size(47, 39)
        Me.btnSettings.TabIndex = 7
        Me.toolTip1.SetToolTip(Me.btnSettings, "各種設定")
        Me.btnSettings.UseVisualStyleBackColor = True
        '
        'lstMessage
        '
        Me.lstMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstMessage.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstMessage.FormattingEnabled = True
        Me.lstMessage.ItemHeight = 20
        Me.lstMessage.Location = New System.Drawing.Point(0, 0)
        Me.lstMessage.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.lstMessage.Name = "lstMessage"
        Me.lstMessage.ScrollAlwaysVisible = True
        Me.lstMessage.Size = New System.Drawing.Size(458, 287)
        Me.lstMessage.TabIndex = 0
        '
        'tmrBrowse
        '
        Me.tmrBrowse.Interval = 500
        '
        'Timer1
        '
        Me.Timer1.Interval = 5000
        '
        'tmrWatch
        '
        Me.tmrWatch.Interval = 4000
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(573, 287)
        Me.Controls.Add(Me.lstMessage)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(800, 326)
        Me.MinimumSize = New System.Drawing.Size(420, 260)
        Me.Name = "frmMain"
        Me.Text = "Excel聞き取り上手　"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lstMessage As ListBox
    Friend WithEvents btnSettings As Button
    Friend WithEvents tmrBrowse As Timer
    Friend WithEvents lblStatus As Label
    Friend WithEvents btnBuyInfo As Button
    Friend WithEvents btnImpLic As Button
    Friend WithEvents btnBuy As Button
    Friend WithEvents btnDebug As Button
    Friend WithEvents Timer1 As Timer
    Friend WithEvents btnBrowser As Button
    Friend WithEvents btnDebug2 As Button
    Friend WithEvents lblUserId As Label
    Friend WithEvents txtUserId As TextBox
    Friend WithEvents btnReserve As Button
    Friend WithEvents tmrWatch As Timer
    Friend WithEvents btnDic As Button
    Friend WithEvents toolTip1 As ToolTip
    Friend WithEvents chkMute As CheckBox
End Class
