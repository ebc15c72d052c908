' Stand-in for the HASP dongle's COM object (ProgId AKSHASP.HaspApplication) that
' LicenseClient.DataPointDongle creates. A dongle is a device and is not rebuilt: this one stands
' for a machine with no dongle attached, so a login never succeeds and no licence is found on it.
Imports System.Runtime.InteropServices

Namespace AKSHASP

    <ProgId("AKSHASP.HaspApplication")>
    Public Class HaspApplication
        ''' <summary>The default feature of the vendor's program number.</summary>
        Public ReadOnly Property ProgNumDefaultFeature As Object = 0

        Public Function hasp(ByVal Feature As Object) As Hasp
            Return New Hasp
        End Function
    End Class

    Public Class Hasp
        ''' <summary>HASP_CONTAINER_NOT_FOUND: no dongle is attached.</summary>
        Private Const ContainerNotFound As Integer = 7

        Public ReadOnly Property IsLoggedIn As Boolean = False

        Public Function Login(ByVal VendorCode As String) As Integer
            Return ContainerNotFound
        End Function
    End Class

End Namespace
