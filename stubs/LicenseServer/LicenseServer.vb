' Stand-in for the vendor's licence and sales server (the program's setting ApiUri), which can't be had.
' Start: mono LicenseServer.exe PORT [NOTICE_FILE]   (runs until killed)
' It listens on http://127.0.0.1:PORT/ and answers clsLicClnt's JSON requests (method, users):
'   buy              records the purchase in purchases.tsv in the current directory and answers the
'                    next serial number and a transfer account; it stays unpaid (status BuyReq).
'   status           answers what was recorded for the user's PC; an unknown PC is refused.
'   license, import  always refused with the reason: no payment ever arrives here.
'   notice           answers the lines of NOTICE_FILE, if given.
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq

Module LicenseServer
    Private Const cFILE As String = "purchases.tsv"
    Private Const cBUY_REQ As String = "4" ' WelroVik の eStatus.BuyReq

    Function Main(args As String()) As Integer
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Do
            Dim ctx = listener.GetContext()
            Dim ans As JObject
            Try
                Dim req = JObject.Parse(New StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd())
                ans = Answer(req, If(args.Length > 1, args(1), Nothing))
            Catch ex As Exception
                ans = New JObject From {{"exception", ex.Message}}
            End Try
            Dim aryBody = Encoding.UTF8.GetBytes(ans.ToString())
            ctx.Response.ContentType = "application/json; charset=utf-8"
            ctx.Response.OutputStream.Write(aryBody, 0, aryBody.Length)
            ctx.Response.Close()
        Loop
    End Function

    ' 記録の1行: 利用者番号, PCコード, 氏名, 振込口座, 状態, 申込日時
    Private Function Answer(req As JObject, noticeFile As String) As JObject
        Dim method = CStr(req("method"))
        Dim pc = CStr(req("users")(0)("pc_code"))
        Dim rows = If(File.Exists(cFILE), File.ReadAllLines(cFILE), New String() {}).Select(Function(sLine) sLine.Split(vbTab)).ToList()
        Dim mine = rows.LastOrDefault(Function(aryRow) aryRow(1) = pc)
        Dim ans As New JObject From {{"method", method}}
        Select Case method
            Case "buy"
                Dim seri = (rows.Count + 1).ToString("D6")
                Dim koza = "スタンドイン銀行 本店 普通 " & (7000000 + rows.Count + 1).ToString()
                mine = {seri, pc, CStr(req("users")(0)("shimei")), koza, cBUY_REQ, DateTime.Now.ToString("s")}
                File.AppendAllText(cFILE, String.Join(vbTab, mine) & vbLf)
            Case "status"
                If mine Is Nothing Then ans("error") = "購入申込の記録がありません。"
            Case "license", "import"
                ans("error") = If(mine Is Nothing, "購入申込の記録がありません。", "入金が確認できないため、ライセンスを発行できません。")
            Case "notice"
                ans("result") = If(noticeFile Is Nothing, "", File.ReadAllText(noticeFile))
                mine = Nothing
            Case Else
                ans("error") = "unknown method: " & method
        End Select
        If mine IsNot Nothing AndAlso ans("error") Is Nothing Then
            ans("seri_id") = mine(0)
            ans("result") = "OK"
            ans("users") = New JArray(New JObject From {{"id", mine(0)}, {"shimei", mine(2)}, {"koza_bango", mine(3)}, {"status", mine(4)}})
        End If
        Return ans
    End Function
End Module
