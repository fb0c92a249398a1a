''' <summary>
''' Appends timestamped, formatted error messages to one UTF-8 file per day in a Log folder under
''' the startup path, serializing writes with a lock and swallowing every logging failure.
''' WriteErrOnce sits in front of WriteErr to drop a message identical to the one just before it.
''' DeleteOldLogs prunes log files by age. SaveNewNotice keeps a tab-separated notice list in the
''' same folder, keyed by a numeric id, and appends a notice only when its id has not been stored
''' yet.
''' </summary>
Public Module mduLog

    ''' <summary>
    ''' Kept negative so that AddDays moves five days back from now.
    ''' </summary>
    Private Const cOLD_FILE_DAYS As Integer = -5
    Private mPath As String = IO.Path.GetFullPath(Application.StartupPath & "\Log")
    Private mLockErr As New Object
    Private mLockLog As New Object
    Private mHist As New List(Of String)
    Private mLastErrStr0 As String = ""
    Private mLastErrStr1 As String = ""

    ''' <summary>
    ''' Only the immediately preceding pair is compared, so A, B, A logs all three. The remembered
    ''' pair is updated without the lock. The default "" for arg1 is not Nothing, so WriteErr takes
    ''' its two-argument branch.
    ''' </summary>
    Public Sub WriteErrOnce(arg0 As String, Optional arg1 As String = "")
        If arg0 <> mLastErrStr0 Or arg1 <> mLastErrStr1 Then WriteErr(arg0, arg1)
        mLastErrStr0 = arg0
        mLastErrStr1 = arg1
    End Sub

    Public Sub WriteErr(format As String, ByVal arg0 As Object, Optional arg1 As Object = Nothing, Optional arg2 As Object = Nothing)
        Dim fn As String = mPath & "\E" & System.DateTime.Now.ToString("yyyyMMdd") & ".log"
        SyncLock mLockErr
            Try

                If Not IO.Directory.Exists(mPath) Then IO.Directory.CreateDirectory(mPath)
                Dim msg As String
                ' The overload is chosen by which trailing arguments are Nothing, so a Nothing
                ' arg1 drops arg2 as well. A bad format string or an IO error loses the message
                ' silently.
                If arg1 Is Nothing Then
                    msg = String.Format(format, arg0)
                ElseIf arg2 Is Nothing Then
                    msg = String.Format(format, arg0, arg1)
                Else
                    msg = String.Format(format, arg0, arg1, arg2)
                End If
                Dim sOut As String = DateTime.Now.ToString("yyyy.MM.dd HH:mm:ss ") & msg & Environment.NewLine
                IO.File.AppendAllText(fn, sOut, System.Text.Encoding.GetEncoding("UTF-8"))
            Catch ex As Exception
            End Try
        End SyncLock
    End Sub
    Public Sub DeleteOldLogs()
        If Not IO.Directory.Exists(mPath) Then Exit Sub
        ' Matches only *.log, so the notice CSV is never pruned. A file goes when its last write
        ' is more than five days old.
        For Each fn As String In IO.Directory.GetFiles(mPath, "*.log", IO.SearchOption.TopDirectoryOnly)
            If IO.File.GetLastWriteTime(fn) < DateTime.Now.AddDays(cOLD_FILE_DAYS) Then
                IO.File.Delete(fn)
            End If
        Next
    End Sub

    Private Const cNOTIFY_CSV As String = "\NotityList.csv"
    ''' <summary>
    ''' Two constructors: one for an incoming notice "NNNN text", where the first four characters
    ''' are the id and the fifth is skipped; one for a stored line already split on its first tab.
    ''' "0012 hello" gives id 12 and text "hello". Input that is too short, or an unparsable id,
    ''' leaves id at 0.
    ''' </summary>
    Private Class cNotice
        Public id As Integer = 0
        Public text As String = ""
        Public Sub New(sText As String)
            If sText.Length >= 5 Then
                Integer.TryParse(sText.Substring(0, 4).Trim, id)
                If sText.Length >= 6 Then text = sText.Substring(5)
            End If
        End Sub
        Public Sub New(sLine As String())
            If sLine.Length <> 2 Then Exit Sub
            Integer.TryParse(sLine(0).Trim, id)
            ' Line breaks are stored as the literal token "vbCrLf" so that each notice stays on
            ' one line. On reading, the token becomes CRLF again, so a bare LF comes back as CRLF.
            text = sLine(1).Replace("vbCrLf", vbCrLf)
        End Sub
        Public Function OutString() As String
            Dim sText As String = Me.text.Replace(vbCrLf, "vbCrLf").Replace(vbLf, "vbCrLf")
            Return Me.id.ToString("D4") & vbTab & sText
        End Function
    End Class

    ''' <summary>
    ''' Returns True unless a stored notice has the same id, so existing entries are never replaced.
    ''' Stored lines without a tab load with id 0, and a new notice whose id is 0 matches them.
    ''' </summary>
    Public Function SaveNewNotice(sNotice As String) As Boolean
        Dim clsFind As cNotice = Nothing
        Try
            If Not IO.Directory.Exists(mPath) Then IO.Directory.CreateDirectory(mPath)
            Dim clsNew As New cNotice(sNotice)

            Dim lstItems As New List(Of cNotice)
            If IO.File.Exists(mPath & cNOTIFY_CSV) Then
                Dim nlines() As String = IO.File.ReadAllLines(mPath & cNOTIFY_CSV, System.Text.Encoding.UTF8)
                For Each sline As String In nlines
                    Dim col() As String = sline.Split(vbTab.ToCharArray(), 2)
                    Dim newLine As New cNotice(col)
                    lstItems.Add(newLine)
                Next
                clsFind = lstItems.Find(Function(x) x.id = clsNew.id)
            End If
            If clsFind Is Nothing Then
                lstItems.Add(clsNew)
                Dim nlines As New List(Of String)
                For Each x In lstItems
                    nlines.Add(x.OutString())
                Next
                IO.File.WriteAllLines(mPath & cNOTIFY_CSV, nlines.ToArray, System.Text.Encoding.UTF8)
            End If
        Catch ex As Exception
        End Try
        Return clsFind Is Nothing
    End Function
End Module
