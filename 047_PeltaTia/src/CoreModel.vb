Imports System
Imports System.Collections.Generic
Imports System.Xml.Serialization

'专业对象
Public Class Speci_System_Speciality
    '专业名称
    <XmlAttribute("Name")>
    Property Name As String
    '专业ID
    <XmlAttribute("ID")>
    Property ID As Integer
    '与专业关联的系统列表
    <XmlElement("System")>
    Property SystemList As List(Of Speci_System_System)
End Class

'系统对象
Public Class Speci_System_System
    '系统ID
    <XmlAttribute("ID")>
    Property ID As Integer
    '系统类型
    <XmlAttribute("Type")>
    Property Type As String
    '系统Code
    <XmlAttribute("Code")>
    Property Code As String
End Class
