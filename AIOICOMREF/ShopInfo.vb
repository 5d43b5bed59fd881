Imports AIOnlineOrdering.DTO

<Microsoft.VisualBasic.ComClass("ed4d7240-464d-4631-b9a9-892f01dba183", "898891a7-c6b4-48e5-b5e3-f5a88cf6c71c", "c822fa7c-d03b-4dae-80c6-a4dc1cca7f9e")>
Public Class ShopInfo
    Implements IShopInfo

    ''' <summary>
    ''' Every string is set to an empty string so a script reading a field gets text
    ''' rather than Nothing. Calling this again replaces Address and discards earlier values.
    ''' </summary>
    Sub InitShopInfo()
        Me.Address = New Address
        Me.Address.City = ""
        Me.Address.Country = ""
        Me.Address.Postal = ""
        Me.Address.State = ""
        Me.Address.Street = ""
        Me.CompanyName = ""
        Me.Email = ""
        Me.Fax = ""
        Me.FirstName = ""
        Me.LastName = ""
        Me.MiddleInital = ""
        Me.Phone = ""
    End Sub
    Public Sub New()
        'will be used from vbscript and must initialize all data.  
        InitShopInfo()
    End Sub
    ''' <summary>
    ''' Address is typed as the interface, so a caller may assign any IAddress implementation, not
    ''' only Address.
    ''' </summary>
    Public Property Address As IAddress Implements IShopInfo.Address

    Public Property CompanyName As String Implements IShopInfo.CompanyName

    Public Property Email As String Implements IShopInfo.Email

    Public Property Fax As String Implements IShopInfo.Fax

    Public Property FirstName As String Implements IShopInfo.FirstName

    Public Property LastName As String Implements IShopInfo.LastName

    Public Property MiddleInital As String Implements IShopInfo.MiddleInital

    Public Property Phone As String Implements IShopInfo.Phone
End Class
