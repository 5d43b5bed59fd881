Imports AIOnlineOrdering
Imports Xunit

Public Class FrameworkTests

    <Fact>
    Public Sub getIntegrationFailsOnAnUnknownAssemblyOrType()
        Dim request As New Messages.SettingsRequest(Nothing, New Encoding.SettingsEndcodingStrategryXML)
        ' An unknown assembly throws FileNotFoundException, while a known assembly with an unknown
        ' type throws TypeLoadException.
        Assert.Throws(Of IO.FileNotFoundException)(Function() IntegrationProvider.getIntegration("NoSuchProvider", "NoSuchProvider.Integration", request))
        Assert.Throws(Of TypeLoadException)(Function() IntegrationProvider.getIntegration("SupplierIntegrationStub", "SupplierIntegrationStub.NoSuchType", request))
    End Sub

End Class
