' Sums the length of girder midline pieces covered by crossing walls, and collects those walls'
' areas for later use. A wall is kept when its vertical range crosses the girder's range and it is
' not a parallel wall that IsAnGirder accepts. Each kept wall's area (an extended area for walls
' keyed in colEndCrossWall) is appended to Poleobjs and recorded in objParam and
' colTwallSolidElem. The objParam entries are overlaid on GriderMidLine, flattened into four-item
' groups, ordered by GetOrderObjParamByPole, and summed by piece length, skipping foundation,
' retaining, curtain and column-type walls.
Option Explicit On
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Xml.XPath
Imports Autodesk.Revit.DB.Mechanical
Imports System.Math
Imports ComponentLib
Imports CadLib
Imports System.Windows
Imports CptLib
Imports DevExpress.XtraEditors

Imports System.Resources
Imports DevExpress.Data.Helpers

Imports BaseControlLib

Imports Autodesk.Revit.DB.Structure
Imports CommonLib
Imports GraphicsMathLib
Imports System.Runtime.InteropServices

Partial Public Class GriderClass
    Inherits BaseGraphy
    
    ''' <summary>
    ''' 获取输入生成的梁实体的总长度
    ''' </summary>
    Public Sub SubstractTWallLen(ByVal colCrossTwall As Collection, ByRef TWallLen As Double, ByRef Poleobjs() As GraphicsBlock, ByVal objParam As Collection, ByVal colEndCrossWall As Collection, ByRef colTwallSolidElem As Collection, ByRef col3DCheckId As Collection)
        ' Both collections are filled below, so Nothing is replaced here; only colTwallSolidElem
        ' is ByRef, so the caller sees that new collection but not a new objParam.
        If objParam Is Nothing Then
            objParam = New Collection
        End If
        If colTwallSolidElem Is Nothing Then
            colTwallSolidElem = New Collection
        End If
        ' The length is reset before the early exit, so an empty or Nothing colCrossTwall yields 0
        ' and leaves Poleobjs untouched.
        TWallLen = 0
        Dim temWallObj As GraphicsBlock
        Dim UpWaterHeight As Integer, DownWaterHeight As Integer
        Dim DoorUpHeight As Integer, DoorDownHeight As Integer
        If colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0 Then
            Exit Sub
        End If

        Dim overObj As OverObjClass
        UpWaterHeight = 0
        DownWaterHeight = 0
        ' The girder's absolute bottom and top heights are compared below with each wall's own
        ' range through IsCross.
        Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curEle, DownWaterHeight, UpWaterHeight)
        Call ConstructGirderAreaObj(curEle)
        Dim tWallLinetypeCol As New Collection
        tWallLinetypeCol.Add(ID_Wall_Foundation, ID_Wall_Foundation)
        tWallLinetypeCol.Add(ID_Wall_Retaining, ID_Wall_Retaining)

        tWallLinetypeCol.Add(ID_Wall_Foundation_Slab_Column, ID_Wall_Foundation_Slab_Column)

        tWallLinetypeCol.Add(ID_Wall_Foundation_Column, ID_Wall_Foundation_Column)
        tWallLinetypeCol.Add(ID_Curtain_Wall, ID_Curtain_Wall)

        For Each tWallEle As Element In colCrossTwall
            DoorUpHeight = 0
            DoorDownHeight = 0
            Call MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, tWallEle, DoorDownHeight, DoorUpHeight)
            If IsCross(UpWaterHeight, DownWaterHeight, DoorUpHeight, DoorDownHeight) Then
                temWallObj = Nothing
                temWallObj = BaseGraphy.GetWallMidlineObj(tWallEle)
                If temWallObj IsNot Nothing Then
                    ' A parallel wall that IsAnGirder accepts for this wall thickness and girder
                    ' width, and whose bottom is at or below the girder top, is skipped entirely:
                    ' it adds no area, pole entry or length.
                    If GraphicsMathLib.LayerObjectClass.IsParallelObj(GriderMidLine, temWallObj) Then

                        Dim wallPly As Integer = MemoryProperDataClass.GetWallPlyByType(m_doc, tWallEle)
                        If BaseGraphy.IsAnGirder(temWallObj, wallPly, GriderMidLine, CInt(width)) AndAlso DoorDownHeight <= UpWaterHeight Then
                            Continue For
                        End If
                    End If
                    Dim SubstractWallObj As GraphicsBlock = Nothing
                    ' colEndCrossWall is keyed by the element id as a string, and its item for
                    ' that key is passed on to build the extended area.
                    If colEndCrossWall IsNot Nothing AndAlso colEndCrossWall.Count > 0 AndAlso colEndCrossWall.Contains(tWallEle.Id.IntegerValue.ToString) Then
                        Dim civilGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tWallEle)
                        SubstractWallObj = BaseGraphy.ConstructExtensionWallAreaObj(tWallEle, civilGraphy, colEndCrossWall.Item(tWallEle.Id.IntegerValue.ToString), Poleobjs)

                    Else
                        SubstractWallObj = BaseGraphy.GetWallGraphy(tWallEle)
                    End If
                    ' The array grows by one per kept wall; a 2-element array becomes 3 and the
                    ' new area is stored at index 2.
                    If Poleobjs Is Nothing Then
                        ReDim Poleobjs(0)
                    Else
                        ReDim Preserve Poleobjs(Poleobjs.Length)
                    End If
                    Poleobjs(Poleobjs.Length - 1) = SubstractWallObj
                    overObj = New OverObjClass
                    overObj.obj = SubstractWallObj
                    overObj.id = tWallEle.Id.IntegerValue
                    overObj.upHeight = DoorDownHeight
                    overObj.downHeight = DoorUpHeight
                    objParam.Add(overObj)
                    colTwallSolidElem.Add(tWallEle)
                End If
            End If
        Next

        Dim ordListpObjParam As New Collection
        If Not objParam Is Nothing AndAlso objParam.Count > 0 Then

            For Each obj As OverObjClass In objParam

                ' Entries with id 0 or no area object are skipped, including any that the caller
                ' passed in through objParam.
                If Not IsDBNull(obj.id) AndAlso obj.id <> 0 AndAlso Not obj.obj Is Nothing Then
                    Dim graphy() As GraphicsBlock = Nothing
                    ' Each wall area is overlaid on the girder midline, and every resulting piece
                    ' is stored as a group of piece, upHeight, downHeight and id; the Step 4 loop
                    ' below depends on this order.
                    Call OverlayClass.GetOverObj1Graphy(CadObj, GriderMidLine, obj.obj, graphy)
                    If Not graphy Is Nothing Then

                        For Each gy In graphy
                            ordListpObjParam.Add(gy)
                            ordListpObjParam.Add(obj.upHeight)
                            ordListpObjParam.Add(obj.downHeight)
                            ordListpObjParam.Add(obj.id)
                        Next
                    End If
                End If
            Next
        End If

        Dim col As Collection = Nothing
        Call GetOrderObjParamByPole(GriderMidLine, ordListpObjParam, col)
        If Not col Is Nothing AndAlso Not col.Count = 0 Then
            If Not col Is Nothing AndAlso col.Count > 0 Then
                ' i visits the start of each group, so col(i) is the piece and col(i + 3) is the
                ' element id; 8 items give i = 1 and 5.
                For i = 1 To col.Count Step 4
                    If Not IsDBNull(col(i + 3)) AndAlso Not col(i + 3) = 0 Then
                        Dim symType As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(col(i + 3))), m_doc, CutDoorClassName)
                        ' Only pieces whose wall class is outside these types add length; with
                        ' pieces of 300 and 500 where the second belongs to a retaining wall,
                        ' TWallLen ends at 300.
                        If Not symType = ID_Wall_Foundation AndAlso Not symType = ID_Wall_Retaining AndAlso Not symType = ID_Curtain_Wall AndAlso Not symType = ID_Wall_Foundation_Column AndAlso Not symType = ID_Wall_Foundation_Slab_Column AndAlso Not symType = ID_Wall_Foundation_Slab_Column Then
                            TWallLen = TWallLen + CType(col.Item(i), GraphicsBlock).CalcLen
                        End If

                    End If
                Next
            End If
        End If
    End Sub
End Class
