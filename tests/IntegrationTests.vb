Imports System.Windows.Forms
Imports COMAI = AIOICOM_REF
Imports HUBCatalogViewer
Imports Xunit

''' <summary>
''' Each of Integration's tasks, run through a new Integration as a host uses it, with the stub
''' provider; the host's answers come from handlers on Integration's events. The windows are found
''' and pressed as a user would.
''' </summary>
Public Class IntegrationTests
    Implements IDisposable

    ''' <summary>
    ''' Picks the stub provider by assembly name and fixes the vehicle to a 2019 Honda Civic. A
    ''' settingsValue of Nothing starts with no saved settings.
    ''' </summary>
    Private Shared Function NewIntegration(Optional ByVal settingsValue As String = Nothing) As AICOMIntegrationHUB.Integration
        Dim integration As New AICOMIntegrationHUB.Integration
        Dim provider = integration.GetAvailableIntegrations().Single(Function(p) p.AssemblyName = "SupplierIntegrationStub")
        integration.Create(New COMAI.Settings With {.ProviderAssembly = provider, .Value = settingsValue},
                           New COMAI.Vehicle With {.Year = "2019", .Make = "Honda", .Model = "Civic"})
        Return integration
    End Function

    ''' <summary>
    ''' Takes the last matching open form, so after a window is opened again the newest one is
    ''' returned. An empty name matches any form of type T.
    ''' </summary>
    Private Shared Function OpenForm(Of T As Form)(Optional ByVal name As String = "") As T
        Return Application.OpenForms.OfType(Of T)().Last(Function(f) name = "" OrElse f.Name = name)
    End Function

    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        ' The search goes through nested controls. Single fails the test when the name is missing
        ' or appears twice.
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    Private Shared Function Rows(ByVal hub As HUBView) As String()
        ' Each row becomes its subitem texts joined by "|". For example, a part row with no
        ' location, confirmation or message ends in "|||".
        Return Find(Of ListView)(hub, "lvItems").Items.Cast(Of ListViewItem)().Select(Function(r) String.Join("|", r.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    ''' <summary>
    ''' Opens the catalog, picks the first part and the first labour line, and exports them to the HUB.
    ''' </summary>
    Private Shared Function ExportFromCatalog(ByVal integration As AICOMIntegrationHUB.Integration) As HUBView
        integration.ShowCatalog()
        Dim catalog = OpenForm(Of Form)("SupplierCatalog")
        Dim list = Find(Of CheckedListBox)(catalog, "lstCatalog")
        ' Index 0 is the first part, because the catalog list puts parts before labour lines.
        list.SetItemChecked(0, True)
        list.SetItemChecked(list.Items.IndexOf(list.Items.OfType(Of COMAI.LabourItem)().First()), True)
        Find(Of Button)(catalog, "btnExport").PerformClick()
        Return OpenForm(Of HUBView)()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The open forms are copied first, because disposing a form removes it from
        ' Application.OpenForms during the loop. xUnit calls Dispose after each test, so no window
        ' is left for the next test's OpenForm to find.
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Dispose()
        Next
    End Sub

    <Fact>
    Public Sub GetAvailableIntegrationsListsTheStub()
        ' Single also asserts that the stub is the only integration found.
        Dim provider = New AICOMIntegrationHUB.Integration().GetAvailableIntegrations().Single()
        Assert.Equal("SupplierIntegrationStub.SupplierIntegration", provider.AssemblyFactoryName)
        Assert.Equal("Supplier stand-in", provider.Description)
    End Sub

    <Fact>
    Public Sub StockCheckFindsCarriedPartsOnly()
        Dim request As New COMAI.PlaceStockCheckRequest
        request.Items.Add(New COMAI.InventoryItem With {.PartNumber = "BP-1001"})
        request.Items.Add(New COMAI.InventoryItem With {.PartNumber = "NO-1"})

        Dim response = NewIntegration().StockCheck(request)

        Dim carried = CType(response.Items(0), COMAI.InventoryItem)
        Assert.Equal(COMAI.InventoryItem.ePartStatus.Found, carried.Status)
        ' BP-1001's quantities, one per location in catalog order.
        Assert.Equal({"6", "2"}, carried.AlternateLocations.Select(Function(l) l.QTYAvaiable))
        Dim missing = CType(response.Items(1), COMAI.InventoryItem)
        Assert.Equal(COMAI.InventoryItem.ePartStatus.NotFound, missing.Status)
        Assert.Equal("Part NO-1 is not carried.", missing.Message)
    End Sub

    <Fact>
    Public Sub CatalogExportArrivesInTheHUBWithTheHostsData()
        Dim integration = NewIntegration()
        Dim asked As New List(Of String)
        AddHandler integration.GetInventoryItem, Sub(ByRef item As COMAI.InventoryItem) asked.Add(item.PartNumber)

        Dim hub = ExportFromCatalog(integration)

        Assert.Equal("2019 Honda Civic", Find(Of Label)(OpenForm(Of Form)("SupplierCatalog"), "lblVehicle").Text)
        Assert.Equal("Integration (SupplierIntegrationStub)", hub.Text)
        Assert.Equal({"BP-1001"}, asked)
        ' The part row's quantity is the catalog's default of 1 and it has no location yet. The
        ' labour row shows hours in the Qty column and price in the last column.
        Assert.Equal({"Part|BP-1001|Front brake pad set|1|Found|||", "Labour||Replace front brake pads|1.2||||96.00"}, Rows(hub))
    End Sub

    <Fact>
    Public Sub HUBExportsReachTheHostAndRepairOrderOnlyWhenEnabled()
        Dim integration = NewIntegration()
        ' The handler reads roEnabled each time ROStatusOn is raised. Flipping it between two
        ' exports shows that the buttons follow the latest answer.
        Dim roEnabled As Boolean = False
        Dim received As New List(Of String)
        AddHandler integration.ROStatusOn, Sub(ByRef enable As Boolean) enable = roEnabled
        AddHandler integration.GetInventoryItem, Sub(ByRef item As COMAI.InventoryItem) item.InventoryId = "SHOP-" & item.PartNumber
        AddHandler integration.ExportPartsToRepairOrder, Sub(items) received.Add("RO parts " & CType(items.Single(), COMAI.InventoryItem).InventoryId)
        AddHandler integration.ExportLabourToRepairOrder, Sub(items) received.Add("RO labour " & CType(items.Single(), COMAI.LabourItem).Hours)
        AddHandler integration.ExportPartsToInventory, Sub(items) received.Add("inventory " & CType(items.Single(), COMAI.InventoryItem).InventoryId)

        Dim hub = ExportFromCatalog(integration)
        Assert.False(Find(Of Button)(hub, "btnExportPartsToRO").Enabled)
        Assert.False(Find(Of Button)(hub, "btnExportLabourToRO").Enabled)
        roEnabled = True
        hub = ExportFromCatalog(integration)
        For Each button As String In {"btnExportPartsToRO", "btnExportLabourToRO", "btnExportPartsToInventory"}
            Find(Of Button)(hub, button).PerformClick()
        Next

        ' The InventoryId set by the GetInventoryItem handler arrives on the exported parts, in
        ' the order the buttons were clicked.
        Assert.Equal({"RO parts SHOP-BP-1001", "RO labour 1.2", "inventory SHOP-BP-1001"}, received)
    End Sub

    <Fact>
    Public Sub HUBStockCheckUsesTheShopInfoHeldByIntegration()
        Dim integration = NewIntegration()
        Dim shopAsked As Integer = 0
        ' Two stock checks must raise ShopInfo only once, so Integration has to keep the first
        ' answer.
        AddHandler integration.ShopInfo, Sub(ByRef shop As COMAI.ShopInfo) shopAsked += 1

        Dim hub = ExportFromCatalog(integration)
        Find(Of Button)(hub, "btnStockCheck").PerformClick()
        Find(Of Button)(hub, "btnStockCheck").PerformClick()

        Assert.Equal(1, shopAsked)
        ' "MAIN: 6" is the first location with its quantity, since no branch setting exists to
        ' choose another.
        Assert.Equal({"Part|BP-1001|Front brake pad set|1|Found|MAIN: 6||", "Labour||Replace front brake pads|1.2||||96.00"}, Rows(hub))
    End Sub

    <Fact>
    Public Sub PlaceOrderIsValidatedThenPlacedWithConfirmations()
        Dim integration = NewIntegration()
        Dim shop As COMAI.ShopInfo = Nothing
        AddHandler integration.ShopInfo, Sub(ByRef info As COMAI.ShopInfo) shop = info
        Dim refused As New COMAI.PlaceOrderRequest
        refused.Items.Add(New COMAI.InventoryItem With {.PartNumber = "OF-220", .QuantityRequested = "0"})
        ' Opens the HUB on the order. Quantity 0 fails validation, so Place order only sets the
        ' message.
        integration.PlaceOrder(refused)
        Dim hub = OpenForm(Of HUBView)()
        Find(Of Button)(hub, "btnPlaceOrder").PerformClick()
        Assert.Equal("The quantity of OF-220 must be a positive whole number.", Find(Of Label)(hub, "lblMessage").Text)

        Dim order As New COMAI.PlaceOrderRequest
        order.Items.Add(New COMAI.InventoryItem With {.PartNumber = "OF-220", .QuantityRequested = "2"})
        ' The second order replaces the held items in the same HUB window, which is why hub is
        ' reused.
        integration.PlaceOrder(order)
        Find(Of Button)(hub, "btnPlaceOrder").PerformClick()

        Assert.NotNull(shop)
        ' Account and branch are empty because nothing was saved. The confirmation "-00001" is
        ' that empty account plus the first counter value, padded to five digits.
        Assert.Equal("Order placed for account , branch , delivery Regular.", Find(Of Label)(hub, "lblMessage").Text)
        Assert.Equal({"Part|OF-220||2|Found||-00001|"}, Rows(hub))
    End Sub

    <Fact>
    Public Sub ChangedSettingsReachTheHostAndTheNextProvider()
        Dim saved As String = Nothing
        Dim integration = NewIntegration()
        ' The encoded string the host receives is fed to a new Integration, showing that the saved
        ' account survives the round trip.
        AddHandler integration.SettingsChanged, Sub(value) saved = value
        integration.ShowSettings()
        Dim settings = OpenForm(Of Form)("SupplierSettings")
        Find(Of TextBox)(settings, "txtAccount").Text = "A-17"
        Find(Of Button)(settings, "btnSave").PerformClick()

        NewIntegration(saved).ShowSettings()

        Assert.Equal("A-17", Find(Of TextBox)(OpenForm(Of Form)("SupplierSettings"), "txtAccount").Text)
    End Sub

    <Fact>
    Public Sub CloseCatalogClosesTheHUBAndTheNextCallOpensAFreshOne()
        Dim integration = NewIntegration()
        integration.ShowCatalog()
        Dim hub = OpenForm(Of HUBView)()

        ' The button raises CloseIntegrationCatalogClick. The old window must end up disposed, and
        ' the next ShowCatalog must open a different one.
        Find(Of Button)(hub, "btnCloseCatalog").PerformClick()
        integration.ShowCatalog()

        Assert.True(hub.IsDisposed)
        Assert.NotSame(hub, OpenForm(Of HUBView)())
    End Sub

    <Fact>
    Public Sub AfterTheUserClosesTheHUBTheProviderIsLoadedAgainWithItsSettings()
        Dim integration = NewIntegration()
        integration.ShowSettings()
        Dim settings = OpenForm(Of Form)("SupplierSettings")
        Find(Of TextBox)(settings, "txtAccount").Text = "A-17"
        Find(Of Button)(settings, "btnSave").PerformClick()
        integration.ShowCatalog()

        ' Closing the window as a user would raises CloseHUB. The calls that follow must load the
        ' provider again with the account saved before.
        OpenForm(Of HUBView)().Close()
        integration.StockCheck(New COMAI.PlaceStockCheckRequest)
        integration.ShowSettings()
        integration.ShowCatalog()

        Assert.Equal("A-17", Find(Of TextBox)(OpenForm(Of Form)("SupplierSettings"), "txtAccount").Text)
        Assert.False(OpenForm(Of HUBView)().IsDisposed)
    End Sub

End Class
