' Holds a floor label, a drawing name and the element ids behind one drawing, with attributes that
' set how a property grid labels, locks or hides each value.
Imports System.ComponentModel
Imports Autodesk.Revit.DB

Public Class DrawNameClass
    Dim _drawName As String = ""
    ''' <summary>
    ''' 楼层编号
    ''' </summary>
    <DisplayName("楼层编号"), [ReadOnly](True)>
    Public Property FloorStr As String = ""
    ''' <summary>
    ''' 图纸名称
    ''' </summary>
    <DisplayName("图纸名称")>
    Public Property DrawName As String
        Get
            ' The trim happens on read and the result is stored back, so the setter keeps the raw
            ' text until the next read.
            _drawName = _drawName.Trim
            Return _drawName
        End Get
        Set(value As String)
            _drawName = value
        End Set
    End Property
    ''' <summary>
    ''' 板钢筋的ID号
    ''' </summary>
    <Browsable(False)>
    Public Property ListId As New List(Of ElementId)
End Class
