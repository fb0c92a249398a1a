Namespace System.Management
    Public Class ManagementObjectSearcher
        Implements IDisposable
        Public Sub New(query As String)
        End Sub
        Public Sub New(scope As String, query As String)
        End Sub
        Public Function [Get]() As List(Of ManagementObject)
            Return New List(Of ManagementObject)
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
    Public Class ManagementObject
        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return Nothing
            End Get
        End Property
    End Class
End Namespace
