' Deletes the reservation of http://+:8089/, as administrator.
Set sh = CreateObject("Shell.Application")
sh.ShellExecute "netsh", "http delete urlacl url=http://+:8089/", "", "runas", 0
