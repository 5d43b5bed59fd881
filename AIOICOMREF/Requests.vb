''' <summary>
''' A stock check from the host: Items holds the InventoryItems to check.
''' </summary>
<Microsoft.VisualBasic.ComClass()>
Public Class PlaceStockCheckRequest
    Public Property Vehicle As Vehicle
    Public Property ShopInfo As ShopInfo
    Public Property Items As New ExportItems
End Class

''' <summary>
''' The checked InventoryItems, each with its Status, locations, quantities and Message.
''' </summary>
<Microsoft.VisualBasic.ComClass()>
Public Class PlaceStockCheckResponse
    Public Property Items As New ExportItems
End Class

''' <summary>
''' An order from the host: Items holds the InventoryItems to order, with QuantityRequested.
''' </summary>
<Microsoft.VisualBasic.ComClass()>
Public Class PlaceOrderRequest
    Public Property Vehicle As Vehicle
    Public Property ShopInfo As ShopInfo
    Public Property Items As New ExportItems
End Class
