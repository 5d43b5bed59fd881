Imports System.IO
Imports AIOnlineOrdering.DTO

Namespace Events

    ''' <summary>
    ''' The parts and labour picked in a provider's catalog.
    ''' </summary>
    Public Class Cart
        Public Property Parts As New List(Of IInventory)
        Public Property Labour As New List(Of ILabour)
    End Class

    Public Class ExportEventArgs
        Inherits EventArgs
        Public Property Cart As New Cart
    End Class

    ''' <summary>
    ''' Settings holds the provider's settings as its SettingsRequest encoded them.
    ''' </summary>
    Public Class SettingsChangedEventArgs
        Inherits EventArgs
        Public Property Settings As Stream
    End Class

End Namespace
