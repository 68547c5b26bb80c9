' Groups stair runs with the landings that touch them, for building stair plan drawings. Each Run
' takes a StairsRun, stores the first curve of its stairs path, and then looks for one landing
' near the run's top and one near its bottom. Each search intersects a padded search box with a
' box built for every candidate landing. Both searches share FindLinding, which records the first
' matching landing and appends its id to IdList, where the run id and any board ids also collect.
' GetLevelMInZ on Staircases finds the lowest base level under a given height.
#Region "引用"
Imports System.Runtime.InteropServices
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.UI.Selection
Imports System
Imports Autodesk.Revit.DB.Structure
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Math
Imports System.Windows.Forms
Imports DevExpress.Office.Utils
Imports RevitGeometryLib
Imports Autodesk.Revit.DB.Visual
Imports RevitLibIxreVik.RevitPropertyClass

Imports Autodesk.Revit.UI.ExternalCommandData
Imports System.Windows
Imports RevitLibIxreVik.RevitClass
Imports Autodesk.Revit.DB.Events
Imports GraphicsMathLib
Imports ComponentFunctionLib
Imports RevitLibIxreVik

#End Region
Partial Public Class CreateStairsFrm
    Inherits System.Windows.Forms.Form
#Region "楼梯平面图"
    Partial Public Class Staircases
        ''' <summary>
        ''' Returns the lowest elevation among the stairs' 底部标高 levels that lie strictly below Z, or
        ''' Z itself when none do; for levels at 0, 3 and 6 with Z = 5 the result is 0, and with Z =
        ''' -1 it is -1.
        ''' </summary>
        Public Function GetLevelMInZ(doc As Document, Z As Double) As Double
            Dim lis As New List(Of Double)
            For Each stair In Stairs
                ' Stairs without this parameter are skipped, so First is never called on an empty
                ' result.
                If Not stair.GetParameters("底部标高").Count > 0 Then Continue For
                Dim level = doc.GetElement(stair.GetParameters("底部标高").First.AsElementId)
                If DirectCast(level, Level).Elevation < Z Then
                    lis.Add(DirectCast(level, Level).Elevation)
                End If
            Next
            If lis.Count > 0 Then
                Return lis.Min
            End If
            Return Z
        End Function
    End Class
    ''' <summary>
    ''' 梯段类
    ''' </summary>
    Public Class Run
        Public pRun As StairsRun
        Public Board As Element
        Public LowBoard As Element
        ''' <summary>
        ''' Integer ids of the run, then of each matched upper and lower landing, then of boards
        ''' added through AddBoardId and AddLowBoardId, in call order.
        ''' </summary>
        Public IdList As New List(Of Integer)
        Public Landing As StairsLanding
        Public LowerLanding As StairsLanding
        ''' <summary>
        ''' These flags stay False, and the matching landing fields stay Nothing, when no candidate
        ''' intersects the search box.
        ''' </summary>
        Public HasLanding As Boolean = False
        Public HasLowLanding As Boolean = False
        Public HasLowBoard As Boolean = False
        Public cur As Curve
        Sub New(doc As Document, tempRun As StairsRun, transfrom As Transform, _landingList As List(Of StairsLanding))
            pRun = tempRun
            IdList.Add(tempRun.Id.IntegerValue)
            ' cur and pRun must be set before the two landing searches, which read both.
            cur = tempRun.GetStairsPath.ToList.First
            GetLandings(doc, transfrom, _landingList)
            GetLowerLandings(doc, transfrom, _landingList)
        End Sub
        Public Sub GetLandings(doc As Document, transfrom As Transform, ByRef _landingList As List(Of StairsLanding))
            ' Searches at the run's top: the box is centred on the highest Z of the run's edges,
            ' spans the path endpoints in the transform's local X and Y, and is padded on each
            ' side; with local X of 0 and 10 ft the box runs from about -0.49 to 10.49 ft.
            Dim startPoint = cur.GetEndPoint(0)
            Dim endpoint = cur.GetEndPoint(1)
            Dim edgeList As List(Of Edge) = GetAllEdgeList(doc, pRun)
            Dim maxZ = GetMaxZByEdge(edgeList)
            Dim tempBox As New BoundingBoxXYZ
            tempBox.Transform = transfrom
            Dim newstart = transfrom.Inverse.OfPoint(startPoint)
            Dim newend = transfrom.Inverse.OfPoint(endpoint)
            ' Dividing by 304.8 turns millimetres into Revit's internal feet, giving 150 mm in X
            ' and 200 mm above and below in Z, while 300 / 3000 gives 0.1 ft in Y.
            tempBox.Min = New XYZ(Math.Min(newstart.X, newend.X) - 150 / 304.8, Math.Min(newstart.Y, newend.Y) - 300 / 3000, maxZ - 200 / 304.8)
            tempBox.Max = New XYZ(Math.Max(newstart.X, newend.X) + 150 / 304.8, Math.Max(newstart.Y, newend.Y) + 300 / 3000, maxZ + 200 / 304.8)
            HasLanding = FindLinding(doc, transfrom, tempBox, _landingList, Landing)
        End Sub
        Public Sub GetLowerLandings(doc As Document, transfrom As Transform, ByRef _landingList As List(Of StairsLanding))
            Dim startPoint = cur.GetEndPoint(0)
            Dim endpoint = cur.GetEndPoint(1)
            Dim edgeList As List(Of Edge) = GetAllEdgeList(doc, pRun)
            ' Same box as GetLandings but centred on the lowest edge Z, so it finds the landing
            ' the run starts from.
            Dim minZ = GetMinZByEdge(edgeList)
            Dim tempBox As New BoundingBoxXYZ
            tempBox.Transform = transfrom
            Dim newstart = transfrom.Inverse.OfPoint(startPoint)
            Dim newend = transfrom.Inverse.OfPoint(endpoint)
            tempBox.Min = New XYZ(Math.Min(newstart.X, newend.X) - 150 / 304.8, Math.Min(newstart.Y, newend.Y) - 300 / 3000, minZ - 200 / 304.8)
            tempBox.Max = New XYZ(Math.Max(newstart.X, newend.X) + 150 / 304.8, Math.Max(newstart.Y, newend.Y) + 300 / 3000, minZ + 200 / 304.8)
            HasLowLanding = FindLinding(doc, transfrom, tempBox, _landingList, LowerLanding)
        End Sub
        ''' <summary>
        ''' Checks landings in list order and stops at the first whose box intersects tempBox; on no
        ''' match the ByRef Landing is left unchanged and False is returned.
        ''' </summary>
        Private Function FindLinding(doc As Document, transfrom As Transform, tempBox As BoundingBoxXYZ, _landingList As List(Of StairsLanding), ByRef Landing As StairsLanding) As Boolean
            For Each tempLanding As StairsLanding In _landingList
                Dim min As XYZ = Nothing
                Dim max As XYZ = Nothing
                GetMinMaxByEdgeAndTranf(doc, transfrom, tempLanding.Id, min, max)
                ' Landings for which the helper yields no extent are ignored.
                If min Is Nothing OrElse max Is Nothing Then Continue For
                Dim oldBox As BoundingBoxXYZ = tempLanding.get_BoundingBox(doc.ActiveView)
                '碰撞，平台标高与梯段标高相等
                Dim newBox As New BoundingBoxXYZ
                newBox.Transform = transfrom
                '相对高度
                If tempLanding.GetParameters("相对高度").Count > 0 AndAlso oldBox.Max.Z - oldBox.Min.Z >= tempLanding.GetParameters("相对高度").First.AsDouble Then
                    newBox.Max = New XYZ(max.X, max.Y, oldBox.Min.Z + tempLanding.GetParameters("相对高度").First.AsDouble)
                    If tempLanding.GetParameters("总厚度").Count > 0 Then
                        newBox.Min = New XYZ(min.X, min.Y, newBox.Max.Z - tempLanding.GetParameters("总厚度").First.AsDouble)
                    Else
                        Dim edgeList As List(Of Edge) = GetAllEdgeList(doc, tempLanding)
                        Dim minZ = GetMinZByEdge(edgeList)
                        newBox.Min = New XYZ(min.X, min.Y, minZ)
                    End If
                Else
                    ' Otherwise the Z span comes straight from the landing's edges.
                    Dim edgeList As List(Of Edge) = GetAllEdgeList(doc, tempLanding)
                    Dim maxZ = GetMaxZByEdge(edgeList)
                    Dim minZ = GetMinZByEdge(edgeList)
                    newBox.Max = New XYZ(max.X, max.Y, maxZ)
                    newBox.Min = New XYZ(min.X, min.Y, minZ)
                End If
                If IsTwoBoundingBoxIntersect(tempBox, newBox) Then
                    Landing = tempLanding
                    ' Each match appends an id, so running both searches can add two landing ids.
                    IdList.Add(tempLanding.Id.IntegerValue)
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Does nothing when no board has been assigned.
        ''' </summary>
        Public Sub AddBoardId()
            If Board Is Nothing Then Exit Sub
            IdList.Add(Board.Id.IntegerValue)
        End Sub
        Public Sub AddLowBoardId()
            If LowBoard Is Nothing Then Exit Sub
            IdList.Add(LowBoard.Id.IntegerValue)
        End Sub
    End Class
#End Region
End Class
