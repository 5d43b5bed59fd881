' Holds vehicle identification and a key/value map. Data is a generic dictionary, which COM cannot
' see, so COM clients add VehicleDataType pairs to DataCOM and then call ConvertDataFromCOM to
' rebuild Data from them.
Imports AIOnlineOrdering.DTO

<Microsoft.VisualBasic.ComClass()>
Public Class Vehicle
    Implements IVehicle

    Public Class VehicleDataType
        Public Property key As String
        Public Property Item As Object

    End Class

    Public Sub New()
        _Data = New Dictionary(Of String, String)
        _DataCOM = New Collection
    End Sub

    Public Property AAIA As String Implements IVehicle.AAIA

    Public Property ACES As String Implements IVehicle.ACES

    Public Property DataCOM As Collection

    Public Property Data As System.Collections.Generic.Dictionary(Of String, String) Implements IVehicle.Data

    Public Property Engine As String Implements IVehicle.Engine

    Public Property Make As String Implements IVehicle.Make

    Public Property Model As String Implements IVehicle.Model

    Public Property VIN As String Implements IVehicle.VIN

    Public Property Year As String Implements IVehicle.Year

    Public Sub AddToDataCOM(ByVal dataItem As VehicleDataType)
        ' Collection keys ignore case, so adding "Trim" after "TRIM" is skipped and the first
        ' value stays.
        If Not _DataCOM.Contains(dataItem.key) Then
            _DataCOM.Add(dataItem, dataItem.key)
        End If
    End Sub

    Public Sub ConvertDataFromCOM()
        ' Replaces Data entirely, dropping any entries set on it directly. Each item needs a
        ' non-Nothing key and Item, because ToString is called on both.
        _Data = _DataCOM.Cast(Of VehicleDataType)().ToDictionary(Function(i) i.key.ToString(), Function(i) i.Item.ToString())
    End Sub

    Public Property YMMENO As String Implements IVehicle.YMMENO
End Class
