' Converts objects to and from XML with XmlSerializer. It can load an object from a file,
' serialize one to a single-line string, or parse one from a string. RewriteXmlNode chains
' SerializeToXml with an existing file: the serialized object's child elements replace the content
' of one node under the root element.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

Friend Class XmlHelp

    ''' <summary>
    ''' When the file does not exist the result is Nothing, which is zero or empty for value types;
    ''' malformed XML makes Deserialize throw.
    ''' </summary>
    Public Shared Function LoadFromXml(Of T)(ByVal filePath As String) As T
        Dim xo As T = Nothing

        If File.Exists(filePath) Then
            Using sr As StreamReader = New StreamReader(filePath)
                ' Convert to class object from Xml string
                Dim x As XmlSerializer = New XmlSerializer(GetType(T))
                Dim o = x.Deserialize(sr)
                xo = CType(o, T)
                sr.Close()
            End Using
        End If

        Return xo
    End Function

    Public Shared Function SerializeToXml(Of T)(ByVal myObject As T) As String

        ' A null object produces an empty string rather than an XML document.
        If myObject Is Nothing Then
            Return String.Empty
        End If

        ' Serialize object to a text file.
        Dim objClassSerialize As XmlSerializer = New XmlSerializer(GetType(T))
        Dim ms As MemoryStream = New MemoryStream()
        Dim writer As XmlTextWriter = New XmlTextWriter(ms, System.Text.Encoding.UTF8)
        writer.Formatting = Formatting.None
        objClassSerialize.Serialize(writer, myObject)
        ' Rewinds the stream so the reader starts at the serialized bytes instead of at the end.
        ms.Position = 0
        Dim sb As StringBuilder = New StringBuilder()

        Using sr As StreamReader = New StreamReader(ms, System.Text.Encoding.UTF8)

            ' ReadLine drops line terminators, so any line breaks are removed from the returned
            ' string.
            While (sr.Peek() >= 0)
                sb.Append(sr.ReadLine())
            End While

            sr.Close()
        End Using

        writer.Close()
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' 重写xml节点内容
    ''' </summary>
    ''' <param name="filePath">要重写的xml文件路径</param>
    ''' <param name="m">要重写的内容</param>
    ''' <param name="nodeName">xml节点名称</param>
    Public Shared Sub RewriteXmlNode(Of T)(ByVal filePath As String, ByVal m As T, ByVal nodeName As String)

        If File.Exists(filePath) Then

            Dim xmlDoc As XmlDocument = New XmlDocument()
            xmlDoc.Load(filePath)
            ' Only a direct child of an element named root is matched.
            Dim selectSingleNode As XmlNode = xmlDoc.SelectSingleNode("/root/" + nodeName) '获得该节点
            Dim k As String = SerializeToXml(m)
            Dim newdoc As XmlDocument = New XmlDocument()
            newdoc.LoadXml(k)
            Debug.WriteLine(newdoc.DocumentElement.InnerXml)

            If selectSingleNode IsNot Nothing Then
                ' Only the serialized root's children are copied, so the target node keeps its own
                ' name and attributes. A ParameterGroupModel, for example, contributes its
                ' ParameterName and ParameterGroup elements.
                selectSingleNode.InnerXml = newdoc.DocumentElement.InnerXml '重写值
            End If

            ' The file is saved whether or not the node was found.
            xmlDoc.Save(filePath)
            xmlDoc = Nothing
            newdoc = Nothing
        End If
    End Sub

    ''' <summary>
    ''' There is no empty-input check here; invalid XML makes Deserialize throw.
    ''' </summary>
    Public Shared Function DeserializeToObject(Of T)(ByVal xml As String) As T
        Dim xmldes As XmlSerializer = New XmlSerializer(GetType(T))
        Dim sri As StringReader = New StringReader(xml)
        Dim obj As T = CType(xmldes.Deserialize(sri), T)
        sri.Close()
        Return obj
    End Function

    Public Shared Sub WirteXml(Of T)(ByVal filePath As String, ByVal tm As T)
        ' The same writer as PeltaTia's: a null or empty path writes nothing; UTF-8 declared and written.
        PeltaTia.XmlHelp.WirteXml(filePath, tm)
    End Sub
End Class
