' The tests share the program's modules, the serial ports and the firmware service's port.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>
