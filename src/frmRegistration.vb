''' <summary>The licence check: the program's create commands run only when the dongle accepts the vendor code.</summary>
Public Class frmRegistration
    Public Shared Function OK_to_Run() As Boolean
        Dim objHasp As New Aladdin.HASP.Hasp(Aladdin.HASP.HaspFeature.Default)
        Return objHasp.Login(VendorCode.Code) = Aladdin.HASP.HaspStatus.StatusOk
    End Function
End Class
