' Lists the URL reservations of http.sys (the program's http server uses port 8089).
Set sh = CreateObject("WScript.Shell")
Set ex = sh.Exec("netsh http show urlacl")
WScript.Echo ex.StdOut.ReadAll
