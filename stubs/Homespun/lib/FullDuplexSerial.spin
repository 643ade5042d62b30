' Stands in for the Propeller library's serial object that the debugger's debug-support copy
' names (debuglogic: OBJ fc : "FullDuplexSerial"); shipped in the program's lib folder. The
' compiler stand-in makes its method a bare RETURN.
PUB start(rxpin, txpin, mode, baudrate) : okay
