' Places tags on the elements of one chosen category in the active view. On OK, one transaction
' takes the first type of each of five tag families and attaches the "板标记" entity to it. The code
' then gathers the IndependentTag elements found under that same name and groups them by the
' element each one tags. The checked radio button picks the element collectors and the matching
' tag type, and CreatIndependentTagyx runs inside a second transaction to delete existing tags and
' create new ones. doc must be set before OK is pressed, because both transactions and every
' collector use it.
Imports Autodesk.Revit.DB
Imports RevitLib

Public Class DrawTagFrm
    ''' <summary>
    ''' Must be assigned by the caller before the form's buttons are used; it is not set anywhere in
    ''' this class.
    ''' </summary>
    Public doc As Document = Nothing
    ''' <summary>
    ''' Length typed by the user; every tag head offset later adds 180 to it and divides by 304.8.
    ''' </summary>
    Public yxcd As Double = 0
    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        ' Non-numeric text throws here, outside both Try blocks, before any transaction starts.
        yxcd = CType(TextBoxNum1.Text, Double)
        Dim tran As Transaction = New Transaction(doc, "EvenThing")
        Dim tagTypeIdFloor As ElementId = Nothing
        Dim tagTypeIdColumn As ElementId = Nothing
        Dim tagTypeIdWall As ElementId = Nothing
        Dim tagTypeIdBeam As ElementId = Nothing
        Dim tagTypeIdQt As ElementId = Nothing
        Try
            tran.Start()

            Dim fam As Family = CreateDetailElement.GetFamily(doc, "楼板编号标记")
            Dim typeSyms As List(Of Element) = RevitVersionClass.GetFamilySymbols(fam)
            ' Only the first symbol of each family is used because Exit For stops after one; a
            ' family with no symbols leaves its id as Nothing.
            For Each typeSym As Element In typeSyms
                tagTypeIdFloor = typeSym.Id
                RevitDBOClass.AddProperty(typeSym, RevitDBOClass.GetEntity("板标记", doc, Nothing, ""))
                Exit For
            Next

            fam = CreateDetailElement.GetFamily(doc, "柱编号标记")
            typeSyms = RevitVersionClass.GetFamilySymbols(fam)
            For Each typeSym As Element In typeSyms
                RevitDBOClass.AddProperty(typeSym, RevitDBOClass.GetEntity("板标记", doc, Nothing, ""))
                tagTypeIdColumn = typeSym.Id
                Exit For
            Next
            fam = CreateDetailElement.GetFamily(doc, "墙编号标记")
            typeSyms = RevitVersionClass.GetFamilySymbols(fam)
            For Each typeSym As Element In typeSyms
                RevitDBOClass.AddProperty(typeSym, RevitDBOClass.GetEntity("板标记", doc, Nothing, ""))
                tagTypeIdWall = typeSym.Id
                Exit For
            Next

            fam = CreateDetailElement.GetFamily(doc, "梁编号标记")
            typeSyms = RevitVersionClass.GetFamilySymbols(fam)
            For Each typeSym As Element In typeSyms
                RevitDBOClass.AddProperty(typeSym, RevitDBOClass.GetEntity("板标记", doc, Nothing, ""))
                tagTypeIdBeam = typeSym.Id
                Exit For
            Next

            fam = CreateDetailElement.GetFamily(doc, "其它族类型标记")
            typeSyms = RevitVersionClass.GetFamilySymbols(fam)
            For Each typeSym As Element In typeSyms
                RevitDBOClass.AddProperty(typeSym, RevitDBOClass.GetEntity("板标记", doc, Nothing, ""))
                tagTypeIdQt = typeSym.Id
                Exit For
            Next

            tran.Commit()
        Catch ex As Exception
            ' A failure in any of the five lookups rolls back all of them, yet the method still
            ' goes on to the tagging step.
            MsgBox("加载族出错！", , "提示")
            tran.RollBack()
        End Try

        Dim tagids As List(Of ElementId) = GetRevitElementClass.GetElementIdByClassName(doc, "板标记")
        Dim floorTagDic As Dictionary(Of ElementId, List(Of ElementId)) = New Dictionary(Of ElementId, List(Of ElementId))

        ' Only IndependentTag instances are kept; anything else returned under that name is
        ' skipped.
        For Each tagid In tagids
            Dim ele As Element = doc.GetElement(tagid)
            Dim tag As IndependentTag = Nothing
            If TypeOf ele Is IndependentTag Then
                tag = CType(ele, IndependentTag)
            Else
                Continue For
            End If
            ' Tags are grouped under the id of the element they tag, so several tags on one
            ' element share one list that is later deleted in a single call.
            Dim e1 = RevitVersionClass.TaggedLoaclElementid(tag)
            If Not floorTagDic.ContainsKey(e1) Then
                floorTagDic.Add(e1, New List(Of ElementId))
            End If
            floorTagDic(e1).Add(tagid)
        Next

        Dim eles As New List(Of Element)
        Dim tagTypeId As ElementId

        ' The checks are separate Ifs, so with none checked eles stays empty, tagTypeId stays
        ' Nothing and the tagging loop does nothing.
        If RadioButton1.Checked Then
            eles = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Columns).ToElements
            eles.AddRange(New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralColumns).ToElements)

            tagTypeId = tagTypeIdColumn
        End If
        If RadioButton2.Checked Then
            eles = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements
            tagTypeId = tagTypeIdBeam
        End If
        If RadioButton3.Checked Then
            eles = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(Wall)).OfCategory(BuiltInCategory.OST_Walls).ToElements
            tagTypeId = tagTypeIdWall
        End If
        If RadioButton4.Checked Then
            eles = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(Floor)).OfCategory(BuiltInCategory.OST_Floors).ToElements
            tagTypeId = tagTypeIdFloor
        End If
        If RadioButton5.Checked Then
            ' The category is cast from its raw number, and the Floor class filter keeps only
            ' Floor elements of that category.
            eles = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(Floor)).OfCategory(CType(-2009030, BuiltInCategory)).ToElements
            eles.AddRange(New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_GenericModel).ToElements)
            eles.AddRange(New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFoundation).ToElements)
            tagTypeId = tagTypeIdQt
        End If
        Try
            tran.Start()
            CreatIndependentTagyx(doc, eles, doc.ActiveView, floorTagDic, tagTypeId, CheckBox5.Checked, yxcd)
            tran.Commit()
            MsgBox("标记生成成功！", , "提示")
        Catch ex As Exception
            tran.RollBack()
            MsgBox("标记生成失败：" & ex.Message, , "提示")
        End Try
        ' The form closes whether tagging succeeded or failed.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Tags each element in insEleList with tagTypeId. With Isyx false the tag head is centred on
    ''' the element's view bounding box; otherwise it is pushed outward by (yxcd + 180) / 304.8 plus
    ''' a clearance. Must run inside an open transaction.
    ''' </summary>
    Public Shared Sub CreatIndependentTagyx(doc As Document, insEleList As List(Of Element), ActiveView As View, floorTagDic As Dictionary(Of ElementId, List(Of ElementId)), tagTypeId As ElementId, Isyx As Boolean, yxcd As Double)
        For Each InsEle As Element In insEleList
            ' An element that already has tags loses all of them and is then tagged again; the
            ' "标记" check below applies only to untagged elements.
            If floorTagDic.ContainsKey(InsEle.Id) Then
                doc.Delete(floorTagDic(InsEle.Id))
            Else
                Dim Isback As Boolean = True
                For Each pa As Parameter In InsEle.Parameters
                    If pa.Definition.Name = "标记" Then
                        ' In VB a Nothing string also equals "", so an unset value skips the
                        ' element just as an empty one does; elements without this parameter are
                        ' still tagged.
                        If pa.AsString = "" Then
                            Isback = False
                        End If
                    End If
                Next
                If Isback = False Then
                    Continue For
                End If
            End If
            ' The tag is created at the origin and moved afterwards; its head is read with Z
            ' dropped, so the offset works in plan only.
            Dim idt As IndependentTag = RevitVersionClass.IndependentTagCreate(doc, ActiveView, InsEle, New XYZ)
            idt.ChangeTypeId(tagTypeId)
            Dim taghead = idt.TagHeadPosition
            taghead = New XYZ(taghead.X, taghead.Y, 0)

            Dim bbx = InsEle.BoundingBox(doc.ActiveView)
            Dim midx As Double = (bbx.Min.X + bbx.Max.X) / 2
            Dim midy As Double = (bbx.Min.Y + bbx.Max.Y) / 2
            Dim centerP As XYZ = New XYZ(midx, midy, 0)
            ' Example: box centre (10, 4) and head (2, 1) give a move of (8, 3), which puts the
            ' head on the centre.
            Dim ajustP As XYZ = centerP - taghead
            ' Marking the new tag lets the next run's "板标记" lookup find it and group it under its
            ' element.
            RevitDBOClass.AddProperty(idt, RevitDBOClass.GetEntity("板标记", doc, Nothing, ""))
            If Isyx = False Then
                ' The first parameter named "引线", if present, is set to 0 before the tag is moved.
                Dim prlist = idt.GetParameters("引线")
                If prlist IsNot Nothing AndAlso prlist.Count > 0 Then
                    prlist.Item(0).Set(0)
                End If

                ElementTransformUtils.MoveElement(doc, idt.Id, ajustP)
            Else
                If InsEle.Location IsNot Nothing AndAlso TypeOf InsEle.Location Is LocationCurve AndAlso TypeOf CType(InsEle.Location, LocationCurve).Curve Is Line Then
                    Dim l As Line = CType(CType(InsEle.Location, LocationCurve).Curve, Line)
                    Dim normal As XYZ = (l.GetEndPoint(0) - l.GetEndPoint(1)).Normalize
                    Dim livertical = logoViewClass.liverticalne(doc, l)
                    ' Unbounding the line makes the distance to the box's max corner measured
                    ' against the infinite line rather than clamped at its ends.
                    l.MakeUnbound()
                    Dim liShortDis = l.Distance(bbx.Max)
                    ' Example: yxcd 600 gives 780 / 304.8 ≈ 2.559; with a clearance of 0.5 the
                    ' head lands at centerP plus 3.059 times the vector from liverticalne.
                    idt.TagHeadPosition = centerP + livertical * ((yxcd + 180) / 304.8 + liShortDis)

                Else
                    midx = (bbx.Min.X + bbx.Max.X) / 2

                    ' Elements without a straight location line get their tag head above the top
                    ' edge of the box, offset in +Y by the same converted length.
                    midy = bbx.Max.Y

                    centerP = New XYZ(midx, midy, 0)

                    ' Example: yxcd 0 puts the head 180 / 304.8 ≈ 0.591 above the box's top edge.
                    idt.TagHeadPosition = centerP + New XYZ(0, (yxcd + 180) / 304.8, 0)

                End If
            End If


        Next

    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
End Class
