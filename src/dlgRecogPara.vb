''' <summary>
''' Lets the user view and edit recognition, speech-guide, editor and macro options kept in
''' My.Settings. Load copies each setting into its control, and the OK handler validates the guide
''' row and column, writes everything back, saves, and then refreshes the code prefix and line-end
''' items so they follow the new values. Key, text-change and click handlers keep the guide fields
''' to digits or upper-case letters, and keep the speech-location box unchecked while both guide
''' fields are empty. Cancel and license export close the dialog with a Cancel result and save
''' nothing.
''' </summary>
Public Class dlgRecogPara
    ''' <summary>
    ''' Stored in My.Settings.autoMove as an Integer, so the numbers must stay stable across saves.
    ''' </summary>
    Public Enum eAUTO_MOVE As Integer
        None = 0
        Right = 1
        Bottom = 2
    End Enum
    ''' <summary>
    ''' Load sets this True before Shown runs, so the license-transfer tab is removed every time the
    ''' dialog is shown.
    ''' </summary>
    Public Property TransferLic2 As Boolean
    Private Sub dlgRecogPara_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        cmbPosition.Text = My.Settings.position
        txtLeft.Text = My.Settings.left
        txtRight.Text = My.Settings.right
        txtTop.Text = My.Settings.top
        txtBottom.Text = My.Settings.bottom
        txtGuideRow.Text = My.Settings.guideRow
        txtGuideCol.Text = My.Settings.guideCol
        txtQryPos.Text = My.Settings.qryPos
        txtClear.Text = My.Settings.clearCell

        txtCdPrefix.Text = My.Settings.CodePrefix
        chkSpeechLoc.Checked = My.Settings.guidePos
        chkKeepFormat.Checked = My.Settings.KeepCellFormat

        chkAppendMaru.Checked = My.Settings.AppendMaru
        chkAppendQuestion.Checked = My.Settings.AppendQuestion
        chkAppendKaigyo.Checked = My.Settings.AppendCrLf
        chkContinuous.Checked = My.Settings.continuous

        Select Case My.Settings.autoMove
            Case eAUTO_MOVE.Right
                rdoMoveRight.Checked = True
            Case eAUTO_MOVE.Bottom
                rdoMoveLower.Checked = True
            ' Any stored value other than 1 or 2, for example 0 or 7, selects the "no move"
            ' option.
            Case Else
                rdoMoveNone.Checked = True
        End Select

        txtMacro1.Text = My.Settings.macroName1
        txtMacro2.Text = My.Settings.macroName2
        chkNumPara1.Checked = My.Settings.macroParaNum1
        chkNumPara2.Checked = My.Settings.macroParaNum2

        chkNewVersion.Checked = My.Settings.showNewVersion

        TransferLic2 = True
    End Sub

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        ' Only receives the parsed value; the number itself is discarded, and the check only
        ' decides whether saving may proceed.
        Dim iRow As Integer = 0

        '行、列 のチェック
        If (txtGuideRow.Text.Length > 0) Then
            ' Empty text skips the check and is saved as empty. "12" passes and "1a" fails;
            ' TryParse also accepts surrounding spaces, which the Trim below then removes.
            If (Integer.TryParse(txtGuideRow.Text, iRow) = False) Then
                MessageBox.Show("数字を入力して下さい。")
                txtGuideRow.Focus()
                Exit Sub
            End If
        End If

        If (txtGuideCol.Text.Length > 0) Then
            ' Only ASCII letters pass, so "AB" passes while "A1" or "AB " fails. Nothing is saved
            ' unless both checks pass.
            If (System.Text.RegularExpressions.Regex.IsMatch(txtGuideCol.Text, "^[a-zA-Z]+$") = False) Then
                MessageBox.Show("半角アルファベットを入力して下さい。")
                txtGuideCol.Focus()
                Exit Sub
            End If
        End If

        My.Settings.position = cmbPosition.Text.Trim()
        My.Settings.left = txtLeft.Text.Trim()
        My.Settings.right = txtRight.Text.Trim()
        My.Settings.top = txtTop.Text.Trim()
        My.Settings.bottom = txtBottom.Text.Trim()
        My.Settings.guideRow = txtGuideRow.Text.Trim()
        My.Settings.guideCol = txtGuideCol.Text.Trim()
        My.Settings.qryPos = txtQryPos.Text.Trim()
        My.Settings.clearCell = txtClear.Text.Trim()

        My.Settings.CodePrefix = txtCdPrefix.Text.Trim()
        My.Settings.guidePos = chkSpeechLoc.Checked
        My.Settings.KeepCellFormat = chkKeepFormat.Checked

        My.Settings.AppendMaru = chkAppendMaru.Checked
        My.Settings.AppendQuestion = chkAppendQuestion.Checked
        My.Settings.AppendCrLf = chkAppendKaigyo.Checked
        My.Settings.continuous = chkContinuous.Checked

        If (rdoMoveRight.Checked) Then
            My.Settings.autoMove = eAUTO_MOVE.Right
        ElseIf (rdoMoveLower.Checked) Then
            My.Settings.autoMove = eAUTO_MOVE.Bottom
        Else
            My.Settings.autoMove = eAUTO_MOVE.None
        End If

        My.Settings.macroName1 = txtMacro1.Text.Trim
        My.Settings.macroName2 = txtMacro2.Text.Trim
        My.Settings.macroParaNum1 = chkNumPara1.Checked
        My.Settings.macroParaNum2 = chkNumPara2.Checked

        My.Settings.showNewVersion = chkNewVersion.Checked

        ' Persist before the calls below, so anything they read from My.Settings sees the values
        ' just entered.
        My.Settings.Save()

        mduExcel.SetCodePrefix()
        mduEditorCtl.CreateLineEndItems(False)

        ' Setting DialogResult closes the modal dialog and reports OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Shared by both guide fields, so leaving either one with both fields empty clears the
    ''' speech-location option.
    ''' </summary>
    Private Sub txtGuideRow_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtGuideRow.Validating, txtGuideCol.Validating
        If (Me.txtGuideRow.Text = "" AndAlso Me.txtGuideCol.Text = "") Then
            chkSpeechLoc.Checked = False
        End If
    End Sub

    Private Sub chkSpeechLoc_Click(sender As System.Object, e As System.EventArgs) Handles chkSpeechLoc.Click
        ' Runs after the click has toggled the box, so it undoes any check and explains that a row
        ' or column is needed first.
        If (Me.txtGuideRow.Text = "" AndAlso Me.txtGuideCol.Text = "") Then
            chkSpeechLoc.Checked = False
            MessageBox.Show("列名読み上げ行, 行名読み上げ列 の" & vbCrLf & "いずれかに値がセットされている場合のみ" & vbCrLf & "チェックＯＮにできます。")
        End If
    End Sub

    Private Sub txtGuideCol_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGuideCol.TextChanged
        '英字を入力したら大文字にする
        Dim sData As String = Me.txtGuideCol.Text.ToUpper()
        ' Assigning Text fires this handler again, but the second time the text is already upper
        ' case, so it stops. The caret position is saved and restored because assigning Text would
        ' otherwise move it.
        If (sData <> Me.txtGuideCol.Text) Then
            Dim i As Integer = Me.txtGuideCol.SelectionStart
            Me.txtGuideCol.Text = sData
            Me.txtGuideCol.SelectionStart = i
        End If
    End Sub

    Private Sub txtGuideRow_KeyPress(sender As Object, e As Windows.Forms.KeyPressEventArgs) Handles txtGuideRow.KeyPress
        ' Backspace is let through so the user can still delete. &H30 to &H39 are the ASCII digits
        ' 0 to 9.
        If (e.KeyChar <> ChrW(Keys.Back) AndAlso _
                e.KeyChar <> vbCrLf AndAlso _
                (Asc(e.KeyChar) < &H30 Or &H39 < Asc(e.KeyChar))) Then
            '0～数字以外の時は、イベントをキャンセルする
            e.Handled = True
        End If

    End Sub

    Private Sub txtGuideCol_KeyPress(sender As Object, e As Windows.Forms.KeyPressEventArgs) Handles txtGuideCol.KeyPress
        ' &H41 to &H5A and &H61 to &H7A are ASCII A to Z and a to z. Lower case is allowed because
        ' the TextChanged handler converts it.
        If (e.KeyChar <> ChrW(Keys.Back) AndAlso _
                e.KeyChar <> vbCrLf AndAlso _
                Not (&H41 <= Asc(e.KeyChar) And Asc(e.KeyChar) <= &H5A Or _
                     &H61 <= Asc(e.KeyChar) And Asc(e.KeyChar) <= &H7A)) Then
            '大小英字以外の時は、イベントをキャンセルする
            e.Handled = True
        End If
    End Sub

    Private Sub dlgRecogPara_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If (Me.TransferLic2) Then
            tabControl1.TabPages.Remove(tabTransferLic)
        End If

        ' In editor mode the dialog opens on the editor tab with focus on its first option.
        If (mduEditorCtl.gCmdArg1 = mduEditorCtl.cEDITOR_MODE) Then
            tabControl1.SelectedTab = tabEditor
            chkAppendMaru.Focus()

        End If
    End Sub

    Private Async Sub btnExportLic_Click(sender As Object, e As EventArgs) Handles btnExportLic.Click
        ' Closes the dialog without saving any settings.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
