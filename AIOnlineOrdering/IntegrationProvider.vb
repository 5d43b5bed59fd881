Imports System.IO
Imports System.Reflection

''' <summary>
''' Finds and loads provider assemblies.
''' </summary>
Public Class IntegrationProvider

    ''' <summary>
    ''' A provider assembly: its name, the type that creates its integration, and its description.
    ''' </summary>
    Public Class IntegrationAssembly
        Public Property AssemblyName As String
        Public Property AssemblyFactoryName As String
        Public Property Description As String
    End Class

    ''' <summary>
    ''' Loads the provider assembly by name and creates its integration through the named type,
    ''' whose constructor takes the SettingsRequest.
    ''' </summary>
    Public Shared Function getIntegration(ByVal assemblyName As String, ByVal factoryName As String, ByVal request As Messages.SettingsRequest) As Integration
        Dim factory As Type = Assembly.Load(assemblyName).GetType(factoryName, True)
        Return CType(Activator.CreateInstance(factory, request), Integration)
    End Function

    ''' <summary>
    ''' Lists the assemblies beside the application that hold a public Integration type.
    ''' </summary>
    Public Shared Function GetAvailableIntegrations() As List(Of IntegrationAssembly)
        Dim found As New List(Of IntegrationAssembly)
        For Each file As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll")
            Dim types As Type()
            Try
                types = Assembly.Load(AssemblyName.GetAssemblyName(file)).GetExportedTypes()
            Catch ex As Exception
                Continue For ' not an assembly this application can load
            End Try
            For Each t As Type In types.Where(Function(x) x.IsSubclassOf(GetType(Integration)) AndAlso Not x.IsAbstract)
                Dim description = t.Assembly.GetCustomAttribute(Of AssemblyDescriptionAttribute)()
                found.Add(New IntegrationAssembly With {.AssemblyName = t.Assembly.GetName().Name, .AssemblyFactoryName = t.FullName,
                                                        .Description = If(description Is Nothing, t.Name, description.Description)})
            Next
        Next
        Return found
    End Function

End Class
