' Holds the text attributes of one XML entry and reports whether it carries anything to act on.
' Init copies the attributes from a node into the item it is given, which need not be Me, and
' returns HasSketchValue for that item.
Imports System.Xml
Public Class DescribeItem
    ''' <summary>
    ''' 键
    ''' </summary>
    Friend Property Name As String
    ''' <summary>
    ''' 说明文本
    ''' </summary>
    Public Property Describe As String

    Public Property FocusedSketchFile As String

    Public Property FocusedExcuteName As String

    ''' <summary>
    ''' 2017-09-26  新添加一列  用于记录构件设置树在窗体上的唯一标示符
    ''' </summary>
    Public Property FocusedSketchFileKey As String
    ''' <summary>
    ''' form单击控件的事件名称    如构件点击窗体中的'穿墙洞口属性编辑'按钮 执行后用到
    ''' </summary>
    Public Property ButtonExcuteName As String

    Public Property IsReLoadFocusedExcute As Boolean = False
    ''' <summary>
    ''' Returns True when any of the three focus fields holds non-whitespace text. Describe and
    ''' ButtonExcuteName do not count.
    ''' </summary>
    Public Function HasSketchValue() As Boolean
        If Not String.IsNullOrWhiteSpace(Me.FocusedSketchFileKey) Then
            Return True
        ElseIf Not String.IsNullOrWhiteSpace(Me.FocusedExcuteName) Then
            Return True
        ElseIf Not String.IsNullOrWhiteSpace(Me.FocusedSketchFile) Then
            Return True
        End If


        Return False

    End Function

    Public Function Init(ByVal node As XmlElement, ByVal item As DescribeItem) As Boolean

        ' GetAttribute returns an empty string rather than Nothing for an absent attribute, so
        ' every field set here is non-null after Init.
        item.Describe = node.GetAttribute("Describe")
        item.FocusedExcuteName = node.GetAttribute("FocusedExcuteName")
        item.FocusedSketchFile = node.GetAttribute("FocusedSketchFile")
        item.FocusedSketchFileKey = node.GetAttribute("FocusedSketchFileKey")
        item.ButtonExcuteName = node.GetAttribute("ButtonExcuteName")
        item.Name = node.GetAttribute("Name")
        Return item.HasSketchValue


    End Function
End Class
