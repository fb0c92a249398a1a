''' <summary>
''' Type of SoundInServer.thrMsg, which Notify calls on the UI thread.
''' </summary>
Public Delegate Sub delMessage(msg As String)
