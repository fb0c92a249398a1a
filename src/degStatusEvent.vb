''' <summary>
''' Delegate for a handler that receives one mduJsonDt.eStatus value.
''' </summary>
Public Delegate Sub degStatusEvent(sts As mduJsonDt.eStatus)
