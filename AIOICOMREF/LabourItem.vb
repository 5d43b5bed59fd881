' Carries one labour line as strings: description, hours, price, quantity and skill. .NET code
' reaches it through ILabour and COM clients through the ComClass identifiers. Nothing is
' converted or validated, and a new instance holds Nothing in every property.
Imports AIOnlineOrdering
Imports AIOnlineOrdering.DTO

<Microsoft.VisualBasic.ComClass("fe4c4b23-b081-4e53-b972-0d79774e8374", "e954964b-06a2-4654-b502-4b285b5880de", "0a35d105-be2a-490f-9bf6-9d6dbf3d9ff3")>
Public Class LabourItem
    Implements ILabour, IExportItem

    ''' <summary>
    ''' These backing fields are read and written only through the matching properties below. Those
    ''' properties add no logic, so they behave the same as the auto-implemented properties further
    ''' down.
    ''' </summary>
    Private _Description As String
    Private _Hours As String
    Private _Price As String
    Private _miscid As String

    Public Property Description As String Implements DTO.ILabour.Description
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    Public Property Hours As String Implements DTO.ILabour.Hours
        Get
            Return _Hours
        End Get
        Set(value As String)
            _Hours = value
        End Set
    End Property

    Public Property Price As String Implements DTO.ILabour.Price
        Get
            Return _Price
        End Get
        Set(value As String)
            _Price = value
        End Set
    End Property

    Public Property miscid As String Implements DTO.ILabour.miscid
        Get
            Return _miscid
        End Get
        Set(value As String)
            _miscid = value
        End Set
    End Property

    Public Property RefROItemId As String Implements ILabour.RefROItemId

    Public Property SalesClass As String Implements ILabour.SalesClass

    Public Property Qty As String Implements ILabour.Qty

    Public Property Skill As String Implements ILabour.Skill
End Class
