' Holds one parsed reply from the store's license API. JsonConvert fills it in LicenseHelper by
' matching these lower-case property names to the JSON keys. The status call reads status_check,
' and activation reads activated and message. Deactivation reads deactivated, and the two
' server-license checks read the nested data object.
Namespace WooCommerceAPIS
Public Class ActionResponseServerLicense
    Public Property activated() As Boolean
        Get
            Return m_activated
        End Get
        Set(value As Boolean)
            m_activated = value
        End Set
    End Property
    Private m_activated As Boolean

    Public Property message() As String
        Get
            Return m_message
        End Get
        Set(value As String)
            m_message = value
        End Set
    End Property
    Private m_message As String
    Public Property success() As Boolean
        Get
            Return m_success
        End Get
        Set(value As Boolean)
            m_success = value
        End Set
    End Property
    Private m_success As Boolean
    ''' <summary>
    ''' Nested activation counts. The server-license checks read it without a null check, so a reply
    ''' with no data object makes them return False through their catch.
    ''' </summary>
    Public Property data() As ResponseMetaServerLicense
        Get
            Return m_data
        End Get
        Set(value As ResponseMetaServerLicense)
            m_data = value
        End Set
    End Property
    Private m_data As ResponseMetaServerLicense
    Public Property api_call_execution_time() As String
        Get
            Return m_api_call_execution_time
        End Get
        Set(value As String)
            m_api_call_execution_time = value
        End Set
    End Property
    Private m_api_call_execution_time As String
    Public Property deactivated() As Boolean
        Get
            Return m_deactivated
        End Get
        Set(value As Boolean)
            m_deactivated = value
        End Set
    End Property
    Private m_deactivated As Boolean
    ''' <summary>
    ''' Kept as text here, while the field of the same name inside data is an integer that is used
    ''' for Capacity arithmetic.
    ''' </summary>
    Public Property activations_remaining() As String
        Get
            Return m_activations_remaining
        End Get
        Set(value As String)
            m_activations_remaining = value
        End Set
    End Property
    Private m_activations_remaining As String
    ''' <summary>
    ''' GetSubscriptionStatus returns True only when this exactly equals "active".
    ''' </summary>
    Public Property status_check() As String
        Get
            Return m_status_check
        End Get
        Set(value As String)
            m_status_check = value
        End Set
    End Property
    Private m_status_check As String
End Class
End Namespace
