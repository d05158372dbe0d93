Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
''' <summary>
''' Converts objects to and from strings through their type converters, to and from bytes with
''' BinaryFormatter, and fonts to and from UTF-8 XML with DataContractSerializer.
''' </summary>
Public Class SerializeUtility
    Public Shared Function SerializeByTypeConverter(ByVal value As Object) As String
        ' The converter is chosen by the runtime type of value, so a null value throws before any
        ' conversion.
        Return TypeDescriptor.GetConverter(value.GetType()).ConvertToString(value)
    End Function

    Public Shared Function DeserializeByTypeConverter(Of T)(ByVal value As String) As T
        ' The converter comes from T rather than from the text, and its Object result is narrowed
        ' to T.
        Return TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(value)
    End Function

    Public Shared Function Serialize(ByVal target As Object) As Byte()
        Using ms As New MemoryStream()
            Dim f As New BinaryFormatter()
            f.Serialize(ms, target)
            ' ToArray copies the whole written contents, independent of the stream position.
            Dim buff = ms.ToArray()
            ms.Close()
            Return buff
        End Using
    End Function

    Public Shared Function Deserialize(Of T)(ByVal buffer As Byte()) As T
        Dim ms As New MemoryStream(buffer)
        Dim f As New BinaryFormatter()
        Return CType(f.Deserialize(ms), T)
    End Function

    Public Shared Function SerializeFont(font As Font) As String
        Using ms As New MemoryStream()
            Dim types = New List(Of Type)()
            ' FontStyle and GraphicsUnit are passed as known types so the serializer accepts them
            ' within the font's data.
            types.Add(GetType(FontStyle))
            types.Add(GetType(GraphicsUnit))
            Dim serialize = New DataContractSerializer(font.GetType(), types)
            serialize.WriteObject(ms, font)
            Return System.Text.Encoding.UTF8.GetString(ms.ToArray())
        End Using
    End Function

    Public Shared Function DeserializeFont(xml As String) As Font
        Dim types = New List(Of Type)()
        types.Add(GetType(FontStyle))
        types.Add(GetType(GraphicsUnit))
        ' Uses the same known types as SerializeFont so its XML reads back, with Font as the root
        ' type.
        Dim serialize As New DataContractSerializer(GetType(Font), types)
        Using ms As New MemoryStream(System.Text.Encoding.UTF8.GetBytes(xml))
            Return CType(serialize.ReadObject(ms), Font)
        End Using
    End Function
End Class
