''' <summary>
''' Exposes the constant string as bytes in the runtime's default encoding, newly encoded on each
''' read.
''' </summary>
Public Class VendorCode
    Protected Const vendorCodeString As String = "<HASP_VENDOR_CODE>"

    Public Shared ReadOnly Property Code As Byte()
        Get
            Return System.Text.Encoding.Default.GetBytes(vendorCodeString)
        End Get
    End Property
End Class
