' STAND-IN: the host's part, in the place of the shop-management program that creates the COM class
' Integration. Arguments: YEAR MAKE MODEL [KEY=VALUE ...] for the vehicle.
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports COMAI = AIOICOM_REF

''' <summary>
''' Owns a single Integration for the form's lifetime. The constructor creates it with the first
''' listed provider, the buttons call into it, and the hub_ handlers answer its events.
''' </summary>
Public Class HostForm
    Inherits Form

    ''' <summary>
    ''' WithEvents is what lets the Handles clauses below attach to this instance's events.
    ''' </summary>
    Private WithEvents hub As New AICOMIntegrationHUB.Integration
    ''' <summary>
    ''' The file is read once, at start-up, and overwritten on every SettingsChanged, so saved
    ''' settings take effect on the next start.
    ''' </summary>
    Private ReadOnly settingsFile As String = Path.Combine(Application.StartupPath, "settings.xml")
    ''' <summary>
    ''' The shop's own quantity on hand, keyed by part number. GetInventoryItem answers from it, and
    ''' a part not listed gets "0".
    ''' </summary>
    Private ReadOnly ownStock As New Dictionary(Of String, String) From {{"BP-1001", "1"}, {"OF-220", "4"}}
    Private ReadOnly vehicle As New COMAI.Vehicle
    Private ReadOnly txtParts As New TextBox With {.Multiline = True, .Dock = DockStyle.Top, .Height = 60, .Text = "BP-1001 2" & vbCrLf & "NO-1 1"}
    Private ReadOnly lstLog As New ListBox With {.Dock = DockStyle.Fill}

    Public Shared Sub Main(ByVal args As String())
        ' With fewer than three arguments the default vehicle is used. Arguments after the third
        ' are read as KEY=VALUE pairs; for example "2020 Ford Focus ENGINE=2.0" adds one pair.
        Application.Run(New HostForm(If(args.Length < 3, {"2019", "Honda", "Civic"}, args)))
    End Sub

    Public Sub New(ByVal args As String())
        Text = "Shop program (stand-in)"
        Size = New Size(640, 480)
        vehicle.Year = args(0)
        vehicle.Make = args(1)
        vehicle.Model = args(2)
        For Each pair As String In args.Skip(3)
            ' The key is the text before the first "=" and the value the text after it, so
            ' ENGINE=2.0 gives key ENGINE and item 2.0.
            vehicle.AddToDataCOM(New COMAI.Vehicle.VehicleDataType With {.key = pair.Split("="c)(0), .Item = pair.Split("="c)(1)})
        Next
        vehicle.ConvertDataFromCOM()
        Dim providers = hub.GetAvailableIntegrations()
        Log("Integrations: " & String.Join(", ", providers.Select(Function(p) p.Description & " (" & p.AssemblyName & ")")))
        ' When the settings file is absent, Value is Nothing; otherwise the text saved by
        ' hub_SettingsChanged is passed back unchanged.
        hub.Create(New COMAI.Settings With {.ProviderAssembly = providers(0), .Value = If(File.Exists(settingsFile), File.ReadAllText(settingsFile), Nothing)}, vehicle)
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        ' The form's window handle is passed to the hub as an Int64.
        bar.Controls.AddRange({NewButton("Show catalog", Sub() hub.ShowCatalog(Handle.ToInt64())),
                               NewButton("Stock check", AddressOf StockCheck),
                               NewButton("Place order", Sub() hub.PlaceOrder(New COMAI.PlaceOrderRequest With {.Vehicle = vehicle, .Items = Parts()}, Handle.ToInt64())),
                               NewButton("Settings", Sub() hub.ShowSettings()),
                               NewButton("Close catalog", Sub() hub.CloseCatalog())})
        ' Docking lays out controls from the last added to the first. So the button bar takes the
        ' top, the parts box sits under it, and the log fills the rest.
        Controls.AddRange({lstLog, txtParts, bar})
    End Sub

    Private Shared Function NewButton(ByVal text As String, ByVal click As Action) As Button
        Dim button As New Button With {.Text = text, .AutoSize = True}
        ' The wrapper drops sender and e, so the buttons can be given plain Actions.
        AddHandler button.Click, Sub() click()
        Return button
    End Function

    Private Sub Log(ByVal line As String)
        lstLog.Items.Add(line)
    End Sub

    ''' <summary>
    ''' The parts typed in, one "NUMBER QUANTITY" a line.
    ''' </summary>
    Private Function Parts() As COMAI.ExportItems
        Dim items As New COMAI.ExportItems
        ' Blank lines are skipped, a line with only a part number gets quantity "1", and fields
        ' after the second are ignored. The default text gives BP-1001 with quantity 2 and NO-1
        ' with quantity 1.
        For Each line As String In txtParts.Lines.Where(Function(l) l.Trim() <> "")
            Dim fields As String() = line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            items.Add(New COMAI.InventoryItem With {.PartNumber = fields(0), .QuantityRequested = If(fields.Length > 1, fields(1), "1")})
        Next
        Return items
    End Function

    Private Sub StockCheck()
        ' Each returned item is logged with its status, then its location name and quantity, or
        ' its message when it has no location.
        For Each item As COMAI.InventoryItem In hub.StockCheck(New COMAI.PlaceStockCheckRequest With {.Vehicle = vehicle, .Items = Parts()}).Items
            Log(String.Format("Stock check {0}: {1} {2}", item.PartNumber, item.Status,
                If(item.Location Is Nothing, item.Message, item.Location.Name & " " & item.Location.QTYAvaiable)))
        Next
    End Sub

    Private Sub LogItems(ByVal destination As String, ByVal items As COMAI.ExportItems)
        For Each item As Object In items
            ' Item is typed Object, so Description is looked up late-bound and works for both
            ' parts and labour lines.
            Log(String.Format("{0}: {1}", destination, item.Description))
        Next
    End Sub

    ''' <summary>
    ''' The handler fills in the ShopInfo the hub passes, and expects its Address to already exist.
    ''' </summary>
    Private Sub hub_ShopInfo(ByRef ShopInfo As COMAI.ShopInfo) Handles hub.ShopInfo
        ShopInfo.CompanyName = "Main Street Garage"
        ShopInfo.Address.Street = "12 Main Street"
        ShopInfo.Address.City = "Springfield"
    End Sub

    Private Sub hub_GetInventoryItem(ByRef InventoryItem As COMAI.InventoryItem) Handles hub.GetInventoryItem
        InventoryItem.InventoryId = "SHOP-" & InventoryItem.PartNumber
        InventoryItem.MyQoh = If(ownStock.ContainsKey(InventoryItem.PartNumber), ownStock(InventoryItem.PartNumber), "0")
    End Sub

    Private Sub hub_ROStatusOn(ByRef bEnableROExport As Boolean) Handles hub.ROStatusOn
        ' The host always answers True, so the HUB's repair-order buttons are always enabled.
        bEnableROExport = True
    End Sub

    Private Sub hub_ExportPartsToRepairOrder(ByVal items As COMAI.ExportItems) Handles hub.ExportPartsToRepairOrder
        LogItems("Parts to repair order", items)
    End Sub

    Private Sub hub_ExportLabourToRepairOrder(ByVal items As COMAI.ExportItems) Handles hub.ExportLabourToRepairOrder
        LogItems("Labour to repair order", items)
    End Sub

    Private Sub hub_ExportPartsToInventory(ByVal items As COMAI.ExportItems) Handles hub.ExportPartsToInventory
        LogItems("Parts to inventory", items)
    End Sub

    Private Sub hub_SettingsChanged(ByVal Settings As String) Handles hub.SettingsChanged
        File.WriteAllText(settingsFile, Settings)
        Log("Settings saved for the next start")
    End Sub

End Class
