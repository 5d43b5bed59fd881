' Holds one part's inventory data for .NET callers, through IInventory, and for COM clients,
' through the ComClass identifiers. Prices, costs and quantities are kept as strings, so nothing
' is parsed or checked here. Two alternate-part lists sit side by side: AlternateParts as a
' generic list and AlternatePartsCOM as ExportItems. No code in the class keeps them in step, so
' whoever fills one must also fill the other if both sides read it.
Imports AIOnlineOrdering
Imports AIOnlineOrdering.DTO

<Microsoft.VisualBasic.ComClass("37466828-6f7f-4e89-926f-4fcc20d00b69", "53b4ff6f-4453-4c23-b941-5e894ec7a62d", "54a7ade4-c2ea-4e05-b487-7626b4efe2e3")>
Public Class InventoryItem
    Implements AIOnlineOrdering.DTO.IInventory, IExportItem

    ''' <summary>
    ''' Found has the value 0, so a newly built item reports Found until Status is set. Adding a
    ''' member before Found, or reordering these, would change that default and the numbers COM
    ''' clients see.
    ''' </summary>
    Public Enum ePartStatus
        Found
        NotFound
        Superceded
        Discontinued
    End Enum

    Public Property InventoryId As String Implements AIOnlineOrdering.DTO.IInventory.InventoryId
    Public Property SalesClass As String Implements AIOnlineOrdering.DTO.IInventory.SalesClass

    Public Property MyQoh As String Implements AIOnlineOrdering.DTO.IInventory.MyQoh

    Public Property CustomerPrice As String Implements AIOnlineOrdering.DTO.IInventory.CustomerPrice

    Public Property Margins As String Implements AIOnlineOrdering.DTO.IInventory.Margins
    Public Property Status As ePartStatus Implements AIOnlineOrdering.DTO.IInventory.Status
    Public Property LastCost As String Implements AIOnlineOrdering.DTO.IInventory.LastCost
    Public Property LastList As String Implements AIOnlineOrdering.DTO.IInventory.LastList
    Public Property CoreCost As String Implements AIOnlineOrdering.DTO.IInventory.CoreCost
    Public Property miscid As String Implements AIOnlineOrdering.DTO.IInventory.miscid

    ''' <summary>
    ''' COM clients can create only classes that have a public parameterless constructor. This one
    ''' sets nothing, so every string, list and Location starts as Nothing.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Property AlternatePartsCOM As ExportItems Implements AIOnlineOrdering.DTO.IInventory.AlternatePartsCOM

    Public Property Description As String Implements DTO.IInventory.Description

    Public Property Manufacturer As String Implements DTO.IInventory.Manufacturer

    Public Property ManufacturerLineCode As String Implements DTO.IInventory.ManufacturerLineCode

    Public Property PartNumber As String Implements DTO.IInventory.PartNumber

    Public Property UnitCore As String Implements DTO.IInventory.UnitCore

    Public Property UnitCost As String Implements DTO.IInventory.UnitCost


    Public Property UnitList As String Implements DTO.IInventory.UnitList

    Public Property AlternateParts As System.Collections.Generic.List(Of DTO.IInventory) Implements DTO.IInventory.AlternateParts

    Public Property Message As String Implements DTO.IInventory.Message

    Public Property QuantityRequested As String Implements DTO.IInventory.QuantityRequested

    Public Property AlternateLocations As List(Of DTO.ILocation) Implements DTO.IInventory.AlternateLocations

    Public Property ConfirmationNumber As String Implements DTO.IInventory.ConfirmationNumber
    Public Property Location As ILocation Implements IInventory.Location
    Public Property RefROItemId As String Implements IInventory.RefROItemId


End Class
