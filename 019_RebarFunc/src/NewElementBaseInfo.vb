' Holds one element with its class name, top and bottom heights and graphics blocks, fetching its
' solid only when first asked for.
Imports Autodesk.Revit.DB
Imports RevitGeometryLib
Imports CadLib

Public Class NewElementBaseInfo
    Public elem As Element = Nothing
    Public className As String = ""
    Public upHeight As Double = 0 '构建顶标高
    Public downHeight As Double = 0 '构建底标高
    Public objGraphy As GraphicsBlock = Nothing
    Public CrossObj As GraphicsBlock = Nothing
    Public centerLine As GraphicsBlock = Nothing

    Private _Solid As Solid = Nothing
    Public ReadOnly Property Solid As Solid
        Get
            ' The solid is cached once found; a Nothing result is fetched again on the next
            ' access.
            If _Solid Is Nothing Then
                _Solid = GeometryGraphy.GetSolid(elem)
            End If
            Return _Solid
        End Get
    End Property

    Public Sub New(ByVal pElem As Element, ByVal pClassName As String, ByVal pUpHeight As Double, ByVal pDownHeight As Double, ByVal pObjGraphy As GraphicsBlock, ByVal pCenterLine As GraphicsBlock)
        elem = pElem
        className = pClassName
        upHeight = pUpHeight
        downHeight = pDownHeight
        objGraphy = pObjGraphy
        centerLine = pCenterLine
    End Sub

    ''' <summary>
    ''' This form sets only the element and the two graphics blocks, leaving the heights at 0,
    ''' className empty and centerLine Nothing.
    ''' </summary>
    Public Sub New(ByVal pElem As Element, ByVal objGraphy As GraphicsBlock, ByVal CrossObj As GraphicsBlock)
        elem = pElem
        Me.objGraphy = objGraphy
        Me.CrossObj = CrossObj
    End Sub
End Class
