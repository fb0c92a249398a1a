<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgRecogPara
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
        Me.btnOk = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtLeft = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtRight = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtTop = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtBottom = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtGuideRow = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtGuideCol = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.chkSpeechLoc = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtQryPos = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbPosition = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtCdPrefix = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtClear = New System.Windows.Forms.TextBox()
        Me.chkKeepFormat = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.grpAutoMove = New System.Windows.Forms.GroupBox()
        Me.rdoMoveLower = New System.Windows.Forms.RadioButton()
        Me.rdoMoveRight = New System.Windows.Forms.RadioButton()
        Me.rdoMoveNone = New System.Windows.Forms.RadioButton()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.chkContinuous = New System.Windows.Forms.CheckBox()
        Me.tabControl1 = New System.Windows.Forms.TabControl()
        Me.tabExcel = New System.Windows.Forms.TabPage()
        Me.tabMacro = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkNumPara2 = New System.Windows.Forms.CheckBox()
        Me.chkNumPara1 = New System.Windows.Forms.CheckBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtMacro1 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtMacro2 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.tabEditor = New System.Windows.Forms.TabPage()
        Me.chkAppendKaigyo = New System.Windows.Forms.CheckBox()
        Me.chkAppendQuestion = New System.Windows.Forms.CheckBox()
        Me.txtQuestionItems = New System.Windows.Forms.TextBox()
        Me.chkAppendMaru = New System.Windows.Forms.CheckBox()
        Me.txtMaruItems = New System.Windows.Forms.TextBox()
        Me.tabTransferLic = New System.Windows.Forms.TabPage()
        Me.btnExportLic = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.tabEtcetra = New System.Windows.Forms.TabPage()
        Me.chkNewVersion = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpAutoMove.SuspendLayout()
        Me.tabControl1.SuspendLayout()
        Me.tabExcel.SuspendLayout()
        Me.tabMacro.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.tabEditor.SuspendLayout()
        Me.tabTransferLic.SuspendLayout()
        Me.tabEtcetra.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(156, 483)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "保存"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "指定座標に移動"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "左に移動"
        '
        'txtLeft
        '
        Me.txtLeft.Location = New System.Drawing.Point(103, 43)
        Me.txtLeft.MaxLength = 20
        Me.txtLeft.Name = "txtLeft"
        Me.txtLeft.Size = New System.Drawing.Size(109, 19)
        Me.txtLeft.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 74)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 12)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "右に移動"
        '
        'txtRight
        '
        Me.txtRight.Location = New System.Drawing.Point(103, 71)
        Me.txtRight.MaxLength = 20
        Me.txtRight.Name = "txtRight"
        Me.txtRight.Size = New System.Drawing.Size(109, 19)
        Me.txtRight.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(226, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 12)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "上に移動"
        '
        'txtTop
        '
        Me.txtTop.Location = New System.Drawing.Point(280, 43)
        Me.txtTop.MaxLength = 20
        Me.txtTop.Name = "txtTop"
        Me.txtTop.Size = New System.Drawing.Size(109, 19)
        Me.txtTop.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(226, 74)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(50, 12)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "下に移動"
        '
        'txtBottom
        '
        Me.txtBottom.Location = New System.Drawing.Point(280, 71)
        Me.txtBottom.MaxLength = 20
        Me.txtBottom.Name = "txtBottom"
        Me.txtBottom.Size = New System.Drawing.Size(109, 19)
        Me.txtBottom.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(13, 44)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(86, 12)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "列名読み上げ行"
        '
        'txtGuideRow
        '
        Me.txtGuideRow.Location = New System.Drawing.Point(107, 41)
        Me.txtGuideRow.MaxLength = 2
        Me.txtGuideRow.Name = "txtGuideRow"
        Me.txtGuideRow.Size = New System.Drawing.Size(37, 19)
        Me.txtGuideRow.TabIndex = 9
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(275, 483)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(13, 72)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(86, 12)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "行名読み上げ列"
        '
        'txtGuideCol
        '
        Me.txtGuideCol.Location = New System.Drawing.Point(107, 69)
        Me.txtGuideCol.MaxLength = 2
        Me.txtGuideCol.Name = "txtGuideCol"
        Me.txtGuideCol.Size = New System.Drawing.Size(37, 19)
        Me.txtGuideCol.TabIndex = 11
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(153, 44)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(31, 12)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "(1～)"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(153, 72)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(33, 12)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "(A～)"
        '
        'chkSpeechLoc
        '
        Me.chkSpeechLoc.AutoSize = True
        Me.chkSpeechLoc.Location = New System.Drawing.Point(15, 98)
        Me.chkSpeechLoc.Name = "chkSpeechLoc"
        Me.chkSpeechLoc.Size = New System.Drawing.Size(214, 16)
        Me.chkSpeechLoc.TabIndex = 12
        Me.chkSpeechLoc.Text = "数値入力時に（数値、行、列）読み上げ"
        Me.chkSpeechLoc.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label13.Location = New System.Drawing.Point(192, 41)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(155, 19)
        Me.Label13.TabIndex = 9
        Me.Label13.Text = "列移動時の移動先"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label14.Location = New System.Drawing.Point(192, 69)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(155, 19)
        Me.Label14.TabIndex = 11
        Me.Label14.Text = "行移動時の移動先"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(9, 103)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(87, 12)
        Me.Label15.TabIndex = 25
        Me.Label15.Text = "現在座標問合せ"
        '
        'txtQryPos
        '
        Me.txtQryPos.Location = New System.Drawing.Point(103, 100)
        Me.txtQryPos.MaxLength = 20
        Me.txtQryPos.Name = "txtQryPos"
        Me.txtQryPos.Size = New System.Drawing.Size(237, 19)
        Me.txtQryPos.TabIndex = 7
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbPosition)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.txtCdPrefix)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.txtClear)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.txtQryPos)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtLeft)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtRight)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtTop)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtBottom)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(396, 204)
        Me.GroupBox1.TabIndex = 26
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "音声操作コマンド"
        '
        'cmbPosition
        '
        Me.cmbPosition.FormattingEnabled = True
        Me.cmbPosition.Items.AddRange(New Object() {"座標(column)列(row)行目", "座標(column)列", "座標(row)行目"})
        Me.cmbPosition.Location = New System.Drawing.Point(103, 16)
        Me.cmbPosition.Name = "cmbPosition"
        Me.cmbPosition.Size = New System.Drawing.Size(216, 20)
        Me.cmbPosition.TabIndex = 31
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(9, 181)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(288, 12)
        Me.Label18.TabIndex = 30
        Me.Label18.Text = "(Googleの解釈に反映させる言葉：データとしては無視される)"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(9, 159)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(75, 12)
        Me.Label17.TabIndex = 29
        Me.Label17.Text = "単語のヘッダー"
        '
        'txtCdPrefix
        '
        Me.txtCdPrefix.Location = New System.Drawing.Point(103, 156)
        Me.txtCdPrefix.MaxLength = 50
        Me.txtCdPrefix.Name = "txtCdPrefix"
        Me.txtCdPrefix.Size = New System.Drawing.Size(237, 19)
        Me.txtCdPrefix.TabIndex = 28
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(9, 131)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(29, 12)
        Me.Label16.TabIndex = 27
        Me.Label16.Text = "クリア"
        '
        'txtClear
        '
        Me.txtClear.Location = New System.Drawing.Point(103, 128)
        Me.txtClear.MaxLength = 20
        Me.txtClear.Name = "txtClear"
        Me.txtClear.Size = New System.Drawing.Size(109, 19)
        Me.txtClear.TabIndex = 8
        '
        'chkKeepFormat
        '
        Me.chkKeepFormat.AutoSize = True
        Me.chkKeepFormat.Location = New System.Drawing.Point(15, 18)
        Me.chkKeepFormat.Name = "chkKeepFormat"
        Me.chkKeepFormat.Size = New System.Drawing.Size(154, 16)
        Me.chkKeepFormat.TabIndex = 31
        Me.chkKeepFormat.Text = "セルの表示形式を維持する"
        Me.chkKeepFormat.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.grpAutoMove)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.chkContinuous)
        Me.GroupBox2.Controls.Add(Me.chkKeepFormat)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.txtGuideCol)
        Me.GroupBox2.Controls.Add(Me.txtGuideRow)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.chkSpeechLoc)
        Me.GroupBox2.Location = New System.Drawing.Point(5, 216)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(396, 217)
        Me.GroupBox2.TabIndex = 27
        Me.GroupBox2.TabStop = False
        '
        'grpAutoMove
        '
        Me.grpAutoMove.Controls.Add(Me.rdoMoveLower)
        Me.grpAutoMove.Controls.Add(Me.rdoMoveRight)
        Me.grpAutoMove.Controls.Add(Me.rdoMoveNone)
        Me.grpAutoMove.Location = New System.Drawing.Point(11, 171)
        Me.grpAutoMove.Name = "grpAutoMove"
        Me.grpAutoMove.Size = New System.Drawing.Size(378, 40)
        Me.grpAutoMove.TabIndex = 35
        Me.grpAutoMove.TabStop = False
        Me.grpAutoMove.Text = "入力後のセル自動移動"
        '
        'rdoMoveLower
        '
        Me.rdoMoveLower.AutoSize = True
        Me.rdoMoveLower.Location = New System.Drawing.Point(300, 18)
        Me.rdoMoveLower.Name = "rdoMoveLower"
        Me.rdoMoveLower.Size = New System.Drawing.Size(68, 16)
        Me.rdoMoveLower.TabIndex = 2
        Me.rdoMoveLower.TabStop = True
        Me.rdoMoveLower.Text = "下に移動"
        Me.rdoMoveLower.UseVisualStyleBackColor = True
        '
        'rdoMoveRight
        '
        Me.rdoMoveRight.AutoSize = True
        Me.rdoMoveRight.Location = New System.Drawing.Point(206, 18)
        Me.rdoMoveRight.Name = "rdoMoveRight"
        Me.rdoMoveRight.Size = New System.Drawing.Size(68, 16)
        Me.rdoMoveRight.TabIndex = 1
        Me.rdoMoveRight.TabStop = True
        Me.rdoMoveRight.Text = "右に移動"
        Me.rdoMoveRight.UseVisualStyleBackColor = True
        '
        'rdoMoveNone
        '
        Me.rdoMoveNone.AutoSize = True
        Me.rdoMoveNone.Checked = True
        Me.rdoMoveNone.Location = New System.Drawing.Point(92, 18)
        Me.rdoMoveNone.Name = "rdoMoveNone"
        Me.rdoMoveNone.Size = New System.Drawing.Size(76, 16)
        Me.rdoMoveNone.TabIndex = 0
        Me.rdoMoveNone.TabStop = True
        Me.rdoMoveNone.Text = "移動しない"
        Me.rdoMoveNone.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(35, 140)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(299, 24)
        Me.Label10.TabIndex = 33
        Me.Label10.Text = "(次の入力までの待ち時間が短くなる代わりに ヘッドセットなどが" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "必要になります)"
        '
        'chkContinuous
        '
        Me.chkContinuous.AutoSize = True
        Me.chkContinuous.Location = New System.Drawing.Point(15, 122)
        Me.chkContinuous.Name = "chkContinuous"
        Me.chkContinuous.Size = New System.Drawing.Size(243, 16)
        Me.chkContinuous.TabIndex = 32
        Me.chkContinuous.Text = "復唱完了を待たずに次の音声入力を開始する"
        Me.chkContinuous.UseVisualStyleBackColor = True
        '
        'tabControl1
        '
        Me.tabControl1.Controls.Add(Me.tabExcel)
        Me.tabControl1.Controls.Add(Me.tabMacro)
        Me.tabControl1.Controls.Add(Me.tabEditor)
        Me.tabControl1.Controls.Add(Me.tabEtcetra)
        Me.tabControl1.Controls.Add(Me.tabTransferLic)
        Me.tabControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.tabControl1.Location = New System.Drawing.Point(0, 0)
        Me.tabControl1.Name = "tabControl1"
        Me.tabControl1.SelectedIndex = 0
        Me.tabControl1.Size = New System.Drawing.Size(413, 477)
        Me.tabControl1.TabIndex = 2
        '
        'tabExcel
        '
        Me.tabExcel.BackColor = System.Drawing.SystemColors.Control
        Me.tabExcel.Controls.Add(Me.GroupBox1)
        Me.tabExcel.Controls.Add(Me.GroupBox2)
        Me.tabExcel.Location = New System.Drawing.Point(4, 22)
        Me.tabExcel.Name = "tabExcel"
        Me.tabExcel.Padding = New System.Windows.Forms.Padding(3)
        Me.tabExcel.Size = New System.Drawing.Size(405, 451)
        Me.tabExcel.TabIndex = 0
        Me.tabExcel.Text = "Excel 設定"
        '
        'tabMacro
        '
        Me.tabMacro.BackColor = System.Drawing.SystemColors.Control
        Me.tabMacro.Controls.Add(Me.GroupBox3)
        Me.tabMacro.Location = New System.Drawing.Point(4, 22)
        Me.tabMacro.Name = "tabMacro"
        Me.tabMacro.Size = New System.Drawing.Size(405, 451)
        Me.tabMacro.TabIndex = 3
        Me.tabMacro.Text = "Excelマクロ"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkNumPara2)
        Me.GroupBox3.Controls.Add(Me.chkNumPara1)
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.txtMacro1)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.txtMacro2)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Location = New System.Drawing.Point(5, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(396, 135)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "マクロ設定"
        '
        'chkNumPara2
        '
        Me.chkNumPara2.AutoSize = True
        Me.chkNumPara2.Location = New System.Drawing.Point(227, 61)
        Me.chkNumPara2.Name = "chkNumPara2"
        Me.chkNumPara2.Size = New System.Drawing.Size(82, 16)
        Me.chkNumPara2.TabIndex = 36
        Me.chkNumPara2.Text = "引数は数字"
        Me.chkNumPara2.UseVisualStyleBackColor = True
        '
        'chkNumPara1
        '
        Me.chkNumPara1.AutoSize = True
        Me.chkNumPara1.Location = New System.Drawing.Point(227, 33)
        Me.chkNumPara1.Name = "chkNumPara1"
        Me.chkNumPara1.Size = New System.Drawing.Size(82, 16)
        Me.chkNumPara1.TabIndex = 35
        Me.chkNumPara1.Text = "引数は数字"
        Me.chkNumPara1.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(9, 97)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(316, 24)
        Me.Label20.TabIndex = 34
        Me.Label20.Text = "音声入力がマクロの名前より長く、先頭部分がマクロの名前と一致" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "する場合、マクロの名前に続く部分はパラメータとして扱われます。"
        '
        'txtMacro1
        '
        Me.txtMacro1.Location = New System.Drawing.Point(80, 31)
        Me.txtMacro1.MaxLength = 20
        Me.txtMacro1.Name = "txtMacro1"
        Me.txtMacro1.Size = New System.Drawing.Size(128, 19)
        Me.txtMacro1.TabIndex = 11
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(9, 34)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(65, 12)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "マクロ1 名前"
        '
        'txtMacro2
        '
        Me.txtMacro2.Location = New System.Drawing.Point(80, 59)
        Me.txtMacro2.MaxLength = 20
        Me.txtMacro2.Name = "txtMacro2"
        Me.txtMacro2.Size = New System.Drawing.Size(128, 19)
        Me.txtMacro2.TabIndex = 13
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(9, 62)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(65, 12)
        Me.Label19.TabIndex = 15
        Me.Label19.Text = "マクロ2 名前"
        '
        'tabEditor
        '
        Me.tabEditor.BackColor = System.Drawing.SystemColors.Control
        Me.tabEditor.Controls.Add(Me.chkAppendKaigyo)
        Me.tabEditor.Controls.Add(Me.chkAppendQuestion)
        Me.tabEditor.Controls.Add(Me.txtQuestionItems)
        Me.tabEditor.Controls.Add(Me.chkAppendMaru)
        Me.tabEditor.Controls.Add(Me.txtMaruItems)
        Me.tabEditor.Location = New System.Drawing.Point(4, 22)
        Me.tabEditor.Name = "tabEditor"
        Me.tabEditor.Padding = New System.Windows.Forms.Padding(3)
        Me.tabEditor.Size = New System.Drawing.Size(405, 451)
        Me.tabEditor.TabIndex = 1
        Me.tabEditor.Text = "Editor 設定"
        '
        'chkAppendKaigyo
        '
        Me.chkAppendKaigyo.AutoSize = True
        Me.chkAppendKaigyo.Checked = True
        Me.chkAppendKaigyo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAppendKaigyo.Location = New System.Drawing.Point(25, 188)
        Me.chkAppendKaigyo.Name = "chkAppendKaigyo"
        Me.chkAppendKaigyo.Size = New System.Drawing.Size(264, 16)
        Me.chkAppendKaigyo.TabIndex = 4
        Me.chkAppendKaigyo.Text = "3. 上の1. または 2. で終わるときには改行を入れる。"
        Me.chkAppendKaigyo.UseVisualStyleBackColor = True
        '
        'chkAppendQuestion
        '
        Me.chkAppendQuestion.AutoSize = True
        Me.chkAppendQuestion.Checked = True
        Me.chkAppendQuestion.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAppendQuestion.Location = New System.Drawing.Point(25, 105)
        Me.chkAppendQuestion.Name = "chkAppendQuestion"
        Me.chkAppendQuestion.Size = New System.Drawing.Size(288, 16)
        Me.chkAppendQuestion.TabIndex = 2
        Me.chkAppendQuestion.Text = "2. 音声が以下の発音で終わるときは ""？"" を追加する。"
        Me.chkAppendQuestion.UseVisualStyleBackColor = True
        '
        'txtQuestionItems
        '
        Me.txtQuestionItems.Location = New System.Drawing.Point(25, 128)
        Me.txtQuestionItems.MaxLength = 50
        Me.txtQuestionItems.Name = "txtQuestionItems"
        Me.txtQuestionItems.ReadOnly = True
        Me.txtQuestionItems.Size = New System.Drawing.Size(224, 19)
        Me.txtQuestionItems.TabIndex = 3
        Me.txtQuestionItems.Text = "いか,うか,すか,たか,のか,るか"
        '
        'chkAppendMaru
        '
        Me.chkAppendMaru.AutoSize = True
        Me.chkAppendMaru.Checked = True
        Me.chkAppendMaru.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAppendMaru.Location = New System.Drawing.Point(25, 22)
        Me.chkAppendMaru.Name = "chkAppendMaru"
        Me.chkAppendMaru.Size = New System.Drawing.Size(284, 16)
        Me.chkAppendMaru.TabIndex = 0
        Me.chkAppendMaru.Text = "1. 音声が以下の発音で終わるときは ""。"" を追加する。"
        Me.chkAppendMaru.UseVisualStyleBackColor = True
        '
        'txtMaruItems
        '
        Me.txtMaruItems.Location = New System.Drawing.Point(25, 45)
        Me.txtMaruItems.MaxLength = 50
        Me.txtMaruItems.Name = "txtMaruItems"
        Me.txtMaruItems.ReadOnly = True
        Me.txtMaruItems.Size = New System.Drawing.Size(224, 19)
        Me.txtMaruItems.TabIndex = 1
        Me.txtMaruItems.Text = "い,う,す,た,だ,る,ん,ね"
        '
        'tabTransferLic
        '
        Me.tabTransferLic.BackColor = System.Drawing.SystemColors.Control
        Me.tabTransferLic.Controls.Add(Me.btnExportLic)
        Me.tabTransferLic.Controls.Add(Me.Label11)
        Me.tabTransferLic.Location = New System.Drawing.Point(4, 22)
        Me.tabTransferLic.Name = "tabTransferLic"
        Me.tabTransferLic.Size = New System.Drawing.Size(405, 451)
        Me.tabTransferLic.TabIndex = 2
        Me.tabTransferLic.Text = "ライセンス移行"
        '
        'btnExportLic
        '
        Me.btnExportLic.Location = New System.Drawing.Point(114, 69)
        Me.btnExportLic.Name = "btnExportLic"
        Me.btnExportLic.Size = New System.Drawing.Size(75, 25)
        Me.btnExportLic.TabIndex = 4
        Me.btnExportLic.Text = "移行処理"
        Me.btnExportLic.UseVisualStyleBackColor = True
        Me.btnExportLic.Visible = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(45, 25)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(257, 24)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "現在ご使用中のＰＣのライセンスを削除し、他のＰＣへ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "移したい場合には、以下のボタンをクリックして下さい。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.Label11.Visible = False
        '
        'tabEtcetra
        '
        Me.tabEtcetra.BackColor = System.Drawing.SystemColors.Control
        Me.tabEtcetra.Controls.Add(Me.chkNewVersion)
        Me.tabEtcetra.Location = New System.Drawing.Point(4, 22)
        Me.tabEtcetra.Name = "tabEtcetra"
        Me.tabEtcetra.Size = New System.Drawing.Size(405, 451)
        Me.tabEtcetra.TabIndex = 4
        Me.tabEtcetra.Text = "その他"
        '
        'chkNewVersion
        '
        Me.chkNewVersion.AutoSize = True
        Me.chkNewVersion.Checked = True
        Me.chkNewVersion.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNewVersion.Location = New System.Drawing.Point(17, 16)
        Me.chkNewVersion.Name = "chkNewVersion"
        Me.chkNewVersion.Size = New System.Drawing.Size(252, 16)
        Me.chkNewVersion.TabIndex = 1
        Me.chkNewVersion.Text = "新しいバージョンがあるときにメッセージを表示する"
        Me.chkNewVersion.UseVisualStyleBackColor = True
        '
        'dlgRecogPara
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(413, 512)
        Me.Controls.Add(Me.tabControl1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgRecogPara"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "各種設定"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grpAutoMove.ResumeLayout(False)
        Me.grpAutoMove.PerformLayout()
        Me.tabControl1.ResumeLayout(False)
        Me.tabExcel.ResumeLayout(False)
        Me.tabMacro.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.tabEditor.ResumeLayout(False)
        Me.tabEditor.PerformLayout()
        Me.tabTransferLic.ResumeLayout(False)
        Me.tabTransferLic.PerformLayout()
        Me.tabEtcetra.ResumeLayout(False)
        Me.tabEtcetra.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtLeft As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtRight As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtTop As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtBottom As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtGuideRow As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtGuideCol As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkSpeechLoc As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtQryPos As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtClear As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtCdPrefix As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents chkKeepFormat As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents tabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabExcel As System.Windows.Forms.TabPage
    Friend WithEvents tabEditor As System.Windows.Forms.TabPage
    Friend WithEvents chkAppendKaigyo As System.Windows.Forms.CheckBox
    Friend WithEvents chkAppendQuestion As System.Windows.Forms.CheckBox
    Friend WithEvents txtQuestionItems As System.Windows.Forms.TextBox
    Friend WithEvents chkAppendMaru As System.Windows.Forms.CheckBox
    Friend WithEvents txtMaruItems As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents chkContinuous As System.Windows.Forms.CheckBox
    Friend WithEvents tabTransferLic As System.Windows.Forms.TabPage
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnExportLic As System.Windows.Forms.Button
    Friend WithEvents grpAutoMove As GroupBox
    Friend WithEvents rdoMoveLower As RadioButton
    Friend WithEvents rdoMoveRight As RadioButton
    Friend WithEvents rdoMoveNone As RadioButton
    Friend WithEvents cmbPosition As ComboBox
    Friend WithEvents tabMacro As TabPage
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents txtMacro1 As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents txtMacro2 As TextBox
    Friend WithEvents Label19 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents chkNumPara2 As CheckBox
    Friend WithEvents chkNumPara1 As CheckBox
    Friend WithEvents tabEtcetra As TabPage
    Friend WithEvents chkNewVersion As CheckBox
End Class
