' Stand-in for the maker's UI library (not part of this program): SydaRa.Objects.Serialization.
Namespace SydaRa.Objects

    ''' <summary>
    ''' XML serialization with XmlSerializer. An object becomes an element named after its type,
    ''' without xmlns:xsi/xsd declarations.
    ''' </summary>
    Public Class Serialization

        Public Shared Function Serialize(ByVal Obj As Object, ByVal [Namespace] As String) As XmlElement
            Dim Serializer As New System.Xml.Serialization.XmlSerializer(Obj.GetType(), [Namespace])
            Dim Names As New System.Xml.Serialization.XmlSerializerNamespaces()
            Names.Add("", If([Namespace], ""))
            Dim Text As New System.IO.StringWriter()
            Serializer.Serialize(Text, Obj, Names)
            Dim Doc As New XmlDocument()
            Doc.LoadXml(Text.ToString())
            Return Doc.DocumentElement
        End Function

        Public Shared Function Deserialize(ByVal Element As XmlElement, ByVal T As Type) As Object
            Dim Serializer As New System.Xml.Serialization.XmlSerializer(T)
            Return Serializer.Deserialize(New XmlNodeReader(Element))
        End Function

        ''' <summary>Writes the object as the content of a document element named RootName.</summary>
        Public Shared Sub SaveObjectToDisk(ByVal Obj As Object, ByVal Path As String, ByVal RootName As String)
            Dim Doc As New XmlDocument()
            Dim Root As XmlElement = Doc.CreateElement(RootName)
            Doc.AppendChild(Root)
            Root.AppendChild(Doc.ImportNode(Serialize(Obj, ""), True))
            Doc.Save(Path)
        End Sub

        ''' <summary>Reads back the first element under the document element named RootName.</summary>
        Public Shared Function LoadObjectFromDisk(ByVal T As Type, ByVal Path As String, ByVal RootName As String) As Object
            Dim Doc As New XmlDocument()
            Doc.Load(Path)
            If Doc.DocumentElement Is Nothing OrElse Doc.DocumentElement.Name <> RootName Then
                Throw New XmlException("The file " & Path & " has no """ & RootName & """ root element.")
            End If
            For Each Node As XmlNode In Doc.DocumentElement.ChildNodes
                If TypeOf Node Is XmlElement Then Return Deserialize(CType(Node, XmlElement), T)
            Next
            Throw New XmlException("The file " & Path & " holds no object.")
        End Function
    End Class

End Namespace
