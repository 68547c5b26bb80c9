' Computes the area that crossing poles add to the board element curEle, filtering candidate poles
' by height, plan overlap and size, then summing qualifying ones. GetPoleArea first collects into
' areaObjPoleParam each pole whose height range passes IsCross against the board and whose area
' graphic overlaps the board's and exceeds condition. It then passes that list and the board to
' GetOverObj and sums areas from the returned set according to component class. Ids from that set
' are recorded in the caller's col3DCheckId.
Imports System
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection


Imports CPTCalc.PubModule
Imports ComponentLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib
Imports RevitCXConversionLib
Imports CadLib
Imports System.Data.SqlClient
Imports System.Data.OleDb

Partial Public Class BoardClass
    Inherits BaseGraphy

    Public Function GetPoleArea(ByVal colCrossPole As Collection, ByVal areaGraphy As GraphicsBlock, ByVal addrObjs() As GraphicsBlock, ByVal condition As Double, ByRef poleObjsLimit() As GraphicsBlock, ByRef areaObjPoleParam As Collection, ByRef col3DCheckId As Collection) As Double
        Dim area As Double = 0
        areaObjPoleParam = New Collection
        ' On null or empty input the result is 0 and areaObjPoleParam has already been replaced by
        ' an empty collection; col3DCheckId is left unchanged.
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
            Return 0
        Else
            Dim boxBoard = curEle.get_BoundingBox(m_doc.GetElement(curEle.OwnerViewId))
            ' Bounding box Z values are in Revit's internal feet, and multiplying by 304.8
            ' converts them to millimetres, e.g. 10 ft becomes 3048 mm.
            Dim boardHighestH = boxBoard.Max.Z * 304.8
            Dim boardLowestH = boxBoard.Min.Z * 304.8
            For Each elementPole As Element In colCrossPole
                Dim upPole = 0
                Dim downPole = 0
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, elementPole, upPole, downPole)
                ' The board's and pole's top and bottom heights, with 0 as the last argument,
                ' decide whether this pole is examined further.
                If IsCross(boardHighestH, boardLowestH, upPole, downPole, 0) Then
                    Dim polePartGraphy As GraphicsBlock = Nothing

                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, elementPole, polePartGraphy)

                    ' When no area graphic comes back, GetUpGraphy supplies one; a pole with
                    ' neither is skipped.
                    If polePartGraphy Is Nothing Then
                        polePartGraphy = GetUpGraphy(m_doc, m_app, elementPole)
                    End If
                    If polePartGraphy IsNot Nothing Then
                        If OverlayClass.IsOverGraphy1(areaGraphy, polePartGraphy) Then
                            ' The comparison is strict, so a pole whose area equals condition is
                            ' excluded.
                            If polePartGraphy.CalcArea > condition Then
                                If areaObjPoleParam IsNot Nothing Then
                                    Dim param As New OverObjClass
                                    param.obj = polePartGraphy
                                    param.id = elementPole.Id.IntegerValue
                                    param.upHeight = upPole
                                    param.downHeight = downPole
                                    areaObjPoleParam.Add(param)
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' The board is wrapped like the poles, with its own graphic and heights, so GetOverObj
            ' can compare it against the candidates and return the matches in colPole.
            Dim mainobj As New OverObjClass
            mainobj.obj = areaGraphy
            mainobj.id = curEle.Id.IntegerValue
            mainobj.upHeight = boardHighestH
            mainobj.downHeight = boardLowestH

            Dim colPole As Collection = Nothing
            GetOverObj(mainobj, areaObjPoleParam, colPole)
            If colPole IsNot Nothing AndAlso colPole.Count > 0 Then
                Dim count = colPole.Count
                ' VB Collection indices start at 1.
                For z = 1 To count
                    Dim obj = CType(colPole.Item(z), OverObjClass)
                    If Not IsDBNull(obj.id) AndAlso obj.id <> 0 Then
                        ' The component class name decides whether this pole's area is added; its
                        ' id is recorded for 3D checking regardless.
                        Dim tempClass = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(obj.id)), m_doc, "")
                        If tempClass = "" OrElse tempClass = "" _
                        OrElse tempClass = "" OrElse tempClass = "" _
                        OrElse tempClass = "" OrElse tempClass = "" Then
                            area += obj.obj.CalcArea
                        End If
                        ' Collection.Add throws on a duplicate key, so the id string is checked
                        ' first; col3DCheckId is not created here and must come from the caller.
                        If col3DCheckId.Contains(obj.id.ToString) = False Then
                            col3DCheckId.Add(obj.id, obj.id.ToString)
                        End If
                    End If
                Next
            End If

            Return area
        End If
    End Function
    Public Function IsMultiplyDraw(ByVal elem As Element, ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal boardGraphy As GraphicsBlock) As Boolean
        Dim res As Boolean = False

        Return res
    End Function
End Class
