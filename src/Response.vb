Imports Newtonsoft.Json
''' <summary>
''' Newtonsoft reads and writes each property under the key named in its JsonProperty attribute, so
''' the JSON keys stay fixed even if a VB property is renamed.
''' </summary>
<JsonObject()>
Public Class Response
    ''' <summary>
    ''' Each backing field starts as Nothing, and a key missing from the incoming JSON leaves it
    ''' that way.
    ''' </summary>
    Private _method As String
    <JsonProperty("method")>
    Public Property method As String
        Get
            Return _method
        End Get
        Set(value As String)
            _method = value
        End Set
    End Property

    Private _seri_id As String
    <JsonProperty("seri_id")>
    Public Property seri_id As String
        Get
            Return _seri_id
        End Get
        Set(value As String)
            _seri_id = value
        End Set
    End Property

    Private _result As String
    <JsonProperty("result")>
    Public Property result As String
        Get
            Return _result
        End Get
        Set(value As String)
            _result = value
        End Set
    End Property

    Private _exception As String
    <JsonProperty("exception")>
    Public Property exception As String
        Get
            Return _exception
        End Get
        Set(value As String)
            _exception = value
        End Set
    End Property

    Private _error As String
    ''' <summary>
    ''' The VB name is bracketed because Error is a keyword; the JSON key is still plain "error".
    ''' </summary>
    <JsonProperty("error")>
    Public Property [error] As String
        Get
            Return _error
        End Get
        Set(value As String)
            _error = value
        End Set
    End Property

    ''' <summary>
    ''' A JSON array of objects becomes User instances; an empty array gives a zero-length array,
    ''' while null or a missing key leaves Nothing.
    ''' </summary>
    Private _users As User()
    <JsonProperty("users")>
    Public Property users As User()
        Get
            Return _users
        End Get
        Set(value As User())
            _users = value
        End Set
    End Property

End Class
