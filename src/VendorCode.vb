''' <summary>
''' Returns a constant code string as a new byte array on each read.
''' </summary>
Public Class VendorCode
    Protected Const vendorCodeString = "YOUR_VENDOR_CODE"

    Public Shared ReadOnly Property Code() As Byte()
        Get
            ' Encoding.Default varies by runtime and system, so non-ASCII characters may encode
            ' differently.
            Code = System.Text.Encoding.Default.GetBytes(vendorCodeString)
        End Get
    End Property
End Class
