' STAND-IN: a supplier's integration assembly and the ordering server behind it, which can't be had
' here. It reads its parts (P|number|line code|manufacturer|description|cost|list|core|location:qty,...)
' and labour operations (L|description|hours|price|skill) from Catalog.txt and keeps its stock in memory.
Imports COMAI = AIOICOM_REF
Imports System.IO
Imports System.Windows.Forms
Imports AIOnlineOrdering.DTO
Imports AIOnlineOrdering.Events
Imports AIOnlineOrdering.Messages

Public Class SupplierIntegration
    Inherits AIOnlineOrdering.Integration

    Private ReadOnly _request As SettingsRequest
    Private ReadOnly _parts As New Dictionary(Of String, COMAI.InventoryItem)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _labour As New List(Of COMAI.LabourItem)
    Private _lastConfirmation As Integer

    Public Sub New(ByVal request As SettingsRequest)
        _request = request
        Using reader As New StreamReader(GetType(SupplierIntegration).Assembly.GetManifestResourceStream("SupplierIntegrationStub.Catalog.txt"))
            Do While reader.Peek() >= 0
                Dim fields As String() = reader.ReadLine().Split("|"c)
                If fields(0) = "P" Then
                    _parts.Add(fields(1), New COMAI.InventoryItem With {.PartNumber = fields(1), .ManufacturerLineCode = fields(2), .Manufacturer = fields(3), .Description = fields(4),
                        .UnitCost = fields(5), .UnitList = fields(6), .UnitCore = fields(7), .QuantityRequested = "1",
                        .AlternateLocations = fields(8).Split(","c).Select(Function(l) NewLocation(l.Split(":"c)(0), l.Split(":"c)(1))).ToList()})
                Else
                    _labour.Add(New COMAI.LabourItem With {.Description = fields(1), .Hours = fields(2), .Price = fields(3), .Skill = fields(4), .Qty = "1"})
                End If
            Loop
        End Using
    End Sub

    Private Shared Function NewLocation(ByVal id As String, ByVal quantity As String) As ILocation
        Return New COMAI.Location With {.ID = id, .Name = id, .QTYAvaiable = quantity}
    End Function

    Private Function Setting(ByVal name As String) As String
        Dim value As String = Nothing
        _request.Settings.TryGetValue(name, value)
        Return value
    End Function

    ''' <summary>
    ''' A window with the request's caption and size, showing its vehicle; Export sends the picked
    ''' parts and labour.
    ''' </summary>
    Public Overrides Sub ShowCatalog(ByVal request As ShowCatalogRequest)
        Dim window As New Form With {.Name = "SupplierCatalog", .Text = request.CatalogCaption, .Size = request.CatalogSize}
        Dim vehicle = request.Vehicle
        Dim list As New CheckedListBox With {.Name = "lstCatalog", .Dock = DockStyle.Fill, .DisplayMember = "Description", .CheckOnClick = True}
        Dim export As New Button With {.Name = "btnExport", .Text = "Export", .Dock = DockStyle.Bottom}
        list.Items.AddRange(_parts.Values.Cast(Of Object).Concat(_labour).ToArray())
        AddHandler export.Click, Sub()
                                     Dim e As New ExportEventArgs
                                     e.Cart.Parts.AddRange(list.CheckedItems.OfType(Of IInventory))
                                     e.Cart.Labour.AddRange(list.CheckedItems.OfType(Of ILabour))
                                     OnExport(e)
                                 End Sub
        window.Controls.AddRange(New Control() {list, export, New Label With {.Name = "lblVehicle", .Dock = DockStyle.Top,
            .Text = If(vehicle Is Nothing, "No vehicle", String.Join(" ", vehicle.Year, vehicle.Make, vehicle.Model))}})
        window.Show()
    End Sub

    ''' <summary>
    ''' Each part is looked up: Found with its locations and quantities (Location is the settings'
    ''' branch when the part lists it, else its first location), else NotFound with a message.
    ''' </summary>
    Public Overrides Function StockCheck(ByVal request As StockCheckRequest) As StockCheckResponse
        For Each item As IInventory In request.Items
            Dim part As COMAI.InventoryItem = Nothing
            If _parts.TryGetValue(item.PartNumber, part) Then
                item.Status = COMAI.InventoryItem.ePartStatus.Found
                item.Description = part.Description
                item.UnitCost = part.UnitCost
                item.UnitList = part.UnitList
                item.UnitCore = part.UnitCore
                item.AlternateLocations = part.AlternateLocations.Select(Function(l) NewLocation(l.ID, l.QTYAvaiable)).ToList()
                item.Location = If(item.AlternateLocations.FirstOrDefault(Function(l) l.ID = Setting("Branch")), item.AlternateLocations(0))
                item.Message = Nothing
            Else
                item.Status = COMAI.InventoryItem.ePartStatus.NotFound
                item.Message = String.Format("Part {0} is not carried.", item.PartNumber)
            End If
        Next
        Return New StockCheckResponse With {.Items = request.Items}
    End Function

    Public Overrides Function ValidateOrder(ByVal request As PlaceOrderRequest) As ValidateOrderResponse
        Dim reason As String = If(request.Items.Count = 0, "There are no parts to order.", Nothing)
        For Each item As IInventory In request.Items
            Dim quantity As Integer
            If Not Integer.TryParse(item.QuantityRequested, quantity) OrElse quantity <= 0 Then
                reason = String.Format("The quantity of {0} must be a positive whole number.", item.PartNumber)
            ElseIf Not _parts.ContainsKey(item.PartNumber) Then
                reason = String.Format("Part {0} is not carried.", item.PartNumber)
            End If
        Next
        Return New ValidateOrderResponse With {.IsValid = reason Is Nothing, .Message = reason}
    End Function

    ''' <summary>
    ''' Takes the stock, location by location, and gives each part a confirmation number.
    ''' </summary>
    Public Overrides Function PlaceOrder(ByVal request As PlaceOrderRequest) As PlaceOrderResponse
        For Each item As IInventory In request.Items
            Dim needed As Integer = CInt(item.QuantityRequested)
            For Each location As ILocation In _parts(item.PartNumber).AlternateLocations
                Dim taken As Integer = Math.Min(needed, CInt(location.QTYAvaiable))
                location.QTYAvaiable = CStr(CInt(location.QTYAvaiable) - taken)
                needed -= taken
            Next
            _lastConfirmation += 1
            item.ConfirmationNumber = String.Format("{0}-{1:00000}", Setting("Account"), _lastConfirmation)
        Next
        Return New PlaceOrderResponse With {.Items = request.Items,
            .Message = String.Format("Order placed for account {0}, branch {1}, delivery {2}.", Setting("Account"), Setting("Branch"), request.DeliveryMethod)}
    End Function

    ''' <summary>
    ''' A dialog over the account and branch; Save raises SettingsChanged with them encoded.
    ''' </summary>
    Public Overrides Sub ShowSettings()
        Dim window As New Form With {.Name = "SupplierSettings", .Text = "Supplier settings", .AutoSize = True}
        Dim account As New TextBox With {.Name = "txtAccount", .Text = Setting("Account")}
        Dim branch As New TextBox With {.Name = "txtBranch", .Text = Setting("Branch")}
        Dim save As New Button With {.Name = "btnSave", .Text = "Save"}
        AddHandler save.Click, Sub()
                                   _request.Settings("Account") = account.Text
                                   _request.Settings("Branch") = branch.Text
                                   OnSettingsChanged(New SettingsChangedEventArgs With {.Settings = _request.Encoding.Encode(_request.Settings)})
                                   window.Close()
                               End Sub
        Dim layout As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoSize = True}
        layout.Controls.AddRange(New Control() {New Label With {.Text = "Account"}, account, New Label With {.Text = "Branch"}, branch, save})
        window.Controls.Add(layout)
        window.Show()
    End Sub

End Class
