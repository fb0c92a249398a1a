''' <summary>
''' Delegate for a handler that receives a single message string.
''' </summary>
Public Delegate Sub degMessageEvent(msg As String)
