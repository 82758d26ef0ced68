''' <summary>
''' Reads and writes an object's properties from and to a named XML file.
''' </summary>
Public Interface IPropertiesToXML
    Sub ReadPropertiesFromXML(ByVal filename As String)

    Sub WritePropertiesToXML(ByVal filename As String)

End Interface
