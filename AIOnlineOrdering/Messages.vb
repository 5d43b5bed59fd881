Imports System.Drawing
Imports System.IO
Imports AIOnlineOrdering.DTO

Namespace Messages

    ''' <summary>
    ''' The provider's saved settings, decoded by the strategy (none when the stream is Nothing),
    ''' and the strategy that encodes changed ones.
    ''' </summary>
    Public Class SettingsRequest
        Public Sub New(ByVal stream As Stream, ByVal encoding As Encoding.SettingsEndcodingStrategryXML)
            Me.Encoding = encoding
            Settings = If(stream Is Nothing, New Dictionary(Of String, String), encoding.Decode(stream))
        End Sub

        Public ReadOnly Property Settings As Dictionary(Of String, String)
        Public ReadOnly Property Encoding As Encoding.SettingsEndcodingStrategryXML
    End Class

    Public Class ShowCatalogRequest
        Public Sub New()
        End Sub

        Public Sub New(ByVal vehicle As IVehicle)
            Me.Vehicle = vehicle
        End Sub

        Public Property Vehicle As IVehicle
        Public Property CatalogSize As Size
        Public Property CatalogCaption As String = "Catalog"
    End Class

    Public Class StockCheckRequest
        Public Property Vehicle As IVehicle
        Public Property ShopInfo As IShopInfo
        Public Property Items As New List(Of IInventory)
    End Class

    Public Class PlaceOrderRequest
        Inherits StockCheckRequest
        Public Property DeliveryMethod As String
    End Class

    ''' <summary>
    ''' The checked parts, each with its Status, locations and Message.
    ''' </summary>
    Public Class StockCheckResponse
        Public Property Items As New List(Of IInventory)
    End Class

    ''' <summary>
    ''' The ordered parts, each with its ConfirmationNumber, and the provider's message.
    ''' </summary>
    Public Class PlaceOrderResponse
        Public Property Items As New List(Of IInventory)
        Public Property Message As String
    End Class

    Public Class ValidateOrderResponse
        Public Property IsValid As Boolean
        Public Property Message As String
    End Class

End Namespace
