' Stand-in for the licence dongle's library (namespace Aladdin.HASP): there is no dongle here, so
' every login is refused.
Namespace Aladdin.HASP

    Public Enum HaspStatus
        StatusOk = 0
        HaspNotFound = 7
    End Enum

    Public Structure HaspFeature
        Public Shared ReadOnly Property [Default] As HaspFeature
            Get
                Return New HaspFeature
            End Get
        End Property
    End Structure

    Public Class Hasp
        Public Sub New(feature As HaspFeature)
        End Sub

        ''' <summary>Always refuses: no key is present, whatever vendor code is passed.</summary>
        Public Function Login(vendorCode As Byte()) As HaspStatus
            Return HaspStatus.HaspNotFound
        End Function

        Public Function Logout() As HaspStatus
            Return HaspStatus.HaspNotFound
        End Function
    End Class

End Namespace
