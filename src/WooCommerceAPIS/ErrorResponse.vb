' Receives an error reply from the store. LicenseHelper reads only error and code, and joins them
' as "<error> Error Code: <code>" in its messages.
Namespace WooCommerceAPIS
Public Class ErrorResponse
    ''' <summary>
    ''' Brackets are needed because Error is a VB keyword, but the JSON key stays error.
    ''' </summary>
    Public Property [error]() As String
        Get
            Return m_error
        End Get
        Set(value As String)
            m_error = value
        End Set
    End Property
    Private m_error As String
    Public Property code() As String
        Get
            Return m_code
        End Get
        Set(value As String)
            m_code = value
        End Set
    End Property
    Private m_code As String
    Public Property activated() As String
        Get
            Return m_activated
        End Get
        Set(value As String)
            m_activated = value
        End Set
    End Property
    Private m_activated As String
    Public Property timestamp() As Integer
        Get
            Return m_timestamp
        End Get
        Set(value As Integer)
            m_timestamp = value
        End Set
    End Property
    Private m_timestamp As Integer
End Class
End Namespace
