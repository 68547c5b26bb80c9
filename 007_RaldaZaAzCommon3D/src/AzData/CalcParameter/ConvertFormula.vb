' Holds one conversion formula and its symbols and moves them to and from XML. The Formula setter
' test-evaluates a new formula only when Symbols is set, so ReadXmlNode clears Symbols, assigns
' the formula, then rebuilds Symbols from the child elements. WriteToXml writes the same layout,
' and DeepClone chains the two through a scratch document.
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports System.Xml
Imports System.Xml.Serialization
Imports RaldaZa.NetExtension
Imports System.ComponentModel

Namespace AzData.CalcParameter
    ''' <summary>
    ''' 转换类参数基类
    ''' </summary>
    Public Class ConvertFormula
        Private _formula As String = ""
        ''' <summary>
        ''' 该参数所适应的折算规范名称
        ''' </summary>
        <Browsable(False)>
        Public Property DataName As String
        ''' <summary>
        ''' 参数类型
        ''' </summary>
        <Browsable(False)>
        Public Property FormatType As String
        ''' <summary>
        ''' 参数中涉及到的符号
        ''' </summary>
        <Browsable(False)>
        Public Property Symbols As FormulaSymbol()

        ''' <summary>
        ''' 该参数的计算式
        ''' </summary>
        <DisplayName("计算式")>
        Public Property Formula As String
            Get
                Return _formula
            End Get
            Set(value As String)
                value = value.Trim
                If value.Length = 0 Then Throw New Exception("计算公式不能为空！")

                ' Without symbols the formula is stored unchecked. ReadXmlNode clears Symbols and
                ' sets Formula before it rebuilds them, so a loaded formula is never
                ' test-evaluated.
                If Symbols Is Nothing Then
                    _formula = value
                Else
                    ' Every symbol is given the value "1", and the formula is stored only if
                    ' StringOperate.CalcSimpleStrValue4 returns True; otherwise the old formula
                    ' stays and an exception is thrown. Two symbols with the same name make
                    ' Dictionary.Add throw.
                    Dim values As New Dictionary(Of String, String)
                    Dim calcValue As Double
                    For Each fSymbol In Symbols
                        values.Add(fSymbol.Name, "1")
                    Next
                    calcValue = 0
                    If StringOperate.CalcSimpleStrValue4(value, calcValue, values) Then
                        _formula = value
                    Else
                        Throw New Exception("计算公式有误，检查是否存在未定义的符号或不合法的运算符组合！")
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' 深度克隆对象到目标对象
        ''' </summary>
        Public Sub DeepClone(ByRef destConvertFormula As ConvertFormula)
            ' The scratch element is named after DataName, and its only child is the element
            ' WriteToXml adds, which destConvertFormula then reads. destConvertFormula must
            ' already exist, and a failed read throws.
            Dim xmlDoc As New XmlDocument
            Dim xmlNode = xmlDoc.CreateElement(Me.DataName)
            Me.WriteToXml(xmlNode)
            If Not destConvertFormula.ReadXmlNode(CType(xmlNode.ChildNodes(0), XmlElement)) Then
                Throw New Exception("参数克隆失败！")
            End If
        End Sub

        Public Function ReadXmlNode(nodeXml As XmlElement) As Boolean
            Try
                ' Both layouts are accepted: DataName falls back to the element name, and
                ' FormatType falls back to a 参数类型 attribute.
                If nodeXml.HasAttribute("DataName") Then
                    Me.DataName = nodeXml.GetAttribute("DataName")
                Else
                    Me.DataName = nodeXml.Name
                End If

                If nodeXml.HasAttribute("FormatType") Then
                    Me.FormatType = nodeXml.GetAttribute("FormatType")
                Else
                    Me.FormatType = nodeXml.GetAttribute("参数类型")
                End If

                Me.Symbols = Nothing
                Me.Formula = nodeXml.GetAttribute("Formula")

                ' There is one symbol per child node, and a child that is not an element fails the
                ' cast. Any exception returns False, with the fields set before it already
                ' changed. With no children, Symbols becomes an empty array, so later Formula
                ' assignments are checked with no symbols defined.
                ReDim Me.Symbols(nodeXml.ChildNodes.Count - 1)
                For iSymb = 0 To nodeXml.ChildNodes.Count - 1
                    Dim xS = CType(nodeXml.ChildNodes(iSymb), XmlElement)
                    Me.Symbols(iSymb) = New FormulaSymbol
                    Me.Symbols(iSymb).Name = xS.GetAttribute("Name")
                    Me.Symbols(iSymb).Description = xS.GetAttribute("Description")
                    Me.Symbols(iSymb).Factor = xS.GetAttribute("Factor")
                Next
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Sub WriteToXml(nodeParent As XmlElement, Optional nodeName As String = "Parameter")
            Dim xmlNode = nodeParent.OwnerDocument.CreateElement(nodeName)
            xmlNode.SetAttribute("DataName", Me.DataName)
            xmlNode.SetAttribute("FormatType", Me.FormatType)
            xmlNode.SetAttribute("Formula", Me.Formula)
            ' When Symbols is Nothing, the element is written with no Symbol children.
            If Not Me.Symbols Is Nothing Then
                For Each fSymb In Me.Symbols
                    Dim xmlS = nodeParent.OwnerDocument.CreateElement("Symbol")
                    xmlS.SetAttribute("Name", fSymb.Name)
                    xmlS.SetAttribute("Description", fSymb.Description)
                    xmlS.SetAttribute("Factor", fSymb.Factor.ToString)
                    xmlNode.AppendChild(xmlS)
                Next
            End If
            nodeParent.AppendChild(xmlNode)
        End Sub
    End Class
End Namespace
