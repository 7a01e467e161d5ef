CreateObject("WScript.Shell").Run "notepad.exe"
