' Stand-in for the Visual Basic run-time's My.Computer.Network, compiled into the Mono build only
' (see WelroVik.vbproj). Mono's run-time library never raises NetworkAvailabilityChanged. This
' gives My.Computer.Network with that event alone, worked out from Mono's NetworkChange events
' (NetworkAvailabilityChanged; where a card comes back with only NetworkAddressChanged,
' GetIsNetworkAvailable() answers) and raised, only when the availability changes, on the thread
' that joined it.
Imports System.Net.NetworkInformation
Imports System.Threading

Namespace My
    Partial Friend Class MyComputer
        Private ReadOnly mNetwork As New MyNetwork()

        ''' <summary>ネットワークの状態（NetworkAvailabilityChanged のみ）</summary>
        Public Shadows ReadOnly Property Network As MyNetwork
            Get
                Return mNetwork
            End Get
        End Property
    End Class

    Friend Class MyNetwork
        ''' <summary>通知先とそれを登録したスレッドの SynchronizationContext</summary>
        Private ReadOnly mListeners As New List(Of KeyValuePair(Of Devices.NetworkAvailableEventHandler, SynchronizationContext))
        Private mbAvailable As Boolean

        Public Custom Event NetworkAvailabilityChanged As Devices.NetworkAvailableEventHandler
            AddHandler(value As Devices.NetworkAvailableEventHandler)
                SyncLock mListeners
                    If mListeners.Count = 0 Then
                        mbAvailable = NetworkInterface.GetIsNetworkAvailable()
                        AddHandler NetworkChange.NetworkAvailabilityChanged, AddressOf OnAvailabilityChanged
                        AddHandler NetworkChange.NetworkAddressChanged, AddressOf OnAddressChanged
                    End If
                    Dim objContext As SynchronizationContext = SynchronizationContext.Current
                    If objContext Is Nothing Then
                        objContext = New SynchronizationContext()
                    End If
                    mListeners.Add(New KeyValuePair(Of Devices.NetworkAvailableEventHandler, SynchronizationContext)(value, objContext))
                End SyncLock
            End AddHandler
            RemoveHandler(value As Devices.NetworkAvailableEventHandler)
                SyncLock mListeners
                    mListeners.RemoveAll(Function(kvListener) kvListener.Key = value)
                End SyncLock
            End RemoveHandler
            RaiseEvent(sender As Object, e As Devices.NetworkAvailableEventArgs)
                SyncLock mListeners
                    For Each kvListener In mListeners
                        Dim objHandler As Devices.NetworkAvailableEventHandler = kvListener.Key
                        kvListener.Value.Post(Sub(state) objHandler(sender, e), Nothing)
                    Next
                End SyncLock
            End RaiseEvent
        End Event

        Private Sub OnAvailabilityChanged(sender As Object, e As NetworkAvailabilityEventArgs)
            ChangeAvailability(e.IsAvailable)
        End Sub

        Private Sub OnAddressChanged(sender As Object, e As EventArgs)
            ChangeAvailability(NetworkInterface.GetIsNetworkAvailable())
        End Sub

        ''' <summary>変化した時だけ NetworkAvailabilityChanged を起こす</summary>
        Private Sub ChangeAvailability(bAvailable As Boolean)
            SyncLock mListeners
                If bAvailable = mbAvailable Then
                    Return
                End If
                mbAvailable = bAvailable
            End SyncLock
            RaiseEvent NetworkAvailabilityChanged(Me, New Devices.NetworkAvailableEventArgs(bAvailable))
        End Sub
    End Class
End Namespace
