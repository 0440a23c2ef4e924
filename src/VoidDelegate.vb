''' <summary>
''' Signature for callbacks that take no arguments and return nothing.
''' </summary>
Public Delegate Sub VoidHandler()
