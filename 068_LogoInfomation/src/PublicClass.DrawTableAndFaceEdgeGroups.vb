' Draws a rebar schedule into a Revit view as detail lines and text notes, and extracts edges and
' faces from element geometry. DrawTable sizes a grid from the title count and the row count, then
' fills it cell by cell through GetRebarValue. Shape columns are drawn either by DrawGJShapeClass
' or by rebuilding a shape from ImgPublicClass output plus parameter rows read from the database.
' The three geometry pairs share one pattern: a *List function fetches geometry with references
' computed, a *Group function collects referenced items from top-level solids, and instance
' geometry is searched only when that first pass found nothing. All drawing calls modify the
' document, so they must run inside an open transaction.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports CADLib
Imports CXSolidClass
Imports GraphicsMathLib
Imports NetExtension
Imports RebarEngine
Imports RevitCXConversionLib
Imports RevitExtension
Imports RevitGeometryLib
Imports RevitLib
Imports SqlDbOperating
Imports System.IO
Imports LockClass

Partial Public Class PublicClass

#Region "二维构件几何图形修改表格提取方法"
    ''' <summary>
    ''' 绘制表格
    ''' </summary>
    ''' <param name="x">表格x点位</param>
    ''' <param name="y">表格y点位</param>
    ''' <param name="reabrInfo">钢筋信息数据</param>
    ''' <param name="doc">révit文档</param>
    ''' <param name="view">视图</param>
    ''' <param name="tablename">表名称</param>
    ''' <param name="textTypeList">文本类型--(0标题，1数据)</param>
    ''' <param name="titleList">标题行集合</param>
    Private Shared Sub DrawTable(ByVal x As Double, ByVal y As Double, ByVal reabrInfo As List(Of RebarDataClass), ByVal doc As Document, ByVal view As View, ByVal tablename As String, ByVal textTypeList As List(Of TextNoteType), ByVal titleList As List(Of String), ByVal getBhList As List(Of Dictionary(Of String, List(Of ElementId))))
        ' Crop parameters are looked up by their localized display names. When the view has them,
        ' cropping and the visible crop boundary are both switched off, so a table drawn at an
        ' arbitrary (x, y) is not clipped. Views without these parameters are left unchanged.
        If view.GetParameters("裁剪视图") IsNot Nothing AndAlso view.GetParameters("裁剪视图").Count > 0 Then
            view.GetParameters("裁剪视图")(0).Set(0)
        End If
        If view.GetParameters("裁剪区域可见") IsNot Nothing AndAlso view.GetParameters("裁剪区域可见").Count > 0 Then
            view.GetParameters("裁剪区域可见")(0).Set(0)
        End If
        ' Every column is 13 feet wide in internal units, so the grid width grows with the title
        ' count; with 5 titles, w is 65. h is the height of each band: the title band, the header
        ' band and one band per data row.
        Dim w As Integer = titleList.Count * 13
        Dim h As Integer = 3
        Dim lineLenght As Integer = 13

        Dim cRow As Integer = reabrInfo.Count
        ' hh is the full table height, (cRow + 2) * 3 = h * (cRow + 2): one band for the table
        ' name, one for the header and one per rebar row. With 2 rows, hh = 12, which matches the
        ' last row line drawn at y - h * 4.
        Dim hh As Integer = (cRow + 2) * 6 \ 2
        '绘制横向边框线
        Dim p1 As New XYZ(x, y, 0)
        ' p1/p2 form the top edge and p2_5/p3 the bottom of the title band. p3_5/p5 and p5_5/p7
        ' are the right and left outer borders, each running the full height hh.
        Dim p2 As New XYZ(x + w, y, 0)
        Dim p2_5 As New XYZ(x, y - h, 0)
        Dim p3 As New XYZ(x + w, y - h, 0)
        Dim p3_5 As New XYZ(x + w, y, 0)
        Dim p5 As New XYZ(x + w, y - hh, 0)
        Dim p5_5 As New XYZ(x, y, 0)
        Dim p7 As New XYZ(x, y - hh, 0)

        ' Interior column separators start at y - h, below the title band, so the table name spans
        ' all columns as one merged cell. titleList.Count - 1 separators are drawn; the outer
        ' borders are drawn separately.
        For i As Integer = 0 To titleList.Count - 2
            Dim p3_1 As New XYZ(x + (lineLenght * (i + 1)), y - h, 0)
            Dim p5_1 As New XYZ(x + (lineLenght * (i + 1)), y - hh, 0)
            doc.Create.NewDetailCurve(view, Line.CreateBound(p3_1, p5_1))
        Next
        ' This line is the bottom of the header band, at y - 2h.
        Dim p7_5 As New XYZ(x, y - h * 2, 0)
        Dim p8 As New XYZ(x + w, y - h * 2, 0)

        doc.Create.NewDetailCurve(view, Line.CreateBound(p7_5, p8))

        ' One line is drawn per data row at y - h * (i + 3). The last one lands exactly at y - hh,
        ' which closes the grid.
        For i As Integer = 0 To cRow - 1
            Dim p9 As New XYZ(x, y - h * (i + 3), 0)
            Dim p10 As New XYZ(x + w, y - h * (i + 3), 0)

            doc.Create.NewDetailCurve(view, Line.CreateBound(p9, p10))
        Next

        doc.Create.NewDetailCurve(view, Line.CreateBound(p1, p2)) '上横边框线
        doc.Create.NewDetailCurve(view, Line.CreateBound(p2_5, p3))

        doc.Create.NewDetailCurve(view, Line.CreateBound(p3_5, p5))
        doc.Create.NewDetailCurve(view, Line.CreateBound(p5_5, p7))

        '添加表名
        Dim p22 As New XYZ(x + Math.Abs(w / 2), y - h, 0)
        ' The table name is centred horizontally on the grid and anchored on the title band's
        ' lower line. The numeric argument passed to each note is derived from the character count
        ' at 0.007 per character.
        Dim etitle As String = tablename
        Dim groupTexthor As TextNote = CreateDetailElement.NewTextNote(doc, view, textTypeList(0), p22, Math.PI, etitle.Length * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, etitle)
        '添加标题行
        For i As Integer = 0 To titleList.Count - 1
            ' Header labels sit at y - 1.8h, inside the header band between y - h and y - 2h,
            ' centred in their column. textTypeList(2) is used here, textTypeList(3) for the 规格
            ' column and textTypeList(1) for other data, so the list needs at least four types.
            Dim p23 As New XYZ(x + lineLenght * i + lineLenght / 2, y - h * 1.8, 0)
            Dim itile As String = titleList(i)
            Dim groupText As TextNote = CreateDetailElement.NewTextNote(doc, view, textTypeList(2), p23, Math.PI, itile.Length * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, itile)
        Next
        ' These are defaults for the rounding mode, the shape length unit and the length
        ' conversion. Each is replaced by the matching entry in RebarTableStteingDic when one
        ' exists, and all four are passed unchanged to GetDrawbmp together with jtcc.
        Dim strimgqz As String = "四舍五入"
        Dim Imglengdw As String = "50毫米"
        Dim lengchange As String = "毫米单位"
        If RebarTableStteingDic.ContainsKey("imgqz") Then
            strimgqz = RebarTableStteingDic("imgqz")
        End If
        If RebarTableStteingDic.ContainsKey("Imglengdw") Then
            Imglengdw = RebarTableStteingDic("Imglengdw")
        End If
        If RebarTableStteingDic.ContainsKey("lengchange") Then
            lengchange = RebarTableStteingDic("lengchange")
        End If
        Dim jtcc As String = "0"
        If RebarTableStteingDic.ContainsKey("jtcc") Then
            jtcc = RebarTableStteingDic("jtcc")
        End If
        '绘制多钢筋信息
        Dim gcAdaption As TextNoteType = New FilteredElementCollector(doc).OfClass(GetType(TextNoteType)).ToList()(1)
        ' gcAdaption is the second TextNoteType returned by the collector, so the document must
        ' contain at least two. Its type parameters are edited in place, which affects every note
        ' already using that type. The size is set to 0.01 feet, about 3 mm.
        If gcAdaption.Parameter(BuiltInParameter.TEXT_BACKGROUND) IsNot Nothing Then
            gcAdaption.Parameter(BuiltInParameter.TEXT_BACKGROUND).Set(1)
        End If
        If gcAdaption.Parameter(BuiltInParameter.TEXT_SIZE) IsNot Nothing Then
            gcAdaption.Parameter(BuiltInParameter.TEXT_SIZE).Set(0.01)
        End If
        If gcAdaption.Parameter(BuiltInParameter.LINE_COLOR) IsNot Nothing Then
            gcAdaption.Parameter(BuiltInParameter.LINE_COLOR).Set(0)
        End If
        Dim yy = y - h * 2.8
        For i As Integer = 0 To reabrInfo.Count - 1
            Dim entity As RebarDataClass = reabrInfo(i)
            ' Each data row first resolves its Revit rebar. The keys of every dictionary in
            ' getBhList are comma-separated strings whose first field is a rebar number, and the
            ' first key matching REbarID supplies the first ElementId in its list. The inner Exit
            ' For only leaves the key loop, so the reGid check is what ends the dictionary loop.
            ' If no key matches, reGid stays Nothing.
            Dim grapahBh As String = entity.REbarID
            Dim reGid As ElementId = Nothing
            For j As Integer = 0 To getBhList.Count - 1
                Dim bhList As List(Of String) = getBhList(j).Keys.ToList()
                Dim bhListCount As Integer = bhList.Count - 1
                For z As Integer = 0 To bhListCount
                    Dim bbsbhlist() As String = bhList(z).Split(","c)
                    Dim bbsbh = bbsbhlist(0)
                    If grapahBh = bbsbh Then
                        Dim elObjId = getBhList(j)(bhList(z))
                        reGid = elObjId(0)
                        Exit For
                    End If
                Next
                If (reGid IsNot Nothing) Then
                    Exit For
                End If
            Next


            ' rebarid is used only by the 钢筋简图 column; every other column reads entity directly.
            Dim rebarid As Rebar = doc.GetElement(reGid)
            Dim BmpGet As New DrawGJShapeClass()
            Dim unitmarg As Integer = 2
            ' Columns are chosen by a substring of their title, tested in order: 钢筋简图, 简图修订, 规格,
            ' then everything else. A title containing two of these phrases therefore takes the
            ' first matching branch.
            For kp As Integer = 0 To titleList.Count - 1
                If titleList(kp).Contains("钢筋简图") Then
                    Dim imgxf As New XYZ()
                    ' The vertical position y - 3h - h/2 - h(i - 1) simplifies to y - 2.5h - h·i.
                    ' For row 0 that is y - 7.5, midway between y - 6 and y - 9. Stirrups (箍筋) are
                    ' placed at the column centre, and other rebar at a quarter of the column
                    ' width.
                    If reabrInfo(i).RebarStyle <> "箍筋" Then
                        imgxf = New XYZ(x + lineLenght * kp + lineLenght / 4, y - h * 3 - (h / 2) - h * (i - 1), 0)
                    Else
                        imgxf = New XYZ(x + lineLenght * kp + lineLenght / 2, y - h * 3 - (h / 2) - h * (i - 1), 0)
                    End If

                    BmpGet.GetDrawbmp(rebarid, imgxf, doc, view, strimgqz, Imglengdw, lengchange, jtcc, gcAdaption, unitmarg)
                ElseIf titleList(kp).Contains("简图修订") Then
                    ' Pt is the target for the lower-left of the redrawn shape. It is the column's
                    ' left edge plus 500 mm and row i's bottom line, y - h(i + 3), raised by 700
                    ' mm, with both offsets converted to feet at 304.8 mm per foot.
                    Dim Pt = New XYZ(x + lineLenght * kp + 500 / 304.8, y - h * 3 - i * h + 700 / 304.8, 0)
                    Dim mbrInfo As New MBRVar
                    Dim pTLines() As LineShape = Nothing
                    Dim pTrLines() As LineShape = Nothing
                    Dim pArcs() As ArcShape = Nothing
                    Dim pTrArcs() As ArcShape = Nothing
                    Dim pmbrPts() As PointDouble = Nothing
                    Dim pBtnSymbol() As String = Nothing
                    Dim xs As Double = 1
                    '普通钢筋
                    ImgPublicClass.GetBitMapInfo(reabrInfo(i).ThNumber, False, 6500, 1300, mbrInfo, pTLines, pTrLines, pArcs, pTrArcs, pmbrPts, pBtnSymbol, xs)
                    Dim idList = New List(Of ElementId)
                    Dim minX As Double = 0
                    Dim minY As Double = 0
                    ' Lines are first drawn in the shape's own coordinates. minX and minY track
                    ' the smallest start point (Pt1) only, so end points and arcs do not affect
                    ' them, and both stay 0 when there are no lines.
                    If pTLines IsNot Nothing Then
                        minX = pTLines(0).Pt1.X
                        minY = pTLines(0).Pt1.Y
                        For Each lineItem As LineShape In pTLines
                            If minX > lineItem.Pt1.X Then
                                minX = lineItem.Pt1.X
                            End If
                            If minY > lineItem.Pt1.Y Then
                                minY = lineItem.Pt1.Y
                            End If
                            Dim ptLine As New XYZ(lineItem.Pt1.X / xs / 304.8, lineItem.Pt1.Y / xs / 304.8, 0)
                            Dim ptLine2 As New XYZ(lineItem.pt2.X / xs / 304.8, lineItem.pt2.Y / xs / 304.8, 0)
                            idList.Add(doc.Create.NewDetailCurve(view, Line.CreateBound(ptLine, ptLine2)).Id)
                        Next
                    End If

                    '绘制Arc
                    If pArcs IsNot Nothing Then
                        For Each arcItem As ArcShape In pArcs
                            ' Arc angles are mirrored (θ becomes 360 - θ) and the endpoints are
                            ' swapped so the start stays below the end. For example, an arc from
                            ' 30 to 90 degrees becomes 270 to 330, which is then converted to
                            ' radians in the XY plane.
                            Dim stArt As Double = 360 - arcItem.EndAngle
                            Dim ends As Double = 360 - arcItem.StartAngle
                            Dim orign = arcItem.OriginPt
                            Dim arcCenter As New XYZ(orign.X / xs / 304.8, orign.Y / xs / 304.8, 0)
                            Dim arcCurve = Arc.Create(arcCenter, arcItem.Radius / xs / 304.8, stArt / 180 * Math.PI, ends / 180 * Math.PI, XYZ.BasisX, XYZ.BasisY)
                            idList.Add(doc.Create.NewDetailCurve(view, arcCurve).Id)
                        Next
                    End If
                    ' Labels are added only when at least one line or arc was drawn, because the
                    ' final move shifts the whole of idList.
                    If idList.Count > 0 Then
                        '添加标注
                        Dim ds As New DataSet
                        ' Parameter rows are selected by the rebar's TableId. The map goes from
                        ' each row's name to its value, and when names repeat, the first row wins.
                        Dim sql As String = "select * from gj_dg_item_param where pid=?"
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(entity.TableId, Nothing, Nothing, Nothing)
                        g_db.QueryInterfacePara(sql, ds, "")
                        Dim modelDic As New Dictionary(Of String, String)
                        For zz As Integer = 0 To ds.Tables(0).Rows.Count - 1
                            Dim keys As String = ds.Tables(0).Rows(zz)("value")
                            Dim values As String = ds.Tables(0).Rows(zz)("name").ToString()
                            If Not modelDic.ContainsKey(values) Then
                                modelDic.Add(values, keys)
                            End If
                        Next
                        If pmbrPts IsNot Nothing Then
                            For g As Integer = 0 To pmbrPts.Length - 1
                                Dim pmbrPt = pmbrPts(g)
                                Dim pmbrValues As Double = 0
                                ' pBtnSymbol is indexed in step with pmbrPts, so it must be at
                                ' least as long. A symbol with no database row shows 0. The stored
                                ' string is converted to Double, so a non-numeric value makes this
                                ' assignment throw.
                                If modelDic.ContainsKey(pBtnSymbol(g)) Then
                                    pmbrValues = modelDic(pBtnSymbol(g))
                                End If
                                Dim t As New XYZ(pmbrPt.X / xs / 304.8 + 1, pmbrPt.Y / xs / 304.8 - 1, 0)
                                ' Each note is created at the origin and then moved to its label
                                ' point, shifted 1 foot right and 1 foot down. Its final position
                                ' is therefore set by the move, not by the creation point.
                                Dim el1 As Element = CreateDetailElement.NewTextNote(doc, view, gcAdaption, New XYZ(0, 0, 0), Math.PI, pmbrValues.ToString.Length * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, pmbrValues)
                                If el1 IsNot Nothing Then
                                    idList.Add(el1.Id)
                                    ElementTransformUtils.MoveElement(doc, el1.Id, New XYZ(t.X - 0, t.Y - 0, 0))
                                End If
                            Next
                        End If
                        ' A single move shifts the lines, arcs and labels together by Pt minus the
                        ' scaled (minX, minY), so the smallest line start lands on Pt. For
                        ' example, with minX = 200 and xs = 1, the shape's x shift is Pt.X - 0.656
                        ' ft.
                        ElementTransformUtils.MoveElements(doc, idList, New XYZ(Pt.X - (minX) / xs / 304.8, Pt.Y - (minY) / xs / 304.8, 0))
                    End If
                ElseIf titleList(kp).Contains("规格") Then
                    ' Text cells sit at y - 2.8h - h·i, inside row i's band. For row 0 that is y -
                    ' 8.4, between y - 6 and y - 9.
                    Dim t As New XYZ(x + lineLenght * kp + lineLenght / 2, y - h * 2.8 - h * (i), 0)
                    Dim etexts As String = ""
                    etexts = GetRebarValue(titleList(kp), entity)
                    Dim groupText As TextNote = CreateDetailElement.NewTextNote(doc, view, textTypeList(3), t, Math.PI, etexts.Length * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, etexts)
                Else
                    ' All remaining columns use the data text type textTypeList(1). This includes
                    ' unrecognised titles, which GetRebarValue turns into empty text.
                    Dim t As New XYZ(x + lineLenght * kp + lineLenght / 2, y - h * 2.8 - h * (i), 0)
                    Dim etexts As String = ""
                    etexts = GetRebarValue(titleList(kp), entity)
                    If titleList(kp).Contains("下料长度") Then
                        etexts = entity.RebarLen
                    End If
                    Dim groupText As TextNote = CreateDetailElement.NewTextNote(doc, view, textTypeList(1), t, Math.PI, etexts.Length * 0.007, TextAlignFlags.TEF_ALIGN_CENTER, etexts)
                End If


            Next
        Next

    End Sub
#End Region
#Region "二维详图构件类型--更新提取数据用到"
    ''' <summary>
    ''' 获取每行集合值
    ''' </summary>
    ''' <param name="titleValue"></param>
    ''' <param name="bmpGet"></param>
    ''' <returns></returns>
    Public Shared Function GetRebarValue(ByVal titleValue As String, ByVal bmpGet As RebarDataClass) As String
        Dim value As String = ""
        ' Titles are matched exactly, and a title that is not listed yields an empty string.
        Select Case titleValue
            Case "序号"
                value = bmpGet.Index
            Case "构件名称"
                value = bmpGet.GJBH
            Case "构件标记"
                value = bmpGet.TagName
            Case "钢筋编号"
                value = bmpGet.REbarID
            Case "规格"
                value = bmpGet.RebarType
            Case "钢筋归类"
                value = bmpGet.RebarStyle
            Case "根数"
                value = bmpGet.NumberL
            Case "单重(kg)"
                value = bmpGet.Dgzl
            Case "总重(Kg)"
                value = bmpGet.Hjzl
            Case "备注"
                value = bmpGet.Remark
            Case "部件归属"
                value = bmpGet.AssemblyName
            Case "图形参数"
                value = bmpGet.ImgTag
        End Select
        ' Any title containing 下料长度, even with a unit suffix, maps to RebarLen and overrides
        ' whatever the Select Case set.
        If titleValue.Contains("下料长度") Then
            value = bmpGet.RebarLen
        End If
        ' Fields that are Nothing become an empty string, so callers such as DrawTable can read
        ' .Length without a null check.
        If value Is Nothing Then
            value = ""
        End If
        Return value
    End Function
#End Region
#Region "获取立面所有的边"
    ''' <summary>
    ''' 获取立面所有边
    ''' </summary>
    ''' <param name="doc">revit文档</param>
    ''' <param name="landing">选择图元</param>
    ''' <returns></returns>
    Public Shared Function GetAllEdgeList(doc As Document, landing As Element) As List(Of Edge)
        ' References are computed so that each edge carries a Reference, which GetAllEdgeGroup
        ' uses as its filter. Non-visible objects are included as well.
        Dim viewoption As Autodesk.Revit.DB.Options = doc.Application.Create.NewGeometryOptions()
        viewoption.ComputeReferences = True
        viewoption.IncludeNonVisibleObjects = True
        Dim faces As New List(Of Edge)
        Dim eGeometryElement As GeometryElement = landing.get_Geometry(viewoption)
        If Not eGeometryElement Is Nothing Then
            If eGeometryElement.Count > 0 Then
                Dim bsuccess As Boolean = False
                ' Top-level solids are tried first. Only when none of them yields a referenced
                ' edge are GeometryInstances opened, and their symbol geometry is moved by the
                ' instance transform into model coordinates. Instances nested inside a symbol are
                ' not descended into.
                bsuccess = GetAllEdgeGroup(eGeometryElement, faces)
                If bsuccess = False Then
                    Dim geomObject As GeometryObject
                    For Each geomObject In eGeometryElement
                        If TypeOf geomObject Is GeometryInstance Then
                            Dim geomInstance As GeometryInstance = CType(geomObject, GeometryInstance)
                            Dim instGeomElem As GeometryElement = geomInstance.Symbol.get_Geometry(viewoption)
                            If instGeomElem Is Nothing Then
                                Continue For
                            End If
                            instGeomElem = instGeomElem.GetTransformed(geomInstance.Transform)
                            GetAllEdgeGroup(instGeomElem, faces)
                        End If
                    Next
                End If
            End If
        End If
        Return faces
    End Function

    ''' <summary>
    ''' Collects every edge with a non-null Reference from the solids directly in Geometry. It
    ''' returns True if at least one edge was added; empty solids, or geometry holding only
    ''' instances, return False. Results are appended to DFaces, which is never cleared here.
    ''' </summary>
    Public Shared Function GetAllEdgeGroup(Geometry As GeometryElement, ByRef DFaces As List(Of Edge)) As Boolean
        Dim bSuccess As Boolean = False
        For Each geomObject As GeometryObject In Geometry
            Dim solid As Solid = TryCast(geomObject, Solid)
            If (Not solid Is Nothing) Then
                Dim solidFaceSet As EdgeArray = solid.Edges
                For Each solidFace As Edge In solidFaceSet

                    If solidFace Is Nothing Then
                        Continue For
                    Else
                        '排除sketch的edge
                        If solidFace.Reference IsNot Nothing Then
                            bSuccess = True
                            DFaces.Add(solidFace)
                        End If
                    End If
                Next
            End If
        Next
        Return bSuccess
    End Function

#End Region
#Region "获取立面所有平面"
    ''' <summary>
    ''' 获取立面所有平面
    ''' </summary>
    ''' <param name="doc">revit文档</param>
    ''' <param name="landing">选择图元</param>
    ''' <returns></returns>
    Public Shared Function GetAllFaceList(doc As Document, landing As Element) As List(Of PlanarFace)
        ' Uses the same two-pass search as GetAllEdgeList, collecting planar faces instead of
        ' edges.
        Dim viewoption As Autodesk.Revit.DB.Options = doc.Application.Create.NewGeometryOptions()
        viewoption.ComputeReferences = True
        Dim DFaces As New List(Of PlanarFace)
        viewoption.IncludeNonVisibleObjects = True
        Dim eGeometryElement As GeometryElement = landing.get_Geometry(viewoption)
        If Not eGeometryElement Is Nothing Then
            If eGeometryElement.Count > 0 Then
                Dim bsuccess As Boolean = False
                bsuccess = GetAllPlanarFaceGroup(eGeometryElement, DFaces)
                If bsuccess = False Then
                    Dim geomObject As GeometryObject
                    For Each geomObject In eGeometryElement
                        If TypeOf geomObject Is GeometryInstance Then
                            Dim geomInstance As GeometryInstance = CType(geomObject, GeometryInstance)
                            Dim instGeomElem As GeometryElement = geomInstance.Symbol.get_Geometry(viewoption)
                            If instGeomElem Is Nothing Then
                                Continue For
                            End If
                            instGeomElem = instGeomElem.GetTransformed(geomInstance.Transform)
                            GetAllPlanarFaceGroup(instGeomElem, DFaces)
                        End If
                    Next
                End If
            End If
        End If
        Return DFaces
    End Function

    ''' <summary>
    ''' Only faces that are PlanarFace and carry a Reference are appended, and curved faces are
    ''' skipped. True means at least one planar face was found in a top-level solid.
    ''' </summary>
    Public Shared Function GetAllPlanarFaceGroup(Geometry As GeometryElement, DFaces As List(Of PlanarFace)) As Boolean
        Dim bSuccess As Boolean = False
        For Each geomObject As GeometryObject In Geometry
            Dim solid As Solid = TryCast(geomObject, Solid)
            If (Not solid Is Nothing) Then
                Dim faceItor As FaceArrayIterator = solid.Faces.ForwardIterator()
                While (faceItor.MoveNext())
                    Dim solidFace As PlanarFace = TryCast(faceItor.Current, PlanarFace)
                    If solidFace Is Nothing Then
                        Continue While
                    Else
                        '排除sketch的edge
                        If solidFace.Reference IsNot Nothing Then
                            bSuccess = True
                            DFaces.Add(solidFace)
                        End If
                    End If
                End While
            End If
        Next
        Return bSuccess
    End Function
#End Region
#Region "获取立面所有载面"
    ''' <summary>
    ''' Repeats the same search for cylindrical faces. An element whose top-level solids have only
    ''' planar faces falls through to its instances' geometry.
    ''' </summary>
    Public Shared Function GetAllCylinFaceList(doc As Document, landing As Element) As List(Of CylindricalFace)
        Dim viewoption As Autodesk.Revit.DB.Options = doc.Application.Create.NewGeometryOptions()
        viewoption.ComputeReferences = True
        viewoption.IncludeNonVisibleObjects = True
        Dim faces As New List(Of CylindricalFace)
        Dim eGeometryElement As GeometryElement = landing.get_Geometry(viewoption)
        If Not eGeometryElement Is Nothing Then
            If eGeometryElement.Count > 0 Then
                Dim bsuccess As Boolean = False
                bsuccess = GetAllCylinFaceGroup(eGeometryElement, faces)
                If bsuccess = False Then
                    Dim geomObject As GeometryObject
                    For Each geomObject In eGeometryElement
                        If TypeOf geomObject Is GeometryInstance Then
                            Dim geomInstance As GeometryInstance = CType(geomObject, GeometryInstance)
                            Dim instGeomElem As GeometryElement = geomInstance.Symbol.get_Geometry(viewoption)
                            If instGeomElem Is Nothing Then
                                Continue For
                            End If
                            instGeomElem = instGeomElem.GetTransformed(geomInstance.Transform)
                            GetAllCylinFaceGroup(instGeomElem, faces)
                        End If
                    Next
                End If
            End If
        End If
        Return faces
    End Function

    ''' <summary>
    ''' Mirrors GetAllPlanarFaceGroup with CylindricalFace as the filter type. The face iterator is
    ''' walked forward once per solid, and DFaces accumulates across calls.
    ''' </summary>
    Public Shared Function GetAllCylinFaceGroup(Geometry As GeometryElement, DFaces As List(Of CylindricalFace)) As Boolean
        Dim bSuccess As Boolean = False
        For Each geomObject As GeometryObject In Geometry
            Dim solid As Solid = TryCast(geomObject, Solid)
            If (Not solid Is Nothing) Then
                Dim faceItor As FaceArrayIterator = solid.Faces.ForwardIterator()
                While (faceItor.MoveNext())
                    Dim solidFace As CylindricalFace = TryCast(faceItor.Current, CylindricalFace)
                    If solidFace Is Nothing Then
                        Continue While
                    Else
                        '排除sketch的edge
                        If solidFace.Reference IsNot Nothing Then
                            bSuccess = True
                            DFaces.Add(solidFace)
                        End If
                    End If
                End While
            End If
        Next
        Return bSuccess
    End Function
#End Region

End Class
