' Stand-in for the outside BosonSerialization library, which cannot be had here. It is a small
' working replacement written from SDMClasses' calls: the text is Base64 of a BinaryFormatter stream,
' so any <Serializable()> object makes the round trip. The program that runs it must set
' EnableUnsafeBinaryFormatterSerialization.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Public Class Serializer

    Public Function SerializeObject(ByVal obj As Object) As String
        Using stream As New MemoryStream
            Dim formatter As New BinaryFormatter
            formatter.Serialize(stream, obj)
            Return Convert.ToBase64String(stream.ToArray())
        End Using
    End Function

    ''' <summary>
    ''' Gives back the object, of whatever type, that SerializeObject made the text from.
    ''' </summary>
    Public Function DeserializeObject(ByVal text As String) As Object
        Using stream As New MemoryStream(Convert.FromBase64String(text))
            Dim formatter As New BinaryFormatter
            Return formatter.Deserialize(stream)
        End Using
    End Function

End Class
