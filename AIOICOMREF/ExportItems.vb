''' <summary>
''' Marks the COM types that can travel in ExportItems: parts, labour and locations.
''' </summary>
Public Interface IExportItem
End Interface

''' <summary>
''' The items handed to and from the host. Scripts add, count, index from 0 and For Each over them.
''' </summary>
<Microsoft.VisualBasic.ComClass()>
Public Class ExportItems
    Inherits System.Collections.ObjectModel.Collection(Of IExportItem)
End Class
