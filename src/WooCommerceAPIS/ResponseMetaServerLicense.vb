' Carries the activation counts inside a server-license reply, which LicenseHelper reaches through
' the data property of ActionResponseServerLicense.
Namespace WooCommerceAPIS
Public Class ResponseMetaServerLicense
    Public Property unlimited_activations() As Boolean
        Get
            Return m_unlimited_activations
        End Get
        Set(value As Boolean)
            m_unlimited_activations = value
        End Set
    End Property
    Private m_unlimited_activations As Boolean

    ''' <summary>
    ''' IsServerLicenseFree requires this to be above zero and equal to activations_remaining, so
    ''' that every purchased activation is still remaining.
    ''' </summary>
    Public Property total_activations_purchased() As Integer
        Get
            Return m_total_activations_purchased
        End Get
        Set(value As Integer)
            m_total_activations_purchased = value
        End Set
    End Property
    Private m_total_activations_purchased As Integer

    ''' <summary>
    ''' Added to activations_remaining to give Capacity; for example, 3 plus 2 remaining yields 5.
    ''' </summary>
    Public Property total_activations() As Integer
        Get
            Return m_total_activations
        End Get
        Set(value As Integer)
            m_total_activations = value
        End Set
    End Property
    Private m_total_activations As Integer

    Public Property activations_remaining() As Integer
        Get
            Return m_activations_remaining
        End Get
        Set(value As Integer)
            m_activations_remaining = value
        End Set
    End Property
    Private m_activations_remaining As Integer

    ''' <summary>
    ''' Must be False for IsServerLicenseFree to return True.
    ''' </summary>
    Public Property activated() As Boolean
        Get
            Return m_activated
        End Get
        Set(value As Boolean)
            m_activated = value
        End Set
    End Property
    Private m_activated As Boolean

End Class
End Namespace
