' Describes one tree node by ID, display text, parent ID and an arbitrary Data payload; the
' attributes hide every member except Text from a property grid.
Imports System.ComponentModel

''' <summary>
''' 组织、工程、分类等节点模型
''' </summary>
Public Class NodeModel
    ''' <summary>
    ''' 节点ID
    ''' </summary>
    <Browsable(False)>
    <DisplayName("ID")>
    <Description("指示数据ID")>
    Public ReadOnly Property ID As Integer
    ''' <summary>
    ''' 节点名称
    ''' </summary>
    <DisplayName("名称")>
    <Description("指示数据名称文本值。")>
    Public Property Text As String = "节点名称"
    ''' <summary>
    ''' 父节点ID
    ''' </summary>
    <Browsable(False)>
    <DisplayName("父级ID")>
    <Description("指示数据父级ID。")>
    Public ReadOnly Property ParentID As Integer
    ''' <summary>
    ''' 节点数据
    ''' </summary>
    <Browsable(False)>
    <DisplayName("节点储存数据")>
    <Description("指示节点储存数据。")>
    Public Property Data As Object
    ''' <summary>
    ''' ID and ParentID are read-only, so only this constructor sets them; Text replaces its
    ''' placeholder default even when given Nothing.
    ''' </summary>
    Sub New(id As Integer, text As String, parentId As Integer)
        Me.ID = id
        Me.Text = text
        Me.ParentID = parentId
    End Sub
End Class
