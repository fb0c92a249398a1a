Imports System.Net.Http
Imports Newtonsoft

Public Class cLimitActiveTime
    ''' <summary>
    ''' Tick period in milliseconds, applied after every tick; at 10000 each later tick adds 10
    ''' seconds to both the clock and the counter, so the 1200-second allowance lasts 120 ticks.
    ''' </summary>
    Const cINTERVAL As Integer = 10000
    Public Const cTIMELIM_SEC As Int32 = 1200   'sec
    Private Shared _CountSec As Integer = 9999
    Public Shared Property CountSec As Integer
        Get
            Return _CountSec
        End Get
        Set(value As Integer)
            _CountSec = value
        End Set
    End Property

    ''' <summary>
    ''' The far-future default stays until a saved value loads; its month-day key is 1231, so on any
    ''' other day the first tick resets the counter.
    ''' </summary>
    Private Shared _LastUpdate As DateTime = New DateTime(2999, 12, 31)
    Public Shared Property LastUpdate As DateTime
        Get
            Return _LastUpdate
        End Get
        Set(value As DateTime)
            _LastUpdate = value
        End Set
    End Property

    Private Shared _NowTime As DateTime = Nothing
    Public Shared Property NowTime As DateTime
        Get
            Return _NowTime
        End Get
        Set(value As DateTime)
            _NowTime = value
        End Set
    End Property

    Private Shared _Available As Boolean = True
    Public Shared Property Available As Boolean
        Get
            Return _Available
        End Get
        Set(value As Boolean)
            _Available = value
        End Set
    End Property

    Private Shared _FMain As frmMain = Nothing
    Public Shared Property FMain As frmMain
        Get
            Return _FMain
        End Get
        Set(value As frmMain)
            _FMain = value
        End Set
    End Property

    ''' <summary>
    ''' The settings value is Base64 of UTF-8 text "date&lt;TAB&gt;seconds", as SaveLastTime writes
    ''' it. If decoding fails or there are not exactly two fields, both ByRef arguments keep the
    ''' caller's values; a field that fails to parse gets its type's default instead.
    ''' </summary>
    Public Shared Sub LoadLastTime(ByRef lastUpdate As DateTime, ByRef countSec As Integer)
        Try
            Dim s64 = My.Settings.EditCounter
            Dim s = Text.Encoding.UTF8.GetString(Convert.FromBase64String(s64))
            Dim sa = s.Split(vbTab)
            If sa.Length = 2 Then
                DateTime.TryParse(sa(0), lastUpdate)
                Integer.TryParse(sa(1), countSec)
            End If
        Catch ex As Exception
            'ignore exception
        End Try
    End Sub

    Public Shared Sub SaveLastTime(nowTime As DateTime, countSec As Integer)
        Dim s = nowTime.ToString("yyyy/MM/dd HH:mm:ss") & vbTab & countSec.ToString
        Dim sb = Text.Encoding.UTF8.GetBytes(s)
        My.Settings.EditCounter = Convert.ToBase64String(sb)
        My.Settings.Save()
    End Sub

    Private Shared Sub DebugMsg(format As String, ParamArray args() As Object)
    End Sub

    Private Class NitcTime
        Public Property id As String
        Public Property it As Decimal
        Public Property st As Decimal
        Public Property leap As Integer
        Public Property [next] As Decimal
        Public Property [step] As Integer
    End Class

    ''' <summary>
    ''' Reads the JSON field st as seconds since the Unix epoch in UTC and returns it as local time;
    ''' on a non-success status or any exception, including the 3-second timeout, it returns the
    ''' local clock.
    ''' </summary>
    Public Shared Async Function GetNow() As Threading.Tasks.Task(Of DateTime)
        Try
            Dim uri = "https://ntp-a1.nict.go.jp/cgi-bin/json"
            Dim client = New HttpClient With {.Timeout = TimeSpan.FromSeconds(3)}
            Dim response = Await client.GetAsync(uri)
            If response.IsSuccessStatusCode Then
                Dim content = Await response.Content.ReadAsStringAsync()
                Dim nt = Newtonsoft.Json.JsonConvert.DeserializeObject(Of NitcTime)(content)
                Dim st As New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)
                st = st.AddSeconds(nt.st)
                Return st.ToLocalTime
            End If
        Catch ex As Exception
            DebugMsg("GetNow Exception:{0}", ex.Message)
        End Try
        Return DateTime.Now
    End Function

    Public Shared Async Sub OnTimerTick(tmr As Timer, sender As Object, e As EventArgs)
        ' A default DateTime marks the first tick, which restores the saved state and fetches the
        ' current time once.
        If NowTime = Nothing Then
            'init
            Dim lastTime = LastUpdate
            Dim cntr = CountSec
            LoadLastTime(lastTime, cntr)
            CountSec = cntr
            LastUpdate = lastTime
            DebugMsg("Loaded LastUpdate={0}, CountSec={1}", LastUpdate.ToString("yyyy/MM/dd HH:mm:ss"), CountSec)
            NowTime = Await GetNow()

            ' Month-day key, e.g. March 5 gives 305; a key that differs from the saved one starts
            ' the day's count at zero.
            Dim nowVal As Int32 = NowTime.Month * 100 + NowTime.Day
            Dim lastVal As Int32 = LastUpdate.Month * 100 + LastUpdate.Day
            If nowVal <> lastVal Then
                CountSec = 0
            End If
            DebugMsg("NowTime={0}, nowVal={1}, lastVal={2}", NowTime.ToString("yyyy/MM/dd HH:mm:ss"), nowVal, lastVal)
            Available = True
        Else
            ' Later ticks advance the clock by the interval instead of asking the server again;
            ' the save comes before the increment below, so the stored count trails by one
            ' interval.
            NowTime = NowTime.AddSeconds(tmr.Interval \ 1000)
            SaveLastTime(NowTime, CountSec)
            DebugMsg("Saved NowTime={0}, CountSec={1}", NowTime.ToString("yyyy/MM/dd HH:mm:ss"), CountSec)
        End If

        ' Integer division turns the interval into whole seconds, e.g. 10000 ms adds 10.
        CountSec += (tmr.Interval \ 1000)
        If CountSec < cLimitActiveTime.cTIMELIM_SEC Then
            Available = True
        Else
            Available = False 'kiv mode
        End If
        DebugMsg("CountSec={0}, Available={1}", CountSec, Available)

        ' The first tick runs on whatever interval the timer was created with; from here on the
        ' interval is fixed.
        tmr.Interval = cINTERVAL
    End Sub

End Class
