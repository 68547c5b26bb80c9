' Abstract base for calculation parameter tables. Each subclass exposes its backing list through
' Item and handles its own XML through ReadXmlNode and WriteXmlNode. Items, Add, Remove, Clear and
' the IListSource binding all work on that one list. CopyTo reuses the XML write and read pair to
' copy one table into another.
Imports System.ComponentModel

Namespace AzData.CalcParameter
    ''' <summary>
    ''' 定义系统计算参数管理类的抽象基类
    ''' </summary>
    Public MustInherit Class AzProjConfigModel
        Implements IListSource


        <Browsable(False)>
        Protected MustOverride ReadOnly Property DataType As Type

        Friend MustOverride Sub ReadXmlNode(nodeXml As Xml.XmlElement)
        Friend MustOverride Sub WriteXmlNode(nodeParent As Xml.XmlElement)


        ''' <summary>
        ''' 当前计算参数所依据的规范名称，如果不存在则为Nothing
        ''' </summary>
        <DisplayName("规范名称"), Description("当前计算参数所依据的规范名称，如果不存在则为Nothing")>
        Public Property CodeName As String


        <Browsable(False)>
        Public MustOverride ReadOnly Property DataName As String


        <Browsable(False)>
        Public MustOverride ReadOnly Property FormatType As String
        ''' <summary>
        ''' 根据 Xml 结点数据返回当前管理的数据类型
        ''' </summary>
        ''' <param name="nodeXml">要读取的节点数据</param>
        Public MustOverride Function InitByXmlNode(nodeXml As Xml.XmlElement) As Boolean


        Protected MustOverride ReadOnly Property Item As IList
        ''' <summary>
        ''' Returns a new array holding the current entries, so changing the array does not change
        ''' the table. An empty array is returned when Item is Nothing or empty.
        ''' </summary>
        Public ReadOnly Property Items As Object()
            Get
                Dim result(-1) As Object
                If Item Is Nothing OrElse Item.Count = 0 Then
                    Return result
                End If
                ReDim result(Item.Count - 1)
                For i = 0 To Item.Count - 1
                    result(i) = Item(i)
                Next
                Return result
            End Get
        End Property


        ''' <summary>
        ''' Works only between objects of the same runtime type. It writes this table under a
        ''' temporary element, then has the destination read the first child of that element. The
        ''' destination's ReadXmlNode decides whether its existing entries are kept or replaced.
        ''' </summary>
        Protected Friend Function CopyTo(ByRef destCalcParameter As AzProjConfigModel) As Boolean

            If destCalcParameter.GetType IsNot Me.GetType Then
                Return False
            End If
            Dim nodeXml = (New Xml.XmlDocument).CreateElement(DataName)
            WriteXmlNode(nodeXml)
            destCalcParameter.ReadXmlNode(nodeXml.ChildNodes(0))
            Return True
        End Function


        ''' <summary>
        ''' The returned index is the value's position after the subclass Sort, so it can differ
        ''' from the position where it was added. IndexOf returns the first equal entry.
        ''' </summary>
        Public Function Add(value As Object) As Integer

            Item.Add(value)
            Me.Sort()
            Return Item.IndexOf(value)
        End Function


        Public Sub Remove(value As Object)

            Item.Remove(value)
        End Sub


        Public Sub RemoveAt(index As Integer)

            Item.RemoveAt(index)
        End Sub


        Public Overridable Sub Clear()

            Item.Clear()
        End Sub


        Public MustOverride Sub Sort()


        ''' <summary>
        ''' False tells data binding that GetList returns the entries themselves, not a list of
        ''' lists.
        ''' </summary>
        Private ReadOnly Property ContainsListCollection As Boolean Implements IListSource.ContainsListCollection
            Get
                Return False
            End Get
        End Property


        Private Function GetList() As System.Collections.IList Implements IListSource.GetList
            Return Item
        End Function
    End Class
End Namespace
