@echo off
rem Stand-in for the maker's flashing tool (a device programmer is not rebuilt): it sends the
rem firmware file FIRMWAREPATH as it is to the device on the serial port COMPORT, and fails when
rem either is missing.
if not exist "%FIRMWAREPATH%" (
    echo Firmware file "%FIRMWAREPATH%" not found.
    exit /b 1
)
if "%COMPORT%"=="" (
    echo No serial port given.
    exit /b 1
)
echo Sending "%FIRMWAREPATH%" to %FIRMWAREFN% (%FIRMWAREID%, version %FIRMWAREVERSION%) on %COMPORT%...
mode %COMPORT% BAUD=115200 PARITY=n DATA=8 STOP=1 >nul || (echo %COMPORT% is not available. & exit /b 1)
copy /b "%FIRMWAREPATH%" \\.\%COMPORT% >nul || (echo Sending to %COMPORT% failed. & exit /b 1)
echo Firmware sent.
