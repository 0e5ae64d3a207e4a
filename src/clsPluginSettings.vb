''' <summary>The plug-in's settings, kept by the host as XML under "General".</summary>
Public Class clsPluginSettings
    Public Property SortOrder As Byte
    Public Property Enabled As Boolean
    ''' <summary>The OPOS scale's logical device name.</summary>
    Public Property DeviceName As String = ""

    Public Shared Function DeserializeFromXML(xml As String) As clsPluginSettings
        Return CType(New Xml.Serialization.XmlSerializer(GetType(clsPluginSettings)).Deserialize(New IO.StringReader(xml)), clsPluginSettings)
    End Function

    Public Function SerializeToXML() As String
        Dim writer As New IO.StringWriter
        Call New Xml.Serialization.XmlSerializer(GetType(clsPluginSettings)).Serialize(writer, Me)
        Return writer.ToString()
    End Function
End Class
