Imports COMAI = AIOICOM_REF
Imports DTO = AIOnlineOrdering.DTO
Imports message = AIOnlineOrdering.Messages
Imports System.IO
Imports System.Runtime.CompilerServices

Namespace Extensions

    ''' <summary>
    ''' Conversions between the COM types the host sees and the framework's messages.
    ''' </summary>
    Public Module COMConversions

        ''' <summary>
        ''' Vehicle and ShopInfo are passed over as they are. OfType keeps only the entries that
        ''' implement IInventory, so a labour or location entry in the COM Items is skipped instead
        ''' of failing a cast.
        ''' </summary>
        <Extension()>
        Public Function ToDTOStockCheckRequest(ByVal request As COMAI.PlaceStockCheckRequest) As message.StockCheckRequest
            Dim dtoRequest As New message.StockCheckRequest With {.Vehicle = request.Vehicle, .ShopInfo = request.ShopInfo}
            dtoRequest.Items.AddRange(request.Items.OfType(Of DTO.IInventory)())
            Return dtoRequest
        End Function

        ''' <summary>
        ''' Each DTO item is copied into a new COM InventoryItem, so the host gets COM objects
        ''' whatever class the provider returns. An empty response gives an empty Items.
        ''' </summary>
        <Extension()>
        Public Function ToCOMStockCheckResponse(ByVal response As message.StockCheckResponse) As COMAI.PlaceStockCheckResponse
            Dim comResponse As New COMAI.PlaceStockCheckResponse
            For Each item As DTO.IInventory In response.Items
                comResponse.Items.Add(ToCOMInventoryItem(item))
            Next
            Return comResponse
        End Function

        <Extension()>
        Public Function ToCOMProviderAssemply(ByVal integrationAssembly As AIOnlineOrdering.IntegrationProvider.IntegrationAssembly) As COMAI.IntegrationProviderAssembly
            Return New COMAI.IntegrationProviderAssembly With {.AssemblyName = integrationAssembly.AssemblyName,
                .AssemblyFactoryName = integrationAssembly.AssemblyFactoryName, .Description = integrationAssembly.Description}
        End Function

        ''' <summary>
        ''' UTF-8 here matches SettingsToString, so a settings string survives the trip to the
        ''' provider and back.
        ''' </summary>
        Public Function SettingsToStream(ByVal settings As String) As Stream
            Return New MemoryStream(Text.Encoding.UTF8.GetBytes(settings))
        End Function

        Public Function SettingsToString(ByVal settings As Stream) As String
            ' Disposing the reader also closes the given stream, so the caller cannot read it
            ' again.
            Using reader As New StreamReader(settings, Text.Encoding.UTF8)
                Return reader.ReadToEnd()
            End Using
        End Function

        ''' <summary>
        ''' T is IInventory here, so only that interface's properties are copied.
        ''' </summary>
        Friend Function ToCOMInventoryItem(ByVal part As DTO.IInventory) As COMAI.InventoryItem
            Return CopyProperties(part, New COMAI.InventoryItem)
        End Function

        ''' <summary>
        ''' Copies every property of the interface T from source to target, and returns target.
        ''' </summary>
        Friend Function CopyProperties(Of T, TTarget As T)(ByVal source As T, ByVal target As TTarget) As TTarget
            ' The loop reads the properties declared on T, not the target's own extra ones. The
            ' constraint TTarget As T makes each one settable on target. For example, ILabour
            ' declares eight, so each LabourItem gets eight values.
            For Each p As Reflection.PropertyInfo In GetType(T).GetProperties()
                p.SetValue(target, p.GetValue(source))
            Next
            ' Target is returned so a call can build and fill a new object in one expression.
            Return target
        End Function

    End Module

End Namespace
