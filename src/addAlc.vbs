' Reserves http://+:8089/ for everyone, as administrator (the user allows it on the UAC screen).
Set sh = CreateObject("Shell.Application")
sh.ShellExecute "netsh", "http add urlacl url=http://+:8089/ user=Everyone", "", "runas", 0
