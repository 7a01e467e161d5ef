WScript.Echo(WScript.ScriptName);
