''' <summary>
''' Holds a set of unique name strings plus an Origin text, and moves the whole object to and from
''' an XML file. GetFromFile reads a Unicode-encoded file and deserializes a complete instance from
''' it. WriteToFile serializes the current instance in the same encoding and replaces any existing
''' file contents rather than appending to them.
''' </summary>
Public Class SerializableSelectionOfNames
    Public Origin As String
    Public Names As New HashSet(Of String)

    Shared Function GetFromFile(FileAddress As String) As SerializableSelectionOfNames
        Dim XMLserializer As New Xml.Serialization.XmlSerializer(GetType(SerializableSelectionOfNames))
        Using MyStreamReader As System.IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(FileAddress, System.Text.Encoding.Unicode)
            GetFromFile = CType(XMLserializer.Deserialize(MyStreamReader), SerializableSelectionOfNames)
        End Using
    End Function
    Friend Sub WriteToFile(FileAddress As String)
        Dim XMLserializer As New Xml.Serialization.XmlSerializer(GetType(SerializableSelectionOfNames))
        Using MyStreamWriter As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(FileAddress, False, System.Text.Encoding.Unicode) '(The parameter   False  tells the function not to append)
            XMLserializer.Serialize(MyStreamWriter, Me)
        End Using
    End Sub
End Class
