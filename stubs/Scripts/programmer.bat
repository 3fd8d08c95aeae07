@echo off
rem Stand-in for the device programmer that uploads a bootloader and an application over the
rem programming header (a programmer is not rebuilt): it checks the images it is given,
rem BOOTLOADERPATH when set and FIRMWAREPATH, and says what it would upload.
if not "%BOOTLOADERPATH%"=="" if not exist "%BOOTLOADERPATH%" (
    echo Bootloader image "%BOOTLOADERPATH%" not found.
    exit /b 1
)
if not exist "%FIRMWAREPATH%" (
    echo Application image "%FIRMWAREPATH%" not found.
    exit /b 1
)
if not "%BOOTLOADERPATH%"=="" echo Programmer stand-in: would upload bootloader "%BOOTLOADERPATH%" to %FIRMWAREFN%.
echo Programmer stand-in: would upload application "%FIRMWAREPATH%" to %FIRMWAREFN%.
