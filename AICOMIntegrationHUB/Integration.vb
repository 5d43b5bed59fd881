Imports COMAI = AIOICOM_REF
Imports AICOM = AIOnlineOrdering
Imports DTO = AIOnlineOrdering.DTO
Imports message = AIOnlineOrdering.Messages
Imports System.IO
Imports System.Collections.Generic
Imports System.ComponentModel
Imports AIOnlineOrdering.Events
Imports HUBCatalogViewer
Imports System.Drawing
Imports AICOMIntegrationHUB.Extensions

''' <summary>
''' Intergration AI ComApi for browse catalog, et...
''' </summary>
''' <remarks></remarks>
<ComClass(Integration.ClassId, Integration.InterfaceId, Integration.EventsId)> _
Public Class Integration
    Implements IDisposable

#Region " COM GUIDs "
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "5c3c9036-2f90-4a85-873e-1cf434d4068d"
    Public Const InterfaceId As String = "11973096-3cf4-4a8c-9489-9477f16878a5"
    Public Const EventsId As String = "f413c881-5a6a-4458-85e5-a2fc1bc69ff2"

#End Region

#Region "~Class declaration"
    ''' <summary>
    ''' Instance for AI Integration
    ''' </summary>
    ''' <remarks>Private to load assembly in Application Domain</remarks>
    Private WithEvents AIIntegration As AICOM.Integration

#End Region

#Region "~Events COM"
    ''' <summary>
    ''' ByRef lets the host decide whether export to a repair order is enabled.
    ''' </summary>
    Public Event ROStatusOn(ByRef bEnableROExport As Boolean)


    ''' <summary>
    ''' The host fills this object. It is then cached and attached to orders and stock checks.
    ''' </summary>
    Public Event ShopInfo(ByRef ShopInfo As COMAI.ShopInfo)

    Public Event ExportPartsToRepairOrder(ByVal items As COMAI.ExportItems)

    Public Event ExportLabourToRepairOrder(ByVal items As COMAI.ExportItems)

    Public Event ExportPartsToInventory(ByVal items As COMAI.ExportItems)


    Public Event SettingsChanged(ByVal Settings As String)

    Public Event GetInventoryItem(ByRef InventoryItem As COMAI.InventoryItem)

#End Region


#Region " IDisposable Support "
    Dim disposedValue As Boolean = False        ' To detect redundant calls(No Destruct)

#Region "Classes Declaration"
    ''' <summary>
    ''' Instance for Mapping Data
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents DataMappingController As New DataMapping

#End Region


#Region "HUB EventHanders"
    ''' <summary>
    ''' Instance of the HUB Controler
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents HUBViewController As HUBCatalogViewer.IHUBViewController
#End Region

    Private _settings As COMAI.Settings
    Private _vehicle As COMAI.Vehicle
    Private _shopinfo As COMAI.ShopInfo


#Region "Helper Methods"
    ''' <summary>
    ''' Initilize Hub Control
    ''' </summary>
    ''' <param name="InitMod">The Mod View</param>
    ''' <param name="owner">An Iwin32Window Owner</param>
    ''' <remarks></remarks>
    Private Sub InitHUB(ByVal InitMod As HUBCatalogViewer.HUBView.eViewMod, Optional ByVal owner As Object = Nothing)
        ' The controller is created lazily and reused until CloseCatalog or the user closing the
        ' HUB sets it back to Nothing.
        If HUBViewController Is Nothing Then
            HUBViewController = New HUBCatalogViewer.HUBViewController
        End If
        ' The user closing the HUB drops the provider too, so it is loaded again with the HUB.
        If AIIntegration Is Nothing Then init(_settings)
        If Not owner Is Nothing Then
            ' The owner is taken as a numeric window handle from the COM caller. It is wrapped so
            ' the viewer can use it as an IWin32Window owner.
            Dim handle As New System.IntPtr(CType(owner, Long))
            owner = New WindowWrapper(handle)
        End If
        ' _settings is read here with no null check, so Create must have run before any call that
        ' opens the HUB.
        HUBViewController.ShowHUB(String.Format("Integration ({0})", _settings.ProviderAssembly.AssemblyName), _settings.ProviderAssembly.Description, InitMod, New Size(993, 480), owner)
    End Sub
#End Region
    ''' <summary>
    ''' Initilize and Show Catalog Viewer 
    ''' </summary>
    ''' <param name="owner">The owner must either be null or an IWin32Window</param>
    ''' <remarks></remarks>
    Public Sub ShowCatalog(Optional ByVal owner As Object = Nothing)

        InitHUB(HUBCatalogViewer.HUBView.eViewMod.Default, owner)
        Dim request As message.ShowCatalogRequest
        If Not _vehicle Is Nothing Then
            ' With a vehicle, the catalog request is built for that vehicle. Without one, it
            ' carries none.
            request = New message.ShowCatalogRequest(_vehicle)
        Else
            request = New message.ShowCatalogRequest
        End If

        With request
            .CatalogSize = New Size(1000, 800)

            ' these are optional

            If Not _settings Is Nothing Then
                ' Without settings, the request keeps its own default caption.
                .CatalogCaption = String.Format("{0} Integration ({1})", _settings.ProviderAssembly.Description, _settings.ProviderAssembly.AssemblyName)


            End If
        End With

        ' AIIntegration is set by Create, and by InitHUB again after the user closed the HUB.
        AIIntegration.ShowCatalog(request)
    End Sub

    Private Sub GetInstance(ByVal settings As COMAI.Settings, ByVal vehicle As COMAI.Vehicle)

        ' get instance
        If AIIntegration Is Nothing Then
            ' The provider is loaded only once. A later Create with other settings replaces
            ' _settings and _vehicle but keeps the first provider instance.
            init(settings)
        End If

        _settings = settings
        _vehicle = vehicle
    End Sub

    ''' <summary>
    ''' Create an instance of the HUBControll View.
    ''' That means the HUB must be shown after create it.
    ''' </summary>
    ''' <param name="settings">Configuration for the integration</param>
    ''' <param name="vehicle">Vehicle default for the integration</param>
    ''' <remarks></remarks>
    Public Sub Create(ByVal settings As COMAI.Settings, ByVal vehicle As COMAI.Vehicle)

        GetInstance(settings, vehicle)
    End Sub

    ''' <summary>
    ''' Stock Check without display catalog viewer
    ''' </summary>
    ''' <param name="PlaceStockCheckRequest">The COM version of the StockCheck</param>
    ''' <returns>A COM PlaceStockCheckResponse</returns>
    ''' <remarks></remarks>
    Public Function StockCheck(ByVal PlaceStockCheckRequest As COMAI.PlaceStockCheckRequest) As COMAI.PlaceStockCheckResponse
        ' Call item stock check from our AI Integration DLL, loaded again if the user closed the HUB
        If AIIntegration Is Nothing Then init(_settings)

        ' The DTO response is converted back so COM callers only see COM types.
        Return AIIntegration.StockCheck(PlaceStockCheckRequest.ToDTOStockCheckRequest()).ToCOMStockCheckResponse()
    End Function

    ''' <summary>
    ''' Direct place order, update the inventary from the Warranty Document
    ''' </summary>
    ''' <param name="orderrequest">PlaceOrderRequest contains all information to place an order</param>
    ''' <remarks></remarks>
    Public Sub PlaceOrder(ByVal orderrequest As COMAI.PlaceOrderRequest, Optional ByVal owner As Object = Nothing)
        InitHUB(HUBCatalogViewer.HUBView.eViewMod.ShowOrder, owner)
        With orderrequest
            ' These are cached so that later stock check and order events from the HUB reuse this
            ' vehicle and shop.
            _vehicle = .Vehicle
            ' If the order carries no ShopInfo, GetShopInfo later asks the host for one through
            ' the ShopInfo event.
            _shopinfo = .ShopInfo
        End With
        HUBViewController.PlaceOrder(orderrequest)
    End Sub
    ''' <summary>
    ''' Call On event ShowIntegrationCatalogClick
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CloseCatalog()
        If Not HUBViewController Is Nothing Then
            HUBViewController.CloseCatalog()
            ' The order matters: close, then dispose, then clear. The next InitHUB then builds a
            ' fresh controller.
            HUBViewController.DisposeHUBController()
            HUBViewController = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Shows the settings and configuration for the Integration
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ShowSettings()

        Try

            ' show settings, with the provider loaded again if the user closed the HUB
            If AIIntegration Is Nothing Then init(_settings)
            AIIntegration.ShowSettings()

        Catch ex As Exception
            ' Errors are shown to the user instead of being passed back to the COM caller.
            MsgBox(ex.Message)
        End Try
    End Sub

#Region "~Private methods"
    ''' <summary>
    ''' create a new instance of the settings
    ''' </summary>
    ''' <param name="settingsCOM">COM Settings </param>
    ''' <remarks></remarks>
    Private Sub init(ByVal settingsCOM As COMAI.Settings)
        Dim req As message.SettingsRequest

        ' init with fix object
        Dim stream As Stream = Nothing
        ' With no stored value, the stream stays Nothing and the provider gets no saved settings.
        If Not settingsCOM.Value Is Nothing Then

            stream = SettingsToStream(settingsCOM.Value)
        End If


        req = New message.SettingsRequest(stream, New AICOM.Encoding.SettingsEndcodingStrategryXML)

        ' The provider is located by its assembly name and factory name from the settings.
        AIIntegration = AICOM.IntegrationProvider.getIntegration(settingsCOM.ProviderAssembly.AssemblyName, settingsCOM.ProviderAssembly.AssemblyFactoryName, req)
    End Sub

    ''' <summary>
    ''' Retrieves all available Integration assemblies
    ''' </summary>
    ''' <returns>The list of available Integration assemblies</returns>
    ''' <remarks></remarks>
    Public Function GetAvailableIntegrations() As COMAI.SetIntegrationProviderAssemblies

        Dim integrationAssemblies As List(Of AICOM.IntegrationProvider.IntegrationAssembly)
        integrationAssemblies = AICOM.IntegrationProvider.GetAvailableIntegrations()
        Dim comBaseAssemblies As New COMAI.SetIntegrationProviderAssemblies

        For Each integrationAssembly As AICOM.IntegrationProvider.IntegrationAssembly In integrationAssemblies
            ' Each provider is converted to its COM form. An empty list gives an empty set.
            comBaseAssemblies.Add(integrationAssembly.ToCOMProviderAssemply())
        Next

        Return comBaseAssemblies

    End Function

#End Region



#Region "~Events~"

    ''' <summary>
    ''' Handles the export from the AI Integration DLL
    ''' </summary>
    ''' <param name="sender">The sender</param>
    ''' <param name="e">The event arguments</param>
    ''' <remarks></remarks>
    Private Sub AIIntegration_Export(ByVal sender As Object, ByVal e As AICOM.Events.ExportEventArgs) Handles AIIntegration.Export
        ' An export can arrive after the HUB was closed. InitHUB reopens it without an owner
        ' window.
        InitHUB(HUBCatalogViewer.HUBView.eViewMod.Default)
        Dim exportItems As COMAI.ExportItems = DataMappingController.exportToCOM(e.Cart)
        HUBViewController.ExportFromIntegration(exportItems)
    End Sub
    ''' <summary>
    ''' Handles the settings from the AI Integration DLL
    ''' </summary>
    ''' <param name="sender">The sender</param>
    ''' <param name="e">The event arguments</param>
    ''' <remarks></remarks>
    Private Sub AIIntegration_SettingsChanged(ByVal sender As Object, ByVal e As AICOM.Events.SettingsChangedEventArgs) Handles AIIntegration.SettingsChanged
        ' The settings reach the host as a string, a form every COM client can receive. They are
        ' kept in _settings too, so a provider loaded again after the HUB closes starts from them.
        _settings.Value = SettingsToString(e.Settings)
        RaiseEvent SettingsChanged(_settings.Value)
    End Sub
    ''' <summary>
    ''' get a inventory from the com t of the DataMapping
    ''' </summary>
    ''' <param name="InventoryItem">Inventory item</param>
    ''' <remarks></remarks>
        Private Sub DataMapping_GetInventory(ByRef InventoryItem As COMAI.InventoryItem) Handles DataMappingController.GetInventory
            ' The parameter is ByRef, so the item the host fills goes back to DataMapping.
            RaiseEvent GetInventoryItem(InventoryItem)
        End Sub
#End Region

#Region "~HUB ViewerController~"

    ''' <summary>
    ''' Catalog View is Closing by the user. This is the fastest way of
    ''' garanteeing that the applicaiton terminates :)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub HUBViewController_CloseHUB() Handles HUBViewController.CloseHUB
        HUBViewController = Nothing
        ' _settings, _vehicle and _shopinfo are kept here. Only the viewer and the provider are
        ' dropped; the next InitHUB, StockCheck or ShowSettings loads the provider again.
        AIIntegration = Nothing
    End Sub
    Private Function GetShopInfo() As COMAI.ShopInfo
        ' get instance
        If _shopinfo Is Nothing Then
            _shopinfo = New COMAI.ShopInfo
            ' The host fills the new object through ByRef. It is asked only once; later calls
            ' return the cached object.
            RaiseEvent ShopInfo(_shopinfo)
        End If


        Return _shopinfo

    End Function

    Private Sub HUBViewController_CloseIntegrationCatalogClick() Handles HUBViewController.CloseIntegrationCatalogClick
        CloseCatalog()
    End Sub

    Private Sub HUBViewController_ExportLabourToRepairOrder(ByVal items As COMAI.ExportItems) Handles HUBViewController.ExportLabourToRepairOrder
        RaiseEvent ExportLabourToRepairOrder(items)
    End Sub

    Private Sub HUBViewController_ExportPartsToInventory(ByVal items As COMAI.ExportItems) Handles HUBViewController.ExportPartsToInventory
        RaiseEvent ExportPartsToInventory(items)
    End Sub

    Private Sub HUBViewController_ExportPartsToRepairOrder(ByVal items As COMAI.ExportItems) Handles HUBViewController.ExportPartsToRepairOrder
        RaiseEvent ExportPartsToRepairOrder(items)
    End Sub

    Private Sub HUBViewController_PlaceOrderRequest(ByVal OrderRequest As AICOM.Messages.PlaceOrderRequest, ByRef OrderResponse As AICOM.Messages.PlaceOrderResponse) Handles HUBViewController.PlaceOrderRequest
        ' The HUB's vehicle and shop info are always replaced by the ones held here.
        OrderRequest.Vehicle = _vehicle
        OrderRequest.ShopInfo = GetShopInfo()

        ' Every order placed from the HUB uses the "Regular" delivery method.
        OrderRequest.DeliveryMethod = "Regular"

        ' The provider's response goes back to the HUB through the ByRef parameter.
        OrderResponse = AIIntegration.PlaceOrder(OrderRequest)
    End Sub

    Private Sub HUBViewController_PlaceStockCheck(ByVal StockCheckRequest As AICOM.Messages.StockCheckRequest, ByRef StockCheckResponse As AICOM.Messages.StockCheckResponse) Handles HUBViewController.PlaceStockCheck
        StockCheckRequest.Vehicle = _vehicle
        StockCheckRequest.ShopInfo = GetShopInfo()

        StockCheckResponse = AIIntegration.StockCheck(StockCheckRequest)

    End Sub

    Private Sub HUBViewController_ROStatusOn(ByRef bEnableROExport As Boolean) Handles HUBViewController.ROStatusOn
        ' The value the host sets is passed back to the HUB through ByRef.
        RaiseEvent ROStatusOn(bEnableROExport)
    End Sub

    Private Sub HUBViewController_ShowIntegrationCatalogClick() Handles HUBViewController.ShowIntegrationCatalogClick
        ' No owner is passed, so this catalog opens without an owner window.
        ShowCatalog()
    End Sub

    Private Sub HUBViewController_ValidateOrder(ByVal OrderRequest As AICOM.Messages.PlaceOrderRequest, ByRef ValidateOrderResp As AICOM.Messages.ValidateOrderResponse) Handles HUBViewController.ValidateOrder
        OrderRequest.ShopInfo = GetShopInfo()
        OrderRequest.Vehicle = _vehicle
        ValidateOrderResp = AIIntegration.ValidateOrder(OrderRequest)
    End Sub

#End Region

#Region "previos dispose code"


    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#End Region

End Class
