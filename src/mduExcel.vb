Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Module mduExcel
    ''' <summary>
    ''' One undo record: where a written cell was (workbook full path, sheet name, row, column), the
    ''' value and local number format it held before SetCell overwrote it, and the workbook's
    ''' last-save time at that moment. SetCell appends one before every normal write, and the undo
    ''' command takes the newest one to restore it.
    ''' </summary>
    Private Class cHistory
        Public BookPath As String
        Public SheetName As String
        Public Row As Integer
        Public Col As Integer
        Public Val As Object
        Public Format As String
        Public LastSaveTime As Date
        ''' <summary>
        ''' Tells ClearHistIfSheetChanged whether this record belongs to a different place than the
        ''' given workbook and sheet. With an empty path only the sheet names are compared.
        ''' Otherwise a different path or sheet name counts as changed, and so does the same path
        ''' and sheet with a different last-save time, so a save between two writes also makes the
        ''' record stale. When reading the save time throws on both sides, both keep the default
        ''' Date and compare equal.
        ''' </summary>
        Public Function SheetChanged(ByVal path As String, sheet As String, dLastSaveTime As DateTime) As Boolean
            If path = "" Then
                If SheetName = sheet Then
                    Return False
                End If
                Return True
            End If
            If BookPath <> path Or SheetName <> sheet Then 'different book and different sheet
                Return True
            ElseIf LastSaveTime <> dLastSaveTime Then 'different sheet and same book and if the book has same name.
                Return True
            Else
                Return False
            End If
        End Function
    End Class
    ''' <summary>
    ''' Pairs a kanji unit with the zeros GetLtMan appends to the digits in front of it, e.g. 百 with
    ''' "00", so "3百" becomes "300".
    ''' </summary>
    Private Structure convItem
        Dim unit As String
        Dim numStr As String
    End Structure

#Region "コマンド"

    ''' <summary>
    ''' Fixed command phrases compared with the dictionary-rewritten input in OperateExcel and
    ''' SetCell. The undo, check, circle and clear-shape phrases trigger actions, with check and
    ''' circle matched as prefixes. The six mode phrases are only returned unchanged as the guide
    ''' text, and nothing in this module changes modeFlags for them.
    ''' </summary>
    Public Const cCMD_UNDO As String = "元に戻す"
    Public Const cCMD_CHECKMARK As String = "チェックマーク"
    Public Const cCMD_CIRCLEMARK As String = "丸いマーク"
    Public Const cCMD_CLEARSHAPE As String = "図形をクリア"
    Public Const cLOWERCASE_MODE As String = "小文字モード"
    Public Const cUPPERCASE_MODE As String = "大文字モード"
    Public Const cREMOVE_SPACE As String = "空白除去"
    Public Const cKEEP_SPACE As String = "空白除去しない"
    Public Const cINP_NUMBER As String = "数値入力"
    Public Const cINP_STRING As String = "文字入力"

#End Region

    ''' <summary>
    ''' Bit flags the caller combines with Or. NormalizeStr and FormatValue test them with And, so
    ''' several modes can be active at once; e.g. LowerCase Or RemoveSpace (2 Or 4 = 6) asks for
    ''' lower-case letters with spaces removed.
    ''' </summary>
    <Flags> Public Enum eMODE_FLAG
        None = 0
        NumberOnly = 1
        LowerCase = 2
        RemoveSpace = 4
        Continuous = 8
    End Enum
    ''' <summary>
    ''' Reloads mCodePrefix from the comma-separated CodePrefix setting, dropping empty entries. The
    ''' field is otherwise filled only once, when the module initialises, so this must be called
    ''' after the setting changes for ConvertToAlphaStr to use the new prefixes.
    ''' </summary>
    Public Sub SetCodePrefix()
        mCodePrefix = My.Settings.CodePrefix.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
    End Sub
    ''' <summary>
    ''' Dispatches one command and returns the guide text. The order of the tests decides what a
    ''' phrase means: a phrase that is a direction word or matches the address template is never
    ''' written into a cell, and a mark or macro phrase is written only when none of the earlier
    ''' tests match. When a write or move fails, the returned string holds only the error text from
    ''' SetCell or MoveActiveCell.
    ''' </summary>
    Public Function OperateExcel(value As String, modeFlags As eMODE_FLAG) As String
        Dim retGuide As String = "POST DATA エラー"
        Dim sPos As String = "", sToUser As String = ""
        '1. ユーザー辞書を使った置換
        value = dlgUserDic.ReplaceText(value).Trim
        '2. 方向コマンドならば、移動
        Dim dir As eMOVE_DIR = StrToMoveDir(value)
        ' An address phrase is tried only when the text is not a direction word. CheckXlsAddrStr
        ' returns None, or Position, possibly with an empty sPos when the phrase matched but could
        ' not be turned into an address.
        If dir = eMOVE_DIR.None Then
            dir = mduExcel.CheckXlsAddrStr(value, sPos)
        End If
        ' The enum is used as a Boolean here, so any value except None (0) counts as true; this is
        ' why None must stay 0.
        If dir Then
            If dir = eMOVE_DIR.Position AndAlso sPos <> "" Then
                ' sPos arrives as "column,row". A leading comma means only a row was given, and a
                ' trailing comma means only a column; e.g. "B,12" gives "B列12行に移動します", ",12" gives
                ' "12行に移動します" and "B," gives "B列に移動します".
                If sPos.IndexOf(",") = 0 Then
                    value = sPos.Replace(",", "") & "行に移動します"
                ElseIf sPos.IndexOf(",") = sPos.Length - 1 Then
                    value = sPos.Replace(",", "") & "列に移動します"
                Else
                    value = sPos.Replace(",", "列") & "行に移動します"
                End If
                ' Dropping the comma leaves "B12", "12" or "B". MoveActiveCell completes the last
                ' two with the current column or row.
                sPos = sPos.Replace(",", "")
            End If
        ElseIf value = My.Settings.qryPos Then
            dir = eMOVE_DIR.Query
            value = ""
        Else
            '3. 値の設定
            If value = My.Settings.clearCell Then
                value = ""
                SetCell(value, sToUser, modeFlags)
                retGuide = My.Settings.clearCell & If(sToUser = "", "", "," & sToUser)
            ElseIf value = cLOWERCASE_MODE Or value = cUPPERCASE_MODE Or value = cREMOVE_SPACE Or value = cKEEP_SPACE Or
                        value = cINP_NUMBER Or value = cINP_STRING Then
                retGuide = value
            ElseIf value.IndexOf(cCMD_CHECKMARK) = 0 OrElse value.IndexOf(cCMD_CIRCLEMARK) = 0 OrElse value = cCMD_CLEARSHAPE Then
                SetShape(value, sToUser)
                retGuide = CombineStr(value, sToUser)
            ElseIf (My.Settings.macroName1.Length > 0 AndAlso value.Replace(" ", "").ToUpper().IndexOf(My.Settings.macroName1) = 0) OrElse
                       (My.Settings.macroName2.Length > 0 AndAlso value.Replace(" ", "").ToUpper().IndexOf(My.Settings.macroName2) = 0) Then
                '達人エクセルマクロの実行
                If value <> "" Then
                    retGuide = RunMacro(value)
                End If
            Else
                '値の設定
                If SetCell(value, sToUser, modeFlags) Then
                    retGuide = CombineStr(value, sToUser)
                    Dim move As String = ""
                    If My.Settings.autoMove = 1 AndAlso value <> cCMD_UNDO Then
                        MoveActiveCell(eMOVE_DIR.Right, sPos, move)
                    ElseIf My.Settings.autoMove = 2 AndAlso value <> cCMD_UNDO Then
                        MoveActiveCell(eMOVE_DIR.Bottom, sPos, move)
                    End If
                Else
                    retGuide = sToUser
                End If
                dir = eMOVE_DIR.None
            End If
        End If
        ' Runs for direction words, addresses and the query. On success the guide joins the
        ' announcement or direction word with MoveActiveCell's header text; a Position move adds
        ' no header text, so "B列12行に移動します" stands alone. On failure only the error is returned.
        If dir Then
            If MoveActiveCell(dir, sPos, sToUser) Then
                retGuide = CombineStr(value, sToUser)
            Else
                retGuide = sToUser
            End If
        End If
        Return retGuide
    End Function

    ''' <summary>
    ''' Looks the trimmed text up in the comma-separated left, top, right and bottom settings in
    ''' that order, so a word listed under two directions resolves to the earlier one. Only
    ''' whole-string matches count. Empty list entries are dropped, so an empty input cannot match.
    ''' </summary>
    Private Function StrToMoveDir(sValue As String) As eMOVE_DIR
        For Each d As String In My.Settings.left.Split(New Char() {","c},
                         StringSplitOptions.RemoveEmptyEntries)
            If sValue = d Then
                Return eMOVE_DIR.Left
            End If
        Next
        For Each d As String In My.Settings.top.Split(New Char() {","c},
                         StringSplitOptions.RemoveEmptyEntries)
            If sValue = d Then
                Return eMOVE_DIR.Top
            End If
        Next
        For Each d As String In My.Settings.right.Split(New Char() {","c},
                         StringSplitOptions.RemoveEmptyEntries)
            If sValue = d Then
                Return eMOVE_DIR.Right
            End If
        Next
        For Each d As String In My.Settings.bottom.Split(New Char() {","c},
                         StringSplitOptions.RemoveEmptyEntries)
            If sValue = d Then
                Return eMOVE_DIR.Bottom
            End If
        Next
        Return eMOVE_DIR.None
    End Function
    ''' <summary>
    ''' Joins two guide fragments with a comma, unless either one is empty or the second already
    ''' starts with a comma: ("A","B") gives "A,B", ("A",",B") gives "A,B", and ("","B") gives "B".
    ''' </summary>
    Public Function CombineStr(ByVal str1 As String, ByVal str2 As String) As String
        If Not String.IsNullOrEmpty(str1) AndAlso Not String.IsNullOrEmpty(str2) AndAlso
            str2.IndexOf(",") <> 0 Then
            Return str1 & "," & str2
        Else
            Return str1 & str2
        End If
    End Function

#Region "グローバル関数群"

    Public gThrMsg As delMessage  'Noticeで表示するメッセージを格納

    ''' <summary>
    ''' When True, SetCell refuses cells beyond row 8 or column 8 (outside A1:H8) and workbooks
    ''' whose name lacks "お試し", and SetShape applies the same cell range.
    ''' </summary>
    Public gOtameshiMode As Boolean = False
    'True 値の設定はセル範囲を制限する。If文あり

    '##### Win32APIの宣言
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    End Function
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Function PostMessage(ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    End Function
    ''' <summary>
    ''' Called with the class name "XLMAIN" throughout this module; a zero handle means no Excel
    ''' main window exists.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Function GetWindow(ByVal hWnd As IntPtr, ByVal wCmd As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Nonzero when the window is minimised; XlWindowStatus uses it to return cER_XL_MINIMIZED.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Function IsIconic(ByVal hWnd As IntPtr) As Boolean
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Public Function FindWindowEx(
        ByVal hWndParent As IntPtr, ByVal hWndChildAfter As IntPtr,
        ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function

    ''' <summary>
    ''' Two declarations share this entry point. VB picks this one for an Integer process-id
    ''' variable and the one below for a UInt32 variable.
    ''' </summary>
    <DllImport("user32.dll", SetLastError:=True)>
    Public Function GetWindowThreadProcessId(
        ByVal hWnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
    End Function
    ''' <summary>
    ''' Copies at most nMaxCount characters of the window caption into lpString and returns the
    ''' number copied, which is 0 for an empty caption or a failure.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Function GetWindowText(ByVal hWnd As IntPtr, lpString As StringBuilder, nMaxCount As Integer) As Integer
    End Function
    <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True,
 ExactSpelling:=True)>
    Public Function GetWindowThreadProcessId(ByVal hwnd As IntPtr, ByRef lpdwProcessId As UInt32) As UInt32
    End Function

    ''' <summary>
    ''' wCmd values for GetWindow: the first window at the same level, and the next window below it
    ''' in Z order.
    ''' </summary>
    Public Const cGW_HWNDFIRST As Integer = 0
    Public Const cGW_HWNDNEXT As Integer = 2

#End Region

#Region "ユーザー辞書"

    Private mAlphaDatas() As KeyValuePair(Of String, String) = {
        New KeyValuePair(Of String, String)("アイ", "I"),
        New KeyValuePair(Of String, String)("計", "K")}
    Private mNumberDatas() As KeyValuePair(Of String, String) = {
        New KeyValuePair(Of String, String)("さん", "3"),
        New KeyValuePair(Of String, String)("号", "5"),
        New KeyValuePair(Of String, String)("級", "9")}
    ''' <summary>
    ''' Spoken names of symbols, and the characters ConvertToAlphaStr puts in their place, applied
    ''' in this order. Order matters where one name contains another: セミコロン is replaced before コロン,
    ''' which would otherwise turn it into "セミ:". Every bracket name yields an opening bracket, and
    ''' ConvertToAlphaStr turns every second bracket of a kind into the closing one.
    ''' </summary>
    Private mSymbolDatas() As KeyValuePair(Of String, String) = {
        New KeyValuePair(Of String, String)("アンダースコア", "_"),
        New KeyValuePair(Of String, String)("エクスクラメーション", "!"),
        New KeyValuePair(Of String, String)("ダブルクォート", """"),
        New KeyValuePair(Of String, String)("シャープ記号", "#"),
        New KeyValuePair(Of String, String)("ドル記号", "$"),
        New KeyValuePair(Of String, String)("パーセント", "%"),
        New KeyValuePair(Of String, String)("アンパサンド", "&"),
        New KeyValuePair(Of String, String)("シングルクォート", "'"),
        New KeyValuePair(Of String, String)("丸括弧", "("),
        New KeyValuePair(Of String, String)("丸かっこ", "("),
        New KeyValuePair(Of String, String)("0括弧", "("),
        New KeyValuePair(Of String, String)("0かっこ", "("),
        New KeyValuePair(Of String, String)("まるかっこ", "("),
        New KeyValuePair(Of String, String)("波括弧", "{"),
        New KeyValuePair(Of String, String)("なみかっこ", "{"),
        New KeyValuePair(Of String, String)("角括弧", "["),
        New KeyValuePair(Of String, String)("角かっこ", "["),
        New KeyValuePair(Of String, String)("かくかっこ", "["),
        New KeyValuePair(Of String, String)("円マーク", "\"),
        New KeyValuePair(Of String, String)("ハイフン", "-"),
        New KeyValuePair(Of String, String)("チルダ", "~"),
        New KeyValuePair(Of String, String)("ハット記号", "^"),
        New KeyValuePair(Of String, String)("パイプ記号", "|"),
        New KeyValuePair(Of String, String)("スラッシュ", "/"),
        New KeyValuePair(Of String, String)("アットマーク", "@"),
        New KeyValuePair(Of String, String)("アスタリスク", "*"),
        New KeyValuePair(Of String, String)("クエスチョン", "?"),
        New KeyValuePair(Of String, String)("セミコロン", ";"),
        New KeyValuePair(Of String, String)("コロン", ":"),
        New KeyValuePair(Of String, String)("カンマ", ","),
        New KeyValuePair(Of String, String)("ピリオド", ".")}


#End Region

    ''' <summary>
    ''' One open/closed flag per eKAKKO_TYPE. ConvertToAlphaStr resets all of them at the start of
    ''' each call and flips one each time it meets that bracket.
    ''' </summary>
    Private mKakkoState(3) As Boolean
    ''' <summary>
    ''' Code prefixes that ConvertToAlphaStr removes from text; filled once here and refreshed by
    ''' SetCodePrefix.
    ''' </summary>
    Private mCodePrefix() As String = My.Settings.CodePrefix.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
    ''' <summary>
    ''' Undo history, oldest record first. SetCell appends to it and trims it to five entries, the
    ''' undo command removes the last entry, and WatchExcelOpen and ClearHistIfSheetChanged empty
    ''' it.
    ''' </summary>
    Private mHistory As New List(Of cHistory)

    Public Enum eKAKKO_TYPE
        Maru
        Nami
        Kaku
        Kagi
    End Enum

    ''' <summary>
    ''' None must be 0 because OperateExcel treats this value as a Boolean to decide whether to
    ''' move.
    ''' </summary>
    Public Enum eMOVE_DIR
        None = 0
        Left = 1
        Right = 2
        Top = 3
        Bottom = 4
        Position = 5
        Query = 6
    End Enum
    ''' <summary>
    ''' A cell's data category, derived from its local number format by GetVarType; FormatValue
    ''' picks the conversion from it when KeepCellFormat is set.
    ''' </summary>
    Public Enum eVAR_TYPE
        Gen
        Str
        Num
        Cur
        DateTm
        PerCent
    End Enum

    Public Enum eWND_STATUS
        NotExist
        Minimized
        Normal
    End Enum

    ''' <summary>
    ''' The Excel main window caption seen by the last WatchExcelOpen call; a change empties the
    ''' history.
    ''' </summary>
    Private mXlsWinTitle As String = ""
    ''' <summary>
    ''' WM_ACTIVATEAPP, which DetectExcel sends to the Excel window first with wParam 0 and then
    ''' with a nonzero wParam.
    ''' </summary>
    Private Const cWM_ACTIVATEAPP = &H1C
    ''' <summary>
    ''' HResult values compared in the catch blocks. This first one is checked by the outer catch
    ''' blocks, and the next two only by SetCell's inner catch. Any of them turns the generic
    ''' cER_EXCEL_CTRL guide into cER_EXCEL_BUSY.
    ''' </summary>
    Private Const cRPC_E_SERVERCALL_RETRYLATER As Integer = &H8001010A 'THE MENU IS OPEN.  Retry Later.
    Private Const cEXCEL_COM_EXCEPTION As Integer = -2146827284   '   COM Exceptionが発生した時。
    Private Const cMENU_OPERATION As Integer = -2146777998        'メニュー実行中、セルを編集中。
    ''' <summary>
    ''' Guide strings returned to the caller as they are. cER_NOT_FIND_EXCEL and cER_EXCEL_CTRL are
    ''' the usual results when attaching to Excel fails.
    ''' </summary>
    Public Const cER_NOT_FIND_EXCEL As String = "Excelが見つかりません"
    Public Const cER_XL_MINIMIZED As String = "Excelが最小化されています"
    Public Const cER_CELL_NOTSELECT As String = "セルが選択されていません"
    Public Const cER_EXCEL_CTRL As String = "エラーが発生しました。Excelシートが開かれているか確認して下さい。Excelに問題が無い場合は「聞き取り上手」を終了後、再起動して下さい。"
    Public Const cER_EXCEL_BUSY As String = "Excelでエラーが発生しました。セルを手作業で編集中やメニューを操作中の場合は操作を終了して下さい。"
    Public Const cER_NOFIND_RESTART As String = "Excelが見つかりません。「聞き取り上手」を一旦終了してから再起動してください。（Excel, ブラウザーはそのままでよろしいです。）"
    Public Const cER_EXCEL_MOVE As String = "セルを移動できません"

    ''' <summary>
    ''' Compares the caption of the Excel main window with the caption stored by the previous call,
    ''' and empties the undo history when they differ. This includes the case where Excel goes away
    ''' and the caption becomes empty. Any exception is swallowed, so the check is simply skipped
    ''' that time.
    ''' </summary>
    Public Sub WatchExcelOpen()
#Region "Check excel is open"
        Dim sbCaption As StringBuilder = New StringBuilder(256)

        Dim sCaption As String = ""
        Dim lXlHwnd As Long = 0
        Try

            lXlHwnd = CLng(FindWindow("XLMAIN", Nothing))
            ' GetWindowText's character count is used as a Boolean, so an empty caption or a
            ' failed read leaves sCaption empty.
            If lXlHwnd <> 0 AndAlso GetWindowText(lXlHwnd, sbCaption, sbCaption.Capacity) Then
                sCaption = sbCaption.ToString
            End If
            If mXlsWinTitle <> sCaption Then
                mXlsWinTitle = sCaption
                SyncLock mHistory
                    mHistory.Clear()
                End SyncLock
            End If
        Catch ex As Exception
        End Try
#End Region
    End Sub

    ''' <summary>
    ''' Picks the configured macro that the text names and splits off its argument. Spaces are
    ''' removed first, and macroName1 is tried before macroName2. Text equal to a name runs the
    ''' macro without an argument; longer text passes the rest, in its original casing, as one
    ''' argument. E.g. with macroName1 "ABC", "abc 3百" becomes "abc3百" and the argument "3百" becomes
    ''' "300" when macroParaNum1 is set. An unconvertible argument becomes "", and the macro then
    ''' runs with no argument. Text that matches neither name returns "".
    ''' </summary>
    Public Function RunMacro(macroName As String) As String
        macroName = macroName.Replace(" ", "")
        Dim para As String = ""
        Dim res As String = ""
        If My.Settings.macroName1.Length > 0 AndAlso macroName.ToUpper().IndexOf(My.Settings.macroName1) = 0 Then
            If macroName.ToUpper() = My.Settings.macroName1 Then
                res = RunMacroSub(My.Settings.macroName1)
            ElseIf macroName.Length > My.Settings.macroName1.Length Then
                para = macroName.Substring(My.Settings.macroName1.Length).Trim
                If My.Settings.macroParaNum1 Then
                    para = ConvertToNumStr(para)
                End If
                res = RunMacroSub(My.Settings.macroName1, para)
            End If
        ElseIf My.Settings.macroName2.Length > 0 AndAlso macroName.ToUpper().IndexOf(My.Settings.macroName2) = 0 Then
            If macroName.ToUpper() = My.Settings.macroName2 Then
                res = RunMacroSub(My.Settings.macroName2)
            ElseIf macroName.Length > My.Settings.macroName2.Length Then
                para = macroName.Substring(My.Settings.macroName2.Length).Trim
                If My.Settings.macroParaNum2 Then
                    para = ConvertToNumStr(para)
                End If
                res = RunMacroSub(My.Settings.macroName2, para)
            End If
        End If
        Return res
    End Function
    ''' <summary>
    ''' Runs a macro in the attached Excel through Application.Run, with no argument when param is
    ''' empty and with one string argument otherwise; the macro's result becomes the guide string. A
    ''' failed attach returns cER_NOT_FIND_EXCEL or cER_EXCEL_CTRL. A call rejected with the
    ''' retry-later HResult returns cER_EXCEL_BUSY.
    ''' </summary>
    Public Function RunMacroSub(macroName As String, Optional param As String = "") As String
        Dim res As String = ""
        Dim objXls As Object = Nothing
        Try
            Try
                ' GetObject without a path attaches to a running Excel and throws when none is
                ' registered. The exception is dropped so that the fallback below can try again.
                objXls = GetObject(, "Excel.Application") 'すでに起動済みのインスタンスの取得
            Catch ex As Exception
            End Try
            If objXls Is Nothing Then
                ' DetectExcel only reports whether an Excel window exists. When one does, a single
                ' further attach is tried. If that also fails, objXls stays Nothing, no macro
                ' runs, and the error guide is returned.
                If Not DetectExcel() Then
                    res = cER_NOT_FIND_EXCEL
                    Return res
                End If

                Try
                    objXls = GetObject(, "Excel.Application") 'すでに起動済みのインスタンスの取得
                Catch ex As Exception
                    WriteErr("exception mduExcel.SetCell 1: {0}", ex.Message)
                    res = cER_EXCEL_CTRL
                End Try
            End If
            If objXls IsNot Nothing Then
                If param = "" Then
                    res = objXls.run(macroName)
                Else
                    res = objXls.run(macroName, param)
                End If
            End If
        Catch ex As Exception
            WriteErr("exception mduExcel.RunMacro: {0}, {1}", ex.Message, macroName)
            If ex.HResult = cRPC_E_SERVERCALL_RETRYLATER Then
                res = cER_EXCEL_BUSY
            Else
                res = cER_EXCEL_CTRL
            End If
        Finally
            MRComObject(objXls)
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Writes val into the active cell, or performs undo, and reports through voiceGuide. val is
    ''' ByRef and comes back as the text actually written, after the "=" guard and the mode or
    ''' format conversion. Returns True once the write or undo step ran without an exception, even
    ''' when a conversion refused the value and left the cell untouched; in that case voiceGuide
    ''' holds the reason. eStage records progress and is logged with any exception.
    ''' </summary>
    Public Function SetCell(ByRef val As String, ByRef voiceGuide As String, modeFlags As eMODE_FLAG) As Boolean
        Dim objXls As Object = Nothing
        Dim objWbk As Object = Nothing
        Dim objRng As Object = Nothing
        Dim objSheet As Object = Nothing
        Dim varTyp As eVAR_TYPE = eVAR_TYPE.Gen
        Dim objHist As cHistory = Nothing
        Dim bRet As Boolean = False
        Dim eStage As Integer = 0
        Dim dLastSaveTime As DateTime

        If Not String.IsNullOrEmpty(val) AndAlso val(0) = "="c Then
            'ユーザーが計算式を聞き取ってしまった場合、計算式として解釈されてしまい、↑の値が1の表示になる
            'したがって、先頭に'を付けて文字列としてセルに書き込む
            val = "'" & val
        End If
        ' Cleared first because every message below is appended to it or tested against it.
        voiceGuide = ""
        Try
            Try
                objXls = GetObject(, "Excel.Application") 'すでに起動済みのインスタンスの取得
            Catch ex As Exception
            End Try
            If objXls Is Nothing Then
                If Not DetectExcel() Then
                    voiceGuide = cER_NOT_FIND_EXCEL
                    Return False
                End If

                Try
                    objXls = GetObject(, "Excel.Application") 'すでに起動済みのインスタンスの取得
                Catch ex As Exception
                    WriteErr("exception mduExcel.SetCell 1: {0}", ex.Message)
                    voiceGuide = cER_EXCEL_CTRL
                End Try
            End If
            eStage = 1
            If objXls IsNot Nothing Then
                ' ActiveCell can be Nothing; that case is reported below as cER_CELL_NOTSELECT.
                objRng = objXls.ActiveCell
                objWbk = objXls.ActiveWorkbook
                Dim bOK As Boolean = True
                ' Both trial checks run, so when both fail the workbook-name message overwrites
                ' the range message.
                If gOtameshiMode Then
                    Dim bXlimit As Boolean = If(objRng IsNot Nothing, objRng.Row > 8 Or objRng.Column > 8, False)
                    If bXlimit Then
                        bOK = False
                        voiceGuide = "入力できるセルは A1からH8 の範囲内です"
                    End If
                    Dim pos As Integer = CStr(objWbk.Name).IndexOf("お試し")
                    If pos < 0 Then
                        bOK = False
                        voiceGuide = "Excelのファイル名に、お試しが含まれていません"
                    End If
                End If
                eStage = 2
                objSheet = objXls.ActiveSheet
                Try
                    ' The read can throw. dLastSaveTime then keeps the default Date, and history
                    ' records made under the same condition hold the same default, so they still
                    ' compare equal.
                    dLastSaveTime = objWbk.BuiltinDocumentProperties("Last save time").Value
                Catch ex As Exception
                End Try
                ' Must run before the history is read or extended, so that undo never writes an
                ' old value into a cell of another sheet or workbook.
                ClearHistIfSheetChanged(objWbk.FullName, objSheet.Name, dLastSaveTime)
                ' On a protected sheet the number formats are left alone below, and a cell is
                ' refused only when it is both locked and on a protected sheet.
                Dim bXlSheetLocked As Boolean = If(objSheet IsNot Nothing, objSheet.ProtectContents, False)

                If bOK Then
                    '現在選択されている場所に書き込む
                    If objRng IsNot Nothing Then
                        Dim bMoveGuide As Boolean = My.Settings.guidePos

                        Dim sFormula As String
                        Dim sFormulaR1C1 As String
                        Try
                            '入力セルに計算式を含む場合、その計算式が消されてしまうのを避けるため
                            eStage = 3
                            ' The active cell is refused when either formula form starts with "=".
                            ' Because this test comes first, it also blocks undo while such a cell
                            ' is selected.
                            sFormula = objRng.Formula
                            sFormulaR1C1 = objRng.FormulaR1C1
                            If (sFormula.Length > 0 AndAlso sFormula(0) = "="c) OrElse (sFormulaR1C1.Length > 0 AndAlso sFormulaR1C1(0) = "="c) Then
                                voiceGuide = "セルに計算式が存在します"
                            ElseIf objRng.Locked And bXlSheetLocked Then
                                voiceGuide = "セルは保護されています"
                            ElseIf val = cCMD_UNDO Then
                                eStage = 4
                                If mHistory.Count > 0 Then
                                    objHist = mHistory(mHistory.Count - 1)
                                    ' The active cell's reference is released before objRng points
                                    ' at the history cell; otherwise that first wrapper would
                                    ' never be released.
                                    MRComObject(objRng)
                                    objRng = objSheet.Cells(objHist.Row, objHist.Col)
                                    objRng.Select()
                                    If Not bXlSheetLocked Then
                                        objRng.NumberFormatLocal = objHist.Format
                                    End If
                                    objRng.Value = objHist.Val
                                    SyncLock mHistory
                                        mHistory.Remove(objHist)
                                    End SyncLock
                                    bMoveGuide = False
                                Else
                                    voiceGuide = "履歴はありません"
                                End If
                                eStage = 5
                                bRet = True
                            Else
                                ' The snapshot is taken before anything changes, so the record
                                ' holds the value and format that the write is about to replace.
                                eStage = 6
                                objHist = New cHistory
                                objHist.BookPath = objWbk.FullName
                                Try
                                    objHist.LastSaveTime = objWbk.BuiltinDocumentProperties("Last save time").Value
                                Catch ex As Exception
                                End Try
                                objHist.SheetName = objSheet.Name
                                objHist.Row = objRng.Row
                                objHist.Col = objRng.Column
                                objHist.Val = objRng.Value
                                objHist.Format = objRng.NumberFormatLocal
                                eStage = 7
                                ' Without KeepCellFormat, the format is overwritten and the text
                                ' goes through NormalizeStr under the mode flags. With it, the
                                ' cell's own format decides the conversion through GetVarType and
                                ' FormatValue, and the saved format string is written back after
                                ' the value, so the cell ends with the format it had.
                                If My.Settings.KeepCellFormat = False Then
                                    'Change string as per display guide
                                    If bXlSheetLocked = False Then
                                        objRng.NumberFormatLocal = ""
                                    End If
                                    val = NormalizeStr(modeFlags, val, voiceGuide)
                                    ' A non-empty voiceGuide here means the conversion refused the
                                    ' text. The cell is left as it was, yet the snapshot is still
                                    ' stored below.
                                    If voiceGuide = "" Then
                                        objRng.Value = val
                                    End If
                                    bRet = True
                                    eStage = 8
                                Else
                                    'Change Cell format as per display guide
                                    Dim nFormat As String = objRng.NumberFormatLocal
                                    varTyp = GetVarType(nFormat)
                                    val = FormatValue(modeFlags, varTyp, val, voiceGuide)
                                    If voiceGuide = "" Then
                                        objRng.Value = val
                                    End If
                                    If bXlSheetLocked = False Then
                                        objRng.NumberFormatLocal = nFormat
                                    End If
                                    bRet = True
                                    eStage = 9
                                End If
                                ' Keeps at most five records: the sixth write drops the oldest, so
                                ' undo reaches back five writes.
                                mHistory.Add(objHist)
                                SyncLock mHistory
                                    If mHistory.Count > 5 Then
                                        mHistory.RemoveAt(0)
                                    End If
                                End SyncLock
                                eStage = 10
                            End If
                        Catch ex As Exception
                            WriteErr("exception mduExcel.SetCell 2: {0}, {1}", ex.Message, eStage)
                            ' Both HResults are answered with cER_EXCEL_BUSY, and any other
                            ' failure gets the general message. Returning here still runs Finally,
                            ' which releases the references.
                            If ex.HResult = cEXCEL_COM_EXCEPTION Then
                                voiceGuide = cER_EXCEL_BUSY
                            ElseIf ex.HResult = cMENU_OPERATION Then
                                voiceGuide = cER_EXCEL_BUSY
                            Else
                                voiceGuide = cER_EXCEL_CTRL
                            End If
                            Return False
                        End Try
                        eStage = 11
                        ' With the guidePos setting, the guide gains headers for the written cell:
                        ' the guide row's value in that cell's column (or the column letters when
                        ' that cell is empty), then the guide column's value in its row (or the
                        ' row number). E.g. guide row 1 and guide column A with C5 active read C1
                        ' and A5, giving "C,5" when both are empty. An unset guide row or column
                        ' adds nothing.
                        If bMoveGuide Then
                            objSheet = objXls.ActiveSheet
                            Dim rowId As Object = objRng.Row
                            Dim colId As Object = objRng.Column
                            MRComObject(objRng)
                            eStage = 12
                            Dim nGuideRow As Integer = GuideRowChk()
                            If nGuideRow > 0 Then
                                objRng = objSheet.Cells(nGuideRow, colId)
                                If voiceGuide <> "" Then
                                    voiceGuide &= ","
                                End If
                                If Not String.IsNullOrEmpty(objRng.Value) Then
                                    voiceGuide &= objRng.Value.ToString
                                Else
                                    voiceGuide &= ColumnNoToStr(colId)
                                End If
                            End If
                            MRComObject(objRng)
                            eStage = 13
                            Dim nGuideCol As Integer = GuideColumnInt()
                            If nGuideCol > 0 Then
                                objRng = objSheet.Cells(rowId, nGuideCol)
                                If voiceGuide <> "" Then
                                    voiceGuide &= ","
                                End If
                                If Not String.IsNullOrEmpty(objRng.Value) Then
                                    voiceGuide &= objRng.Value.ToString
                                Else
                                    voiceGuide &= rowId.ToString
                                End If
                            End If
                        End If
                    Else
                        WriteErr("error mduExcel.SetCell 3: objRange is Nothing {0}", eStage)
                        voiceGuide = cER_CELL_NOTSELECT
                    End If
                End If
            End If
        Catch ex As Exception
            ' Failures outside the inner Try land here: the retry-later HResult becomes
            ' cER_EXCEL_BUSY, and anything else becomes cER_EXCEL_CTRL.
            WriteErr("exception mduExcel.SetCell 4: {0}, {1}", ex.Message, eStage)
            If ex.HResult = cRPC_E_SERVERCALL_RETRYLATER Then
                voiceGuide = cER_EXCEL_BUSY
            Else
                voiceGuide = cER_EXCEL_CTRL
            End If
            bRet = False
        Finally
            ' MRComObject sets each variable to Nothing, so references already released above are
            ' skipped here rather than released twice.
            MRComObject(objRng)
            MRComObject(objSheet)
            MRComObject(objWbk)
            MRComObject(objXls)
        End Try
        Return bRet
    End Function
    ''' <summary>
    ''' Only the newest record is compared with the current workbook, sheet and save time; an empty
    ''' history has nothing to clear. The comparison and the clear happen under one lock.
    ''' </summary>
    Private Sub ClearHistIfSheetChanged(path As String, sheet As String, dLastSaveTime As DateTime)
        Dim bClr As Boolean = False
        SyncLock mHistory
            If mHistory.Count > 0 Then
                bClr = mHistory(mHistory.Count - 1).SheetChanged(path, sheet, dLastSaveTime)
            End If
            If bClr Then
                mHistory.Clear()
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Classifies a local number format string. The exact strings "G/標準" and "@" are checked first,
    ''' then date and time tokens, then a trailing "0%", then numeric patterns, which count as
    ''' currency when they also contain "\" or "$". Anything else is Gen. E.g. "m/d" is DateTm,
    ''' "0.00%" is PerCent, "#,##0" is Num and "\#,##0" is Cur, while a bare "0" matches no numeric
    ''' pattern and stays Gen.
    ''' </summary>
    Private Function GetVarType(nFormat As String) As eVAR_TYPE
        Dim eStep As Integer = 0
        Try
            If nFormat = "G/標準" Then
                Return eVAR_TYPE.Gen
            ElseIf nFormat = "@" Then
                Return eVAR_TYPE.Str
            End If

            ' Some tokens must not stand at position 0 (IndexOf > 0) while others may (>= 0), so
            ' e.g. a format beginning with "年" is not taken as a date by that token.
            If nFormat.IndexOf("yyyy") >= 0 OrElse
                nFormat.IndexOf("/m") > 0 OrElse
                nFormat.IndexOf("m/") >= 0 OrElse
                nFormat.IndexOf("/d") >= 0 OrElse
                nFormat.IndexOf("年") > 0 OrElse
                nFormat.IndexOf("月") > 0 OrElse
                nFormat.IndexOf("[$-F800]") >= 0 OrElse
                nFormat.IndexOf("[$-F400]") >= 0 OrElse
                nFormat.IndexOf("h:mm") >= 0 OrElse
                nFormat.IndexOf("mm:ss") >= 0 OrElse
                nFormat.IndexOf("時") > 0 OrElse
                nFormat.IndexOf("分") >= 0 OrElse
                nFormat.IndexOf("秒") >= 0 Then
                Return eVAR_TYPE.DateTm
            End If

            '２．指定された書式を元に適した入力に変換後
            eStep = 1
            '２＿１．書式が文字列以外の場合は、値としてＯｋ
            '        例：%表示の場合、0%で後ろに%が付く
            If nFormat.Length >= 2 AndAlso nFormat.Substring(nFormat.Length - 2) = "0%" Then
                Return eVAR_TYPE.PerCent
            End If

            eStep = 2
            ' Formats that carry a locale tag "[$-" or the text section ";@" skip the numeric
            ' tests and end as Gen, unless a date token matched above.
            If nFormat.IndexOf("[$-") < 0 AndAlso nFormat.IndexOf(";@") < 0 Then
                eStep = 3
                If nFormat.IndexOf("0_") >= 0 OrElse
                    nFormat.IndexOf("0.0") >= 0 OrElse
                    nFormat.IndexOf("#0") > 0 OrElse
                    (nFormat.IndexOf("0") >= 0 AndAlso nFormat.IndexOf(";") > 0) Then
                    If nFormat.IndexOf("\") >= 0 OrElse
                        nFormat.IndexOf("$") >= 0 Then
                        Return eVAR_TYPE.Cur
                    End If

                    Return eVAR_TYPE.Num
                End If
            End If

        Catch ex As Exception
            WriteErr("exception mduExcel.GetVarType : {0}, {1}", ex.Message, eStep)
        End Try
        Return eVAR_TYPE.Gen
    End Function
    ''' <summary>
    ''' In number mode the text becomes a digit string through ConvertToNumStr, whose empty result
    ''' signals failure; e.g. "abc" cannot be parsed and produces the "数値として聞き取れません" guide.
    ''' Otherwise letters and spacing follow the LowerCase and RemoveSpace flags. The undo phrase
    ''' passes through unchanged.
    ''' </summary>
    Private Function NormalizeStr(modeFlags As eMODE_FLAG, val As String,
                                  ByRef voiceGuide As String) As String
        Dim bNumOnly As Boolean = CBool(modeFlags And eMODE_FLAG.NumberOnly)
        Dim bLowerCase As Boolean = CBool(modeFlags And eMODE_FLAG.LowerCase)
        Dim bRmSpace As Boolean = CBool(modeFlags And eMODE_FLAG.RemoveSpace)
        ' クリア（空の値）は変換せずに空のまま書く
        If val <> cCMD_UNDO AndAlso val <> "" Then
            If bNumOnly Then
                val = ConvertToNumStr(val)
                If val = "" Then
                    voiceGuide = "数値として聞き取れません"
                End If
            Else
                val = ConvertToAlphaStr(val, bLowerCase, bRmSpace)
            End If
        End If
        Return val
    End Function

    ''' <summary>
    ''' Converts the text to suit the cell's format category. Text and general formats get the
    ''' letter conversion. Number, currency and percent formats get ConvertToNumStr plus a
    ''' Decimal.TryParse check. Date formats must pass Date.TryParse under the current culture and
    ''' are rewritten as "yyyy/MM/dd HH:mm:ss". A refused number keeps its converted text but sets
    ''' voiceGuide, which stops SetCell from writing it; a refused date returns "".
    ''' </summary>
    Private Function FormatValue(modeFlags As eMODE_FLAG, eTyp As eVAR_TYPE, val As String,
                                ByRef voiceGuide As String) As String
        Dim bLowerCase As Boolean = CBool(modeFlags And eMODE_FLAG.LowerCase)
        Dim bRmSpace As Boolean = CBool(modeFlags And eMODE_FLAG.RemoveSpace)
        Dim numVal As Decimal = 0
        Dim dtVal As Date = Date.MaxValue

        ' クリア（空の値）はどの書式でも空のまま書く
        If val = "" Then
            Return val
        End If
        Select Case eTyp
            Case eVAR_TYPE.Gen, eVAR_TYPE.Str
                val = ConvertToAlphaStr(val, bLowerCase, bRmSpace)
                FormatValue = val
            Case eVAR_TYPE.Cur, eVAR_TYPE.Num, eVAR_TYPE.PerCent
                val = ConvertToNumStr(val)
                If Decimal.TryParse(val, numVal) = False Then
                    voiceGuide = "数値として聞き取れません"
                End If
                FormatValue = val
            Case eVAR_TYPE.DateTm
                If Date.TryParse(val, dtVal) Then
                    FormatValue = dtVal.ToString("yyyy/MM/dd HH:mm:ss")
                Else
                    voiceGuide = "日付時刻として聞き取れません"
                    FormatValue = ""
                End If
            Case Else
                FormatValue = val
        End Select
    End Function
    ''' <summary>
    ''' Releases a COM wrapper and leaves the caller's variable set to Nothing, so calling it twice
    ''' on one variable is harmless. With bForce the reference count goes straight to zero.
    ''' Otherwise it releases once, and once more if references remain: a count of 2 goes to 1 and
    ''' then 0, while a count of 3 stops at 1 and is logged. Non-COM objects are not released, and
    ''' exceptions are only logged.
    ''' </summary>
    Public Sub MRComObject(Of T As Class)(ByRef objCom As T, Optional bForce As Boolean = False) 'COM変数を解放するコードは必ず毎回行う
        If objCom Is Nothing Then
            'Do nothing
        Else
            Try
                If Runtime.InteropServices.Marshal.IsComObject(objCom) = True Then
                    Dim iRet As Integer
                    If bForce Then
                        iRet = Runtime.InteropServices.Marshal.FinalReleaseComObject(objCom)
                    Else
                        iRet = Runtime.InteropServices.Marshal.ReleaseComObject(objCom)
                        If iRet > 0 Then
                            iRet = Runtime.InteropServices.Marshal.ReleaseComObject(objCom)
                        End If
                    End If
                    If iRet <> 0 Then
                        WriteErr("error mduExcel.MRComObject:ref count={0}", CStr(iRet))
                    End If
                End If
            Catch ex As Exception
                WriteErr("exception mduExcel.MRComObject: {0}", ex.Message)

            Finally

                objCom = Nothing

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Matches the text against the position setting, used as a regular-expression template:
    ''' "(column)" becomes a named group that takes any characters, and "(row)" becomes a group of 1
    ''' to 4 digits. A placeholder counts only when it is not at the very start of the template.
    ''' Returns None when the template has no placeholder, or when nothing matched or a counted
    ''' group is empty. Otherwise it always returns Position, with sPos "column,row", or "" when the
    ''' row is not an integer or the column is not letters only.
    ''' </summary>
    Public Function CheckXlsAddrStr(value As String, ByRef sPos As String) As eMOVE_DIR
        Dim bColumn As Boolean = False
        Dim bRow As Boolean = False
        If My.Settings.position.IndexOf("(column)") > 0 Then bColumn = True
        If My.Settings.position.IndexOf("(row)") > 0 Then bRow = True
        Dim val As String = My.Settings.position.Replace("(column)", "(?<column>.*)").Replace("(row)", "(?<row>[0-9]{1,4})")

        ' Fixed phrases are rewritten into "座標" or into a letter followed by "列" before matching;
        ' only the text is rewritten, not the template.
        value = value.Replace(" ", "").Replace("+", "").Replace("THESHOW", "座標").Replace("YAHOO", "座標")
        value = value.Replace("優劣", "U列").Replace("いいです", "E列")
        value = value.Replace("猛烈", "O列").Replace("モーレツ", "O列")
        ' Only the first match is used, and the pattern is unanchored, so it may start anywhere in
        ' the text. E.g. with the template "座標(column)列(row)行", the text "座標 b 列 12 行" becomes
        ' "座標b列12行", which gives column "b" and row "12" and later sPos "B,12".
        Dim ms As MatchCollection = Regex.Matches(value, val, RegexOptions.IgnoreCase)
        Dim col As String = ""
        Dim row As String = ""
        For Each m As Match In ms
            col = m.Groups("column").Value
            row = m.Groups("row").Value
            Exit For
        Next
        If bColumn = False And bRow = False Then
            Return eMOVE_DIR.None
        ElseIf (bColumn = True And col = "") Or (bRow = True And row = "") Then
            Return eMOVE_DIR.None
        End If
        ' The column text passes through the symbol and upper-case conversion, and then fixed
        ' substitutions map kana, kanji and "9" to letters. "4" becomes "O" only when the text
        ' contains "4列" after its first character. A leading "K" in a column of two or more
        ' characters becomes "A", e.g. "KB" gives "AB".
        col = ConvertToAlphaStr(col, False, False)
        col = col.Replace("9", "Q").Replace("系", "K").Replace("横", "O").Replace("で", "D").Replace("デー", "D")
        col = col.Replace("アイ", "I").Replace("愛", "I").Replace("内", "I").Replace("配", "Y").Replace("法", "O")
        col = col.Replace("NEW", "U")
        If value.IndexOf("4列") > 0 Then col = col.Replace("4", "O")
        If col <> "" AndAlso col.Length >= 2 AndAlso col(0) = "K" Then
            col = "A" & col.Substring(1)
        End If
        Dim rowInt As Integer = 0
        If bRow AndAlso Integer.TryParse(row, rowInt) = False Then
            sPos = ""
            Return eMOVE_DIR.Position
        End If
        If bColumn AndAlso Regex.IsMatch(col, "^[a-zA-Z]+$") = False Then
            sPos = ""
            Return eMOVE_DIR.Position
        End If
        ' With only one placeholder in the template the other part is empty, giving "B," or ",12",
        ' which OperateExcel words as a column-only or a row-only move.
        sPos = col & "," & row
        Return eMOVE_DIR.Position
    End Function
    ''' <summary>
    ''' Turns spelled-out Japanese numbers into a decimal string. Spaced special forms are fixed
    ''' before spaces are removed, kanji, kana and homophones become ASCII digits, and several words
    ''' become ".". When the text has at least two characters, a leading "+" is dropped and a
    ''' leading "-" is kept as the sign. The part from the first "." on is the fraction. The rest is
    ''' split at 億 into groups weighted by 10^8, each read by GetLtOku. E.g. "3億2千万5" gives 3×10^8 +
    ''' 2000×10^4 + 5 = "320000005", and "1点5" gives "1.5".
    ''' </summary>
    Public Function ConvertToNumStr(sText As String) As String
        Dim maru As Decimal = 0
        Dim sDot As String = ""
        Dim oku As Decimal = 0
        Dim sSign As String = ""
        Try

#Region "special case"
            sText = sText.Replace("q 10 ", "9.")
            sText = sText.Replace("Q 10 ", "9.")
            sText = sText.Replace("go 10 ", "5.")
            sText = sText.Replace("GO 10 ", "5.")
            sText = sText.Replace(" ", "")
            If sText.IndexOf("数字の") >= 0 Then
                sText = sText.Replace("数字の", "")
                sText = sText.Replace("数字の ", "")
            End If
            If sText.IndexOf("八幡") >= 0 Then
                sText = sText.Replace("八幡", "8万")
            End If
            sText = sText.Replace("奥", "億")
            sText = sText.Replace("プラス", "+")
            sText = sText.Replace("ポイント", ".")
            sText = sText.Replace("マイナス", "-")
#End Region
            sText = Regex.Replace(sText, "[零〇]", "0")
            sText = Regex.Replace(sText, "[一壱]", "1")
            sText = sText.Replace("位置", "1")
            sText = Regex.Replace(sText, "[二弐に人]", "2")
            sText = Regex.Replace(sText, "[三参]", "3")
            sText = Regex.Replace(sText, "さん", "3")
            sText = Regex.Replace(sText, "四", "4")
            sText = Regex.Replace(sText, "ヨン", "4")
            sText = Regex.Replace(sText, "[五伍郷号轟合]", "5")
            sText = Regex.Replace(sText, "[六録麓]", "6")
            sText = Regex.Replace(sText, "ロク", "6")
            sText = Regex.Replace(sText, "[七質]", "7")
            sText = Regex.Replace(sText, "[八鉢]", "8")
            sText = Regex.Replace(sText, "ハチ", "8")
            sText = Regex.Replace(sText, "[九級救急Qq]", "9")
            sText = Regex.Replace(sText, "[点店分と天年]", ".")
            sText = sText.Replace("ドット", ".")
            If sText.Length >= 2 Then
                If sText.Substring(0, 1) = "+" Then
                    sText = sText.Substring(1)
                End If
                If sText.Substring(0, 1) = "-" Then
                    sText = sText.Substring(1)
                    sSign = "-"
                End If
            End If

            ' A second "." makes the Decimal.Parse below throw, e.g. for "1.2.3", and the method
            ' then returns "".
            If sText.IndexOf(".") > 0 Then
                sDot = sText.Substring(sText.IndexOf("."))
                maru = Decimal.Parse("0" & sDot)
                sText = sText.Substring(0, sText.IndexOf("."))
            End If
            Dim sOkuList() As String = sText.Split("億"c)
            For Each sOku As String In sOkuList
                oku = oku * 100000000
                If sOku <> "" Then
                    oku += GetLtOku(sOku)
                End If
            Next
        Catch ex As Exception
            WriteErr("exception mduExcel.ConvertToNumStr: {0}, {1}, {2}", ex.Message, ex.HResult, sText)
            Return ""

        End Try
        Return sSign & (oku + maru).ToString
    End Function
    ''' <summary>
    ''' Reads one 億 group by splitting it at 万 and folding the parts as running value × 10000 plus
    ''' the next part: "12万3" gives 12×10000 + 3 = 120003. An empty part adds nothing, so a bare "万"
    ''' gives 0 while "1万" gives 10000.
    ''' </summary>
    Private Function GetLtOku(sLtOku As String) As Decimal
        Dim sManList() As String = sLtOku.Split("万"c)
        Dim man As Decimal = 0
        For Each sMan As String In sManList
            man = man * 10000
            If sMan <> "" Then
                man += GetLtMan(sMan)
            End If
        Next
        Return man
    End Function
    ''' <summary>
    ''' Reads a group below 10000 by looking for 千, 百 and 十 in that order. The digits before a unit
    ''' get that unit's zeros appended, and a unit at the start counts as 1. E.g. "3百5十2" gives 300
    ''' + 50 + 2 = 352, and "十5" gives 10 + 5 = 15. Plain digits such as "352" go straight to
    ''' Decimal.Parse. Units out of order, as in "5十3百", leave "5十3" for Decimal.Parse, which
    ''' throws, so ConvertToNumStr returns "".
    ''' </summary>
    Private Function GetLtMan(sLtMan As String) As Decimal
        Dim convTbl() As convItem = {New convItem With {.unit = "千", .numStr = "000"},
                                     New convItem With {.unit = "百", .numStr = "00"},
                                     New convItem With {.unit = "十", .numStr = "0"}}
        Dim ltMan As Decimal = 0
        Dim val As Decimal = 0
        For Each r As convItem In convTbl
            Dim pos As Integer = sLtMan.IndexOf(r.unit)
            If pos >= 0 Then
                If pos = 0 Then
                    'When 十 is used in top position of 100
                    sLtMan = "1" & sLtMan
                    pos = 1
                End If
                val = Decimal.Parse(sLtMan.Substring(0, pos) & r.numStr)
                ltMan += val
                sLtMan = sLtMan.Substring(pos + 1)
            End If
        Next
        ' Nothing after the last unit counts as zero: "3百" gives 300.
        val = If(sLtMan = "", 0D, Decimal.Parse(sLtMan))
        Return ltMan + val
    End Function

    ''' <summary>
    ''' Turns symbol names and letters into written text in fixed steps: symbol names become
    ''' characters, ASCII letters are upper-cased, repeated brackets are paired, configured code
    ''' prefixes are removed, letters take the requested case, and spaces between ASCII characters
    ''' are optionally dropped. Any exception returns "".
    ''' </summary>
    Public Function ConvertToAlphaStr(text As String,
                bLowerCase As Boolean, bRemoveSpace As Boolean) As String
        Dim strBefore As String = text
        Dim strAfter As String = ""
        Dim eStep As Integer = 0

        Try
            '記号を先に変換（全角/半角スペース含む）
            For Each dic As KeyValuePair(Of String, String) In mSymbolDatas
                strBefore = strBefore.Replace(dic.Key, dic.Value)
            Next

            '注意！！！　ここで大文字にしているので、
            '単語の登録が日本語以外の場合、下記の処理に注意が必要
            strBefore = ToUpper(strBefore)

            eStep = 1
            'いらんスペースが左右に入ることを避けるため、大カッコの付近はスペースのノイズ除去
            Dim bf As New Text.StringBuilder(strBefore)
            ' Each call starts with every bracket closed. Within one call the first, third and
            ' later odd brackets of a kind stay opening and the even ones become closing, e.g.
            ' "[A[" becomes "[A]".
            For i As Integer = 0 To mKakkoState.Length - 1
                mKakkoState(i) = False
            Next
            For i As Integer = 0 To bf.Length - 1
                Select Case bf(i)
                    Case "("c
                        If mKakkoState(eKAKKO_TYPE.Maru) Then bf(i) = ")"c
                        mKakkoState(eKAKKO_TYPE.Maru) = Not mKakkoState(eKAKKO_TYPE.Maru)
                    Case "{"c
                        If mKakkoState(eKAKKO_TYPE.Nami) Then bf(i) = "}"c
                        mKakkoState(eKAKKO_TYPE.Nami) = Not mKakkoState(eKAKKO_TYPE.Nami)
                    Case "["c
                        If mKakkoState(eKAKKO_TYPE.Kaku) Then bf(i) = "]"c
                        mKakkoState(eKAKKO_TYPE.Kaku) = Not mKakkoState(eKAKKO_TYPE.Kaku)
                End Select
            Next

            eStep = 2
            'ruleの先頭マーカーを消す（PrefixMarkの置換）
            Dim prfx2 As String
            ' Each prefix is upper-cased like the text. A prefix ending in "=" is normalised to
            ' end in " =" and is removed both in that form and without spaces, e.g. "id=" removes
            ' "ID =" and "ID=". StringBuilder.Replace removes every occurrence, not only a leading
            ' one.
            For Each prfx As String In mCodePrefix
                prfx = ToUpper(prfx)
                prfx2 = ""
                If prfx.Length >= 2 AndAlso prfx(prfx.Length - 1) = "="c Then
                    If prfx(prfx.Length - 2) <> " "c Then
                        prfx = prfx.Substring(0, prfx.Length - 1) & " ="
                    End If
                    prfx2 = prfx.Replace(" ", "")
                End If
                bf.Replace(prfx, "")
                If prfx2 <> "" Then bf.Replace(prfx2, "")
            Next
            strBefore = bf.ToString

            eStep = 3
            Dim iLen As Integer = strBefore.Length
            Dim idx As Integer = 0
            While idx < iLen
                ' After ToUpper every ASCII letter lies in A–Z, so this pass gives them all one
                ' case: lower when bLowerCase is set, upper otherwise. Other characters are copied
                ' unchanged.
                Dim ch As Integer = AscW(strBefore(idx))
                'アルファベットの大文字だけ抽出
                If &H41 <= ch AndAlso ch <= &H5A Then
                    If bLowerCase Then
                        strAfter += (strBefore(idx) & "").ToLower
                    Else
                        strAfter += (strBefore(idx) & "").ToUpper
                    End If
                Else
                    strAfter += strBefore(idx)
                End If
                idx += 1
            End While

            eStep = 4
            ' Two spaces are appended so that the look-ahead at idx+1 and idx+2 stays in range,
            ' and Trim removes what is left of them. A space is skipped when the character before
            ' it is printable ASCII other than a space and the character after it is ASCII from
            ' space to tilde. So "A B" becomes "AB", "A  B" keeps one space, and a space next to a
            ' Japanese character stays.
            If bRemoveSpace Then
                strAfter += "  "
                iLen = strAfter.Length
                idx = 0
                Dim bf2 As New Text.StringBuilder
                Do While idx < iLen - 2
                    Dim ch As Integer = AscW(strAfter(idx))
                    Dim chNext As Char = strAfter(idx + 1)
                    Dim chAfter As Integer = AscW(strAfter(idx + 2))
                    bf2.Append(strAfter(idx) & "")
                    If chNext = " "c AndAlso &H21 <= ch AndAlso ch <= &H7E AndAlso
                           &H20 <= chAfter AndAlso chAfter <= &H7E Then
                        idx += 1
                    End If
                    idx += 1
                Loop
                strAfter = bf2.ToString.Trim
            End If

        Catch ex As Exception
            WriteErr("exception mduExcel.ConvertToAlphaStr: {0}, {1}", ex.Message, eStep)
            Return ""
        End Try
        Return strAfter
    End Function
    ''' <summary>
    ''' Returns False when there is no Excel main window. Otherwise it sends the window a deactivate
    ''' message and then an activate message, with short pauses, and returns True. It does not check
    ''' whether Excel then answers, so callers still handle a retried GetObject that fails.
    ''' </summary>
    Public Function DetectExcel() As Boolean
        Dim lXlHwnd As Long = CLng(FindWindow("XLMAIN", Nothing))
        If lXlHwnd = 0 Then
            Return False
        End If

        'Sometimes Excel Window does not response soon after this application is started. 
        'These codes are required to mii excel window.
        SendMessage(lXlHwnd, cWM_ACTIVATEAPP, 0L, 0) 'Make excel inactive
        Thread.Sleep(30)
        SendMessage(lXlHwnd, cWM_ACTIVATEAPP, -1L, 0) 'Make excel active
        Thread.Sleep(10)
        Return True
    End Function

    ''' <summary>
    ''' Returns cER_NOT_FIND_EXCEL when the Excel main window is missing, cER_XL_MINIMIZED when it
    ''' is minimised, and an empty string otherwise.
    ''' </summary>
    Public Function XlWindowStatus() As String

        'return very specific error message, not general message
        Dim lXlHwnd As Long = CLng(FindWindow("XLMAIN", Nothing))
        If lXlHwnd = 0 Then
            Return cER_NOT_FIND_EXCEL
        End If
        If IsIconic(lXlHwnd) Then
            Return cER_XL_MINIMIZED
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Draws a check mark or an oval over the active cell, or only removes one. Marks are named
    ''' "row,column:shape" after the active cell, and every shape whose name has that "row,column:…"
    ''' form for this cell is deleted first. Repeating a command therefore replaces the mark, and
    ''' the clear-shape phrase leaves the cell bare. Protected sheets are refused, marks are not
    ''' recorded in the undo history, and the guide gets the same header text as SetCell.
    ''' </summary>
    Public Function SetShape(val As String, ByRef voiceGuide As String) As Boolean
        Dim objXls As Object = Nothing
        Dim objWbk As Object = Nothing
        Dim objRng As Object = Nothing
        Dim objShapes As Object = Nothing
        Dim objPolyL As Object = Nothing
        Dim objLine As Object = Nothing
        Dim objSheet As Object = Nothing
        Dim bRet As Boolean = False
        Dim ePhase As Integer = 0
        Dim dLastSaveTime As DateTime
        'チェックマークを"チェックマーク,"のように変換してから渡してください
        voiceGuide = ""
        ' A spoken "カンマ" right after the command word becomes a comma, which CalcShapePosSize
        ' reads as a request to divide the height instead of the width.
        If val.IndexOf(cCMD_CHECKMARK) = 0 Then
            val = val.Replace("チェックマークカンマ", "チェックマーク,")
        ElseIf val.IndexOf(cCMD_CIRCLEMARK) = 0 Then
            val = val.Replace("丸いマークカンマ", "丸いマーク,")
        End If

        Try
            ePhase = 1
            Try
                objXls = GetObject(, "Excel.Application") 'すでに起動済みのインスタンスの取得
            Catch ex As Exception
            End Try
            If objXls Is Nothing Then
                If Not DetectExcel() Then
                    voiceGuide = cER_NOT_FIND_EXCEL
                    Return False
                End If

                Try
                    objXls = GetObject(, "Excel.Application") 'すでに起動済みのインスタンスの取得
                Catch ex As Exception
                    WriteErr("exception mduExcel.SetCell 1: {0}", ex.Message)
                    voiceGuide = cER_EXCEL_CTRL
                End Try
            End If
            ePhase = 2
            If objXls IsNot Nothing Then
                objSheet = objXls.ActiveSheet
                objWbk = objXls.ActiveWorkbook
                Try
                    dLastSaveTime = objWbk.BuiltinDocumentProperties("Last save time").Value
                Catch ex As Exception
                End Try
                ClearHistIfSheetChanged(objWbk.FullName, objSheet.Name, dLastSaveTime)
                If objSheet.ProtectContents Then
                    voiceGuide = "保護されたシートには図形を挿入できません"
                    Return False
                End If
                ePhase = 3
                objRng = objXls.ActiveCell

                Dim bOK As Boolean = True
                If gOtameshiMode Then
                    If objRng IsNot Nothing AndAlso (objRng.Row > 8 Or objRng.Column > 8) Then
                        bOK = False
                        voiceGuide = "入力できるセルは A1からH8 の範囲内です"
                    End If
                    Dim pos As Integer = CStr(objWbk.Name).IndexOf("お試し")
                End If
                ePhase = 4
                If bOK Then
                    'チェックマーク、丸いマークの書き込み準備
                    If objRng IsNot Nothing Then
                        Dim bMoveGuide As Boolean = My.Settings.guidePos
                        'objRngの左上のセルが選択されているので実行できる
                        Dim objCell As Object = objRng.MergeArea
                        Dim iRowNo As Integer = objRng.Row  'Detection start pos of pre check/circle
                        Dim iColNo As Integer = objRng.Column
                        Dim left As Single = objRng.Left
                        Dim top As Single = objRng.Top
                        Dim width As Single = objRng.Width
                        Dim height As Single = objRng.Height
                        Dim cellWidth As Single = objCell.Width
                        Dim cellHeight As Single = objCell.Height
                        MRComObject(objCell)
                        ePhase = 5
                        objShapes = objSheet.Shapes

                        Dim name As String = CInt(objRng.Row).ToString + "," + CInt(objRng.Column).ToString + ":shape"
                        '既存の図形を削除
                        For Each objShape In objShapes
                            Dim adr As String() = CStr(objShape.Name).Split(":"c)
                            If adr.Length = 2 Then
                                Dim iRow_iCol As String() = adr(0).Split(","c)
                                If iRow_iCol.Length = 2 Then
                                    If iRow_iCol(0) = iRowNo.ToString AndAlso iRow_iCol(1) = iColNo.ToString Then
                                        objShape.Delete()
                                    End If
                                End If
                            End If
                            MRComObject(objShape)
                        Next
                        ePhase = 6
                        '選択した場所に図形を追加
                        If val.IndexOf(cCMD_CHECKMARK) = 0 Then
                            ' Three points of an open polyline placed inside the square from
                            ' CalcShapePosSize.
                            Dim check(,) As Single = CreateCheckShapeArray(val, width, height, left, top, cellWidth, cellHeight)
                            objPolyL = objShapes.AddPolyline(check)
                            objLine = objPolyL.Line
                            objLine.Weight = 1.5                                           'Thick
                            objLine.BeginArrowheadStyle = Microsoft.Office.Core.MsoArrowheadStyle.msoArrowheadNone 'Line begin(see arrow mark)
                            objLine.EndArrowheadStyle = Microsoft.Office.Core.MsoArrowheadStyle.msoArrowheadNone 'Line end(clear default Arrow mark)
                            objLine.ForeColor.RGB = RGB(0, 0, 0)    'Color
                            objPolyL.Name = name
                            MRComObject(objLine)
                            MRComObject(objPolyL)
                        ElseIf val.IndexOf(cCMD_CIRCLEMARK) = 0 Then
                            Dim Oval As RectangleF = CreateOvalShapeArray(val, width, height, left, top, cellWidth, cellHeight)
                            objPolyL = objShapes.AddShape(9, Oval.Left, Oval.Top, Oval.Width, Oval.Height)
                            objPolyL.Name = name
                            objLine = objPolyL.Line
                            objLine.Weight = 1.1    'Line thickness
                            objLine.ForeColor.RGB = RGB(0, 0, 0) 'Line color
                            Dim objFill = objPolyL.Fill
                            objFill.Visible = False              'Fill transparent
                            MRComObject(objLine)
                            MRComObject(objFill)
                            MRComObject(objPolyL)
                        End If
                        ePhase = 7
                        bRet = True
                        If bMoveGuide Then
                            ' The same header text as in SetCell, for the cell the mark was drawn
                            ' on.
                            Dim rowId As Object = objRng.Row
                            Dim colId As Object = objRng.Column
                            MRComObject(objRng)
                            Dim nGuideRow As Integer = GuideRowChk()
                            If nGuideRow > 0 Then
                                objRng = objSheet.Cells(nGuideRow, colId)
                                If voiceGuide <> "" Then
                                    voiceGuide &= ","
                                End If
                                If Not String.IsNullOrEmpty(objRng.Value) Then
                                    voiceGuide &= objRng.Value.ToString
                                Else
                                    voiceGuide &= ColumnNoToStr(colId)
                                End If
                            End If
                            MRComObject(objRng)
                            Dim nGuideCol As Integer = GuideColumnInt()
                            If nGuideCol > 0 Then
                                objRng = objSheet.Cells(rowId, nGuideCol)
                                If voiceGuide <> "" Then
                                    voiceGuide &= ","
                                End If
                                If Not String.IsNullOrEmpty(objRng.Value) Then
                                    voiceGuide &= objRng.Value.ToString
                                Else
                                    voiceGuide &= rowId.ToString
                                End If
                            End If
                        End If

                    Else
                        WriteErr("error mduExcel.SetCell 1: objRange is Nothing", "")
                        voiceGuide = cER_CELL_NOTSELECT
                    End If
                End If
            End If
        Catch ex As Exception
            WriteErr("exception mduExcel.SetCell: {0}, {1}", ex.Message, ePhase)
            If ex.HResult = cRPC_E_SERVERCALL_RETRYLATER Then
                voiceGuide = cER_EXCEL_BUSY
            Else
                voiceGuide = cER_EXCEL_CTRL
            End If
            bRet = False
        Finally
            MRComObject(objShapes)
            MRComObject(objRng)
            MRComObject(objSheet)
            MRComObject(objWbk)
            MRComObject(objXls)
        End Try
        Return bRet
    End Function
    ''' <summary>
    ''' Returns a square whose side is 80% of the shorter side of the given range, centred in it. A
    ''' suffix "i/n" (spaces ignored) divides the range into n equal slices across its width, or
    ''' across its height when the suffix starts with a comma and is at least four characters, and
    ''' centres the square in slice i. An n below 2 keeps the plain centre. E.g. with width 100 and
    ''' "2/4", the centre is left + (−1/8 + 2/4) × 100 = left + 37.5, the middle of the second
    ''' quarter.
    ''' </summary>
    Private Function CalcShapePosSize(position As String, cellLeft As Single, cellTop As Single, cellWidth As Single, cellHeight As Single, rngWidth As Single, rngHeight As Single) As RectangleF
        Dim shapeSz As Single = rngWidth
        If shapeSz > rngHeight Then
            shapeSz = rngHeight
        End If
        shapeSz = shapeSz * 0.8
        Dim shapeCenter As New PointF(cellLeft + rngWidth / 2, cellTop + rngHeight / 2)

        position = position.Replace(" ", "")
        Dim isWidth As Boolean = False
        If position.Length >= 4 AndAlso position(0) = "," Then
            position = position.Substring(1)
            isWidth = True
        End If

        Dim rtn As New RectangleF(shapeCenter.X - shapeSz / 2, shapeCenter.Y - shapeSz / 2, shapeSz, shapeSz)

        Dim iPos As Integer = 1
        Dim total As Integer = 1
        Dim arry() As String = position.Split("/"c)
        If arry.Length = 2 Then
            Integer.TryParse(arry(0), iPos)
            Integer.TryParse(arry(1), total)
            If total < 2 Then
                Return rtn
            End If
            Dim rngMove As Single = -1.0F / (total * 2.0F)
            If isWidth = False Then
                shapeCenter.X = cellLeft + (rngMove + CSng(iPos) / CSng(total)) * rngWidth
            Else
                shapeCenter.Y = cellTop + (rngMove + CSng(iPos) / CSng(total)) * rngHeight
            End If
            rtn = New RectangleF(shapeCenter.X - shapeSz / 2, shapeCenter.Y - shapeSz / 2, shapeSz, shapeSz)
        End If
        Return rtn
    End Function
    ''' <summary>
    ''' Removes the command word so only the slot suffix remains. Then returns the three (x, y)
    ''' points of the check: from 15% across and 30% down, down to the bottom middle, then up to the
    ''' top-right corner of the square.
    ''' </summary>
    Private Function CreateCheckShapeArray(position As String, cellWidth As Single, cellHeight As Single, cellLeft As Single, cellTop As Single, rngWidth As Single, rngHeight As Single) As Single(,)
        position = position.Replace(cCMD_CHECKMARK, "")
        Dim rtn As RectangleF = CalcShapePosSize(position, cellLeft, cellTop, cellWidth, cellHeight, rngWidth, rngHeight)
        'チェックマークをセルの左上に表示
        Return New Single(2, 1) {
        {rtn.Left + rtn.Width * 0.15, rtn.Top + rtn.Height * 0.3},
        {rtn.Left + rtn.Width * 0.5, rtn.Top + rtn.Height * 1.0},
        {rtn.Left + rtn.Width * 1.0, rtn.Top + rtn.Height * 0.0}}
    End Function
    ''' <summary>
    ''' Widens the square by the range's width-to-height ratio, clamped to 1..4 and applied only
    ''' when the cellHeight argument is above 0.5, keeping the horizontal centre. It then trims the
    ''' height to 90% and shifts it down 5%, so the vertical centre stays put. E.g. a 120×20 range
    ''' gives a 16-wide square; the ratio 6 is clamped to 4, so the width becomes 64 and moves 24
    ''' left, and the height becomes 14.4 and moves 0.8 down.
    ''' </summary>
    Private Function CreateOvalShapeArray(position As String, cellWidth As Single, cellHeight As Single, cellLeft As Single, cellTop As Single, rngWidth As Single, rngHeight As Single) As RectangleF
        position = position.Replace(cCMD_CIRCLEMARK, "")
        Dim retVal As RectangleF = CalcShapePosSize(position, cellLeft, cellTop, cellWidth, cellHeight, rngWidth, rngHeight)
        Dim expand As Single = 1.0F 'Expand height 
        If cellHeight > 0.5 Then
            expand = rngWidth / rngHeight
        End If
        If expand < 1 Then
            expand = 1
        ElseIf expand > 4 Then
            expand = 4
        End If
        '丸印をセルの中央に表示
        retVal.X -= retVal.Width * (expand - 1) / 2
        retVal.Width *= expand
        retVal.Y += retVal.Height * 0.05F
        retVal.Height *= 0.9F
        Return retVal
    End Function

    ''' <summary>
    ''' Moves the active cell and returns header text for the new place. Left and Up step to the
    ''' previous cell and then past its merged block, landing on the block's top-left cell. Right
    ''' and Down step by the column or row count of the current selection. Position takes "B12" as
    ''' it is, and completes digits alone with the current column and letters alone with the current
    ''' row. Returns True once the move ran without an exception, including when an empty position
    ''' only set "聞き取れません".
    ''' </summary>
    Public Function MoveActiveCell(dir As eMOVE_DIR, pos As String,
                                   ByRef voiceGuide As String) As Boolean
        Dim objXls As Object = Nothing
        Dim objWbk As Object = Nothing
        Dim objSheet As Object = Nothing
        Dim objRange As Object = Nothing
        Dim objCell As Object = Nothing
        Dim objRows As Object = Nothing
        Dim objCols As Object = Nothing
        voiceGuide = ""
        Dim bRet As Boolean = False
        Dim dLastSaveTime As DateTime

        Try
            Try
                objXls = GetObject(, "Excel.Application") 'すでに起動済みのインスタンスの取得
            Catch ex As Exception
            End Try
            If objXls Is Nothing Then
                If Not DetectExcel() Then
                    voiceGuide = cER_NOT_FIND_EXCEL
                    Return False
                End If

                Try
                    objXls = GetObject(, "Excel.Application") 'すでに起動済みのインスタンスの取得
                Catch ex As Exception
                    WriteErr("exception mduExcel.MoveActiveCell 1: {0}", ex.Message)
                    voiceGuide = cER_EXCEL_CTRL
                End Try
            End If
            If objXls IsNot Nothing Then
                objWbk = objXls.ActiveWorkbook
                objSheet = objXls.ActiveSheet
                Try
                    dLastSaveTime = objWbk.BuiltinDocumentProperties("Last save time").Value
                Catch ex As Exception
                End Try
                ' Moving also checks for a workbook or sheet change, so a later undo cannot reach
                ' a record made elsewhere.
                ClearHistIfSheetChanged(objWbk.FullName, objSheet.Name, dLastSaveTime)

                objCell = objXls.ActiveCell

                If objSheet IsNot Nothing And objCell IsNot Nothing Then
                    ' The selection's row and column counts are read before the three wrappers are
                    ' released. These counts drive the Right and Down steps, e.g. a selection two
                    ' columns wide moves two columns right.
                    objRange = objXls.Selection
                    objRows = objRange.Rows
                    objCols = objRange.Columns
                    Dim sumRow As Object = objRows.Count
                    Dim sumCol As Object = objCols.Count
                    MRComObject(objCols)
                    MRComObject(objRows)
                    MRComObject(objRange)

                    Dim rowId As Integer = objCell.Row
                    Dim colId As Integer = objCell.Column
                    MRComObject(objCell)
                    '3. 移動処理
                    Select Case dir
                        Case eMOVE_DIR.Left
                            ' Column 1 or row 1 has nothing before it, so Left or Up stops there
                            ' with cER_EXCEL_MOVE.
                            If colId <= 1 Then
                                voiceGuide = cER_EXCEL_MOVE
                                Return False
                            End If
                            ' E.g. with A5:B5 merged and C5 active, the block to the left of C5 is
                            ' two columns wide, so the new column is 1 and A5 is selected.
                            objCell = objSheet.Cells(rowId, colId - 1).MergeArea
                            colId -= objCell.Columns.Count
                            MRComObject(objCell)
                        Case eMOVE_DIR.Top
                            If rowId <= 1 Then
                                voiceGuide = cER_EXCEL_MOVE
                                Return False
                            End If
                            objCell = objSheet.Cells(rowId - 1, colId).MergeArea
                            rowId -= objCell.Rows.Count
                            MRComObject(objCell)
                        Case eMOVE_DIR.Right
                            colId += sumCol
                        Case eMOVE_DIR.Bottom
                            rowId += sumRow
                    End Select
                    ' Position ignores the stepped row and column. An empty address leaves objCell
                    ' as Nothing, so nothing is selected.
                    If dir = eMOVE_DIR.Position Then
                        If pos <> "" Then
                            ' Digits alone get the current column's letters in front, and letters
                            ' alone get the current row after them; e.g. "12" with the cursor in
                            ' column C becomes "C12".
                            If Regex.IsMatch(pos, "[A-Za-z]+[0-9]+") = False Then
                                If Regex.IsMatch(pos, "[0-9]+") Then
                                    pos = ColumnNoToStr(colId) & pos
                                ElseIf Regex.IsMatch(pos, "[A-Za-z]+") Then
                                    pos = pos & rowId.ToString
                                End If
                            End If
                            objCell = objSheet.Range(pos)
                        Else
                            voiceGuide = "聞き取れません"
                        End If
                    Else
                        objCell = objSheet.Cells(rowId, colId)
                    End If

                    If objCell IsNot Nothing Then
                        objCell.Select()
                        MRComObject(objCell)
                    End If


                    ' Left and Right announce the new column's header from the guide row, and Up
                    ' and Down the new row's header from the guide column, each falling back to
                    ' the column letters or row number. Query gives both, joined by a comma.
                    ' Position adds nothing.
                    If (dir = eMOVE_DIR.Left OrElse dir = eMOVE_DIR.Right) AndAlso GuideRowChk() >= 1 Then
                        'create guide about new location
                        objCell = objSheet.Cells(GuideRowChk(), colId)
                        If Not String.IsNullOrEmpty(objCell.Value) Then
                            voiceGuide = objCell.Value.ToString
                        Else
                            voiceGuide = ColumnNoToStr(colId)
                        End If
                    ElseIf (dir = eMOVE_DIR.Top OrElse dir = eMOVE_DIR.Bottom) AndAlso GuideColumnInt() >= 1 Then
                        objCell = objSheet.Cells(rowId, GuideColumnInt())
                        If Not String.IsNullOrEmpty(objCell.Value) Then
                            voiceGuide &= objCell.Value.ToString
                        Else
                            voiceGuide &= rowId.ToString
                        End If
                    ElseIf dir = eMOVE_DIR.Query Then
                        voiceGuide = ""
                        If GuideRowChk() >= 1 Then
                            MRComObject(objCell)
                            objCell = objSheet.Cells(GuideRowChk(), colId)
                            voiceGuide = objCell.Value
                        Else
                            voiceGuide = ColumnNoToStr(colId)
                        End If
                        voiceGuide &= ","
                        If GuideColumnInt() >= 1 Then
                            MRComObject(objCell)
                            objCell = objSheet.Cells(rowId, GuideColumnInt())
                            voiceGuide &= objCell.Value
                        Else
                            voiceGuide &= rowId.ToString
                        End If
                    End If
                    bRet = True
                Else
                    WriteErr("error mduExcel.MoveActiveCell 1: objSheet or objRange is Nothing", "")
                    voiceGuide = cER_CELL_NOTSELECT
                End If
            End If
        Catch ex As Exception
            WriteErr("exception mduExcel.MoveActiveCell 2: {0}, {1}", ex.Message, ex.HResult)
            If ex.HResult = cRPC_E_SERVERCALL_RETRYLATER Then
                voiceGuide = cER_EXCEL_BUSY
            Else
                voiceGuide = cER_EXCEL_CTRL
            End If
            bRet = False
        Finally
            MRComObject(objCols)
            MRComObject(objRows)
            MRComObject(objRange)
            MRComObject(objCell)
            MRComObject(objSheet)
            MRComObject(objWbk)
            MRComObject(objXls)
        End Try
        Return bRet
    End Function
    ''' <summary>
    ''' An unset or non-numeric guideRow setting gives 0, which turns the column header off.
    ''' </summary>
    Private Function GuideRowChk() As Integer
        If String.IsNullOrEmpty(My.Settings.guideRow) Then Return 0
        Dim res As Integer = 0
        Integer.TryParse(My.Settings.guideRow, res)
        Return res
    End Function
    ''' <summary>
    ''' Converts the guideCol letters to a column number: "A" is 1, "Z" is 26, and "AB" is 1×26 + 2
    ''' = 28. Only the first two characters count, and any character outside A–Z gives 0, which
    ''' turns the row header off.
    ''' </summary>
    Private Function GuideColumnInt() As Integer
        If String.IsNullOrEmpty(My.Settings.guideCol) Then Return 0
        Dim cCol As String = My.Settings.guideCol.ToUpper
        Dim res As Integer = Asc(cCol(0)) - &H41 + 1
        If res <= 0 Or 26 < res Then Return 0
        If cCol.Length >= 2 Then
            res *= 26
            Dim res2 As Integer = Asc(cCol(1)) - &H41 + 1
            If res2 <= 0 Or 26 < res2 Then Return 0
            res += res2
        End If
        Return res
    End Function
    ''' <summary>
    ''' Inverse of GuideColumnInt for 1 to 675. E.g. 28 gives "A" from 27\26 = 1 and "B" from 27 mod
    ''' 26 = 1, so "AB"; 52 gives "AZ". Zero, negative and larger numbers give "".
    ''' </summary>
    Private Function ColumnNoToStr(iCol As Integer) As String
        If iCol <= 0 Or (26 * 26) <= iCol Then Return ""
        Dim tmp1 As Integer = (iCol - 1) \ 26
        iCol = (iCol - 1) Mod 26
        Dim res As String = ""
        If tmp1 > 0 Then
            res = Chr(AscW("A"c) + (tmp1) - 1)
        End If
        res &= Chr(AscW("A"c) + iCol)
        Return res
    End Function

    ''' <summary>
    ''' Changes only characters whose Asc code lies in a–z, so full-width letters and Japanese text
    ''' stay as they are, unlike String.ToUpper.
    ''' </summary>
    Public Function ToUpper(strText As String) As String
        Dim bufr As New Text.StringBuilder(strText)
        For idx As Integer = 0 To bufr.Length - 1
            Dim acode As Integer = Asc(bufr(idx))
            If &H61 <= acode AndAlso acode <= &H7A Then
                acode = (acode - &H61) + &H41
                bufr(idx) = Chr(acode)
            End If
        Next
        Return bufr.ToString
    End Function
    ''' <summary>
    ''' Mirror of ToUpper that changes only characters whose Asc code lies in A–Z.
    ''' </summary>
    Public Function ToLower(strText As String) As String
        Dim bufr As New Text.StringBuilder(strText)
        For idx As Integer = 0 To bufr.Length - 1
            Dim acode As Integer = Asc(bufr(idx))
            If &H41 <= acode AndAlso acode <= &H5A Then
                acode = (acode - &H41) + &H61
                bufr(idx) = Chr(acode)
            End If
        Next
        Return bufr.ToString
    End Function
End Module
