''' <summary>
''' What the host passes to Create: the provider to load and the settings string that
''' SettingsChanged gave it last time (Nothing when there is none).
''' </summary>
<Microsoft.VisualBasic.ComClass()>
Public Class Settings
    Public Property ProviderAssembly As IntegrationProviderAssembly
    Public Property Value As String
End Class

''' <summary>
''' The COM description of a provider assembly, as GetAvailableIntegrations lists it.
''' </summary>
<Microsoft.VisualBasic.ComClass()>
Public Class IntegrationProviderAssembly
    Public Property AssemblyName As String
    Public Property AssemblyFactoryName As String
    Public Property Description As String
End Class

<Microsoft.VisualBasic.ComClass()>
Public Class SetIntegrationProviderAssemblies
    Inherits System.Collections.ObjectModel.Collection(Of IntegrationProviderAssembly)
End Class
