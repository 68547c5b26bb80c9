' Sorts every element whose bounding box meets a pole into per-kind collections held on the
' partial class, and supplies two geometry checks used alongside that sorting.
' GetAllPoleInterElems asks Intersect for the intersecting elements and routes each one by runtime
' type or by the class name that MemoryProperDataClass reports, looked up through
' g_dic_EntClassName_ClassType. Several kinds are also split into "1" and "2" collections by
' comparing element ids with curEle, so curEle must be set before the call. GetXGAreaObj turns the
' downward face of a family body solid into a GraphicsBlock and flags a volume mismatch. IsUD
' compares the areas of the top and bottom faces.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports BaseControlLib
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib

Partial Public Class PoleClass
    Inherits BaseGraphy
#Region "内部类"
    ''' <summary>
    ''' Holds one Collection per intersecting kind; nothing here creates them, so each starts as
    ''' Nothing until other code assigns it.
    ''' </summary>
    Private Class ZmInterElem
#Region "内部构件图元"
        Public colInterBoard As Collection
        Public colInterZM As Collection
        Public colInterZD As Collection
        Public colInterMTJ As Collection
        Public colInterTXJC As Collection
        Public colInterDLJC As Collection
        Public colInterJSJ As Collection
        Public colInterJCL As Collection
        Public colInterSBJC As Collection
        Public colInterZM1 As Collection
        Public colInterZM2 As Collection
        Public colInterPole As Collection
        Public colInterTWall As Collection
        Public colInterGirder As Collection
#End Region
    End Class
    ''' <summary>
    ''' Per-kind volume totals; as Doubles they read zero until assigned.
    ''' </summary>
    Private Class ZmVolumeInfo
        Public interBoardVol As Double
        Public interZDVol As Double
        Public interMTJVol As Double
        Public interJSJVol As Double
        Public interJCLVol As Double
        Public interSBJCVol As Double
        Public interTXJCVol As Double
        Public interDLJCVol As Double
        Public interZMVol As Double
        Public interPoleVol As Double
        Public interTWallVol As Double
        Public interGirderVol As Double
    End Class

    ''' <summary>
    ''' Per-kind module values, laid out like the volume holder; each reads zero until assigned.
    ''' </summary>
    Private Class ZmModuleInfo
        Public interBoardModule As Double
        Public interZMModule As Double
        Public interZDModule As Double
        Public interMTJModule As Double
        Public interTXJCModule As Double
        Public interSBJCModule As Double
        Public interDLJCModule As Double
        Public interJSJModule As Double
        Public interJCLModule As Double
        Public interPoleModule As Double
        Public interTWallModule As Double
        Public interGirderModule As Double
    End Class
#End Region
#Region "内部构件"
    ''' <summary>
    ''' Fills class-level collections and never clears them, so calling it twice for the same pole
    ''' adds each element twice. The doc argument is passed to Intersect, while class names are
    ''' resolved against each element's own Document.
    ''' </summary>
    Private Sub GetAllPoleInterElems(doc As Document, pole As Element)


        Dim colInterElems As List(Of Element)
        Dim elem As Element
        Dim entClassName As String

        '所有与柱子相交的图元
        colInterElems = Intersect.GetAllIntersectElemInBox(doc, pole, False, False, False)
        ' A Nothing result leaves every collection untouched.
        If colInterElems IsNot Nothing Then
            For Each elem In colInterElems
                ' The pole itself comes back from its own box test, so it is skipped by id.
                If elem.Id.IntegerValue <> pole.Id.IntegerValue Then
                    ' Elements in category id -2000123 are dropped before any sorting, and a
                    ' Nothing category passes on.
                    If elem.Category IsNot Nothing AndAlso elem.Category.Id.IntegerValue = -2000123 Then
                        Continue For
                    End If

                    ' Runtime type is tested before the class-name lookup, so a StairsLanding or
                    ' Opening never reaches the Select; an Opening lands in colMCD, the same
                    ' collection the 门窗洞 cases use.
                    If TypeOf (elem) Is StairsLanding Then
                        colStairsLanding.Add(elem)
                    ElseIf TypeOf (elem) Is Opening Then
                        colMCD.Add(elem)
                    Else
                        entClassName = MemoryProperDataClass.GetComponentClassName(elem, elem.Document)
                        ' VB runs only the first Case whose value equals entClassName, so if two
                        ' dictionary entries share a name, the earlier Case wins. A name that
                        ' matches no Case is dropped silently.
                        Select Case entClassName
                            Case g_dic_EntClassName_ClassType(PoleType.湿贴面砖)
                                colPole.Add(elem)
                                colKQPole.Add(elem)
                                colKPole.Add(elem)
                                ' Ids lower than curEle's go to the "1" collections and all others
                                ' to the "2" ones. For example, with curEle id 500, id 320 goes to
                                ' colPole1, colKQPole1 and colKPole1, while id 700 goes to the "2"
                                ' set.
                                If elem.Id.IntegerValue < curEle.Id.IntegerValue Then
                                    colPole1.Add(elem)
                                    colKQPole1.Add(elem)
                                    colKPole1.Add(elem)
                                Else
                                    colPole2.Add(elem)
                                    colKQPole2.Add(elem)
                                    colKPole2.Add(elem)
                                End If

                            ' Same split as above, but with colQPole in place of colKPole.
                            Case g_dic_EntClassName_ClassType(PoleType.圆柱木模)
                                colPole.Add(elem)
                                colKQPole.Add(elem)
                                colQPole.Add(elem)
                                If elem.Id.IntegerValue < curEle.Id.IntegerValue Then
                                    colPole1.Add(elem)
                                    colKQPole1.Add(elem)
                                    colQPole1.Add(elem)
                                Else
                                    colPole2.Add(elem)
                                    colKQPole2.Add(elem)
                                    colQPole2.Add(elem)
                                End If

                            ' Only colPole is split by id; colGPole receives every element of this
                            ' kind.
                            Case g_dic_EntClassName_ClassType(PoleType.圆柱夹板)
                                colPole.Add(elem)
                                colGPole.Add(elem)
                                If elem.Id.IntegerValue < curEle.Id.IntegerValue Then
                                    colPole1.Add(elem)
                                Else
                                    colPole2.Add(elem)
                                End If


                            ' Only elements whose id is below curEle's are kept; the rest are not
                            ' added anywhere.
                            Case g_dic_EntClassName_ClassType(PoleType.圆柱玻璃钢)
                                If elem.Id.IntegerValue < curEle.Id.IntegerValue Then
                                    colQTPole.Add(elem)
                                End If

                            Case g_dic_EntClassName_ClassType(PoleType.异形柱模板)
                                ' isGenericModel is only ever set to True here, and the element
                                ' goes to colFloor whatever its category.
                                If elem.Category.Id.IntegerValue <> -2000032 Then
                                    isGenericModel = True
                                End If
                                colFloor.Add(elem)

                            ' Both wall class names feed colWall, and colQwall keeps them apart
                            ' from the shear walls below.
                            Case g_dic_EntClassName_ClassType(PoleType.墙), g_dic_EntClassName_ClassType(PoleType.墙2)
                                colWall.Add(elem)
                                colQwall.Add(elem)

                            Case g_dic_EntClassName_ClassType(PoleType.剪力墙), g_dic_EntClassName_ClassType(PoleType.剪力墙2)
                                colWall.Add(elem)
                                colTwall.Add(elem)


                            ' Beams are kept only when the category is Nothing or is neither
                            ' -2000151 nor -2000123.
                            Case g_dic_EntClassName_ClassType(PoleType.梁), g_dic_EntClassName_ClassType(PoleType.梁2), g_dic_EntClassName_ClassType(PoleType.梁3), g_dic_EntClassName_ClassType(PoleType.梁4)
                                If elem.Category Is Nothing OrElse (elem.Category.Id.IntegerValue <> -2000151 AndAlso elem.Category.Id.IntegerValue <> -2000123) Then
                                    colGirder.Add(elem)
                                End If
                            Case g_dic_EntClassName_ClassType(PoleType.栏板)
                                colLB.Add(elem)

                            Case g_dic_EntClassName_ClassType(PoleType.点式基础)
                                colDLJC.Add(elem)
                            Case g_dic_EntClassName_ClassType(PoleType.灌注柱)
                                colMtj.Add(elem)

                            ' All four class names feed colQFGCT; colQl takes only 壁式柱 and colGl
                            ' only 壁式柱梯, so 壁式柱2 and 壁式柱3 appear in colQFGCT alone.
                            Case g_dic_EntClassName_ClassType(PoleType.壁式柱), g_dic_EntClassName_ClassType(PoleType.壁式柱2), g_dic_EntClassName_ClassType(PoleType.壁式柱梯), g_dic_EntClassName_ClassType(PoleType.壁式柱3)
                                colQFGCT.Add(elem)
                                If entClassName = g_dic_EntClassName_ClassType(PoleType.壁式柱) Then
                                    colQl.Add(elem)
                                ElseIf entClassName = g_dic_EntClassName_ClassType(PoleType.壁式柱梯) Then
                                    colGl.Add(elem)
                                End If

                            Case g_dic_EntClassName_ClassType(PoleType.门窗洞), g_dic_EntClassName_ClassType(PoleType.门窗洞2), g_dic_EntClassName_ClassType(PoleType.门窗洞3), g_dic_EntClassName_ClassType(PoleType.门窗洞4), g_dic_EntClassName_ClassType(PoleType.门窗洞5), g_dic_EntClassName_ClassType(PoleType.门窗洞6)
                                colMCD.Add(elem)

                            Case g_dic_EntClassName_ClassType(PoleType.集常料)
                                colJCL.Add(elem)

                            Case g_dic_EntClassName_ClassType(PoleType.老虎窗)
                                colLJY.Add(elem)

                            ' Same id split against curEle as the pole kinds, into colZM1 or
                            ' colZM2.
                            Case g_dic_EntClassName_ClassType(PoleType.砖墙)
                                colZM.Add(elem)
                                If elem.Id.IntegerValue < curEle.Id.IntegerValue Then
                                    colZM1.Add(elem)
                                Else
                                    colZM2.Add(elem)
                                End If

                            Case g_dic_EntClassName_ClassType(PoleType.暂定义)
                                colZD.Add(elem)

                            Case g_dic_EntClassName_ClassType(PoleType.雨电)
                                colYD.Add(elem)

                            Case g_dic_EntClassName_ClassType(PoleType.运梁)
                                colXG.Add(elem)
                            Case g_dic_EntClassName_ClassType(PoleType.RFQ)
                                ' Both RFQ collections are passed to GetRFQ, which decides where
                                ' the element goes.
                                GetRFQ(elem, colRFQPole, colRFQGirder)
                            Case g_dic_EntClassName_ClassType(PoleType.积水井)
                                colJsj.Add(elem)
                            Case g_dic_EntClassName_ClassType(PoleType.通行基础)
                                colTxjc.Add(elem)
                            Case g_dic_EntClassName_ClassType(PoleType.设备基础)
                                colSbjc.Add(elem)
                            Case g_dic_EntClassName_ClassType(PoleType.圆柱状梯)
                                colYZZ.Add(elem)
                            Case g_dic_EntClassName_ClassType(PoleType.圆柱井筒)
                                colYZL.Add(elem)
                            Case g_dic_EntClassName_ClassType(PoleType.圆柱取暖沟), g_dic_EntClassName_ClassType(PoleType.圆柱取暖沟2)
                                colYZQ.Add(elem)
                            Case g_dic_EntClassName_ClassType(PoleType.圆柱女儿墙)
                                colYZNEQ.Add(elem)
                            Case g_dic_EntClassName_ClassType(PoleType.异形柱玻璃钢)
                                colYZB.Add(elem)
                            Case g_dic_EntClassName_ClassType(PoleType.圆柱圆通)
                                colYZYTB.Add(elem)
                            Case g_dic_EntClassName_ClassType(PoleType.圆柱矩筒)
                                colYZKTB.Add(elem)
                            Case g_dic_EntClassName_ClassType(PoleType.圆柱螺套)
                                colYZLT.Add(elem)
                        End Select
                    End If

                End If
            Next elem
        End If
    End Sub
#End Region

#Region "获得洞口"
    ''' <summary>
    ''' Returns the first downward-facing planar face of a solid styled "Fam_BODY" as a
    ''' GraphicsBlock, or Nothing if none is found.
    ''' </summary>
    Private Function GetXGAreaObj(curEle As Object) As GraphicsBlock

        Dim solids() As Solid
        Dim gs As GraphicsStyle
        Dim face1 As Face
        Dim areaObj As GraphicsBlock
        ' Geometry is read at Fine detail; no solids means no area object.
        solids = CalcGeometry3D.GetSolids(CType(curEle, Element), False, ViewDetailLevel.Fine)
        If solids Is Nothing Then Return Nothing

        For Each solid As Solid In solids
            ' The style is looked up in m_doc, not in the element's own document, so curEle must
            ' belong to m_doc for any style to resolve.
            gs = CType(m_doc.GetElement(CType(solid, GeometryObject).GraphicsStyleId), GraphicsStyle)
            If gs Is Nothing Then Continue For

            ' Solids with any other style name are skipped, so only the family body supplies the
            ' face.
            If gs.Name = "Fam_BODY" Then
                For Each face1 In solid.Faces
                    If TypeOf (face1) Is PlanarFace Then
                        ' The normal is sampled at the face's UV midpoint. A Z component within
                        ' PRECISION of -1 marks a face pointing straight down, taken as the
                        ' bottom.
                        If Math.Abs(face1.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                            areaObj = CalcTransform.TransformFaceToAreaGraphy1(face1)
                            ' Revit reports volume in cubic feet, so multiplying by 304.8
                            ' three times gives cubic millimetres, compared with bottom area
                            ' times height. For example, a 100 × 100 mm face with height 3000
                            ' expects 30,000,000 mm³, about 1.0594 ft³ of solid. A relative
                            ' difference above PRECISION sets isNotStanderXG, and
                            ' nothing here sets it back to False.
                            If Math.Abs(areaObj.CalcArea * height - solid.Volume * 304.8 * 304.8 * 304.8) > PRECISION * Math.Abs(areaObj.CalcArea * height) Then
                                isNotStanderXG = True
                            End If
                            ' The flag is set before returning, so only the first matching face is
                            ' checked and later solids are never examined.
                            Return areaObj
                        End If
                    End If
                Next face1
            End If
        Next solid
        ' Reached when no body solid has a downward planar face.
        Return Nothing
    End Function
#End Region

#Region "判断上下两面面积是否相等"
    ''' <summary>
    ''' Reports whether an element's top and bottom faces have nearly equal areas. graphy only gates
    ''' the call: Nothing gives False.
    ''' </summary>
    Public Function IsUD(doc As Document, elem As Element, graphy As GraphicsBlock) As Boolean
        Dim bottomFace As Face
        Dim topFace As Face

        If graphy Is Nothing Then Return False
        ' No solids gives False before any face lookup.
        If CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine) Is Nothing Then Return False
        bottomFace = CalcGeometry3D.GetBottomFace(elem, False)
        topFace = CalcGeometry3D.GetTopFace(elem, False)
        ' A missing top or bottom face counts as equal and returns True, unlike the no-solid case.
        If bottomFace Is Nothing OrElse topFace Is Nothing Then Return True
        ' Face.Area is in Revit's internal square feet, so the tolerance is 0.002 ft². For
        ' example, areas 1.0000 and 1.0015 differ by 0.0015 and return True, while 1.0000 and
        ' 1.0030 return False.
        If Math.Abs(bottomFace.Area - topFace.Area) < 0.002 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

End Class
