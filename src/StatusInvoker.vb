''' <summary>
''' Delegate type for a Sub taking one String, passed by value.
''' </summary>
Public Delegate Sub StatusInvoker(ByVal t As String)
