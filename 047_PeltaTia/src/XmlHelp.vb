Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports Autodesk.Revit.DB

''' <summary>
''' Reads and writes settings files through XmlSerializer. The node rewrite methods expect settings
''' sections directly under a TaskConfig root element.
''' </summary>
Public Class XmlHelp
    ''' <summary>
    ''' 加载xml内容
    ''' </summary>
    ''' <typeparam name="T">泛型</typeparam>
    ''' <param name="filePath">文件路径</param>
    ''' <returns>xml泛型内容</returns>
    Public Shared Function LoadFromXml(Of T)(ByVal filePath As String) As T
        ' Nothing comes back when the file does not exist, so callers must check the result. A
        ' file that does not deserialize as T throws.
        Dim xmlObj As T = Nothing

        If File.Exists(filePath) Then
            Using sr As StreamReader = New StreamReader(filePath)
                Dim xs As XmlSerializer = New XmlSerializer(GetType(T))
                Dim xmlTemp = xs.Deserialize(sr)
                xmlObj = CType(xmlTemp, T)
                sr.Close()
            End Using
        End If

        Return xmlObj
    End Function
    ''' <summary>
    ''' 重写xml节点
    ''' </summary>
    ''' <typeparam name="T">泛型</typeparam>
    ''' <param name="filePath">文件路径</param>
    ''' <param name="xmlT">泛型对象</param>
    ''' <param name="nodeName">节点名称</param>
    Public Shared Sub RewriteXmlNode(Of T)(ByVal filePath As String, ByVal xmlT As T, ByVal nodeName As String)
        If File.Exists(filePath) Then
            Dim xdoc As XmlDocument = New Xml.XmlDocument()

            xdoc.Load(filePath)

            ' Only a direct child of the TaskConfig root is matched. When the node is absent, the
            ' file is still saved with its content unchanged.
            Dim xmlNode As Xml.XmlNode = xdoc.SelectSingleNode("/TaskConfig/" + nodeName)
            Dim xmlstr As String = SerializeToXml(Of T)(xmlT)
            Dim xdoc2 As XmlDocument = New XmlDocument()

            ' A Nothing xmlT serializes to an empty string, and LoadXml throws on that.
            xdoc2.LoadXml(xmlstr)

            If xmlNode IsNot Nothing Then
                ' Only the children are replaced, so the node keeps its own name and attributes.
                ' The serialized root element of T therefore need not be named nodeName.
                xmlNode.InnerXml = xdoc2.DocumentElement.InnerXml

            End If

            xdoc.Save(filePath)
            xdoc = Nothing
            xdoc2 = Nothing

        End If
    End Sub

    ''' <summary>
    ''' 重写xml节点
    ''' </summary>
    ''' <typeparam name="T">泛型xml</typeparam>
    ''' <param name="xdoc">xml文档</param>
    ''' <param name="xmlT">泛型对象实例</param>
    ''' <param name="nodeName">节点名称</param>
    ''' <returns>重写后的xml节点</returns>
    Public Shared Function RewriteXmlNode(Of T)(ByVal xdoc As XmlDocument, ByVal xmlT As T, ByVal nodeName As String) As XmlDocument
        ' Changes xdoc in place and returns that same instance. Nothing is written to disk, so the
        ' caller must save.
        Dim xmlNode As Xml.XmlNode = xdoc.SelectSingleNode("/TaskConfig/" + nodeName)
        Dim xmlstr As String = SerializeToXml(Of T)(xmlT)
        Dim xdoc2 As XmlDocument = New XmlDocument()

        xdoc2.LoadXml(xmlstr)

        If xmlNode IsNot Nothing Then
            xmlNode.InnerXml = xdoc2.DocumentElement.InnerXml
        End If

        Return xdoc
    End Function

    ''' <summary>
    ''' 序列化Xml方法
    ''' </summary>
    ''' <typeparam name="T">泛型</typeparam>
    ''' <param name="myObject">泛型对象实例</param>
    ''' <returns>xml字符串</returns>
    Public Shared Function SerializeToXml(Of T)(ByVal myObject As T) As String
        If Not myObject Is Nothing Then
            Dim xs = New XmlSerializer(GetType(T))
            Dim memoryStream As MemoryStream = New MemoryStream()
            Dim xmlTextWriter As XmlTextWriter = New XmlTextWriter(memoryStream, Encoding.UTF8)

            ' No indentation is written, so the whole document comes out as one line.
            xmlTextWriter.Formatting = Formatting.None
            xs.Serialize(xmlTextWriter, myObject)

            ' The reader must start from the beginning of what the writer just put into the
            ' stream.
            memoryStream.Position = 0

            Dim sb As StringBuilder = New StringBuilder()

            Using sr As StreamReader = New StreamReader(memoryStream, Encoding.UTF8)

                While sr.Peek() >= 0

                    ' Lines are joined with no separator, so any line breaks inside element text
                    ' are dropped.
                    sb.Append(sr.ReadLine())
                End While

                sr.Close()
            End Using

            xmlTextWriter.Close()

            Return sb.ToString()
        End If

        ' Nothing as input gives an empty string rather than an exception.
        Return String.Empty
    End Function

    ''' <summary>
    ''' 反序列化xml
    ''' </summary>
    ''' <typeparam name="T">泛型</typeparam>
    ''' <param name="xml">xml字符串</param>
    ''' <returns>泛型对象实例</returns>
    Public Shared Function DeserializeToObject(Of T)(ByVal xml As String) As T
        ' An empty or malformed string makes Deserialize throw, and no default object is returned.
        Dim xs = New XmlSerializer(GetType(T))
        Dim sr As New StringReader(xml)
        Dim myObject = CType(xs.Deserialize(sr), T)

        sr.Close()

        Return myObject
    End Function

    ''' <summary>
    ''' 将实体序列化并写入XML
    ''' </summary>
    ''' <typeparam name="T">泛型</typeparam>
    ''' <param name="filePath">保存文件的路径</param>
    ''' <param name="tm">泛型实体</param>
    Public Shared Sub WirteXml(Of T)(filePath As String, tm As T)
        ' An empty path is ignored silently and nothing is written.
        If String.IsNullOrEmpty(filePath) Then Return

        Using sw As StringWriter = New Utf8StringWriter()
            Dim xsn As XmlSerializerNamespaces = New XmlSerializerNamespaces()

            ' Mapping the empty prefix to the empty namespace keeps the xsi and xsd declarations
            ' off the root element.
            xsn.Add("", "")

            Dim fs As XmlSerializer = New XmlSerializer(GetType(T))

            fs.Serialize(sw, tm, xsn)

            ' FileMode.Create truncates an existing file, so earlier content is lost even if less
            ' is written.
            Dim fstream As FileStream = New FileStream(filePath, FileMode.Create, FileAccess.Write)
            Dim arr As Byte() = System.Text.Encoding.UTF8.GetBytes(sw.ToString())

            fstream.Write(arr, 0, arr.Length)
            fstream.Flush()
            fstream.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 加密xml保存
    ''' </summary>
    ''' <param name="savePath">文件保存路径</param>
    ''' <param name="xmlDoc">xml对象</param>
    ''' <returns>是否保存成功</returns>
    Public Shared Function SaveEncryptContent(savePath As String, xmlDoc As XmlDocument) As Boolean
        Try
            ' Returns True on success. A failure always surfaces as an exception rather than
            ' False.
            Dim data As String = DEncrypt.Encrypt(xmlDoc.InnerXml)
            File.WriteAllText(savePath, data)
            Return True
        Catch ex As Exception
            Throw New NotImplementedException(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' 获取解密xml的内容
    ''' </summary>
    ''' <param name="path">文件路径</param>
    ''' <returns>xml节点</returns>
    Public Shared Function GetDecryptContent(path As String) As XmlDocument
        ' Reads what SaveEncryptContent wrote. A missing file throws, and so does text that does
        ' not decrypt to well-formed XML.
        Dim str As String = File.ReadAllText(path)
        Dim RemoveSomeData As String = DEncrypt.Decrypt(str)
        Dim newdoc As New XmlDocument

        newdoc.LoadXml(RemoveSomeData)

        Return newdoc
    End Function

    Private Class Utf8StringWriter
        Inherits StringWriter

        Public Overrides ReadOnly Property Encoding As System.Text.Encoding
            Get
                Return System.Text.Encoding.UTF8
            End Get
        End Property
    End Class
End Class
