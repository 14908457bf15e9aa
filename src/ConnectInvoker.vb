''' <summary>
''' Delegate type for a Sub with no parameters and no return value.
''' </summary>
Public Delegate Sub ConnectInvoker()
