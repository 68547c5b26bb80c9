' Places vertical rebar couplers on bars picked in the active Revit document. Load fills dic,
' which maps type-name keys (meant to read as bar diameters) to coupler type ids. If the family is
' absent, Load queues LoadRebarJoint through SendCommand to load it and create prefixed types.
' Each button rebuilds listRebar from a pick: Button1 takes bars hosted by the picked elements,
' and Button2 takes picked bars directly. It keeps only bars for which IsHaveDownRebar is true,
' then queues CreateReabrJoint, which reads listRebar and dic when the command runs.
Imports System.Windows.Forms
Imports System.Drawing
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Selection

Public Class VerticalJointForm
    Public newUIDoc As UIDocument
    Private dic As Dictionary(Of String, ElementId)
    ''' <summary>
    ''' Set when the form loads and cleared when it closes, so code outside the form can tell
    ''' whether it is showing.
    ''' </summary>
    Public Shared isOpen As Boolean = False

    ''' <summary>
    ''' Rebuilt at the start of each button click and read later by the queued CreateReabrJoint, so
    ''' the last pick wins.
    ''' </summary>
    Private listRebar As List(Of Rebar)

    ''' <summary>
    ''' Tracks which of the two heights Button3 last applied; false matches the collapsed size set
    ''' on load.
    ''' </summary>
    Private openInstruction As Boolean = False

    Private Sub VerticalJointForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Size = New System.Drawing.Size(277, 81)
        isOpen = True
        dic = New Dictionary(Of String, ElementId)
        ' Every Family in the document is scanned; only the one named "垂直接头" supplies keys.
        Dim allFamily As List(Of Element) = (New FilteredElementCollector(RebarFunc.PubModule.m_doc)).OfClass(GetType(Family)).ToElements
        Dim isHave As Boolean = False
        For Each i In allFamily
            If i.Name = "垂直接头" Then
                isHave = True
                Dim listSymbol = (TryCast(i, Family)).GetFamilySymbolIds.ToList
                For Each symbolId In listSymbol
                    Dim s = RebarFunc.PubModule.m_doc.GetElement(symbolId)
                    ' Keys are type names without the "垂直接头 " prefix, so each key should read as a
                    ' bar diameter. When two types strip to the same key, the prefixed type is kept.
                    Dim key As String = s.Name.Replace("垂直接头 ", "")
                    If s.Name.StartsWith("垂直接头 ") OrElse Not dic.ContainsKey(key) Then
                        dic(key) = symbolId
                    End If
                Next
            End If
        Next
        ' The load runs in a callback queued through SendCommand, and that callback is where its
        ' transaction is opened.
        If isHave = False Then
            RevitLib.RevitCommandManager.SendCommand(
                   Sub()
                       LoadRebarJoint()
                   End Sub)
        End If

    End Sub

    Private Sub LoadRebarJoint()
        Dim trans As Transaction = New Transaction(RebarFunc.PubModule.m_doc, "垂直接头族库加载")
        trans.Start()
        Dim newfamily As Family = RevitLib.CreateDetailElement.GetFamily(RebarFunc.PubModule.m_doc, "垂直接头")
        Dim listSymbol2 = newfamily.GetFamilySymbolIds().ToList()
        For Each symbolId In listSymbol2
            Dim symbol As FamilySymbol = RebarFunc.PubModule.m_doc.GetElement(symbolId)
            ' Spaces are removed from each loaded type name to form the key, so a type named "2 5"
            ' gives key "25" and duplicate "垂直接头 25". That matches the prefix form Load strips on
            ' later openings.
            Dim sys As String = symbol.Name.Replace(" ", "")
            Dim newSys As Element = symbol.Duplicate("垂直接头 " & sys)
            dic.Add(sys, newSys.Id)
        Next

        ' A second family's first type is duplicated and activated as well; that duplicate is not
        ' added to dic.
        newfamily = RevitLib.CreateDetailElement.GetFamily(RebarFunc.PubModule.m_doc, "墙钢筋垂直连接")
        Dim copyElement As FamilySymbol = RebarFunc.PubModule.m_doc.GetElement(newfamily.GetFamilySymbolIds.ToList()(0))
        Dim newElementSymbol As FamilySymbol = copyElement.Duplicate("墙钢筋接头垂直连接_2")
        newElementSymbol.Activate()
        trans.Commit()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        listRebar = New List(Of Rebar)
        ' All rebar ids in the document serve two purposes: they are matched against picked hosts
        ' and used as candidates for the touching test.
        Dim listElementId As List(Of ElementId) = (New FilteredElementCollector(RebarFunc.PubModule.m_doc)).OfClass(GetType(Rebar)).ToElementIds
        Try
            Dim newFilter = New NotRebarSelectFilter()
            Dim newRebar As List(Of Reference) = newUIDoc.Selection.PickObjects(ObjectType.Element, newFilter, "选择想要修改的钢筋")
            Dim ListRebarId As New List(Of ElementId)
            For Each i In newRebar
                ListRebarId.Add(i.ElementId)
            Next
            For Each i In listElementId
                Dim rebar As Rebar = RebarFunc.PubModule.m_doc.GetElement(i)
                ' A bar qualifies only when its host is among the picked elements.
                If ListRebarId.Contains(rebar.GetHostId()) Then
                    Dim listCurve As List(Of Curve) = AvoidanceAdjustmentClass.GetRebarCurve(rebar, newUIDoc.Document, newUIDoc.Document.ActiveView)
                    If IsHaveDownRebar(rebar, listElementId) = True Then
                        listRebar.Add(rebar)
                    End If
                End If
            Next
            ' Queued only after the whole pick and filter pass succeeds; a cancelled pick falls to
            ' the Catch and queues nothing.
            RevitLib.RevitCommandManager.SendCommand(
                Sub()
                    CreateReabrJoint()
                End Sub)
        Catch ex As Exception
            If Not TypeOf ex Is Autodesk.Revit.Exceptions.OperationCanceledException Then
                MessageBox.Show(ex.Message)
            End If
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        listRebar = New List(Of Rebar)
        Try
            ' Here the picked references are themselves bars, so no host matching is done.
            Dim listElementId As List(Of ElementId) = (New FilteredElementCollector(RebarFunc.PubModule.m_doc)).OfClass(GetType(Rebar)).ToElementIds
            Try
                Dim newFilter = New RebarSelectFilter()
                Dim newRebar As List(Of Reference) = newUIDoc.Selection.PickObjects(ObjectType.Element, newFilter, "选择想要修改的钢筋")
                For Each i In newRebar
                    Dim rebar As Rebar = RebarFunc.PubModule.m_doc.GetElement(i.ElementId)
                    If IsHaveDownRebar(rebar, listElementId) = True Then
                        listRebar.Add(rebar)
                    End If
                Next
            Catch ex As Exception
                ' Cancelling the pick leaves without placing anything; any other failure is shown.
                If Not TypeOf ex Is Autodesk.Revit.Exceptions.OperationCanceledException Then
                    MessageBox.Show(ex.Message)
                End If
                Exit Sub
            End Try
            RevitLib.RevitCommandManager.SendCommand(
                Sub()
                    CreateReabrJoint()
                End Sub)
        Catch ex As Exception

        End Try
    End Sub

    Private Function IsHaveDownRebar(ByVal newRebar As Rebar, ByVal listAllRebarId As List(Of ElementId)) As Boolean
        ' The lowest end point over all of the bar's curves becomes the test point.
        Dim curves As List(Of Curve) = AvoidanceAdjustmentClass.GetRebarCurve(newRebar, newUIDoc.Document, newUIDoc.Document.ActiveView)
        Dim minZ = Double.MaxValue
        Dim newPoint As XYZ = Nothing
        For Each line In curves
            If line.GetEndPoint(0).Z < minZ Then
                minZ = line.GetEndPoint(0).Z
                newPoint = line.GetEndPoint(0)
            End If
            If line.GetEndPoint(1).Z < minZ Then
                minZ = line.GetEndPoint(1).Z
                newPoint = line.GetEndPoint(1)
            End If
        Next

        ' If any segment lies wholly at the lowest Z, the bar ends in a flat leg and gets no
        ' joint. For example, curves (0,0,0)-(1,0,0) and (1,0,0)-(1,0,3) give false, while a
        ' single (0,0,0)-(0,0,3) goes on to the box test. The comparison is exact equality.
        For Each i In curves
            If i.GetEndPoint(0).Z = minZ AndAlso i.GetEndPoint(1).Z = minZ Then
                Return False
            End If
        Next
        ' A small box around the lowest point is searched among all rebar ids for bars touching
        ' it.
        Dim newBox As BoundingBoxXYZ = RebarFunc.RebarGeometry.CreateBoxByPoint(newPoint, 0.001, 0)
        Dim elements As List(Of Element) = RevitLib.RevitIntersectClass.GetElementByBox(RebarFunc.PubModule.m_doc, newBox, listAllRebarId)
        For Each elem In elements
            ' The bar itself always reaches its own lowest point, so only a different id counts as
            ' a bar below.
            If Not elem.Id.IntegerValue = newRebar.Id().IntegerValue Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub CreateReabrJoint()
        Dim trans As New Transaction(RebarFunc.PubModule.m_doc, "创建钢筋连接件")
        trans.Start()

        For Each i In listRebar
            ' The displayed diameter has "mm" removed and becomes a Double; ContainsKey turns it
            ' back into text. So "25mm" gives 25 and looks up key "25", which matches keys built
            ' without the prefix.
            Dim newSize As Double = i.Parameter(BuiltInParameter.REBAR_BAR_DIAMETER).AsValueString.Replace("mm", "")
            Dim JointId As ElementId = Nothing
            ' Bars whose diameter has no matching coupler type are skipped without any message.
            If dic.ContainsKey(newSize) Then
                JointId = dic(newSize)
            Else
                Continue For
            End If
            Dim curves As List(Of Curve) = AvoidanceAdjustmentClass.GetRebarCurve(i, newUIDoc.Document, newUIDoc.Document.ActiveView)
            Dim judge = 0
            ' judge is 1 when the first curve's end point 1 is lower than end point 0, and 0
            ' otherwise or when there are no curves. It is passed with the bar id to
            ' CreateRebarReinforcementData.
            If curves.Count > 0 Then
                If curves(0).GetEndPoint(1).Z < curves(0).GetEndPoint(0).Z Then
                    judge = 1
                End If
            End If

            Dim newRebarData = RevitLib.RevitVersionClass.CreateRebarReinforcementData(i.Id, judge)
            Dim newRebarSize = RevitLib.RevitVersionClass.CreateRebarCoupler(FuncIxreVik.PubModule.doc, JointId, newRebarData, Nothing, Nothing)

        Next

        ' All couplers from one pick are committed together in a single transaction.
        trans.Commit()
    End Sub
    Private Sub VerticalJointForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        isOpen = False
    End Sub


    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        ' Switches between the collapsed height of 81 and the expanded height of 143, showing or
        ' hiding the lower part of the form.
        If openInstruction = True Then
            Me.Size = New System.Drawing.Size(277, 81)
            openInstruction = False
        Else
            Me.Size = New System.Drawing.Size(277, 143)
            openInstruction = True
        End If
    End Sub

End Class
