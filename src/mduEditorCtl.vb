Imports System.Runtime.InteropServices
Module mduEditorCtl
    ''' <summary>
    ''' degCopy and gMainForm must be set before CopyToEditor runs, since it invokes this delegate
    ''' on that form.
    ''' </summary>
    Public degCopy As degMessageEvent = Nothing
    Public gMainForm As frmMain = Nothing
    Public gCmdArg1 As String = ""
    Public gStatusArg2 As Integer? = Nothing
    Private Const WM_PASTE As Integer = &H302 'paste
    Private Const GW_OWNER As Integer = 4 'owner window
    Public Const cEDITOR_MODE As String = "editor"
    Public Const cFIX_STATUS As String = "status:"
    ''' <summary>
    ''' Example: "app.exe Editor status:3" sets gCmdArg1 to "editor" and gStatusArg2 to 3. A
    ''' non-numeric status leaves gStatusArg2 as it was.
    ''' </summary>
    Public Function GetCmdArg1() As String
        Dim args As String() = Environment.GetCommandLineArgs()
        ' Lowercasing first makes the "status:" prefix case-insensitive, and IndexOf = 0 requires
        ' it at the very start.
        If args.Length >= 3 AndAlso args(2).ToLower.IndexOf(cFIX_STATUS) = 0 Then
            Dim status As String = args(2).Substring(cFIX_STATUS.Length)
            Dim ret As Integer = -1
            If Integer.TryParse(status, ret) Then
                gStatusArg2 = ret
            End If

        End If
        If args.Length >= 2 Then
            gCmdArg1 = args(1).ToLower
        Else
            gCmdArg1 = ""
        End If

        Return gCmdArg1
    End Function

    Public Function CopyToEditor(value As String, modeFlags As mduExcel.eMODE_FLAG) As String
        Dim lowerFlag As Boolean = CBool(modeFlags And mduExcel.eMODE_FLAG.LowerCase)
        Dim removeSpace As Boolean = CBool(modeFlags And mduExcel.eMODE_FLAG.RemoveSpace)
        ' Mode keywords come back unchanged and nothing is pasted.
        If value = mduExcel.cLOWERCASE_MODE OrElse value = mduExcel.cUPPERCASE_MODE OrElse value = mduExcel.cREMOVE_SPACE OrElse value = mduExcel.cKEEP_SPACE Then
            Return value
        End If

        Dim hWnd As IntPtr = IntPtr.Zero
        ' Notepad is tried first, and TeraPad only when no Notepad window is found. A non-empty
        ' return is a message for the user; "" means the paste was sent.
        Dim hNotePad As IntPtr = FindWindow("Notepad", Nothing)
        If hNotePad <> IntPtr.Zero Then
            If IsIconic(hNotePad) = True Then
                Return "メモ帳が最小化されています"
            End If
            hWnd = FindWindowEx(hNotePad, IntPtr.Zero, "Edit", Nothing)
        Else
            Dim hTeraPad As IntPtr = FindWindow("TTeraPadMainForm", Nothing)
            If hTeraPad <> IntPtr.Zero Then
                ' For TeraPad, the minimized state is checked on its owner window, not on the main
                ' form.
                Dim hTmpTera As IntPtr = GetWindow(hTeraPad, GW_OWNER)
                If hTmpTera <> IntPtr.Zero AndAlso IsIconic(hTmpTera) = True Then
                    Return "TeraPadが最小化されています"
                End If
                hWnd = FindWindowEx(hTeraPad, IntPtr.Zero, "TEditor", Nothing)
            Else
                Return "メモ帳, TeraPad のいずれかを起動して下さい"
            End If
        End If

        ' The line-break word becomes a bare CRLF and skips dictionary replacement, conversion and
        ' punctuation.
        If value = "改行" Then
            value = vbCrLf
        Else
            value = dlgUserDic.ReplaceText(value)
            value = ConvertToAlphaStr(value, lowerFlag, removeSpace)
            value = AppendMaruQuestion(value)

        End If
        ' Invoke runs degCopy on the form's UI thread and waits for it, so it has finished before
        ' WM_PASTE is sent.
        gMainForm.Invoke(degCopy, value)

        ' WM_PASTE makes the edit control insert the current clipboard contents at its caret.
        SendMessage(hWnd, WM_PASTE, IntPtr.Zero, IntPtr.Zero)

        Return ""
    End Function
    Private mMaruItems As String()
    Private mQuestionItems As String()
    Public Sub CreateLineEndItems(bInit As Boolean)
        ' True resets both lists to their defaults in settings before loading them. This must run
        ' before AppendMaruQuestion, which loops over these arrays.
        If bInit = True Then
            My.Settings.MaruItems = "い,う,す,た,だ,る,ん,ね"
            My.Settings.QuestionItems = "いか,うか,すか,たか,のか,るか"
        End If
        mMaruItems = My.Settings.MaruItems.Split(",")
        mQuestionItems = My.Settings.QuestionItems.Split(",")
    End Sub
    Private Const cNotEndLine As String = "また"
    Public Function AppendMaruQuestion(sText As String) As String
        Dim sAppend As String = ""
        Dim bAppend As Boolean = False
        Dim bNotEnd As Boolean = False
        ' Text of eight characters or fewer is returned unchanged.
        If sText.Length <= 8 Then
            Return sText
        End If
        If sText.Length >= cNotEndLine.Length Then
            If sText.Substring(sText.Length - cNotEndLine.Length) = cNotEndLine Then
                bNotEnd = True
            End If
        End If
        ' The first matching plain ending wins, and question endings are checked only when none
        ' matched. bAppend stays True even when the punctuation setting is off, so the line break
        ' still follows.
        For Each sMaru In mMaruItems
            Dim iLen As Integer = sMaru.Length
            If sText.Length >= iLen Then
                If sText.Substring(sText.Length - iLen) = sMaru Then
                    If My.Settings.AppendMaru = True Then
                        sAppend = "。"
                    End If
                    bAppend = True
                    Exit For
                End If
            End If
        Next
        If bAppend = False Then
            For Each sQuest In mQuestionItems
                Dim iLen As Integer = sQuest.Length
                If sText.Length >= iLen Then
                    If sText.Substring(sText.Length - iLen) = sQuest Then
                        If My.Settings.AppendQuestion = True Then
                            sAppend = "？"
                        End If
                        bAppend = True
                        Exit For
                    End If
                End If
            Next
        End If
        ' Worked: text ending in "また" matches "た", so "。" is chosen and then cleared here. With
        ' AppendCrLf on, a CRLF is still added.
        If bNotEnd = True Then
            sAppend = ""
        End If
        sText = sText & sAppend
        If bAppend = True AndAlso My.Settings.AppendCrLf = True Then
            sText = sText & vbCrLf
        End If
        Return sText
    End Function
End Module
