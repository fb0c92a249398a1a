<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTest
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTest))
        Me.btnOprXls = New System.Windows.Forms.Button()
        Me.txtInpStr = New System.Windows.Forms.TextBox()
        Me.cmbInpStr = New System.Windows.Forms.ComboBox()
        Me.btnDic = New System.Windows.Forms.Button()
        Me.btnSettings = New System.Windows.Forms.Button()
        Me.btnText = New System.Windows.Forms.Button()
        Me.lblResult = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnOprXls
        '
        Me.btnOprXls.Location = New System.Drawing.Point(301, 66)
        Me.btnOprXls.Name = "btnOprXls"
        Me.btnOprXls.Size = New System.Drawing.Size(91, 23)
        Me.btnOprXls.TabIndex = 0
        Me.btnOprXls.Text = "OperateExcel"
        Me.btnOprXls.UseVisualStyleBackColor = True
        '
        'txtInpStr
        '
        Me.txtInpStr.Location = New System.Drawing.Point(12, 31)
        Me.txtInpStr.Multiline = True
        Me.txtInpStr.Name = "txtInpStr"
        Me.txtInpStr.Size = New System.Drawing.Size(274, 58)
        Me.txtInpStr.TabIndex = 1
        '
        'cmbInpStr
        '
        Me.cmbInpStr.FormattingEnabled = True
        Me.cmbInpStr.Items.AddRange(New Object() {"左に進む", "右に進む", "上に上がる", "下に下がる", "クリア", "座標(column)列(row)行目"})
        Me.cmbInpStr.Location = New System.Drawing.Point(12, 5)
        Me.cmbInpStr.Name = "cmbInpStr"
        Me.cmbInpStr.Size = New System.Drawing.Size(274, 20)
        Me.cmbInpStr.TabIndex = 2
        '
        'btnDic
        '
        Me.btnDic.Image = CType(resources.GetObject("btnDic.Image"), System.Drawing.Image)
        Me.btnDic.Location = New System.Drawing.Point(354, 5)
        Me.btnDic.Name = "btnDic"
        Me.btnDic.Size = New System.Drawing.Size(47, 39)
        Me.btnDic.TabIndex = 13
        Me.btnDic.UseVisualStyleBackColor = True
        '
        'btnSettings
        '
        Me.btnSettings.Image = CType(resources.GetObject("btnSettings.Image"), System.Drawing.Image)
        Me.btnSettings.Location = New System.Drawing.Point(301, 5)
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Size = New System.Drawing.Size(47, 39)
        Me.btnSettings.TabIndex = 12
        Me.btnSettings.UseVisualStyleBackColor = True
        '
        'btnText
        '
        Me.btnText.Location = New System.Drawing.Point(301, 118)
        Me.btnText.Name = "btnText"
        Me.btnText.Size = New System.Drawing.Size(75, 23)
        Me.btnText.TabIndex = 14
        Me.btnText.Text = "Test"
        Me.btnText.UseVisualStyleBackColor = True
        '
        'lblResult
        '
        Me.lblResult.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblResult.Location = New System.Drawing.Point(12, 92)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(274, 49)
        Me.lblResult.TabIndex = 15
        '
        'frmTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(407, 219)
        Me.Controls.Add(Me.lblResult)
        Me.Controls.Add(Me.btnText)
        Me.Controls.Add(Me.btnDic)
        Me.Controls.Add(Me.btnSettings)
        Me.Controls.Add(Me.cmbInpStr)
        Me.Controls.Add(Me.txtInpStr)
        Me.Controls.Add(Me.btnOprXls)
        Me.Name = "frmTest"
        Me.Text = "テストForm Main"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnOprXls As Button
    Friend WithEvents txtInpStr As TextBox
    Friend WithEvents cmbInpStr As ComboBox
    Friend WithEvents btnDic As Button
    Friend WithEvents btnSettings As Button
    Friend WithEvents btnText As Button
    Friend WithEvents lblResult As Label
End Class
