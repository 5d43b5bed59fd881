' Names one stock location and the quantity available there, for .NET through ILocation and for
' COM through the ComClass identifiers. Every value is a string and starts as Nothing.
Imports AIOnlineOrdering
Imports AIOnlineOrdering.DTO

<Microsoft.VisualBasic.ComClass("d2dfb29d-0285-48f8-bde6-98ad3181ea31", "67ed0a8f-c861-4c63-a137-2d4b3d89ed43", "55895e3c-77df-4e0d-acd8-7b51ea85c991")>
Public Class Location
    Implements ILocation, IExportItem

    Private _id As String
    Private _name As String

    Public Property ID As String Implements DTO.ILocation.ID
        Get
            Return _id
        End Get
        Set(value As String)
            _id = value
        End Set
    End Property

    Public Property Name As String Implements DTO.ILocation.Name
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' The quantity is stored as text, so callers comparing stock levels must parse it themselves.
    ''' </summary>
    Public Property QTYAvaiable As String Implements DTO.ILocation.QTYAvaiable

    Public Property miscid As String Implements DTO.ILocation.miscid
    Public Property RefROItemId As String Implements ILocation.RefROItemId

End Class
