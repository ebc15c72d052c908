''' <summary>
''' Enkele productgegevens
''' </summary>
Public Class PPLICProductInfo

    ''' <summary>
    ''' Productnaam
    ''' </summary>
    Public mProductName As String

    ''' <summary>
    ''' Product code
    ''' </summary>
    Public mProductCode As String

    ''' <summary>
    ''' Product version
    ''' </summary>
    Public mProductVersion As String

    ''' <summary>
    ''' Product under which registry
    ''' </summary>
    Public mRegistryAppName As String

    ''' <summary>
    ''' Registry section
    ''' </summary>
    Public mRegistrySection As String

    ''' <summary>
    ''' Demo periode
    ''' </summary>
    Public mDemoPeriod As Double

    ''' <summary>
    ''' Defaults to EN. The license initializer documents DU and EN as the accepted values.
    ''' </summary>
    Public mLanguage As String = "EN"

    ''' <summary>
    ''' Country for the purpose of KvK text
    ''' </summary>
    Public mCountry As String

    ''' <summary>
    ''' Buying Site
    ''' </summary>
    Public mBuyURL As String

    ''' <summary>
    ''' Blocked message
    ''' </summary>
    Public mMessages As New Messages

    ''' <summary>
    ''' Declared Friend because LicenseClient is a Friend class, and a Public field cannot
    ''' expose a Friend type.
    ''' </summary>
    Friend LicenseInfo As LicenseClient

    Public mUsername As String
    Public mPassword As String


End Class
