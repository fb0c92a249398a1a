' Stands in for Windows Script Host's CScript.exe and the netsh commands its scripts run
' (listAlc.vbs and addAlc.vbs beside WelroVik.exe). `CScript.exe <file.vbs>` finds the
' netsh command the script holds, either as sh.Exec("netsh ...") or as
' ShellExecute "netsh", "...", and carries out `http show|add urlacl` against a URL
' reservation list kept in urlacl.txt beside CScript.exe (one "url<TAB>user" a line).
' `show urlacl` prints the list in netsh's layout; the elevation (runas) is not asked for.
Imports System.IO
Imports System.Text.RegularExpressions

Module CScript
    Function Main(args As String()) As Integer
        If args.Length = 0 Then
            Console.Error.WriteLine("Usage: CScript.exe scriptname.vbs")
            Return 1
        End If
        Dim cmd As Match = Nothing
        For Each line In File.ReadAllLines(args(0))
            If line.TrimStart().StartsWith("'") Then Continue For
            cmd = Regex.Match(line, """netsh(?:""\s*,\s*""|\s+)([^""]*)""", RegexOptions.IgnoreCase)
            If cmd.Success Then Exit For
        Next
        If cmd Is Nothing OrElse Not cmd.Success Then
            Console.Error.WriteLine(args(0) & ": no netsh command")
            Return 1
        End If
        Return Netsh(cmd.Groups(1).Value)
    End Function

    ''' <summary>Carries out `netsh http show|add urlacl [url=...] [user=...]`.</summary>
    Function Netsh(cmdLine As String) As Integer
        Dim words = cmdLine.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        If words.Length < 3 OrElse words(0).ToLower() <> "http" OrElse words(2).ToLower() <> "urlacl" Then
            Console.WriteLine("次のコマンドは見つかりませんでした: " & cmdLine)
            Return 1
        End If
        Dim para = words.Where(Function(sWord) sWord.Contains("=")).ToDictionary(Function(sWord) sWord.Substring(0, sWord.IndexOf("=")).ToLowerInvariant(), Function(sWord) sWord.Substring(sWord.IndexOf("=") + 1))
        Dim listFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "urlacl.txt")
        Dim list = If(File.Exists(listFile), File.ReadAllLines(listFile).Where(Function(sLine) sLine <> "").ToList(), New List(Of String))
        Dim url = If(para.ContainsKey("url"), para("url"), "")
        Dim found = list.FindIndex(Function(sLine) sLine.Split(vbTab)(0).Equals(url, StringComparison.OrdinalIgnoreCase))
        Select Case words(1).ToLower()
            Case "show"
                Console.WriteLine()
                Console.WriteLine("URL 予約:")
                Console.WriteLine("-----------------")
                For Each sLine In list
                    Console.WriteLine()
                    Console.WriteLine("    URL : " & sLine.Split(vbTab)(0))
                    Console.WriteLine("    ユーザー: " & sLine.Split(vbTab)(1))
                    Console.WriteLine("        :許可: 全登録")
                Next
                Console.WriteLine()
                Return 0
            Case "add"
                If url = "" OrElse Not para.ContainsKey("user") Then
                    Console.WriteLine("パラメーターが正しくありません。")
                    Return 87
                End If
                If found >= 0 Then
                    Console.WriteLine("URL 予約の追加に失敗しました。エラー: 183")
                    Return 183
                End If
                list.Add(url & vbTab & para("user"))
                File.WriteAllLines(listFile, list)
                Console.WriteLine("URL 予約を正しく追加しました")
                Return 0
        End Select
        Console.WriteLine("次のコマンドは見つかりませんでした: " & cmdLine)
        Return 1
    End Function
End Module
