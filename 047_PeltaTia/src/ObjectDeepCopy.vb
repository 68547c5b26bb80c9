' Clones an object by serializing it into a memory stream and reading it back, using either XML or
' binary formatting.
Imports System.Xml.Serialization
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Public Class ObjectDeepCopy
    ''' <summary>
    ''' 使用XML序列化实现深拷贝
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="ot"></param>
    ''' <returns></returns>
    Public Shared Function XmlDeepCopy(Of T)(ot As T) As T
        ' XmlSerializer needs a public type with a parameterless constructor, and it copies only
        ' public members that can be both read and written.
        Dim xmlSialize As New XmlSerializer(GetType(T))
        Using mm As New MemoryStream()
            xmlSialize.Serialize(mm, ot)
            ' Rewinds the stream so that deserialization starts at the beginning of the data just
            ' written.
            mm.Position = 0
            Return CType(xmlSialize.Deserialize(mm), T)
        End Using
    End Function

    Public Shared Function BinaryDeepCopy(Of T)(ot As T) As T
        Dim formatter As New BinaryFormatter()
        Using mm As New MemoryStream()
            formatter.Serialize(mm, ot)
            mm.Position = 0
            Return CType(formatter.Deserialize(mm), T)
        End Using
    End Function

End Class
