''' <summary>
''' The contract of a supplier's integration (a provider assembly). Providers raise Export with the
''' parts and labour picked in their catalog, and SettingsChanged with their encoded settings.
''' </summary>
Public MustInherit Class Integration

    Public Event Export(ByVal sender As Object, ByVal e As Events.ExportEventArgs)

    Public Event SettingsChanged(ByVal sender As Object, ByVal e As Events.SettingsChangedEventArgs)

    Protected Sub OnExport(ByVal e As Events.ExportEventArgs)
        RaiseEvent Export(Me, e)
    End Sub

    Protected Sub OnSettingsChanged(ByVal e As Events.SettingsChangedEventArgs)
        RaiseEvent SettingsChanged(Me, e)
    End Sub

    Public MustOverride Sub ShowCatalog(ByVal request As Messages.ShowCatalogRequest)

    Public MustOverride Function StockCheck(ByVal request As Messages.StockCheckRequest) As Messages.StockCheckResponse

    Public MustOverride Function PlaceOrder(ByVal request As Messages.PlaceOrderRequest) As Messages.PlaceOrderResponse

    Public MustOverride Function ValidateOrder(ByVal request As Messages.PlaceOrderRequest) As Messages.ValidateOrderResponse

    Public MustOverride Sub ShowSettings()

End Class
