Imports Xunit

Public Class VehicleTests

    <Fact>
    Public Sub ScriptDataPairsReachDataOncePerKey()
        Dim vehicle As New AIOICOM_REF.Vehicle
        vehicle.AddToDataCOM(New AIOICOM_REF.Vehicle.VehicleDataType With {.key = "Trim", .Item = "EX"})
        ' This key differs from Trim only by case, so the test expects both to share one entry
        ' that keeps the first value, EX.
        vehicle.AddToDataCOM(New AIOICOM_REF.Vehicle.VehicleDataType With {.key = "TRIM", .Item = "LX"})
        vehicle.AddToDataCOM(New AIOICOM_REF.Vehicle.VehicleDataType With {.key = "Doors", .Item = 4})
        vehicle.ConvertDataFromCOM()

        Assert.Equal(2, vehicle.Data.Count)
        Assert.Equal("EX", vehicle.Data("Trim"))
        ' The item was added as the integer 4, and the test expects it back as the string "4".
        Assert.Equal("4", vehicle.Data("Doors"))
    End Sub

End Class
