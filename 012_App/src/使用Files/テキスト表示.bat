@echo off
echo %~n0
pause
