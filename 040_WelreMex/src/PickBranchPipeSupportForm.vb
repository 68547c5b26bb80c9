' Places one support family instance on a picked straight pipe, at a position the user types as a
' percentage or a length, and lets the user mirror or redo the last placement. Form buttons do not
' touch the document directly. They store a method code on the shared ViewEventHandler and raise
' its ExternalEvent, and Execute then runs inside Revit's API context. Execute works through
' CreatePipe, which converts the text with TransTXT and places the instance with CreateInstance.
' The form fields selpipe, originalins, usesymbol and isRightDirection carry state from one
' placement to the next.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports FuncIxreVik
Imports WelreMex.ViewEventHandler

Public Class PickBranchPipeSupportForm
    Public _centersymbol As FamilySymbol
    Public _endsymbol As FamilySymbol
    Public usesymbol As FamilySymbol
    Public enddis As Double = 400
    Public length As Double = 65
    Public supportconfig As SupportConfig = Nothing
    ''' <summary>
    ''' Last instance placed. The change and cancel buttons delete and replace it, and do nothing
    ''' while it is Nothing.
    ''' </summary>
    Public originalins As FamilyInstance
    ''' <summary>
    ''' When True, the instance is placed at the mirrored parameter 1 - p along the pipe instead of
    ''' p.
    ''' </summary>
    Public isRightDirection As Boolean = False
    Public selpipe As Plumbing.Pipe
    Public uidoc As Autodesk.Revit.UI.UIDocument
    Public MHandler As ViewEventHandler = New ViewEventHandler()
    Public MExEvent As Autodesk.Revit.UI.ExternalEvent = Autodesk.Revit.UI.ExternalEvent.Create(MHandler)
    Private Sub PickBranchPipeSupportForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Returns False only when the typed position is past the pipe end, which stops the pick loops
    ''' in Execute. Every other outcome returns True so picking continues: bad text (reset to 50%),
    ''' a non-pipe pick, or a successful placement.
    ''' </summary>
    Friend Function CreatePipe(list As Reference, centersymbol As FamilySymbol, endsymbol As FamilySymbol, support As SupportConfig, doc As Document) As Boolean

        Dim regex As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("^(?:[1-9]\d*(?:\.\d+)?\%?|[0]?\.\d+\%?)$")
        If TextEdit1.Text = "" OrElse Not regex.IsMatch(TextEdit1.Text) Then
            MsgBox("请输入正数或者百分数！")
            TextEdit1.Text = "50%"
            Return True
        End If

        doc = doc
        supportconfig = support
        Dim pickedElem As Element = doc.GetElement(list)
        Dim curPipe As Plumbing.Pipe = TryCast(pickedElem, Plumbing.Pipe)
        If curPipe Is Nothing Then
            Return True
        End If
        selpipe = curPipe
        Dim sym As String = symboltxt.Text
        _centersymbol = centersymbol
        _endsymbol = endsymbol
        ' The label in symboltxt decides which of the two symbols is placed. CreateInstance reads
        ' usesymbol later.
        If sym = "侧抱支架" Then
            usesymbol = centersymbol
        Else
            usesymbol = endsymbol
        End If
        Dim trans As Transaction = New Transaction(doc, "Place Instances")
        trans.Start()
        Dim pipeCurve As Curve = CType(CType(pickedElem, Element).Location, LocationCurve).Curve
        Dim placeDistance As Double = TransTXT(TextEdit1.Text, pipeCurve)
        ' A normalized parameter above 1 would lie beyond the pipe end. The empty transaction is
        ' committed and False ends the loop.
        If placeDistance > 1 Then
            MsgBox("输入长度超出！", vbInformation, "提示")
            trans.Commit()
            Return False
        End If
        ' Assumes the pipe's curve is a Line. Evaluate with True treats placeDistance as
        ' normalized, with 0 at the start and 1 at the end.
        Dim direction As XYZ = CType(pipeCurve, Line).Direction
        Dim midPoint As XYZ = pipeCurve.Evaluate(placeDistance, True)
        Dim ins As FamilyInstance = CreateInstance(doc, midPoint, direction, curPipe)
        originalins = ins
        trans.Commit()
        Return True
    End Function
    ''' <summary>
    ''' Returns Nothing when usesymbol is Nothing or placement throws. In the throwing case, any
    ''' instance already created is deleted so the caller's transaction does not keep a half-placed
    ''' element.
    ''' </summary>
    Public Function CreateInstance(ByVal doc As Document, ByVal midPoint As XYZ, ByVal direction As XYZ, ByVal pipe As Plumbing.Pipe) As FamilyInstance



        Dim collector = New FilteredElementCollector(doc)
        Dim somesymol = usesymbol
        Dim somestance As FamilyInstance = Nothing
        Try
            If somesymol IsNot Nothing Then
                ' A symbol must be active before NewFamilyInstance can use it.
                If Not somesymol.IsActive Then somesymol.Activate()
                somestance = doc.Create.NewFamilyInstance(midPoint, somesymol, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                Dim standV As XYZ = XYZ.BasisY
                ' AngleOnPlaneTo turns Y onto the direction about the vertical axis, from 0 to 2π. The
                ' instance turns about a vertical axis through the point by that angle plus π.
                Dim angle As Double = standV.AngleOnPlaneTo(direction, XYZ.BasisZ)
                Dim rotateAxis As Line = Line.CreateUnbound(midPoint, XYZ.BasisZ)
                ' Example: a pipe along +X gives 3π/2 from Y, plus π is 5π/2, which is a quarter
                ' turn.
                ElementTransformUtils.RotateElement(doc, somestance.Id, rotateAxis, angle + (Math.PI))

                Return somestance
            End If
        Catch ex As Exception
            If somestance IsNot Nothing AndAlso somestance.IsValidObject Then doc.Delete(somestance.Id)
            MsgBox(ex.Message)
        End Try
        Return Nothing
    End Function

    Private Sub TextEdit1_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TextEdit1.Validating
        Dim inputText As String = TextEdit1.Text
        Dim regex As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("^(?:[1-9]\d*(?:\.\d+)?\%?|[0]?\.\d+\%?)$")
        If Not regex.IsMatch(inputText) Then
            MsgBox("请输入正数或者百分数！")
            e.Cancel = True
        End If


    End Sub

    ''' <summary>
    ''' Each button only records the requested action. Document changes happen later in
    ''' ViewEventHandler.Execute once Revit processes the raised event.
    ''' </summary>
    Private Sub change_Click(sender As Object, e As EventArgs) Handles change.Click
        If originalins Is Nothing Then
            Return
        End If
        MHandler.pickform = Me
        MHandler.method = 1
        MExEvent.Raise()
    End Sub

    Private Sub cancel_Click(sender As Object, e As EventArgs) Handles cancel.Click
        If originalins Is Nothing Then
            Return
        End If
        MHandler.pickform = Me
        MHandler.method = 2
        MExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Starts the repeated pick-and-place loop (method 3) without deleting anything.
    ''' </summary>
    Private Sub pickbtn_Click(sender As Object, e As EventArgs) Handles pickbtn.Click
        MHandler.pickform = Me
        MHandler.method = 3
        MExEvent.Raise()
    End Sub
End Class

''' <summary>
''' Shared by the form's buttons. pickform and method must be set before the event is raised,
''' because Execute reads them when Revit runs it.
''' </summary>
Public Class ViewEventHandler
    Implements Autodesk.Revit.UI.IExternalEventHandler

    Public pickform As PickBranchPipeSupportForm
    Public method As Integer
    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute
        If method = 1 Then
            ' The toggle happens before the range check, so an out-of-range result toggles it back
            ' to keep the flag unchanged.
            pickform.isRightDirection = Not pickform.isRightDirection
            If pickform.selpipe Is Nothing Then
                Return
            End If
            Using trans As Transaction = New Transaction(PubModule.doc)
                trans.Start("change")
                Dim pipeCurve As Curve = CType(CType(pickform.selpipe, Element).Location, LocationCurve).Curve
                Dim placeDistance As Double = TransTXT(pickform.TextEdit1.Text, pipeCurve)
                If placeDistance > 1 Then
                    MsgBox("输入长度超出！", vbInformation, "提示")
                    pickform.isRightDirection = Not pickform.isRightDirection
                    trans.Commit()
                    Return
                End If
                ' The old instance is deleted and the new one is created in the same transaction,
                ' so the swap is committed as one step. Example: 0.3 with isRightDirection True
                ' becomes 0.7.
                PubModule.doc.Delete(pickform.originalins.Id)
                pickform.originalins = Nothing
                If pickform.isRightDirection Then
                    placeDistance = 1 - placeDistance
                End If
                Dim direction As XYZ = CType(pipeCurve, Line).Direction
                Dim midPoint As XYZ = pipeCurve.Evaluate(placeDistance, True)
                Dim ins As FamilyInstance = pickform.CreateInstance(PubModule.doc, midPoint, direction, pickform.selpipe)
                pickform.originalins = ins
                trans.Commit()
            End Using
        ElseIf method = 2 Then
            ' Deletes the current instance, then re-enters the same pick loop as method 3. The
            ' loop ends on a cancelled pick or when CreatePipe returns False.
            Using delTrans As Transaction = New Transaction(PubModule.doc)
                delTrans.Start("del")
                PubModule.doc.Delete(pickform.originalins.Id)
                pickform.originalins = Nothing
                delTrans.Commit()
                Dim pbpsclass As PickBranchPipeSupportClass = New PickBranchPipeSupportClass()
                While (True)
                    Dim a As Autodesk.Revit.DB.Reference = PickPointOnElement()
                    If a IsNot Nothing Then
                        If Not pickform.CreatePipe(a, pickform._centersymbol, pickform._endsymbol, pickform.supportconfig, PubModule.doc) Then
                            Exit While
                        End If
                    Else
                        Exit While
                    End If
                End While
            End Using
        ElseIf method = 3 Then
            While (True)
                Dim a As Autodesk.Revit.DB.Reference = PickPointOnElement()
                If a IsNot Nothing Then
                    If Not pickform.CreatePipe(a, pickform._centersymbol, pickform._endsymbol, pickform.supportconfig, PubModule.doc) Then
                        Exit While
                    End If
                Else
                    Exit While
                End If
            End While
        End If
    End Sub


    ''' <summary>
    ''' Limits picking to pipes, ducts and cable trays. Cancelling PickObject throws, and the catch
    ''' turns that into Nothing so the caller's loop exits. A Nothing result without an exception
    ''' prompts and picks again recursively.
    ''' </summary>
    Function PickPointOnElement() As Reference
        Dim typeList As List(Of Type) = New List(Of Type)
        typeList.Add(GetType(Pipe))
        typeList.Add(GetType(Mechanical.Duct))
        typeList.Add(GetType(Electrical.CableTray))
        Dim filter As SelectFilter = New SelectFilter(typeList)
        Dim pickedRef As Reference = Nothing
        Try
            pickedRef = pickform.uidoc.Selection.PickObject(Autodesk.Revit.UI.Selection.ObjectType.Element, filter)
            If pickedRef IsNot Nothing Then
                Dim list2 As List(Of Reference) = New List(Of Reference)()
                list2.Add(pickedRef)
                Dim mepbll As MEPCurveSupportBLL = New MEPCurveSupportBLL(PubModule.doc, list2, Nothing)
                Return pickedRef
            Else
                MessageBox.Show("未选择管线")
                pickedRef = PickPointOnElement()
            End If
        Catch ex As Exception
            Return Nothing
        End Try

        Return pickedRef
    End Function


    ''' <summary>
    ''' Converts the typed position into a normalized curve parameter. A percentage is divided by
    ''' 100, so "50%" gives 0.5. A plain number is taken as millimetres: dividing by 304.8 gives
    ''' feet, Revit's internal unit, then dividing by the curve length gives the fraction. Example:
    ''' "1524" on a 10 ft pipe gives 5 / 10 = 0.5.
    ''' </summary>
    Public Shared Function TransTXT(ByVal text As String, ByVal curve As Curve) As Double
        Dim a As Double = 0
        If (text.Contains("%")) Then
            a = CDbl(text.Replace("%", "")) / 100
        Else
            a = CDbl(text) / 304.8 / curve.ApproximateLength()
        End If
        Return a
    End Function

    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        Return "name"
    End Function
End Class
