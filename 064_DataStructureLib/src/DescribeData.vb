' Builds description data from an XML element. The element's own attributes fill the inherited
' DescribeItem fields and act as defaults, while its DescribeItem child elements become a list of
' per-key overrides. The getters find a child by Name and fall back to the base value when the key
' is blank or unmatched, or when the child's field is blank. Instances come only from the two
' shared Create methods, because the constructor is private.
Imports System.Xml
''' <summary>
''' 说明实体数据
''' </summary>
Public Class DescribeData
    Inherits DescribeItem

    Private mList As List(Of DescribeItem) = New List(Of DescribeItem)

    Private Sub New()
    End Sub
    Public Function GetFocusedSketchFile(Optional ByVal key As String = Nothing) As String

        ' For example, if key "A" matches a child whose FocusedSketchFile is empty, the root
        ' element's value is returned instead.
        Dim pitem = Me.GetItemData(key)
        If Not pitem Is Nothing AndAlso Not String.IsNullOrWhiteSpace(pitem.FocusedSketchFile) Then
            Return pitem.FocusedSketchFile
        End If

        Return MyBase.FocusedSketchFile


    End Function
    Public Function GetFocusedExcuteName(Optional ByVal key As String = Nothing) As String
        Dim pitem = Me.GetItemData(key)
        If Not pitem Is Nothing AndAlso Not String.IsNullOrWhiteSpace(pitem.FocusedExcuteName) Then
            Return pitem.FocusedExcuteName
        End If

        Return MyBase.FocusedExcuteName
    End Function
    Public Shared Function Create(ByVal node As XmlElement) As DescribeData
        Dim blackData As DescribeData = New DescribeData()

        ' The result of Init is ignored here, so the root object is kept even when it has no
        ' sketch values.
        blackData.Init(node, blackData)

        If node.HasChildNodes Then

            ' Children that are not elements, such as comments or text, are skipped.
            For Each childNode As XmlNode In node.ChildNodes
                Dim chilenode As XmlElement = TryCast(childNode, XmlElement)
                If chilenode Is Nothing Then Continue For

                ' Scanning stops at the first element not named DescribeItem, so DescribeItem
                ' elements that come after it are never read.
                If Not chilenode.Name = "DescribeItem" Then Exit For

                Dim blackItem As DescribeItem = New DescribeItem()
                ' Children whose Init returns False are dropped, because they have no sketch key,
                ' execute name or sketch file.
                If blackItem.Init(chilenode, blackItem) Then
                    blackData.mList.Add(blackItem)
                End If
            Next
        End If
        Return blackData
    End Function
    ''' <summary>
    ''' 创建一个default实体
    ''' </summary>
    Public Shared Function Create(ByVal Describe As String, ByVal FocusedExcuteName As String,
                                  ByVal IsReLoadFocusedExcute As Boolean, ByVal FocusedSketchFile As String,
                                   ByVal FocusedSketchFileKey As String, ByVal ButtonExcuteName As String) As DescribeData

        Dim blackData As DescribeData = New DescribeData()

        blackData.Describe = Describe
        blackData.FocusedExcuteName = FocusedExcuteName
        blackData.IsReLoadFocusedExcute = IsReLoadFocusedExcute
        blackData.FocusedSketchFile = FocusedSketchFile
        blackData.FocusedSketchFileKey = FocusedSketchFileKey
        blackData.ButtonExcuteName = ButtonExcuteName

        Return blackData

    End Function

    Private Function GetItemData(ByVal key As String) As DescribeItem
        If String.IsNullOrWhiteSpace(key) Then Return Nothing

        For Each item As DescribeItem In Me.mList
            ' The comparison is case-sensitive, and when names repeat the first matching child
            ' wins.
            If item.Name = key Then
                Return item
            End If
        Next

        Return Nothing
    End Function
End Class
