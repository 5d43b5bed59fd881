Imports COMAI = AIOICOM_REF
Imports DTO = AIOnlineOrdering.DTO
Imports AICOMIntegrationHUB.Extensions

''' <summary>
''' Maps what a provider exports to the COM types the host receives.
''' </summary>
Public Class DataMapping

    ''' <summary>
    ''' Raised for each part, so the host fills its own stock data (ByRef).
    ''' </summary>
    Public Event GetInventory(ByRef InventoryItem As COMAI.InventoryItem)

    ''' <summary>
    ''' Each catalog part becomes an InventoryItem and each labour line a LabourItem.
    ''' </summary>
    Public Function exportToCOM(ByVal cart As AIOnlineOrdering.Events.Cart) As COMAI.ExportItems
        Dim items As New COMAI.ExportItems
        For Each part As DTO.IInventory In cart.Parts
            Dim item As COMAI.InventoryItem = ToCOMInventoryItem(part)
            RaiseEvent GetInventory(item)
            items.Add(item)
        Next
        For Each labour As DTO.ILabour In cart.Labour
            items.Add(CopyProperties(labour, New COMAI.LabourItem))
        Next
        Return items
    End Function

End Class
