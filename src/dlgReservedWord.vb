' Shows a read-only list of reserved words, made of group headings and entries that pair a
' hiragana reading with the command or symbol it stands for and an optional explanation. On load
' the fixed mWords table is copied into ListBox1 in order. The owner-draw handlers then paint each
' row from its cWord. MeasureItem gives every row the same height that Load also sets as
' ItemHeight. Closing the dialog clears frmMain.dlgReserved.
Imports System.Windows.Forms

Public Class dlgReservedWord
    ''' <summary>
    ''' One list row. When group is True the row is a heading and only word is drawn, so its pronun
    ''' and comment are never shown.
    ''' </summary>
    Private Class cWord
        Public group As Boolean
        Public pronun As String
        Public word As String
        Public comment As String
        Public Sub New(ByVal grp As Boolean, ByVal pro As String, ByVal wrd As String, ByVal cmnt As String)
            group = grp
            pronun = pro
            word = wrd
            comment = cmnt
        End Sub
    End Class

    Private _fMain As frmMain
    Public Property fMain() As frmMain
        Get
            Return _fMain
        End Get
        Set
            _fMain = Value
        End Set
    End Property

    ''' <summary>
    ''' Array order is display order: each heading entry comes right before the entries it labels.
    ''' The eight-space pronun on headings is never drawn.
    ''' </summary>
    Dim mWords() As cWord = {New cWord(True, "        ", "固定コマンド", ""),
                            New cWord(False, "もとにもどす", "元に戻す", "直前の値に戻すことができます"),
                            New cWord(False, "ちぇっくまーく", "チェックマーク", "チェック図形を挿入します"),
                            New cWord(False, "まるいまーく", "丸いマーク", "楕円図形を挿入します"),
                            New cWord(False, "ずけいをくりあ", "図形をクリア", "チェック図形、楕円図形をクリア"),
                            New cWord(True, "        ", "モード変更コマンド", ""),
                            New cWord(False, "こもじもーど", "小文字モード", "アルファベットの音声を小文字に変換"),
                            New cWord(False, "おおもじもーど", "大文字モード", "アルファベットの音声を大文字に変換"),
                            New cWord(False, "くうはくじょきょ", "空白除去", "英字と数字の間に挿入されるスペースを除去"),
                            New cWord(False, "くうはくじょきょしない", "空白除去しない", "英字と数字の間に挿入されるスペースを残す"),
                            New cWord(False, "すうちにゅうりょく", "数値入力", "音声を数値として解釈"),
                            New cWord(False, "もじにゅうりょく", "文字入力", "Chromeの認識結果をそのまま入力"),
                            New cWord(True, "        ", "記号へ変換", ""),
                            New cWord(False, "あんだーすこあ", "_", ""),
                            New cWord(False, "えくすくらめーしょん", "!", ""),
                            New cWord(False, "だぶるくぉーと", """", ""),
                            New cWord(False, "しゃーぷきごう", "#", ""),
                            New cWord(False, "どるきごう", "$", ""),
                            New cWord(False, "ぱーせんと", "%", ""),
                            New cWord(False, "あんぱさんど", "&", ""),
                            New cWord(False, "しんぐるくぉーと", "'", ""),
                            New cWord(False, "まるかっこ", "(", ""),
                            New cWord(False, "なみかっこ", "{", ""),
                            New cWord(False, "かくかっこ", "[", ""),
                            New cWord(False, "えんまーく", "\", ""),
                            New cWord(False, "はいふん", "-", ""),
                            New cWord(False, "ちるだ", "~", ""),
                            New cWord(False, "はっときごう", "^", ""),
                            New cWord(False, "ぱいぷきごう", "|", ""),
                            New cWord(False, "すらっしゅ", "/", ""),
                            New cWord(False, "あっとまーく", "@", ""),
                            New cWord(False, "あすたりすく", "*", ""),
                            New cWord(False, "くえすちょん", "?", ""),
                            New cWord(False, "せみころん", ";", ""),
                            New cWord(False, "ころん", ":", ""),
                            New cWord(False, "かんま", ",", ""),
                            New cWord(False, "ぴりおど", ".", "")}



    Private Sub dlgReservedWord_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Drops the reference frmMain keeps to this dialog, so it no longer points at the closed
        ' form.
        frmMain.dlgReserved = Nothing
    End Sub

    Private Sub dlgReservedWord_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Set before any items are added, so each added row goes through MeasureItem and every row
        ' is painted by DrawItem.
        ListBox1.DrawMode = DrawMode.OwnerDrawVariable
        ' Mono sizes the scroll range by ItemHeight, not by the measured rows, so it is given their
        ' height too; otherwise the last rows can't be scrolled into view.
        ListBox1.ItemHeight = CInt(ListBox1.Font.Height * 12 / 10)
        ' The cWord objects themselves are stored as items, and DrawItem casts them back to read
        ' their fields.
        For Each item In mWords
            ListBox1.Items.Add(item)
        Next
    End Sub

    Private Sub ListBox1_DrawItem(sender As Object, e As DrawItemEventArgs) Handles ListBox1.DrawItem
        Dim targetBrush As Brush = Nothing
        Dim wordBrush As Brush = Nothing
        Dim commentBrush As Brush = Nothing


        ' The background is painted even when Index is -1, which happens for an empty list; then
        ' only the background and focus rectangle are drawn.
        e.DrawBackground()
        If e.Index > -1 Then
            Dim box As ListBox = sender
            Dim wrd As cWord = box.Items(e.Index)
            ' Heading rows are drawn flush left in blue, or in white when selected so they stay
            ' readable on the highlight.
            If wrd.group Then
                If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                    targetBrush = Brushes.White
                Else
                    targetBrush = Brushes.Blue
                End If
                e.Graphics.DrawString(wrd.word,
                                      e.Font,
                                      targetBrush,
                                      e.Bounds.X,
                                      e.Bounds.Y)
            Else
                ' A selected entry row uses white for all three columns so that no column vanishes
                ' against the selection colour.
                If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                    targetBrush = Brushes.White
                    wordBrush = Brushes.White
                    commentBrush = Brushes.White
                Else
                    targetBrush = Brushes.Black
                    wordBrush = Brushes.Green
                    commentBrush = Brushes.Brown
                End If
                ' Column positions are multiples of the font's Size in points, not measured text
                ' widths. With Size 9 the reading, word and comment start at X+18, X+171 and
                ' X+279, so the columns move with the font but not with the length of the text.
                e.Graphics.DrawString(wrd.pronun,
                                      e.Font,
                                      targetBrush,
                                      e.Bounds.X + e.Font.Size * 2,
                                      e.Bounds.Y)
                e.Graphics.DrawString(wrd.word,
                                      e.Font,
                                      wordBrush,
                                      e.Bounds.X + e.Font.Size * 19,
                                      e.Bounds.Y)
                e.Graphics.DrawString(wrd.comment,
                                      e.Font,
                                      commentBrush,
                                      e.Bounds.X + e.Font.Size * 31,
                                      e.Bounds.Y)
            End If
        End If
        e.DrawFocusRectangle()
    End Sub

    Private Sub ListBox1_MeasureItem(sender As Object, e As MeasureItemEventArgs) Handles ListBox1.MeasureItem
        ' Row height is 12/10 of the font height, rounded by CInt, so a Height of 15 gives 18
        ' pixels. It must match the ItemHeight set in Load, so change both together.
        e.ItemHeight = CInt(ListBox1.Font.Height * 12 / 10)
    End Sub
End Class
