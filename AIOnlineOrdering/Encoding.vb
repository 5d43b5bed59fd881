Imports System.IO
Imports System.Xml.Linq

Namespace Encoding

    ''' <summary>
    ''' A provider's settings (name/value pairs) as XML: &lt;Settings&gt;&lt;Setting Name="..."&gt;value&lt;/Setting&gt;&lt;/Settings&gt;.
    ''' </summary>
    Public Class SettingsEndcodingStrategryXML

        ''' <summary>
        ''' Each pair becomes one Setting element. Position is reset to 0 because Save leaves it at
        ''' the end.
        ''' </summary>
        Public Function Encode(ByVal settings As Dictionary(Of String, String)) As Stream
            Dim stream As New MemoryStream
            Call New XElement("Settings", settings.Select(Function(s) New XElement("Setting", New XAttribute("Name", s.Key), s.Value))).Save(stream)
            stream.Position = 0
            Return stream
        End Function

        Public Function Decode(ByVal stream As Stream) As Dictionary(Of String, String)
            ' ToDictionary throws if two Setting elements share a Name.
            Return XElement.Load(stream).Elements("Setting").ToDictionary(Function(s) s.@Name, Function(s) s.Value)
        End Function

    End Class

End Namespace
