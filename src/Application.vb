''' <summary>
''' The object a calling add-in creates first, with its company (the registry and settings folder
''' name), its program name and its version. Every part of the library takes it in its constructor
''' and reads the licensing, the log and the OEM about-box values through it.
''' </summary>
Public Class Application
    Public ReadOnly Company As String
    Public ReadOnly ProgramName As String
    Public ReadOnly Logging As Logging
    Public ReadOnly Licensing As Licensing

    Public OEMProductName As String
    Public OEMAboutImage As String
    Public OEMAboutDisableOrderButton As Boolean
    Public OEMAboutDisableActivateButton As Boolean
    Public OEMAboutDisableUnlockButton As Boolean
    Public OEMSplashIcon As String
    Public OEMLicenseRegistrationEmail As String
    Public CopyRight As String
    Private mOEMProductLongName As String

    Public Sub New(ByVal Company As String, ByVal ProgramName As String, ByVal Version As String)
        Me.Company = Company
        Me.ProgramName = ProgramName
        Logging = New Logging(Company, ProgramName, Version)
        Licensing = New Licensing(Me)
    End Sub

    ''' <summary>
    ''' The product name the about box and the wizards show: the OEM name when one is given, else
    ''' the program's own name.
    ''' </summary>
    Public Property OEMProductLongName As String
        Get
            If mOEMProductLongName = "" Then Return ProgramName
            Return mOEMProductLongName
        End Get
        Set(value As String)
            mOEMProductLongName = value
        End Set
    End Property
End Class
