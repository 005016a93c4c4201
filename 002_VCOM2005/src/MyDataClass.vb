''' <summary>
''' Plain holders for session and login values that are exchanged as JSON. The first three classes
''' keep strings in private fields and expose them through same-named lowercase properties. Their
''' GetJson methods serialize the whole instance with Newtonsoft.Json, so the JSON keys follow those
''' property names. clsConnectRequest records which client and session connected and when, and
''' carries a login flag that callers set later. It has no JSON method.
''' </summary>
Public Class clsSessionLoginData
    Private _sessionLogin As String
    Private _serial As String
    Private _id As String
    Private _user As String
    Private _password As String

    Public Sub New()

    End Sub

    Public Property session As String
        Get
            Return _sessionLogin
        End Get
        Set(value As String)
            _sessionLogin = value
        End Set
    End Property
    Public Property serial As String
        Get
            Return _serial
        End Get
        Set(value As String)
            _serial = value
        End Set
    End Property
    Public Property id As String
        Get
            Return _id
        End Get
        Set(value As String)
            _id = value
        End Set
    End Property
    Public Property user As String
        Get
            Return _user
        End Get
        Set(value As String)
            _user = value
        End Set
    End Property
    Public Property password As String
        Get
            Return _password
        End Get
        Set(value As String)
            _password = value
        End Set
    End Property
    ''' <summary>
    ''' Newtonsoft writes each public property as a key, giving the shape
    ''' {"session":…,"serial":…,"id":…,"user":…,"password":…}. A property that was never assigned
    ''' comes out as null. The password value appears in the output as it is stored.
    ''' </summary>
    Public Function GetJson() As String
        Return Newtonsoft.Json.JsonConvert.SerializeObject(Me)
    End Function


End Class

Public Class clsSession
    Private _session As String
    Public Sub New()

    End Sub

    Public Property session As String
        Get
            Return _session
        End Get
        Set(value As String)
            _session = value
        End Set
    End Property
    ''' <summary>
    ''' A fresh instance whose session was never set serializes as {"session":null}.
    ''' </summary>
    Public Function GetJson() As String
        Return Newtonsoft.Json.JsonConvert.SerializeObject(Me)
    End Function
End Class
Public Class clsSessionClient
    Private _session As String
    Private _user As String
    Private _password As String
    ''' <summary>
    ''' There is no parameterless constructor, so session, user and password must all be supplied
    ''' when the object is created. The setters can still replace them afterwards.
    ''' </summary>
    Public Sub New(session As String, user As String, password As String)

        Me._session = session
        Me._user = user
        Me._password = password
    End Sub

    Public Property session As String
        Get
            Return _session
        End Get
        Set(value As String)
            _session = value
        End Set
    End Property
    Public Property user As String
        Get
            Return _user
        End Get
        Set(value As String)
            _user = value
        End Set
    End Property
    Public Property password As String
        Get
            Return _password
        End Get
        Set(value As String)
            _password = value
        End Set
    End Property
    ''' <summary>
    ''' This produces the same key shape as clsSessionLoginData, minus serial and id.
    ''' </summary>
    Public Function GetJson() As String
        Return Newtonsoft.Json.JsonConvert.SerializeObject(Me)
    End Function
End Class
Public Class clsConnectRequest
    Private _clientID As String
    Private _sessionID As String
    Private _connectTime As DateTime
    ''' <summary>
    ''' A new request starts logged out. Only the IsLogin setter changes this flag, so a caller must
    ''' set it once login succeeds.
    ''' </summary>
    Private _islogin As Boolean = False

    Public Sub New(clientId As String, sessionid As String)
        MyBase.New()
        _clientID = clientId
        _sessionID = sessionid
        ' Now records local time at construction. Because ConnectTime has no setter, this moment
        ' stays fixed for the object's lifetime.
        _connectTime = Now
    End Sub
    Public ReadOnly Property ClientId As String
        Get
            Return _clientID
        End Get
    End Property
    Public ReadOnly Property SessionID As String
        Get
            Return _sessionID
        End Get
    End Property
    Public ReadOnly Property ConnectTime As DateTime
        Get
            Return _connectTime
        End Get
    End Property
    Public Property IsLogin As Boolean
        Get
            Return _islogin
        End Get
        Set(value As Boolean)
            _islogin = value
        End Set
    End Property
End Class
