Imports System.Drawing
Imports System.Windows.Forms
Imports AIOICOM_REF
Imports AIOnlineOrdering.Messages

''' <summary>
''' What Integration handles and calls on the HUB: one event for each of the HUB's buttons, and
''' the calls that open, fill and close it.
''' </summary>
Public Interface IHUBViewController

    Event CloseHUB()
    Event CloseIntegrationCatalogClick()
    Event ShowIntegrationCatalogClick()
    Event ExportPartsToRepairOrder(ByVal items As ExportItems)
    Event ExportLabourToRepairOrder(ByVal items As ExportItems)
    Event ExportPartsToInventory(ByVal items As ExportItems)
    Event PlaceStockCheck(ByVal StockCheckRequest As StockCheckRequest, ByRef StockCheckResponse As StockCheckResponse)
    Event ValidateOrder(ByVal OrderRequest As AIOnlineOrdering.Messages.PlaceOrderRequest, ByRef ValidateOrderResp As ValidateOrderResponse)
    Event PlaceOrderRequest(ByVal OrderRequest As AIOnlineOrdering.Messages.PlaceOrderRequest, ByRef OrderResponse As PlaceOrderResponse)
    Event ROStatusOn(ByRef bEnableROExport As Boolean)

    Sub ShowHUB(ByVal caption As String, ByVal description As String, ByVal mode As HUBView.eViewMod, ByVal size As Size, ByVal owner As IWin32Window)
    Sub ExportFromIntegration(ByVal items As ExportItems)
    Sub PlaceOrder(ByVal request As AIOICOM_REF.PlaceOrderRequest)
    Sub CloseCatalog()
    Sub DisposeHUBController()

End Interface
