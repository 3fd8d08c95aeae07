@echo off
rem Stand-in for the command valve's programmer tool (a programmer is not rebuilt): the real tool
rem uploads the bootloader and the firmware to the valve's board.
echo Command valve programmer stand-in: no bootloader or firmware was uploaded.
