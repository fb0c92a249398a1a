Imports Newtonsoft.Json
''' <summary>
''' Newtonsoft maps each property to the key in its JsonProperty attribute; a key absent from the
''' JSON leaves the property Nothing.
''' </summary>
<JsonObject()>
Public Class User
    ''' <summary>
    ''' Every value but nyukin_sum is a String, so identifiers, codes and times pass through exactly
    ''' as sent, with no parsing or checking.
    ''' </summary>
    Private _id As String
    <JsonProperty("id")>
    Public Property id As String
        Get
            Return _id
        End Get
        Set(value As String)
            _id = value
        End Set
    End Property

    Private _shimei As String
    <JsonProperty("shimei")>
    Public Property shimei As String
        Get
            Return _shimei
        End Get
        Set(value As String)
            _shimei = value
        End Set
    End Property

    Private _koza_bango As String
    <JsonProperty("koza_bango")>
    Public Property koza_bango As String
        Get
            Return _koza_bango
        End Get
        Set(value As String)
            _koza_bango = value
        End Set
    End Property

    Private _mail_address As String
    <JsonProperty("mail_address")>
    Public Property mail_address As String
        Get
            Return _mail_address
        End Get
        Set(value As String)
            _mail_address = value
        End Set
    End Property

    ''' <summary>
    ''' Serialized like any other property, under the key password.
    ''' </summary>
    Private _password As String
    <JsonProperty("password")>
    Public Property password As String
        Get
            Return _password
        End Get
        Set(value As String)
            _password = value
        End Set
    End Property


    Private _pc_code As String
    <JsonProperty("pc_code")>
    Public Property pc_code As String
        Get
            Return _pc_code
        End Get
        Set(value As String)
            _pc_code = value
        End Set
    End Property

    Private _pc_code_d As String
    <JsonProperty("pc_code_d")>
    Public Property pc_code_d As String
        Get
            Return _pc_code_d
        End Get
        Set(value As String)
            _pc_code_d = value
        End Set
    End Property

    Private _pc_code_n As String
    <JsonProperty("pc_code_n")>
    Public Property pc_code_n As String
        Get
            Return _pc_code_n
        End Get
        Set(value As String)
            _pc_code_n = value
        End Set
    End Property

    ''' <summary>
    ''' This value stays as text in whatever format the sender used; nothing here turns it into a
    ''' date.
    ''' </summary>
    Private _resist_date As String
    <JsonProperty("resist_date")>
    Public Property resist_date As String
        Get
            Return _resist_date
        End Get
        Set(value As String)
            _resist_date = value
        End Set
    End Property

    Private _lic_time As String
    <JsonProperty("lic_time")>
    Public Property lic_time As String
        Get
            Return _lic_time
        End Get
        Set(value As String)
            _lic_time = value
        End Set
    End Property

    Private _status As String
    <JsonProperty("status")>
    Public Property status As String
        Get
            Return _status
        End Get
        Set(value As String)
            _status = value
        End Set
    End Property

    Private _update_time As String
    <JsonProperty("update_time")>
    Public Property update_time As String
        Get
            Return _update_time
        End Get
        Set(value As String)
            _update_time = value
        End Set
    End Property

    Private _shiten As String
    <JsonProperty("shiten")>
    Public Property shiten As String
        Get
            Return _shiten
        End Get
        Set(value As String)
            _shiten = value
        End Set
    End Property


    Private _client_time As String
    <JsonProperty("client_time")>
    Public Property client_time As String
        Get
            Return _client_time
        End Get
        Set(value As String)
            _client_time = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable, so a missing or null nyukin_sum stays Nothing instead of becoming 0; a JSON value
    ''' that is not an integer makes deserialization fail.
    ''' </summary>
    Private _nyukin_sum As Nullable(Of Integer)
    <JsonProperty("nyukin_sum")>
    Public Property nyukin_sum As Nullable(Of Integer)
        Get
            Return _nyukin_sum
        End Get
        Set(value As Nullable(Of Integer))
            _nyukin_sum = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of mail_address; setting one does not change the other.
    ''' </summary>
    Private _new_mail_address As String
    <JsonProperty("new_mail_address")>
    Public Property new_mail_address As String
        Get
            Return _new_mail_address
        End Get
        Set(value As String)
            _new_mail_address = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of password; each is read and written under its own key.
    ''' </summary>
    Private _new_password As String
    <JsonProperty("new_password")>
    Public Property new_password As String
        Get
            Return _new_password
        End Get
        Set(value As String)
            _new_password = value
        End Set
    End Property
End Class
