' Defines several Revit external commands. MergeBeamClass isolates structural framing in the
' active view and then loops on pairs of picked beams. A pair passes only if both beams share
' family, type, reference level, offset values and curve kind, lie on a common line, and IsOne
' finds them touching or overlapping. IsOne also stores the combined centre line in BeamCurve, and
' the merge transaction replaces both beams with one beam on that line. CutFloorClass opens a
' modeless form and records it in m_Handler.m_Form, which MergeBeamClass, CutFloorClass and
' MergeFloorClass check so none of them runs while it is set; the remaining commands hand off to
' MergeFloor, a posted Revit command or modal dialogs.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports RevitGeometryLib
Imports FuncIxreVik

''' <summary>
''' Merges two collinear, touching beams of the same type into one beam. The fields carry the
''' command data and document between the entry point and the pick loop, and carry the merged centre
''' line from IsOne to the merge step.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class MergeBeamClass
    Implements Autodesk.Revit.UI.IExternalCommand
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Autodesk.Revit.DB.Document
    ''' <summary>
    ''' Written by IsOne and read by the merge transaction in ReExecute, so IsOne must run on the
    ''' current pair before NewBeam. It holds the longest candidate curve that does not exceed both
    ''' lengths plus 3 mm.
    ''' </summary>
    Private BeamCurve As Curve = Nothing '定义两个线合成后的合并新构件的中心线
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        '加密锁部分
        If LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.PT_IxreVik).Item1 = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        ' m_Handler.m_Form is set by CutFloorClass when its modeless form opens; while it is not
        ' Nothing this command returns Failed instead of running.
        If m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If
        IsolateBeamAndMerge(commandData)
        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' Stores the handles, isolates all framing in the active view and then hands control to the
    ''' pick loop in ReExecute.
    ''' </summary>
    Sub IsolateBeamAndMerge(ByRef commandData As Autodesk.Revit.UI.ExternalCommandData)
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        ' The collector is built on the whole document, not just the active view, so framing from
        ' every view is passed to the isolation call.
        Dim DoorFamilyInstanceList As List(Of Element) = New Autodesk.Revit.DB.FilteredElementCollector(commandData.Application.ActiveUIDocument.Document).
          OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements()  'BuiltInCategory.OST_StructuralFraming 结构框架的类型
        '设置整个视图的临时隔离，DoorFamilyInstanceList——需要隔离的图元集合
        Dim IList = New List(Of ElementId)
        For Each ele In DoorFamilyInstanceList
            IList.Add(ele.Id)
        Next
        Dim Trans2 As New Transaction(commandData.Application.ActiveUIDocument.Document, "GLL")
        Trans2.Start()
        ' Temporary isolation is applied inside its own transaction and leaves only framing
        ' visible for the picks. Each exit from ReExecute through a failed pick turns this mode
        ' off again.
        m_activeDoc.ActiveView.IsolateElementsTemporary(IList)
        Trans2.Commit()
        ' ReExecute only returns once a pick throws, so the isolation stays active for the whole
        ' session of merges.
        ReExecute(commandData.Application)
    End Sub
    ''' <summary>
    ''' 点击保存按钮，执行此方法
    ''' </summary>
    ''' <param name="uiapp">Revit UI Application</param>
    Sub ReExecute(uiapp As UIAPPLICATION)
        ' Re-prompting is done by calling ReExecute again after every rejection and after every
        ' successful merge, so rounds nest. Each such call is the last statement in its branch, so
        ' when a pick finally throws, the innermost call lifts the isolation and every outer level
        ' simply returns.
        Dim trans As New Transaction(m_activeDoc, "QXGL")
        Dim e1 As Reference = Nothing
        Dim SelectBeam1, SelectBeam2 As FamilyInstance
        Dim E1SelectBeam1, E1SelectBeam2 As Element
        Try
            ' Any exception from PickObject, including the cancellation raised when the user
            ' presses Esc, lands in the Catch. The Catch lifts the temporary isolation in
            ' transaction trans and ends the loop.
            e1 = uiapp.ActiveUIDocument.Selection.PickObject(ObjectType.Element, New BeamSelectFilter(), "选择梁")
        Catch ex As Exception
            trans.Start()
            m_activeDoc.ActiveView.DisableTemporaryViewMode(TemporaryViewMode.TemporaryHideIsolate)
            trans.Commit()
            Return
        End Try
        SelectBeam1 = TryCast(m_activeDoc.GetElement(e1), FamilyInstance)
        If SelectBeam1 Is Nothing Then
            MsgBox("请选择梁构件！", vbOKOnly, "提示：")
            ReExecute(uiapp)
        Else
            ' The category is checked again on the picked instance rather than relying only on
            ' BeamSelectFilter.
            If SelectBeam1.Category.Id.IntegerValue <> CInt(BuiltInCategory.OST_StructuralFraming) Then
                MsgBox("请选择梁构件！", vbOKOnly, "提示：")
                ReExecute(uiapp)
            Else
                E1SelectBeam1 = m_activeDoc.GetElement(SelectBeam1.Id)
                ' Passes the first beam's id to SetSelectElemId before the second pick.
                RevitLibIxreVik.RevitVersionClass.SetSelectElemId(uiapp.ActiveUIDocument, E1SelectBeam1.Id)
                Try
                    e1 = uiapp.ActiveUIDocument.Selection.PickObject(ObjectType.Element, New BeamSelectFilter(), "选择要与之连接的梁")
                Catch ex As Exception
                    trans.Start()
                    m_activeDoc.ActiveView.DisableTemporaryViewMode(TemporaryViewMode.TemporaryHideIsolate)
                    trans.Commit()
                    Return
                End Try
                SelectBeam2 = TryCast(m_activeDoc.GetElement(e1), FamilyInstance)
                If SelectBeam2 Is Nothing Then
                    MsgBox("请选择需要合并的梁构件！", vbOKOnly, "提示：")
                    ReExecute(uiapp)
                Else
                    If SelectBeam2.Category.Id.IntegerValue <> CInt(BuiltInCategory.OST_StructuralFraming) Then
                        MsgBox("请选择需要合并的梁构件！", vbOKOnly, "提示：")
                        ReExecute(uiapp)
                    Else
                        ' The same beam cannot be paired with itself.
                        If SelectBeam2.Id = SelectBeam1.Id Then
                            MsgBox("请选择需要合并的梁构件！", vbOKOnly, "提示：")
                            ReExecute(uiapp)
                        Else
                            E1SelectBeam2 = m_activeDoc.GetElement(SelectBeam2.Id)

                            ' Family names must match, because the new beam is built from the
                            ' first beam's symbol only.
                            If CType(E1SelectBeam1, FamilyInstance).Symbol.FamilyName <> CType(E1SelectBeam2, FamilyInstance).Symbol.FamilyName Then
                                MsgBox("两根梁使用的族不一致，不支持合并梁，请重新选择结构框架梁进行合并。", vbOKOnly, "提示：")
                                ReExecute(uiapp)
                            Else
                                ' Element.Name of a family instance is its type name, so this
                                ' rejects two different types of the same family.
                                If E1SelectBeam2.Name <> E1SelectBeam1.Name Then
                                    MsgBox("两根梁使用的族类型不一致，不支持合并梁，请重新选择结构框架梁进行合并。", vbOKOnly, "提示：")
                                    ReExecute(uiapp)
                                Else
                                    Dim beamLevelId1 As ElementId
                                    Dim beamLevelId2 As ElementId
                                    ' Both beams must sit on the same reference level, because the
                                    ' merged beam is placed on beamLevelId1.
                                    beamLevelId1 = E1SelectBeam1.Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM).AsElementId
                                    beamLevelId2 = E1SelectBeam2.Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM).AsElementId
                                    If beamLevelId1 <> beamLevelId2 Then
                                        MsgBox("两根梁的标高不一致，不支持合并梁，请重新选择结构框架梁进行合并。", vbOKOnly, "提示")
                                        ReExecute(uiapp)
                                    Else
                                        Dim beamStartOffset1, beamStartOffset2 As Double
                                        beamStartOffset1 = SelectBeam1.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END_Z_OFFSET_PARAM).AsDouble '起点偏移值
                                        beamStartOffset2 = SelectBeam1.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END_Y_OFFSET_PARAM).AsDouble '终点偏移值
                                        Dim beamStartOffset3, beamStartOffset4 As Double
                                        beamStartOffset3 = SelectBeam2.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END_Z_OFFSET_PARAM).AsDouble '起点偏移值
                                        beamStartOffset4 = SelectBeam2.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END_Y_OFFSET_PARAM).AsDouble '终点偏移值
                                        ' The four values, two per beam, are compared pairwise
                                        ' with a tolerance of 0.0001 in Revit's internal units
                                        ' (feet). For example, 0.5 and 0.50005 pass, while 0.5 and
                                        ' 0.5002 fail.
                                        If Math.Abs(beamStartOffset1 - beamStartOffset3) > 0.0001 OrElse Math.Abs(beamStartOffset2 - beamStartOffset4) > 0.0001 Then
                                            MsgBox("两根梁的偏移值不一致，不支持合并梁，请重新选择结构框架梁进行合并。", vbOKOnly, "提示")
                                            ReExecute(uiapp)
                                        Else
                                            Dim startLocationOffset1 As Double = E1SelectBeam1.Parameter(BuiltInParameter.START_JAMB_EXTERNAL_OFFSET).AsDouble
                                            Dim endLocationOffset1 As Double = E1SelectBeam1.Parameter(BuiltInParameter.END_JAMB_EXTERNAL_OFFSET).AsDouble
                                            Dim startLocationOffset2 As Double = E1SelectBeam2.Parameter(BuiltInParameter.START_JAMB_EXTERNAL_OFFSET).AsDouble
                                            Dim endLocationOffset2 As Double = E1SelectBeam2.Parameter(BuiltInParameter.END_JAMB_EXTERNAL_OFFSET).AsDouble
                                            ' The start and end values of both beams must agree
                                            ' within the same 0.0001 tolerance.
                                            If Math.Abs(startLocationOffset1 - startLocationOffset2) > 0.0001 OrElse Math.Abs(endLocationOffset1 - endLocationOffset2) > 0.0001 Then
                                                MsgBox("两根梁的起点和终点偏移值不一致，不支持合并梁，请重新选择结构框架梁进行合并。", vbOKOnly, "提示")
                                                ReExecute(uiapp)
                                            Else
                                                Dim SelectBeamWidth As Double = 1
                                                Dim SelectBeamHeight As Double = 1
                                                GeometryGraphy.GetBeamDimensionSize(m_activeDoc, SelectBeam1, SelectBeamHeight, SelectBeamWidth)
                                                ' IsOne runs before the type and collinearity
                                                ' checks, so BeamCurve is refreshed for this pair
                                                ' even when a later check rejects it.
                                                Dim Curve1 = GeometryGraphy.GetLocationCurve(SelectBeam1)
                                                Dim Curve2 = GeometryGraphy.GetLocationCurve(SelectBeam2)
                                                Dim IsOneFlag As Boolean = IsOne(Curve1, Curve2)
                                                ' Comparing runtime types rejects a Line paired with
                                                ' an Arc; IsOne chooses its connectors from C1's
                                                ' type alone.
                                                If Curve1.GetType() <> Curve2.GetType() Then
                                                    MsgBox("两根梁中心线不为同一种线条类型，不支持合并梁，请重新选择结构框架梁进行合并。", vbOKOnly, "提示：")
                                                    ReExecute(uiapp)
                                                Else
                                                    ' Rejects the pair when
                                                    ' GeometryMath.IsParallelAndEqualLine returns False
                                                    ' for the two centre lines.
                                                    If Not GeometryMath.IsParallelAndEqualLine(Curve1, Curve2) Then
                                                        MsgBox("两根梁中心线不在同一条直线上，不支持合并梁，请重新选择结构框架梁进行合并。", vbOKOnly, "提示：")
                                                        ReExecute(uiapp)
                                                    Else
                                                        ' IsOneFlag False means the beams are apart; see
                                                        ' IsOne for how touching is judged.
                                                        If Not IsOneFlag Then
                                                            MsgBox("两根梁相离，不支持合并梁，请重新选择结构框架梁进行合并。", vbOKOnly, "提示：")
                                                            ReExecute(uiapp)
                                                        Else
                                                            Dim trans1 As New Transaction(m_activeDoc, "L")
                                                            trans1.Start()
                                                            ' The symbol is fetched before the deletes, because
                                                            ' SelectBeam1 can no longer be used to reach its
                                                            ' type once it has been removed.
                                                            Dim familysymbol As FamilySymbol = CType(m_activeDoc.GetElement(SelectBeam1.GetTypeId()), FamilySymbol)
                                                            m_activeDoc.Delete(SelectBeam1.Id)
                                                            m_activeDoc.Delete(SelectBeam2.Id)
                                                            ' The new beam uses BeamCurve from IsOne, the first
                                                            ' beam's type and the level id read earlier. Both
                                                            ' deletes and the creation share trans1 and commit
                                                            ' together.
                                                            Dim BeamId As Autodesk.Revit.DB.ElementId = GeometryClass.NewBeam(m_activeDoc, familysymbol, BeamCurve, CType(m_activeDoc.GetElement(beamLevelId1), Level))
                                                            trans1.Commit()
                                                            ' The merged beam is selected and a new round of
                                                            ' picking begins, so it can be merged again with a
                                                            ' further beam.
                                                            RevitLibIxreVik.RevitVersionClass.SetSelectElemId(uiapp.ActiveUIDocument, BeamId)
                                                            ReExecute(uiapp)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing for ids of zero or below; otherwise it builds an ElementId from the integer and
    ''' passes the element to GeometryClass.CenterInView.
    ''' </summary>
    Public Sub ShowElementsCenterAndHighlight(ByVal uiDoc As UIDocument, ByVal fid As Integer)
        If fid <= 0 Then
            Return
        End If
        Dim eid As ElementId = New ElementId(fid)
        Dim ele As Element = uiDoc.Document.GetElement(eid)
        GeometryClass.CenterInView(uiDoc, ele, 5)
    End Sub

    ''' <summary>
    ''' Decides whether two centre lines touch or overlap and, as a side effect, sets BeamCurve. It
    ''' joins each end of C1 to each end of C2, using lines for a Line C1 and arcs both ways round
    ''' C1's circle for an Arc C1. It keeps the longest of C1, C2 and these connectors within C1+C2
    ''' plus 3 mm. For C1 (0,0)-(10,0) and C2 (8,0)-(14,0) the limit is 16.0098 and the connectors
    ''' measure 8, 14, 2 and 4, so BeamCurve becomes (0,0)-(14,0).
    ''' </summary>
    Public Function IsOne(ByRef C1 As Curve, ByRef C2 As Curve) As Boolean
        Dim L1C1 As Curve
        Dim L2C1 As Curve
        Dim L1C2 As Curve
        Dim L2C2 As Curve
        Dim CurveLst As New List(Of Curve) '保存所有曲线所成闭曲线（组合曲线）的集合
        CurveLst.Add(C1)
        CurveLst.Add(C2)
        '闭合曲线集合的长度大约是两线长度之和（因为只取最长的线，两线围成的面积相比于两线来说可忽略不计）
        Dim CurveLstLength As Double = C1.Length + C2.Length + 0.00984251968503937     ' 3mm =0.00984251968503937 英尺
        ' Set when any connector cannot be created; IsOne then returns True right after choosing
        ' BeamCurve and skips the touch tests.
        Dim IsFaildFlag As Boolean = False '设置线不合并的标示
        '情况一：
        '两曲线都为直线，连接四个端点，得到四条线，分别计算长度
        If TypeOf (C1) Is Line Then
            ' Each of the four end pairings is tried; a Nothing from CreateLine marks the failure
            ' instead of adding to the list.
            If GeometryClass.CreateLine(C1.GetEndPoint(0), C2.GetEndPoint(0)) IsNot Nothing Then
                L1C1 = GeometryClass.CreateLine(C1.GetEndPoint(0), C2.GetEndPoint(0))                   '得到闭合曲线集合中的一条曲线
                CurveLst.Add(L1C1)
            Else
                IsFaildFlag = True
            End If
            If GeometryClass.CreateLine(C1.GetEndPoint(0), C2.GetEndPoint(1)) IsNot Nothing Then
                L2C1 = GeometryClass.CreateLine(C1.GetEndPoint(0), C2.GetEndPoint(1))
                CurveLst.Add(L2C1)
            Else
                IsFaildFlag = True
            End If
            If GeometryClass.CreateLine(C1.GetEndPoint(1), C2.GetEndPoint(0)) IsNot Nothing Then
                L1C2 = GeometryClass.CreateLine(C1.GetEndPoint(1), C2.GetEndPoint(0))
                CurveLst.Add(L1C2)
            Else
                IsFaildFlag = True
            End If
            If GeometryClass.CreateLine(C1.GetEndPoint(1), C2.GetEndPoint(1)) IsNot Nothing Then
                L2C2 = GeometryClass.CreateLine(C1.GetEndPoint(1), C2.GetEndPoint(1))
                CurveLst.Add(L2C2)
            Else
                IsFaildFlag = True
            End If
        ElseIf TypeOf (C1) Is Arc Then
            '曲线1是弧线
            Dim CenterC1 As XYZ = CType(C1, Arc).Center
            Dim RadiusC1 As Double = CType(C1, Arc).Radius
            If GeometryClass.CreateArc(C1.GetEndPoint(0), C2.GetEndPoint(0), CenterC1) IsNot Nothing Then
                CurveLst.Add(GeometryClass.CreateArc(CenterC1, RadiusC1, C1.GetEndPoint(0), C2.GetEndPoint(0), 1))
                CurveLst.Add(GeometryClass.CreateArc(CenterC1, RadiusC1, C1.GetEndPoint(0), C2.GetEndPoint(0), -1))
            Else
                IsFaildFlag = True
            End If
            If GeometryClass.CreateArc(C1.GetEndPoint(0), C2.GetEndPoint(1), CenterC1) IsNot Nothing Then
                CurveLst.Add(GeometryClass.CreateArc(CenterC1, RadiusC1, C1.GetEndPoint(0), C2.GetEndPoint(1), 1))
                CurveLst.Add(GeometryClass.CreateArc(CenterC1, RadiusC1, C1.GetEndPoint(0), C2.GetEndPoint(1), -1))
            Else
                IsFaildFlag = True
            End If
            If GeometryClass.CreateArc(C1.GetEndPoint(1), C2.GetEndPoint(0), CenterC1) IsNot Nothing Then
                CurveLst.Add(GeometryClass.CreateArc(CenterC1, RadiusC1, C1.GetEndPoint(1), C2.GetEndPoint(0), 1))
                CurveLst.Add(GeometryClass.CreateArc(CenterC1, RadiusC1, C1.GetEndPoint(1), C2.GetEndPoint(0), -1))
            Else
                IsFaildFlag = True
            End If
            If GeometryClass.CreateArc(C1.GetEndPoint(1), C2.GetEndPoint(1), CenterC1) IsNot Nothing Then
                CurveLst.Add(GeometryClass.CreateArc(CenterC1, RadiusC1, C1.GetEndPoint(1), C2.GetEndPoint(1), 1))
                CurveLst.Add(GeometryClass.CreateArc(CenterC1, RadiusC1, C1.GetEndPoint(1), C2.GetEndPoint(1), -1))
            Else
                IsFaildFlag = True
            End If
        End If
        '将得到的闭合曲线集合长度和（最长）保存起来，作为新建构件的中心线

        BeamCurve = C1

        ' BeamCurve starts as C1, so the scan begins at index 1. A candidate replaces it only if
        ' it is longer than the current choice and no longer than CurveLstLength.
        For i As Integer = 1 To CurveLst.Count - 1
            If CurveLst(i).Length > BeamCurve.Length AndAlso CurveLst(i).Length <= CurveLstLength Then
                BeamCurve = CurveLst(i)
            End If
        Next
        If IsFaildFlag Then
            Return True
        End If

        '情况1:梁一个端点在另一根梁中心线上，两根梁相连
        If GeometryMath.PtOnCurve_2D(C2.GetEndPoint(0), C1) OrElse GeometryMath.PtOnCurve_2D(C2.GetEndPoint(1), C1) Then
            Return True
        ElseIf GeometryMath.PtOnCurve_2D(C1.GetEndPoint(0), C2) OrElse GeometryMath.PtOnCurve_2D(C1.GetEndPoint(1), C2) Then
            Return True
        ElseIf L1C1 Is Nothing OrElse L2C1 Is Nothing OrElse L1C2 Is Nothing OrElse L2C2 Is Nothing Then
            Return False
        ElseIf L1C1.Length > C1.Length AndAlso L2C1.Length > C1.Length Then
            Return False
        ElseIf L1C2.Length > C1.Length AndAlso L2C2.Length > C1.Length Then
            Return False
        Else
            Return True
        End If
    End Function
End Class

''' <summary>
''' Opens CutFloorForm modelessly and registers it in m_Handler.m_Form, which blocks this command
''' and the merge commands until that field is set back to Nothing.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class CutFloorClass
    Implements IExternalCommand
    ''' <summary>
    ''' These fields are Shared, so each run overwrites the values left by the previous one.
    ''' </summary>
    Private Shared m_revit As ExternalCommandData = Nothing
    Private Shared m_uiapp As UIApplication = Nothing
    Private Shared m_app As Autodesk.Revit.ApplicationServices.Application
    Private Shared m_activeDoc As Autodesk.Revit.DB.Document
    Private Shared m_uidoc As UIDocument
    Private Shared m_commandId As RevitCommandId
    Private Shared m_externalEvent As ExternalEvent = Nothing
    Private Shared m_commandBinding As AddInCommandBinding = Nothing
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        '加密锁部分
        If LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.PT_IxreVik).Item1 = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        If m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If
        m_revit = commandData
        m_uiapp = commandData.Application
        m_app = commandData.Application.Application
        m_uidoc = commandData.Application.ActiveUIDocument
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        Dim form As New CutFloorForm
        ' When IsFromOpen returns True, the new form is neither shown nor recorded in m_Handler.
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        form.Init()
        ' The form is recorded before it is shown, so the m_Handler.m_Form checks in the other
        ' commands see it as soon as it appears.
        m_Handler.m_Form = form
        Dim mainHandle As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        ' Show is modeless, so Execute returns Succeeded while the form stays open, owned by the
        ' control obtained from the process's main window handle.
        form.Show(System.Windows.Forms.Control.FromHandle(mainHandle))
        Return Result.Succeeded
    End Function
End Class
''' <summary>
''' After the same lock and open-form checks, copies the application and document handles into a new
''' MergeFloor and returns whatever its Execute returns.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class MergeFloorClass
    Implements IExternalCommand
    Private Shared m_revit As ExternalCommandData = Nothing
    Private Shared m_uiapp As UIApplication = Nothing
    Private Shared m_app As Autodesk.Revit.ApplicationServices.Application
    Private Shared m_activeDoc As Autodesk.Revit.DB.Document
    Private Shared m_uidoc As UIDocument
    Private Shared m_commandId As RevitCommandId
    Private Shared m_externalEvent As ExternalEvent = Nothing
    Private Shared m_commandBinding As AddInCommandBinding = Nothing
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        '加密锁部分
        If LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.PT_IxreVik).Item1 = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        If m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If
        '处理代码
        Dim activeDocument As New MergeFloor
        activeDocument.m_uiapp = commandData.Application
        activeDocument.m_app = commandData.Application.Application
        activeDocument.m_uidoc = commandData.Application.ActiveUIDocument
        activeDocument.m_activeDoc = commandData.Application.ActiveUIDocument.Document
        Return activeDocument.Execute
    End Function
End Class

''' <summary>
''' Posts Revit's built-in Manage Links command. PostCommand only queues the command, so its dialog
''' appears after this Execute has returned.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class ManagingLinkClass
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim mId As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.ManageLinks)

        ' When the command cannot be posted in the current state, a message box is shown and
        ' Failed is returned.
        If commandData.Application.CanPostCommand(mId) = False Then
            Call MsgBox("无法进行这项操作！", MsgBoxStyle.OkOnly, "错误：")
            Return Result.Failed
        Else
            commandData.Application.PostCommand(mId)
            Return Result.Succeeded
        End If
    End Function
End Class

''' <summary>
''' Shows InspectDocumentForm modally for the active document; every path returns Succeeded whatever
''' the dialog result, and there is no lock check.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class InspectDocumentClass
    Implements IExternalCommand
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Autodesk.Revit.DB.Document
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        Dim form As New InspectDocumentForm
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        form.Init(m_activeDoc)
        If form.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Return Result.Succeeded
        End If

        Return Result.Succeeded
    End Function
End Class

''' <summary>
''' Shows ProcessForm modally after initialising it with "IsTJ"; init runs before the IsFromOpen
''' check here, and every path returns Succeeded.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class TJProcess
    Implements IExternalCommand

    Public m_revit As ExternalCommandData = Nothing
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public m_activeDoc As Autodesk.Revit.DB.Document

    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Me.m_revit = commandData
        Me.m_app = m_revit.Application.Application
        Me.m_activeDoc = m_revit.Application.ActiveUIDocument.Document
        Dim form As New ProcessForm
        Call form.init("IsTJ")
        If GeometryClass.IsFromOpen(form) Then
            Return Result.Succeeded
        End If
        If form.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Return Result.Succeeded
        End If
        Return Result.Succeeded
    End Function

End Class
