Imports System.Drawing
Imports System.Windows.Forms
Imports AIOICOM_REF
Imports AIOnlineOrdering.DTO
Imports AIOnlineOrdering.Messages

''' <summary>
''' Runs the HUB window: its buttons raise the IHUBViewController events that Integration handles.
''' </summary>
Public Class HUBViewController
    Implements IHUBViewController

    ''' <summary>
    ''' CloseHUB is raised only from View_FormClosed. ROStatusOn is raised from ShowHUB. Every other
    ''' event here is raised from a click on one of the window's buttons.
    ''' </summary>
    Public Event CloseHUB() Implements IHUBViewController.CloseHUB
    Public Event CloseIntegrationCatalogClick() Implements IHUBViewController.CloseIntegrationCatalogClick
    Public Event ShowIntegrationCatalogClick() Implements IHUBViewController.ShowIntegrationCatalogClick
    Public Event ExportPartsToRepairOrder(ByVal items As ExportItems) Implements IHUBViewController.ExportPartsToRepairOrder
    Public Event ExportLabourToRepairOrder(ByVal items As ExportItems) Implements IHUBViewController.ExportLabourToRepairOrder
    Public Event ExportPartsToInventory(ByVal items As ExportItems) Implements IHUBViewController.ExportPartsToInventory
    ''' <summary>
    ''' PlaceStockCheck, ValidateOrder, PlaceOrderRequest and ROStatusOn return their answer through
    ''' the ByRef argument: a handler assigns it, and the raising method reads it once RaiseEvent
    ''' returns.
    ''' </summary>
    Public Event PlaceStockCheck(ByVal StockCheckRequest As StockCheckRequest, ByRef StockCheckResponse As StockCheckResponse) Implements IHUBViewController.PlaceStockCheck
    Public Event ValidateOrder(ByVal OrderRequest As AIOnlineOrdering.Messages.PlaceOrderRequest, ByRef ValidateOrderResp As ValidateOrderResponse) Implements IHUBViewController.ValidateOrder
    Public Event PlaceOrderRequest(ByVal OrderRequest As AIOnlineOrdering.Messages.PlaceOrderRequest, ByRef OrderResponse As PlaceOrderResponse) Implements IHUBViewController.PlaceOrderRequest
    Public Event ROStatusOn(ByRef bEnableROExport As Boolean) Implements IHUBViewController.ROStatusOn

    ''' <summary>
    ''' _view is Nothing until ShowHUB builds the window, and becomes Nothing again after
    ''' View_FormClosed or DisposeHUBController; ShowHUB builds a new window whenever it finds
    ''' Nothing here.
    ''' </summary>
    Private _view As HUBView
    ''' <summary>
    ''' Holds the items from the last ExportFromIntegration or PlaceOrder call. The buttons read it
    ''' at click time, so they always act on the most recent export.
    ''' </summary>
    Private _items As New ExportItems

    ''' <summary>
    ''' Opens the window once, modeless and over the owner when one is given; later calls bring it
    ''' back. The host's ROStatusOn answer enables the exports to the repair order.
    ''' </summary>
    Public Sub ShowHUB(ByVal caption As String, ByVal description As String, ByVal mode As HUBView.eViewMod, ByVal size As Size, ByVal owner As IWin32Window) Implements IHUBViewController.ShowHUB
        ' Handlers are attached only when the window is built, so a repeat call reuses them
        ' instead of adding a second set that would raise each event twice per click.
        If _view Is Nothing Then
            _view = New HUBView With {.Text = caption, .Size = size}
            _view.lblDescription.Text = description
            AddHandler _view.btnShowCatalog.Click, Sub() RaiseEvent ShowIntegrationCatalogClick()
            AddHandler _view.btnCloseCatalog.Click, Sub() RaiseEvent CloseIntegrationCatalogClick()
            AddHandler _view.btnStockCheck.Click, AddressOf StockCheck
            AddHandler _view.btnPlaceOrder.Click, AddressOf SendOrder
            ' Pick runs when the button is clicked, not when the handler is added. Both parts
            ' exports take only InventoryItem entries, and the labour export takes only LabourItem
            ' entries.
            AddHandler _view.btnExportPartsToRO.Click, Sub() RaiseEvent ExportPartsToRepairOrder(Pick(Of InventoryItem)())
            AddHandler _view.btnExportLabourToRO.Click, Sub() RaiseEvent ExportLabourToRepairOrder(Pick(Of LabourItem)())
            AddHandler _view.btnExportPartsToInventory.Click, Sub() RaiseEvent ExportPartsToInventory(Pick(Of InventoryItem)())
            ' A form shown modeless is disposed when it closes. Clearing _view in this handler
            ' makes the next ShowHUB build a new window instead of reusing the closed one.
            AddHandler _view.FormClosed, AddressOf View_FormClosed
            _view.Show(owner)
        End If
        ' This runs on every call, so the latest mode wins: ShowOrder makes Enter press Place
        ' order, and Default removes the accept button.
        _view.AcceptButton = If(mode = HUBView.eViewMod.ShowOrder, _view.btnPlaceOrder, Nothing)
        ' The flag starts False, so without a handler that sets it both repair-order buttons are
        ' disabled. The host is asked again on each call; the inventory export button is not
        ' affected.
        Dim enableROExport As Boolean
        RaiseEvent ROStatusOn(enableROExport)
        _view.btnExportPartsToRO.Enabled = enableROExport
        _view.btnExportLabourToRO.Enabled = enableROExport
        _view.Activate()
    End Sub

    ''' <summary>
    ''' Replaces the held items rather than adding to them. The empty message clears any earlier
    ''' result text.
    ''' </summary>
    Public Sub ExportFromIntegration(ByVal items As ExportItems) Implements IHUBViewController.ExportFromIntegration
        _items = items
        ShowResults(_items.OfType(Of IInventory)(), "")
    End Sub

    ''' <summary>
    ''' Only Items is read from the host's request.
    ''' </summary>
    Public Sub PlaceOrder(ByVal request As AIOICOM_REF.PlaceOrderRequest) Implements IHUBViewController.PlaceOrder
        ExportFromIntegration(request.Items)
    End Sub

    ''' <summary>
    ''' Closes the window without raising CloseHUB, which tells of the user closing it.
    ''' </summary>
    Public Sub CloseCatalog() Implements IHUBViewController.CloseCatalog
        ' Detaching first keeps Close from running View_FormClosed, so CloseHUB, which reports a
        ' user closing the window, is not raised here.
        If _view IsNot Nothing Then
            RemoveHandler _view.FormClosed, AddressOf View_FormClosed
            _view.Close()
        End If
    End Sub

    ''' <summary>
    ''' Disposes the window if there is one and forgets it, so the next ShowHUB builds a fresh
    ''' window.
    ''' </summary>
    Public Sub DisposeHUBController() Implements IHUBViewController.DisposeHUBController
        If _view IsNot Nothing Then _view.Dispose()
        _view = Nothing
    End Sub

    Private Sub View_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        _view = Nothing
        RaiseEvent CloseHUB()
    End Sub

    ''' <summary>
    ''' Copies the items of type T into a new collection, keeping their order. For example, with
    ''' held items part A, labour L, part B, Pick(Of InventoryItem) gives A, B and Pick(Of
    ''' LabourItem) gives L.
    ''' </summary>
    Private Function Pick(Of T As IExportItem)() As ExportItems
        Dim picked As New ExportItems
        For Each item As T In _items.OfType(Of T)()
            picked.Add(item)
        Next
        Return picked
    End Function

    ''' <summary>
    ''' Only the parts are sent. The labour lines stay in _items, and ShowResults lists them again
    ''' under the answer.
    ''' </summary>
    Private Sub StockCheck(ByVal sender As Object, ByVal e As EventArgs)
        Dim request As New StockCheckRequest
        request.Items.AddRange(_items.OfType(Of IInventory)())
        Dim response As StockCheckResponse = Nothing
        RaiseEvent PlaceStockCheck(request, response)
        ShowResults(response.Items, "")
    End Sub

    ''' <summary>
    ''' The order is validated first; a refused one shows why, a valid one is placed and its
    ''' confirmations shown.
    ''' </summary>
    Private Sub SendOrder(ByVal sender As Object, ByVal e As EventArgs)
        ' The same request object goes first to validation and then to placement, so any change a
        ' validator makes to it is carried into the order.
        Dim request As New AIOnlineOrdering.Messages.PlaceOrderRequest
        request.Items.AddRange(_items.OfType(Of IInventory)())
        Dim validation As ValidateOrderResponse = Nothing
        RaiseEvent ValidateOrder(request, validation)
        ' A refused order stops here. The list keeps its earlier rows, only the message label
        ' changes, and PlaceOrderRequest is not raised.
        If Not validation.IsValid Then
            _view.lblMessage.Text = validation.Message
            Return
        End If
        Dim response As PlaceOrderResponse = Nothing
        RaiseEvent PlaceOrderRequest(request, response)
        ShowResults(response.Items, response.Message)
    End Sub

    ''' <summary>
    ''' Lists the parts as the provider answered for them, the labour lines kept below them.
    ''' </summary>
    Private Sub ShowResults(ByVal parts As IEnumerable(Of IInventory), ByVal message As String)
        ' Parts come from the answer and labour from _items, because the requests carry parts
        ' only. Labour rows always follow the part rows.
        _view.ShowItems(parts.Cast(Of Object)().Concat(_items.OfType(Of ILabour)()))
        _view.lblMessage.Text = message
    End Sub

End Class
