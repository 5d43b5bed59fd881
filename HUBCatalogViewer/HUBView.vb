Imports System.Windows.Forms
Imports AIOnlineOrdering.DTO

''' <summary>
''' The HUB window: the items exported from the catalog or the order to place, and a button for
''' each HUB event. HUBViewController handles the buttons.
''' </summary>
Public Class HUBView
    Inherits Form

    ''' <summary>
    ''' What the HUB opens on: the items exported from the catalog, or the order to place.
    ''' </summary>
    Public Enum eViewMod
        [Default]
        ShowOrder
    End Enum

    Friend ReadOnly lblDescription As New Label With {.Name = "lblDescription", .Dock = DockStyle.Top}
    Friend ReadOnly lvItems As New ListView With {.Name = "lvItems", .Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
    Friend ReadOnly lblMessage As New Label With {.Name = "lblMessage", .Dock = DockStyle.Bottom}
    Friend ReadOnly btnShowCatalog As Button = NewButton("btnShowCatalog", "Show catalog")
    Friend ReadOnly btnCloseCatalog As Button = NewButton("btnCloseCatalog", "Close catalog")
    Friend ReadOnly btnStockCheck As Button = NewButton("btnStockCheck", "Stock check")
    Friend ReadOnly btnPlaceOrder As Button = NewButton("btnPlaceOrder", "Place order")
    Friend ReadOnly btnExportPartsToRO As Button = NewButton("btnExportPartsToRO", "Parts to repair order")
    Friend ReadOnly btnExportLabourToRO As Button = NewButton("btnExportLabourToRO", "Labour to repair order")
    Friend ReadOnly btnExportPartsToInventory As Button = NewButton("btnExportPartsToInventory", "Parts to inventory")

    Public Sub New()
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        bar.Controls.AddRange(New Control() {btnShowCatalog, btnCloseCatalog, btnStockCheck, btnPlaceOrder, btnExportPartsToRO, btnExportLabourToRO, btnExportPartsToInventory})
        For Each column As String In {"Item", "Number", "Description", "Qty", "Status", "Location", "Confirmation", "Message"}
            lvItems.Columns.Add(column, 110)
        Next
        Controls.AddRange(New Control() {lvItems, lblDescription, bar, lblMessage})
    End Sub

    Private Shared Function NewButton(ByVal name As String, ByVal text As String) As Button
        Return New Button With {.Name = name, .Text = text, .AutoSize = True}
    End Function

    ''' <summary>
    ''' Lists the parts with their status, stock and confirmation, and the labour lines.
    ''' </summary>
    Friend Sub ShowItems(ByVal items As IEnumerable(Of Object))
        lvItems.Items.Clear()
        For Each item As Object In items
            If TypeOf item Is IInventory Then
                Dim part As IInventory = CType(item, IInventory)
                Dim location As String = If(part.Location Is Nothing, "", String.Format("{0}: {1}", part.Location.Name, part.Location.QTYAvaiable))
                lvItems.Items.Add(New ListViewItem({"Part", part.PartNumber, part.Description, part.QuantityRequested, part.Status.ToString(), location, part.ConfirmationNumber, part.Message}))
            ElseIf TypeOf item Is ILabour Then
                Dim labour As ILabour = CType(item, ILabour)
                lvItems.Items.Add(New ListViewItem({"Labour", "", labour.Description, labour.Hours, "", "", "", labour.Price}))
            End If
        Next
    End Sub

End Class
