' Decides whether a face of a host element touches or overlaps a face of another solid, so that
' face can be collected for deduction, and builds "same element" selections around a picked
' element. Three GetNeedDedctionFace overloads handle planar, ruled and cylindrical faces; each
' adds the tested face to the caller's collection at most once per call and returns that same
' collection. IntelligentFilter is the selection entry point: it either follows the element's "断点"
' id list or calls GetIntellFilter. GetIntellFilter gathers candidates in a box around the
' element's extended location curve and keeps those whose section shape, spacing and curve
' direction match. BeamName_Key supplies the name key for a final keyword match, and the link-name
' helpers normalise class names for dictionary lookups.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports RevitLib.RevitIntersectClass

Partial Public Class RebarGriderClass

    ''' <summary>
    ''' Adds pf once if any planar face of the solid is parallel or antiparallel to it, lies closer
    ''' than 5 and overlaps it in a shared 2D projection. Missing inputs return the collection
    ''' unchanged.
    ''' </summary>
    Public Shared Function GetNeedDedctionFace(pf As Autodesk.Revit.DB.PlanarFace, diffDljcSolid As Autodesk.Revit.DB.Solid, ByRef faceArr As Collection) As Microsoft.VisualBasic.Collection
        If pf Is Nothing Then Return faceArr
        If diffDljcSolid Is Nothing Then Return faceArr
        ' UV (0.5, 0.5) is used as a representative point; for a planar face the normal is the
        ' same everywhere.
        Dim xyz1 = pf.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))
        For Each f In diffDljcSolid.Faces
            Dim pff = TryCast(f, Autodesk.Revit.DB.PlanarFace)
            If pff Is Nothing Then Continue For
            ' Near-zero-area faces are skipped before any geometry call, because they cannot
            ' overlap meaningfully.
            If pff.Area < 0.0001 Then Continue For
            Dim xyz2 = pff.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))
            Dim dangle = xyz1.AngleTo(xyz2)
            ' Parallel (angle near 0) and antiparallel (angle near π) faces both count, so faces
            ' facing each other across a contact are accepted.
            If Math.Abs(dangle) < RevitLib.Module1.Precision OrElse
                Math.Abs(dangle - Math.PI) < RevitLib.Module1.Precision Then
            Else
                Continue For
            End If
            'Get distance of cross face
            Dim dDistance = RevitGeometryLib.GeometryCalculation.CalcFaceToFaceDistance(pf, pff)
            ' Parallel faces 5 or more apart cannot be in contact, which spares the costly 2D
            ' projection below.
            If dDistance >= 5 Then Continue For
            'get crossface area
            Dim line1 As Autodesk.Revit.DB.Line = Nothing
            Dim line2 As Autodesk.Revit.DB.Line = Nothing
            Dim refpt1 As Autodesk.Revit.DB.XYZ = Nothing
            Dim refpt2 As Autodesk.Revit.DB.XYZ = Nothing
            Dim refpt3 As Autodesk.Revit.DB.XYZ = Nothing
            Dim direcZ = "参照标高"
            ' The frame lines and reference points are derived from pf only. Both faces are then
            ' projected with the same frame, so their 2D graphs can be compared.
            Call RevitCXConversionLib.TransformGraphy.GetRelativeCoordinate(pf, line1, line2, refpt1, refpt2, refpt3, direcZ)
            Dim graph1 = RevitCXConversionLib.TransformGraphy.Transform3DTo2DGraphy(pf, line1, line2, refpt1, refpt2, refpt3, direcZ)
            Dim graph2 = RevitCXConversionLib.TransformGraphy.Transform3DTo2DGraphy(pff, line1, line2, refpt1, refpt2, refpt3, direcZ)

            ' A face whose projection is missing or has zero area (for example, edge-on in this
            ' frame) cannot overlap.
            If graph2 Is Nothing OrElse graph2.CalcArea = 0 Then Continue For

            Dim b = GraphicsMathLib.OverlayClass.IsOverGraphy1(graph1, graph2)
            If b Then
                faceArr.Add(pf)
                ' One overlapping face is enough; stopping here keeps pf from being added more
                ' than once.
                Exit For
            End If
        Next
        Return faceArr
    End Function
    ''' <summary>
    ''' Ruled-face version: adds rf when its UV-centre point lies on a ruled face of the solid whose
    ''' normal there is parallel or antiparallel to rf's.
    ''' </summary>
    Public Shared Function GetNeedDedctionFace1(rf As Autodesk.Revit.DB.RuledFace, diffDljcSolid As Autodesk.Revit.DB.Solid, ByRef faceArr As Collection) As Microsoft.VisualBasic.Collection
        If rf Is Nothing Then Return faceArr
        If diffDljcSolid Is Nothing Then Return faceArr
        Dim xyz1 = rf.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))
        Dim bouncebox = rf.GetBoundingBox()
        ' The midpoint of the UV bounding box gives one sample point on rf. Example: UV box
        ' (0,0)-(2,4) evaluates rf at UV (1,2).
        Dim xyzBasePoint = rf.Evaluate((bouncebox.Max + bouncebox.Min) / 2)
        For Each f In diffDljcSolid.Faces
            Dim pff = TryCast(f, Autodesk.Revit.DB.RuledFace)
            If pff Is Nothing Then Continue For
            If pff.Area < 0.0001 Then Continue For
            'Get distance of cross face
            Dim IntresultOfFace2 = pff.Project(xyzBasePoint)
            If IntresultOfFace2 Is Nothing Then Continue For
            ' A projection distance of 0.001 or more means the sample point is not on this face,
            ' so the faces are not coincident there.
            If IntresultOfFace2.Distance >= 0.001 Then Continue For
            ' The normal is taken at the projected point rather than at a fixed UV, because a
            ' ruled face's normal can vary across it.
            Dim xyz22 = pff.ComputeNormal(IntresultOfFace2.UVPoint)
            Dim dangle = xyz1.AngleTo(xyz22)
            If Math.Abs(dangle) < RevitLib.Module1.Precision OrElse
              Math.Abs(dangle - Math.PI) < RevitLib.Module1.Precision Then
            Else
                Continue For
            End If
            faceArr.Add(rf)
            Exit For
        Next
        Return faceArr
    End Function
    ''' <summary>
    ''' Cylindrical-face version: adds rf as soon as any edge endpoint of a cylindrical face of the
    ''' solid lies on rf (projection distance under 0.0001). No normal check is made here.
    ''' </summary>
    Public Shared Function GetNeedDedctionFace1(rf As Autodesk.Revit.DB.CylindricalFace, diffDljcSolid As Autodesk.Revit.DB.Solid, ByRef faceArr As Collection) As Microsoft.VisualBasic.Collection
        If rf Is Nothing Then Return faceArr
        If diffDljcSolid Is Nothing Then Return faceArr
        For Each f In diffDljcSolid.Faces
            Dim pff = TryCast(f, Autodesk.Revit.DB.CylindricalFace)
            If pff Is Nothing Then Continue For
            If pff.Area < 0.0001 Then Continue For
            'Get distance of cross face
            Dim curvecrav = RevitCXConversionLib.TransformGraphy.GetFaceEdgesToCurveArray(pff)
            ' Each curve is tested at both ends; checking one end alone would miss edges that
            ' touch rf only at their far end.
            For Each cv As Autodesk.Revit.DB.Curve In curvecrav
                Dim pt = cv.GetEndPoint(0)
                Dim IntresultOfFace2 = rf.Project(pt)
                If IntresultOfFace2 IsNot Nothing Then
                    If IntresultOfFace2.Distance < 0.0001 Then
                        faceArr.Add(rf)
                        ' Returning at the first hit keeps rf from being added twice, even though
                        ' the outer loop would otherwise continue.
                        Return faceArr
                    End If
                End If
                Dim pt2 = cv.GetEndPoint(1)
                Dim IntresultOfFace3 = rf.Project(pt2)
                If IntresultOfFace3 IsNot Nothing Then
                    If IntresultOfFace3.Distance < 0.0001 Then
                        faceArr.Add(rf)
                        Return faceArr
                    End If
                End If

            Next
        Next
        Return faceArr
    End Function
    ''' <summary>
    ''' Sets value to 50 only when the element has a location curve whose ends differ in Z by more
    ''' than 0.001, i.e. a sloped curve; otherwise value keeps what the caller passed in.
    ''' </summary>
    Private Shared Sub GetValue(host As Autodesk.Revit.DB.Element, ByRef value As Double)
        If host.Location IsNot Nothing AndAlso TypeOf host.Location Is LocationCurve Then
            Dim ln = CType(host.Location, LocationCurve).Curve
            If Math.Abs(ln.GetEndPoint(0).Z - ln.GetEndPoint(1).Z) > 0.001 Then
                value = 50
            End If
        End If
    End Sub
    ''' <summary>
    ''' Collects the elements that FloorClassDicEle stores under element's id for each class name
    ''' derived from className. Names are normalised first so that variant names share one
    ''' dictionary key. Missing ids or names simply contribute nothing.
    ''' </summary>
    Private Shared Function GetAllLinkElement(m_doc As Document, element As Element, className As String, FloorClassDicEle As Dictionary(Of String, Dictionary(Of String, List(Of ElementId)))) As List(Of Element)
        Dim list As New List(Of Element)
        Dim classNameList As List(Of String) = RebarPublicClass.GetClassNameList(className, RebarEngine.RebarDbUtility.CanNameCol, RebarEngine.RebarDbUtility.SupportCol)
        For Each str As String In classNameList
            str = GetAllLinkClassName(str)
            If FloorClassDicEle.ContainsKey(element.Id.ToString) Then
                If FloorClassDicEle(element.Id.ToString).ContainsKey(str) Then
                    Dim idlist = FloorClassDicEle(element.Id.ToString)(str)
                    For Each eleid In idlist
                        list.Add(m_doc.GetElement(eleid))
                    Next
                End If
            End If
        Next
        Return list
    End Function
    ''' <summary>
    ''' Maps several specific class names onto one shared name; Nothing or an empty string yields an
    ''' empty string.
    ''' </summary>
    Private Shared Function GetAllLinkClassName(Str As String) As String
        If Str Is Nothing OrElse Str = "" Then Return ""

        If Str = "PT_M_结构柱" OrElse Str = "PT_R_结构柱" Then Str = "PT_C_结构柱"
        If Str = "DT_M_楼板洞或包围" OrElse Str = "DT_C_开洞" Then Str = "DT_R_开洞"
        If Str = "SC_C_区域结构梁" OrElse Str = "SC_C_结构梁" Then Str = "结构梁"
        If Str = "WR_M_实体钢筋混凝土墙" Then Str = "剪力墙表身"

        ' Applied after the fixed mappings, so any remaining name containing both "板" and "洞"
        ' collapses to the single key "板洞/板洞附加筋".
        If Str.Contains("板") AndAlso Str.Contains("洞") Then Str = "板洞/板洞附加筋"
        Return Str
    End Function
    ''' <summary>
    ''' Get 选中元素的智能过滤结果，这个功能适用于同类型的族，参数完全相同
    ''' </summary>
    ''' <param name="ele"></param>
    ''' <param name="SameList"></param>
    ''' <param name="SameIdList"></param>
    Public Shared Sub GetIntellFilter(m_doc As Document, m_app As Application, ele As Element, ByRef SameList As List(Of Element), ByRef SameIdList As List(Of ElementId))
        ' Holds parallel candidates that are not accepted directly; they are resolved later by the
        ' name-keyword match.
        Dim DifElelist As New List(Of Element)
        Dim dataGraph1 = Graphics2DLib.Graphics2D.GetGirderSectionAreaGraphy(Func.PubModule.doc, ele)
        ' s1 is the section-shape type of the picked element; every candidate must produce the
        ' same value to be kept.
        Dim s1 = GraphicsMathLib.SameGraphyClass.GetJMType(dataGraph1)

        '基于同类型的相同
        Dim curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(ele)
        If curve Is Nothing Then Exit Sub
        curve = RevitGeometryLib.GeometryOperation.ExtendCurve(curve, 1000, 2, -9999)
        If curve Is Nothing Then Exit Sub
        Dim lowerHeight As Double = 0, upperHeight As Double = 0
        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, ele, upperHeight, lowerHeight, Nothing)
        ' Heights are divided by 304.8 to turn millimetres into Revit's internal feet. Example:
        ' lowerHeight 600 gives (600 + 1) / 304.8 ≈ 1.97 ft for the box.
        Dim insertBox = RebarGeometry.CreateBoxByCurve(curve, (lowerHeight + 1) / 304.8, (lowerHeight + 1) / 304.8, (upperHeight + 1) / 304.8)
        Dim ClassName = RevitLib.RevitDBOClass.GetPropertyValue(ele, "所在的族及类型", m_doc)
        Dim HasSupportList As New List(Of Element)
        ' For beams this list stays empty at this point, so the index1 taken next is 0.
        If ClassName <> "结构梁" Then HasSupportList.AddRange(RevitLib.RevitIntersectClass.GetElementByBoxAndClassname(m_doc, insertBox, ClassName))
        ' index1 marks where same-class hits end. Entries at or after it were appended on purpose
        ' below and are accepted without a name check.
        Dim index1 = HasSupportList.Count
        If ClassName = "PT_C_基础独立基础" OrElse ClassName = "PT_C_基础条形基础" Then
            Dim tfloor = RevitLib.RevitFloorClass.GetElemFloorLevel(Func.PubModule.doc, ele)
            Dim walllist = RevitLib.RevitIntersectClass.GetElementByBoxAndClassname(m_doc, insertBox, "结构梁")
            For CutBeamIndex As Integer = 0 To walllist.Count - 1
                Dim sname = RebarDbClass.GetTypeNameBeamSub("结构梁", tfloor.Id.IntegerValue, walllist(CutBeamIndex))
                ' And binds tighter than OrElse, so this pairs area beams with isolated footings
                ' and plain beams with strip footings.
                If sname = "SC_C_区域结构梁" AndAlso ClassName = "PT_C_基础独立基础" OrElse
                    sname = "SC_C_结构梁" AndAlso ClassName = "PT_C_基础条形基础" Then
                    HasSupportList.Add(walllist(CutBeamIndex))
                End If
            Next
        End If
        Dim keywordstr = ""
        ' For beams, the picked beam and every boxed beam with the same subtype are added,
        ' followed by the footing class that matches that subtype.
        If ClassName = "结构梁" Then
            Dim tfloor = RevitLib.RevitFloorClass.GetElemFloorLevel(Func.PubModule.doc, ele)
            Dim cst = RebarDbClass.GetTypeNameBeamSub(ClassName, tfloor.Id.IntegerValue, ele)
            Dim templist As New List(Of Element)
            templist.AddRange(RevitLib.RevitIntersectClass.GetElementByBoxAndClassname(m_doc, insertBox, ClassName))
            HasSupportList.Add(ele)
            For idex1 As Integer = 0 To templist.Count - 1
                Dim scs = RebarDbClass.GetTypeNameBeamSub(ClassName, tfloor.Id.IntegerValue, templist(idex1))
                If scs = cst Then
                    HasSupportList.Add(templist(idex1))
                End If
            Next
            Dim stype = "PT_C_基础条形基础"
            If cst = "SC_C_区域结构梁" Then stype = "PT_C_基础独立基础"
            HasSupportList.AddRange(RevitLib.RevitIntersectClass.GetElementByBoxAndClassname(m_doc, insertBox, stype))
        End If


        ' The picked element is always the first entry in the result.
        SameIdList.Add(ele.Id)
        Dim graph1 = Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc, m_app, ele)

        For i = 0 To HasSupportList.Count - 1
            Dim ele2 = HasSupportList(i)
            ' Skips the picked element itself, which can appear in the candidate list, especially
            ' in the beam case.
            If ele2.Id = ele.Id Then Continue For
            dataGraph1 = Graphics2DLib.Graphics2D.GetGirderSectionAreaGraphy(Func.PubModule.doc, ele2)

            If s1 <> GraphicsMathLib.SameGraphyClass.GetJMType(dataGraph1) Then Continue For
            If ele2.Location Is Nothing OrElse TypeOf ele2.Location IsNot LocationCurve Then Continue For
            Dim graph2 = Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc, m_app, ele2)
            If graph2 Is Nothing Then Continue For
            Dim lowerHeight2 As Double = 0
            Dim upperHeight2 As Double = 0
            ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, ele2, upperHeight2, lowerHeight2, Nothing)
            Dim dist = GraphicsMathLib.ComponentMath.GetTwoObjDist(graph2, graph1)
            ' Candidates whose location graphs lie farther apart than the mean of the two lower
            ' heights are treated as unrelated. Rounding to 5 places absorbs tiny floating errors
            ' at the boundary.
            If Math.Round(dist, 5) > (lowerHeight + lowerHeight2) / 2 Then Continue For
            Dim curve22 = RevitGeometryLib.GeometryGraphy.GetLocationCurve(ele2)
            If TypeOf curve22 Is Line OrElse TypeOf curve22 Is Arc Then
            Else
                Continue For
            End If
            If RebarGeometry.IsDifferentSurfaceCurveParallelt(curve, curve22) Then
                ' Same type name or an appended support is accepted at once. Because index1 is 0
                ' for beams, every parallel beam candidate lands here and DifElelist stays empty.
                If ele2.Name = ele.Name OrElse i >= index1 Then


                    SameIdList.Add(ele2.Id)
                Else
                    DifElelist.Add(ele2)
                End If
            End If
        Next


        ' The project's cached rule collection is used first; the database is queried only for
        ' classes it lacks.
        If RebarEngine.PubModule.CalDoc.PrjMgr.BatchData.Pub_Cpt_RuleCol.Contains(ClassName) Then
            keywordstr = RebarEngine.PubModule.CalDoc.PrjMgr.BatchData.Pub_Cpt_RuleCol(ClassName).ToString
        Else
            keywordstr = RebarEngine.SqlRebarData.Load_pub_cpt_Rule_keyWord_byTypeName(ClassName)
        End If

        ' Without keywords the differently named candidates are simply dropped.
        If String.IsNullOrWhiteSpace(keywordstr) Then Return
        Dim keyaray = keywordstr.Split(","c).ToList
        Dim keylist As New List(Of String)
        Dim jl As Integer = 0, keystring As String = Nothing
        For Each kkk In keyaray
            keylist.Add(kkk)
        Next
        Dim res As String = ""
        ' Only the first keyword found in the picked element's name is used. InStr is 1-based and
        ' returns 0 when the keyword is absent.
        For Each kk In keylist
            jl = InStr(ele.Name, kk)
            If jl = 0 Then Continue For
            res = kk
            keystring = BeamName_Key(ele, jl, kk)
            Exit For
        Next
        If DifElelist IsNot Nothing AndAlso keystring IsNot Nothing AndAlso keystring <> "" Then
            For Each vele In DifElelist
                jl = InStr(vele.Name, res)
                Dim velekey = BeamName_Key(vele, jl, res)
                ' A differently named candidate joins the result only when its key built from the
                ' same keyword equals the picked element's key.
                If velekey = keystring Then SameIdList.Add(vele.Id)
            Next
        End If


    End Sub
    ''' <summary>
    ''' 标准过滤内容
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="ele"></param>
    ''' <param name="m_app"></param>
    ''' <param name="SameList"></param>
    ''' <param name="SameIdList"></param>
    Public Shared Sub IntelligentFilter(m_doc As Document, ele As Element, m_app As Application, ByRef SameList As List(Of Element), ByRef SameIdList As List(Of ElementId))
        ' Both output lists are reset, so results never accumulate across calls.
        SameIdList.Clear()
        SameList.Clear()
        '断点
        Dim str As String = RevitLib.RevitDBOClass.GetPropertyValue(ele, "断点", m_doc)
        '断点要是存在该实体的ID
        Dim list As List(Of String) = str.Split(","c).ToList
        ' The "断点" list counts only when it contains the element's own id; otherwise the element
        ' is handled as if it had no list.
        If Not list.Contains(ele.Id.ToString) Then
            str = ""
        End If
        If str = "" Then
            GetIntellFilter(m_doc, m_app, ele, SameList, SameIdList)
            Dim index1 = SameIdList.Count
            ' Walking backwards lets RemoveAt drop entries without shifting the indices still to
            ' be visited.
            For i As Integer = index1 - 1 To 0 Step -1
                Dim ele2 = Func.PubModule.doc.GetElement(SameIdList(i))
                If i > SameIdList.Count - 1 Then Exit For
                ' Other candidates that carry their own "断点" list belong to another group and are
                ' removed.
                If ele.Id <> ele2.Id AndAlso RevitLib.RevitDBOClass.GetPropertyValue(ele2, "断点", m_doc) <> "" Then SameIdList.RemoveAt(i)

            Next
        Else
            Dim ml As New List(Of String)

            SameIdList.Add(ele.Id)

            '当前元素有断点
            Dim str1 = RevitLib.RevitDBOClass.GetPropertyValue(ele, "断点", m_doc)
            Dim [cstr] = ""
            ml = str1.Split(","c).ToList
            For Each aa In ml
                If aa = "" Then Continue For
                ' Each non-empty entry must be an integer id; CInt throws on any other text.
                Dim vid As New ElementId(CInt(aa))
                If m_doc.GetElement(vid) Is Nothing Then Continue For
                If SameIdList.Contains(vid) Then Continue For
                ' The lists of directly referenced elements are concatenated, so the loop below
                ' reaches ids two levels deep.
                [cstr] &= RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(vid), "断点", m_doc) & ","
                SameIdList.Add(vid)

            Next
            ' Distinct, together with the Contains checks, keeps every id in SameIdList only once.
            Dim ml1 = [cstr].Split(","c).ToList.Distinct.ToList
            For Each bb In ml1
                If bb = "" Then Continue For
                Dim vid As New ElementId(CInt(bb))
                If m_doc.GetElement(vid) Is Nothing Then Continue For
                If SameIdList.Contains(vid) Then Continue For
                SameIdList.Add(vid)

            Next

        End If
        For Each vid In SameIdList
            ' SameList is rebuilt from SameIdList, so both lists stay in the same order.
            SameList.Add(Func.PubModule.doc.GetElement(vid))
        Next
    End Sub
    ''' <summary>
    ''' Builds a comparison key from keyword s, found at 1-based position i in the name, plus the
    ''' characters that follow it. Example: "KL1(2)" with "KL" at i = 1 gives "KL1".
    ''' </summary>
    Private Shared Function BeamName_Key(ele As Element, i As Integer, s As String) As String
        Dim keystr = s
        ' When nothing follows s in the name, the key is s alone.
        If ele.Name.Length <= i + s.Length - 1 OrElse ele.Name.Length < i + 1 Then Return s


        ' Because i is 1-based, Substring(i + 1) starts one character after the keyword's first
        ' letter; it serves only to test which delimiters occur later in the name.
        Dim nas = ele.Name.Substring(i + 1, ele.Name.Length - i - 1)
        If nas.Contains("@") OrElse
                    nas.Contains("Ф") OrElse
                     nas.Contains("-") OrElse
                    nas.Contains("(") OrElse nas.Contains("（") Then
            ' When a delimiter is present, characters are appended until the first one of them. In
            ' "KL1(2)", j runs from index 2: "1" is appended, then "(" stops the loop.
            For j = i + s.Length - 1 To ele.Name.Length - 1
                Dim cs = CStr(ele.Name(j))
                If cs.Contains("@") OrElse
                    cs.Contains("Ф") OrElse
                     cs.Contains("-") OrElse
                     cs.Contains("(") OrElse
                    cs.Contains("（") Then
                    Exit For
                End If
                keystr &= ele.Name(j)
            Next

        Else
            ' Without delimiters, the key extends over the run of letters and digits after the
            ' keyword and stops at the first other character.
            For j = i + s.Length - 1 To ele.Name.Length - 1
                If Not (IsNumeric(ele.Name(j)) OrElse Char.IsLetter(ele.Name(j))) Then Exit For
                keystr &= ele.Name(j)
            Next
        End If
        Return keystr
    End Function

End Class
