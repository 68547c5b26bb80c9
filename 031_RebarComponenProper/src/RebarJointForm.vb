' Splits selected Revit rebars into pieces at given lengths and joins each pair of neighbouring
' pieces with a coupler. On load, the form maps the coupler family's types into dic and finds the
' label type. If the coupler family is absent, it queues LoadRebarJoint to load and duplicate both
' families. Button1 picks several rebars and cuts each one at the comma-separated lengths in
' TextBox1. Button3 picks one point on a rebar, writes that point's distance along the bar into
' TextBox2 and places a label there, and Button4 then cuts at that distance. The handlers pass
' their picks to CreateNewRebar through listRebar and selectionMode, and CreateNewRebar reads
' TextBox1 or TextBox2 only when it runs through RevitLib.RevitCommandManager.SendCommand.
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RebarFunc
Imports RevitCXConversionLib.RevitVersionClass
Imports RevitLib.RevitCommandManager

Public Class RebarJointForm
    ''' <summary>
    ''' Picking and the active view passed to GetRebarCurve go through this, so it must be set
    ''' before any button is used.
    ''' </summary>
    Public newUIDoc As UIDocument
    ''' <summary>
    ''' TextBox1 text captured on click and restored when an edit fails validation.
    ''' </summary>
    Dim oldValue As String = ""
    ''' <summary>
    ''' Rebars waiting to be split; each pick handler replaces the list, and CreateNewRebar empties
    ''' it after committing.
    ''' </summary>
    Dim listRebar As List(Of Rebar)

    Private mCalParamMgr As CalParamManager = Nothing
    ''' <summary>
    ''' Key is a coupler type name with the family name removed; CreateNewRebar looks it up by
    ''' rebarData.ZJ.
    ''' </summary>
    Dim dic As Dictionary(Of String, ElementId)
    ''' <summary>
    ''' True from load until close; shared, so it can be read without a form instance.
    ''' </summary>
    Public Shared isOpen As Boolean = False

    ''' <summary>
    ''' 0 cuts at the TextBox1 lengths (Button1); 1 cuts once at the TextBox2 distance (Button4).
    ''' </summary>
    Dim selectionMode As Integer = 0
    Dim labelType As FamilySymbol
    ''' <summary>
    ''' Nearest point on the bar curves to the Button3 pick; CreateLabel places the label here.
    ''' </summary>
    Dim projectPoint As XYZ = Nothing
    ''' <summary>
    ''' The one current label instance; it is deleted before a new one is placed and again when bars
    ''' are split.
    ''' </summary>
    Dim labelElement As Element = Nothing
    Dim openInstruction As Boolean = False
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        listRebar = New List(Of Rebar)
        Try
            Dim rebarFilter As ISelectionFilter = New RebarSelectFilter()
            ' Pressing Escape throws, and the empty Catch swallows it, so nothing is queued.
            Dim listRef As List(Of Reference) = newUIDoc.Selection.PickObjects(ObjectType.Element, rebarFilter, "选择一个钢筋")
            For Each ref In listRef
                Dim selectedRebar = CType(m_doc.GetElement(ref.ElementId), Rebar)
                listRebar.Add(selectedRebar)
            Next
            selectionMode = 0
            RevitLib.RevitCommandManager.SendCommand(Sub() CreateNewRebar())
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RebarJointForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts at the short height that Button2 uses to hide the instructions.
        Size = New System.Drawing.Size(392, 214)
        isOpen = True
        dic = New Dictionary(Of String, ElementId)
        mCalParamMgr = CalParamManager.Create(m_doc)
        Dim listFamily = (New FilteredElementCollector(m_doc)).OfClass(GetType(Family)).ToElements()
        Dim b As Boolean = False
        For Each fm In listFamily
            ' Only types of the family named 钢筋接头 whose type name contains that text are mapped,
            ' keyed by the rest of the type name.
            If fm.Name = "钢筋接头" Then
                b = True
                Dim lst = TryCast(fm, Family)
                If Not lst Is Nothing Then

                    Dim listSymbolIds As List(Of ElementId) = lst.GetFamilySymbolIds.ToList()
                    For Each id As ElementId In listSymbolIds
                        Dim symbolElement As Element = m_doc.GetElement(id)
                        If symbolElement.Name.Contains("钢筋接头") Then
                            dic.Add(symbolElement.Name.Replace("钢筋接头", ""), id)
                        End If
                    Next
                End If


            End If
        Next

        ' The last symbol named 标注 wins; labelType stays Nothing if there is none.
        Dim listLabel = (New FilteredElementCollector(m_doc)).OfClass(GetType(FamilySymbol)).ToElements()
        For Each fm In listLabel
            If fm.Name = "标注" Then
                labelType = TryCast(fm, FamilySymbol)
            End If
        Next
        ' Only the coupler family's absence triggers loading, and that load also creates the label
        ' type.
        If b = False Then
            RevitLib.RevitCommandManager.SendCommand(Sub() LoadRebarJoint())
        End If
    End Sub
    Private Sub TextBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Click
        oldValue = TextBox1.Text
    End Sub
    ''' <summary>
    ''' Blank text is kept as it is.
    ''' </summary>
    Private Sub TextBox1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Leave
        If String.IsNullOrWhiteSpace(TextBox1.Text) = False Then

            Dim t As String = TextBox1.Text
            ' Full-width commas become ASCII commas. The pattern then accepts one positive integer
            ' without a leading zero, or a comma-separated list of them: "1000，2000" becomes
            ' "1000,2000", while "0", "1000," and "1000,,2000" revert.
            t = t.Replace("，", ",")
            Dim m = System.Text.RegularExpressions.Regex.Match(t, "^[1-9]\d*$|^([1-9]\d*,)+[1-9]\d*$")
            If m.Success Then
                TextBox1.Text = t
            Else
                TextBox1.Text = oldValue
            End If

        End If
    End Sub
    ''' <summary>
    ''' Each loaded type is duplicated under 钢筋接头 plus its suffix, and the duplicate's id is mapped,
    ''' so dic is filled even though the load scan found nothing.
    ''' </summary>
    Private Sub LoadRebarJoint()
        Dim t1 = New Transaction(m_doc, "加载族")
        t1.Start()
        Dim lst = RevitLib.CreateDetailElement.GetFamily(m_doc, "钢筋接头")
        Dim listSymbolIds As List(Of ElementId) = lst.GetFamilySymbolIds.ToList()
        For Each id As ElementId In listSymbolIds
            Dim ele As FamilySymbol = m_doc.GetElement(id)
            Dim zj As String = ele.Name.Replace("钢筋接头", "")
            Dim copy_ele = ele.Duplicate("钢筋接头" & zj)
            dic.Add(zj, copy_ele.Id)
        Next


        lst = RevitLib.CreateDetailElement.GetFamily(m_doc, "标注")
        Dim fs As FamilySymbol = m_doc.GetElement(lst.GetFamilySymbolIds.ToList()(0))
        labelType = fs.Duplicate("标注")
        ' A symbol must be active before NewFamilyInstance can place it in CreateLabel.
        labelType.Activate()
        t1.Commit()
    End Sub
    ''' <summary>
    ''' Needs projectPoint from Button3; it replaces the previous label inside one transaction.
    ''' </summary>
    Private Sub CreateLabel()
        Using tran = New Transaction(m_doc, "放置标注")
            tran.Start()
            If labelElement IsNot Nothing AndAlso labelElement.IsValidObject Then
                m_doc.Delete(labelElement.Id)
            End If
            labelElement = m_doc.Create.NewFamilyInstance(projectPoint, labelType, StructuralType.UnknownFraming)
            tran.Commit()
        End Using
    End Sub
    Private Sub CreateNewRebar()
        Dim wds() As String = Nothing
        Dim tran = New Transaction(m_doc, "创建钢筋接头")
        tran.Start()
        If selectionMode = 0 Then
            ' Each entry is one piece length in millimetres, measured from the previous cut.
            wds = TextBox1.Text.Split(",")
            If labelElement IsNot Nothing AndAlso labelElement.IsValidObject Then
                m_doc.Delete(labelElement.Id)
            End If

        Else
            ReDim wds(0)
            wds(0) = TextBox2.Text
            ' labelElement is not checked for Nothing here; the Try absorbs that case.
            Try
                If labelElement.IsValidObject Then
                    m_doc.Delete(labelElement.Id)
                End If

            Catch ex As Exception

            End Try

        End If

        ' A single Try covers all bars, so an exception stops the remaining bars, but the
        ' transaction still commits the work done so far.
        Try
            For Each oldRebar In listRebar
                Dim isFreeFormRebar As Boolean = RevitLib.RevitVersionClass.IsRebarFreeForm(oldRebar)
                Dim bool As Boolean = False
                Dim bool1 As Boolean = False

                ' Visibility flags are read only in 3D views and copied onto every new piece
                ' below.
                If TypeOf m_doc.ActiveView Is View3D Then
                    bool = oldRebar.IsSolidInView(m_doc.ActiveView)
                    bool1 = oldRebar.IsUnobscuredInView(m_doc.ActiveView)
                End If
                Dim listCurve As List(Of Autodesk.Revit.DB.Curve) = AvoidanceAdjustmentClass.GetRebarCurve(oldRebar, newUIDoc.Document, newUIDoc.Document.ActiveView)

                '创建打断曲线
                Dim listRebarCurve As New List(Of List(Of Autodesk.Revit.DB.Curve))
                ' listCurve1 starts as a copy and is replaced on each pass by what remains after
                ' the cut.
                Dim listCurve1 = New List(Of Autodesk.Revit.DB.Curve)
                listCurve1.AddRange(listCurve)
                For Each wd As String In wds
                    Dim listResidualCurve = New List(Of Autodesk.Revit.DB.Curve)
                    ' BreakRebarCurve writes the part up to the cut into its third argument and
                    ' the rest into its fourth. Here the piece therefore lands in
                    ' listResidualCurve and the remainder in listCurve1. For example, "1000,2000"
                    ' on a 5000 mm bar gives pieces of 1000, 2000 and 2000 mm.
                    BreakRebarCurve(listCurve1, wd, listResidualCurve, listCurve1)
                    ' Empty parts are skipped. Once a length exceeds what is left, that whole rest
                    ' becomes one piece and the later lengths add nothing.
                    If listResidualCurve.Count > 0 Then
                        listRebarCurve.Add(listResidualCurve)
                    End If
                Next
                If listCurve1.Count > 0 Then
                    listRebarCurve.Add(listCurve1)
                End If

                Dim rebarData As New RvtRebarData(oldRebar, mCalParamMgr)
                Dim listNewRebar As New List(Of Autodesk.Revit.DB.Structure.Rebar)
                '创建钢筋
                For i = 0 To listRebarCurve.Count - 1
                    Dim l = listRebarCurve(i)
                    Dim reba As Autodesk.Revit.DB.Structure.Rebar = Nothing
                    If isFreeFormRebar = True Then
                        Dim listCurves As IList(Of IList(Of Autodesk.Revit.DB.Curve)) = New List(Of IList(Of Autodesk.Revit.DB.Curve))
                        Dim listCurve2 As IList(Of Autodesk.Revit.DB.Curve) = New List(Of Autodesk.Revit.DB.Curve)
                        For Each itm As Autodesk.Revit.DB.Curve In l
                            listCurve2.Add(itm)
                        Next
                        listCurves.Add(listCurve2)

                        reba = RevitLib.RevitVersionClass.FreeCurveRebar(m_doc, rebarData.BarType, rebarData.Host, listCurves)

                        ' A failure while setting hooks leaves the piece in place without them.
                        Try
                            For Each p As Parameter In reba.Parameters
                                If i = 0 Then
                                    If p.Definition.Name = "起点弯钩类型" Then
                                        If Not rebarData.StartHook Is Nothing Then

                                            p.Set(rebarData.StartHook.Id)
                                            ' Index 0 is the bar's start end and index 1 its end.
                                            reba.SetHookOrientation(0, rebarData.StartHookOrientation)
                                        End If
                                    End If
                                End If
                                If i = listRebarCurve.Count - 1 Then
                                    If p.Definition.Name = "终点弯钩类型" Then
                                        If Not rebarData.EndHook Is Nothing Then

                                            p.Set(rebarData.EndHook.Id)
                                            reba.SetHookOrientation(1, rebarData.EndHookOrientation)
                                        End If
                                    End If
                                End If
                            Next
                        Catch ex As Exception

                        End Try

                    Else
                        ' The loop is built only to obtain a plane normal; the bar itself is
                        ' created from l.
                        Dim loopCurves As New Autodesk.Revit.DB.CurveLoop
                        For Each itm As Curve In l
                            loopCurves.Append(itm)
                        Next
                        Dim StartHook As RebarHookType = Nothing
                        Dim EndHook As RebarHookType = Nothing
                        If i = 0 Then
                            StartHook = rebarData.StartHook
                        End If
                        If i = listRebarCurve.Count - 1 Then
                            EndHook = rebarData.EndHook
                        End If
                        Dim normal As XYZ = Nothing
                        ' One curve defines no plane, so a line from its end to the origin is
                        ' appended to fix one. That extra line is not used for the bar.
                        If loopCurves.Count > 1 Then
                            normal = loopCurves.GetPlane.Normal
                        Else
                            loopCurves.Append(Autodesk.Revit.DB.Line.CreateBound(loopCurves(0).GetEndPoint(1), XYZ.Zero))
                            normal = loopCurves.GetPlane.Normal
                        End If

                        reba = RebarFunc.RebarCreateClass.CreateReBarByCurve(rebarData.ExtendTypeName, rebarData.Host,
                                                    rebarData.BarType, l, loopCurves.GetPlane.Normal, rebarData.RebarStyle, StartHook, EndHook, rebarData.StartHookOrientation, rebarData.EndHookOrientation, True, True)
                    End If
                    listNewRebar.Add(reba)
                    If TypeOf m_doc.ActiveView Is Autodesk.Revit.DB.View3D Then
                        reba.SetSolidInView(m_doc.ActiveView, bool)
                        reba.SetUnobscuredInView(m_doc.ActiveView, bool1)
                    End If
                    '添加属性 
                    Dim pEntity = RevitLib.RevitDBOClass.GetEntity("LNRebarInfo", m_doc)
                    RevitLib.RevitDBOClass.AddProperty(reba, pEntity)

                    RevitLib.RevitDBOClass.SetPropertyValue(reba, "编号", rebarData.ExtendTypeName, m_doc)
                    RevitLib.RevitDBOClass.SetPropertyValue(reba, "主体号", rebarData.ExtendHostID, m_doc)

                Next

                '创建接头
                Dim fsId As ElementId = Nothing
                ' With no coupler type for rebarData.ZJ, the pieces stay unjoined and only the old
                ' bar is removed.
                If dic.ContainsKey(rebarData.ZJ) Then
                    fsId = dic(rebarData.ZJ)
                Else
                    m_doc.Delete(oldRebar.Id)
                    Continue For
                End If
                ' n pieces get n-1 couplers, each at end 1 of piece i, where it meets piece i+1.
                For i = 0 To listNewRebar.Count - 2

                    Dim mSeparator = RevitLib.RevitVersionClass.CreateRebarReinforcementData(listNewRebar(i).Id, 1)

                    Dim mCoupler1 = RevitLib.RevitVersionClass.CreateRebarCoupler(Func.doc, fsId, mSeparator)

                Next

                ' The old bar is removed only after its pieces exist.
                m_doc.Delete(oldRebar.Id)
            Next
        Catch ex As Exception
            Dim it = 1
        End Try
        tran.Commit()
        ' Emptying the list means running Button4 again without a new pick creates nothing.
        listRebar = New List(Of Rebar)
    End Sub

    ''' <summary>
    ''' Curves are in feet and length is in millimetres, hence 304.8. For example, curves of 1500
    ''' and 2000 mm with length 2000: the first curve is taken whole, leaving 500, then the second
    ''' is cut, giving a 500 mm part to listCurve and 1500 mm to listResidualCurve.
    ''' </summary>
    Private Sub BreakRebarCurve(ByVal listRebarCurve As List(Of Autodesk.Revit.DB.Curve), ByVal length As Integer, ByRef listCurve As List(Of Autodesk.Revit.DB.Curve), ByRef listResidualCurve As List(Of Autodesk.Revit.DB.Curve))
        ' The caller passes the same list as listRebarCurve and as this argument. Rebinding here
        ' leaves the input list object intact for the loop below.
        listResidualCurve = New List(Of Autodesk.Revit.DB.Curve)
        Dim index As Integer = 0
        For i As Integer = 0 To listRebarCurve.Count - 1
            index = i
            Dim l = listRebarCurve(i)

            ' Curve length is rounded to 0.001 mm for the test; because length is an Integer, the
            ' subtraction is rounded back to whole millimetres.
            If length >= Math.Round(l.Length * 304.8, 3) Then
                length = length - l.Length * 304.8
                listCurve.Add(l)
                ' A cut on the end of this curve leaves the curves after it whole.
                If length <= 0 Then Exit For
            Else
                ' Normalized parameter. For example, 500 mm on a 2000 mm curve gives 0.25. Both
                ' sides of the cut keep the shape of the original curve.
                Dim cutParam As Double = l.ComputeRawParameter(length / (l.Length * 304.8))
                Dim firstPart As Curve = l.Clone()
                firstPart.MakeBound(l.GetEndParameter(0), cutParam)
                listCurve.Add(firstPart)

                Dim secondPart As Curve = l.Clone()
                secondPart.MakeBound(cutParam, l.GetEndParameter(1))
                listResidualCurve.Add(secondPart)
                Exit For
            End If
        Next

        ' Curves after the cut one are added whole. If no cut occurred, index is the last curve
        ' and nothing is added.
        For i = index + 1 To listRebarCurve.Count - 1
            Dim l = listRebarCurve(i)
            listResidualCurve.Add(l)
        Next

    End Sub
    Private Sub RebarJointForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        isOpen = False
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        listRebar = New List(Of Rebar)
        Try
            Dim rebarFilter As ISelectionFilter = New RebarSelectFilter()
            ' A point pick is used because GlobalPoint gives the picked location.
            Dim ref = newUIDoc.Selection.PickObject(ObjectType.PointOnElement, rebarFilter, "选择一个钢筋")
            Dim pickedRebar = CType(m_doc.GetElement(ref.ElementId), Rebar)
            Dim listCurve As List(Of Autodesk.Revit.DB.Curve) = AvoidanceAdjustmentClass.GetRebarCurve(pickedRebar, newUIDoc.Document, newUIDoc.Document.ActiveView)

            Dim ds As Double = Double.MaxValue
            Dim index As Integer = 0
            ' The curve with the smallest projection distance wins; curves with no projection are
            ' skipped.
            For i As Integer = 0 To listCurve.Count - 1
                Dim l = listCurve(i)
                Dim result = l.Project(ref.GlobalPoint)
                If Not result Is Nothing Then
                    If result.Distance < ds Then
                        ds = result.Distance
                        index = i
                        projectPoint = result.XYZPoint
                    End If
                End If
            Next
            ' Sums the lengths of the curves before the nearest one, plus the straight distance
            ' from that curve's start to the projected point. For example, curves of 1500 and 2000
            ' mm with the point 400 mm into the second give 1900.
            Dim d As Double = 0
            For i As Integer = 0 To listCurve.Count - 1
                Dim l = listCurve(i)

                If i < index Then
                    d += l.Length * 304.8
                ElseIf i = index Then
                    d += l.GetEndPoint(0).DistanceTo(projectPoint) * 304.8
                    Exit For
                End If
            Next

            ' Rounded to whole millimetres to match the integer length of BreakRebarCurve.
            TextBox2.Text = CInt(d)
            ' Only the picked bar is split by Button4.
            listRebar.Add(pickedRebar)

            RevitLib.RevitCommandManager.SendCommand(Sub() CreateLabel())

        Catch ex As Exception

        End Try

    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        selectionMode = 1
        ' TextBox2 is read when the command runs, so an edit after picking changes the cut.
        RevitLib.RevitCommandManager.SendCommand(Sub() CreateNewRebar())
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Toggles between the short height and a taller one that shows the instructions.
        If openInstruction Then
            Size = New Size(392, 214)
            openInstruction = False
        Else
            Size = New Size(392, 301)
            openInstruction = True
        End If

    End Sub
End Class
