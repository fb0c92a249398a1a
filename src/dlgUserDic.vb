''' <summary>
''' ユーザー辞書。音声認識が聞き取る語と、その代わりに入れる文字の組を、
''' プログラムの横の UserDic.txt にタブ区切りの行 (UTF-8) で持つ。
''' </summary>
Public Class dlgUserDic
    ''' <summary>
    ''' Appended to Application.StartupPath, hence the leading backslash.
    ''' </summary>
    Private Const cDIC_FILE As String = "\UserDic.txt"
    ''' <summary>
    ''' 読み込んだ辞書。ファイルの行の順に置換するので、ほかの語を含む語を先に置く
    ''' (mduExcel の記号の表と同じ)。
    ''' </summary>
    Private Shared mDic As New List(Of KeyValuePair(Of String, String))

    ''' <summary>ユーザー辞書の読み込み。ファイルがなければ辞書は空。</summary>
    Public Shared Sub LoadDictionary()
        ' The new list is filled first and then swapped in, so ReplaceText never sees a half-read
        ' dictionary.
        Dim lst As New List(Of KeyValuePair(Of String, String))
        If IO.File.Exists(Application.StartupPath & cDIC_FILE) Then
            For Each sLine As String In IO.File.ReadAllLines(Application.StartupPath & cDIC_FILE, System.Text.Encoding.UTF8)
                ' Only lines with exactly one tab count. "word<TAB>" gives an empty replacement,
                ' which deletes the word.
                Dim col() As String = sLine.Split(vbTab)
                ' 空の語は Replace できないので読み飛ばす。
                If col.Length = 2 AndAlso col(0) <> "" Then lst.Add(New KeyValuePair(Of String, String)(col(0), col(1)))
            Next
        End If
        mDic = lst
    End Sub

    ''' <summary>辞書の語を上から順に、すべて置き換えた文字列を返す。</summary>
    Public Shared Function ReplaceText(value As String) As String
        ' Each replace works on the previous result. With "AB"→"x" then "A"→"y", "ABA" becomes
        ' "xA", then "xy". In the reverse order, "AB" would never match.
        For Each dic As KeyValuePair(Of String, String) In mDic
            value = value.Replace(dic.Key, dic.Value)
        Next
        Return value
    End Function

    ''' <summary>
    ''' Edits stay in the list view until OK; mDic changes only then.
    ''' </summary>
    Private Sub dlgUserDic_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        For Each dic As KeyValuePair(Of String, String) In mDic
            lvwDic.Items.Add(New ListViewItem({dic.Key, dic.Value}))
        Next
    End Sub

    Private Sub lvwDic_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvwDic.SelectedIndexChanged
        If lvwDic.SelectedItems.Count = 0 Then Exit Sub
        txtWord.Text = lvwDic.SelectedItems(0).SubItems(0).Text
        txtText.Text = lvwDic.SelectedItems(0).SubItems(1).Text
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        If txtWord.Text.Trim = "" Then Exit Sub
        ' Duplicates are not checked. The earlier line takes every match at replace time.
        lvwDic.Items.Add(New ListViewItem({txtWord.Text.Trim, txtText.Text.Trim}))
    End Sub

    Private Sub btnChange_Click(sender As Object, e As EventArgs) Handles btnChange.Click
        ' An empty word is refused, since LoadDictionary would skip it anyway.
        If lvwDic.SelectedItems.Count = 0 OrElse txtWord.Text.Trim = "" Then Exit Sub
        lvwDic.SelectedItems(0).SubItems(0).Text = txtWord.Text.Trim
        lvwDic.SelectedItems(0).SubItems(1).Text = txtText.Text.Trim
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If lvwDic.SelectedItems.Count = 0 Then Exit Sub
        lvwDic.Items.Remove(lvwDic.SelectedItems(0))
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim nlines As New List(Of String)
        For Each item As ListViewItem In lvwDic.Items
            nlines.Add(item.SubItems(0).Text & vbTab & item.SubItems(1).Text)
        Next
        ' The list order written here becomes the replacement order, and reloading makes mDic
        ' match the file.
        IO.File.WriteAllLines(Application.StartupPath & cDIC_FILE, nlines.ToArray, System.Text.Encoding.UTF8)
        LoadDictionary()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Nothing is written, so mDic stays as loaded.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
