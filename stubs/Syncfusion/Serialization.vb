' Stand-in for Syncfusion.Runtime.Serialization.AppStateSerializer (application state kept under keys in an XML
' file), Syncfusion.Licensing.SyncfusionLicenseProvider and the Syncfusion.WinForms.Themes.Office2019Theme type.
Imports System.Globalization
Imports System.IO
Imports System.Xml

Namespace Syncfusion.Runtime.Serialization

    Public Enum SerializeMode
        XMLFile
    End Enum

    ''' <summary>Values stored as text under string keys; read from the XML file when created, written to it by PersistNow.</summary>
    Public Class AppStateSerializer

        Private ReadOnly m_Mode As SerializeMode
        Private ReadOnly m_FileName As String
        Private ReadOnly m_Values As New Dictionary(Of String, String)(StringComparer.Ordinal)

        Public Sub New(mode As SerializeMode, fileName As String)
            m_Mode = mode
            m_FileName = fileName
            If File.Exists(fileName) Then
                Dim doc As New XmlDocument
                doc.Load(fileName)
                For Each entry As XmlElement In doc.DocumentElement.SelectNodes("Entry")
                    m_Values(entry.GetAttribute("Key")) = entry.InnerText
                Next
            End If
        End Sub

        Public Sub SerializeObject(key As String, value As Object)
            m_Values(key) = Convert.ToString(value, CultureInfo.InvariantCulture)
        End Sub

        ''' <summary>The text stored under the key, or Nothing.</summary>
        Public Function DeserializeObject(key As String) As Object
            Dim value As String = Nothing
            If m_Values.TryGetValue(key, value) Then Return value
            Return Nothing
        End Function

        Public Sub PersistNow()
            Dim doc As New XmlDocument
            Dim root = doc.AppendChild(doc.CreateElement("AppState"))
            For Each kvp In m_Values
                Dim entry = doc.CreateElement("Entry")
                entry.SetAttribute("Key", kvp.Key)
                entry.InnerText = kvp.Value
                root.AppendChild(entry)
            Next
            Dim folder = Path.GetDirectoryName(Path.GetFullPath(m_FileName))
            If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
            doc.Save(m_FileName)
        End Sub
    End Class

End Namespace

Namespace Syncfusion.Licensing

    Public NotInheritable Class SyncfusionLicenseProvider

        Private Sub New()
        End Sub

        Friend Shared RegisteredKey As String

        Public Shared Sub RegisterLicense(licenseKey As String)
            RegisteredKey = licenseKey
        End Sub
    End Class

End Namespace

Namespace Syncfusion.WinForms.Themes

    ''' <summary>Marks the assembly that holds the Office2019 themes.</summary>
    Public Class Office2019Theme
    End Class

End Namespace
