' Fills in bend-angle and bend-radius parameters on rebar elements from their view geometry,
' either for rebars the user picks or for every rebar in the document. RaberPropertySettingForm
' holds the Revit application, UI document and document. OperationElement and the btnS button both
' switch the active view's detail level, then call UpDataRebarData for each rebar inside one
' transaction, then put the old detail level back. UpDataRebarData turns one rebar's bound lines
' and arcs into joint angles and radii and writes up to five of each. RebarSelectFilter limits
' picking to rebars, and ExecuteEventRaberProperty repeats OperationElement on its shared
' CurrentFrm until its shared isClose flag is set.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RaldaZa.AzRevitBase.Common
Imports PeltaTia
Public Class RaberPropertySettingForm
    ''' <summary>
    ''' Set to True when a pick ends with no selection and whenever the form is closing.
    ''' </summary>
    Public isClose As Boolean = False
    Dim document As Document
    Dim uiDocument As UIDocument
    Dim uiApp As UIApplication

    ''' <summary>
    ''' 外部事件关联
    ''' </summary>
    Dim eveLoadFamily As ExecuteEventFGConnect

    Dim _exEvent As ExternalEvent

    Dim Shared iState As Integer = 1

    Public Sub New(revit As UIApplication)

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        uiApp = revit
        uiDocument = revit.ActiveUIDocument
        document = uiDocument.Document

        ' Builds the FGConnect handler and its ExternalEvent, and clears that handler's shared
        ' close flag; FormClosing sets the flag back to True.
        eveLoadFamily = New ExecuteEventFGConnect()
        _exEvent = ExternalEvent.Create(eveLoadFamily)
        ExecuteEventFGConnect.isClose = False
    End Sub

    Public Sub OperationElement()


        ' 点选钢筋
        Dim rebarSelectFilter As New RebarSelectFilter()
        Dim uiSelection As Selection = uiDocument.Selection
        ' Stays Nothing if PickObjects throws, which is how a cancelled pick is detected below.
        Dim RebarRefList As IList(Of Reference) = Nothing

        Dim common As New PipeConnectionCommon(document)
        Try
            RebarRefList = Nothing
            ' Lets the user pick several elements, limited by RebarSelectFilter; cancelling makes
            ' PickObjects throw, and the empty Catch swallows that.
            RebarRefList = uiSelection.PickObjects(Autodesk.Revit.UI.Selection.ObjectType.Element, rebarSelectFilter, "请选择需要添加参数的钢筋")
        Catch
            '直接回车，程序退出
        End Try

        ' With no selection, the flag is raised and the form is closed before any transaction is
        ' opened.
        If RebarRefList Is Nothing Then
            isClose = True
            Me.Close()
            Exit Sub
        End If

        ' The same Transaction object is used twice: first to commit the detail-level change on
        ' its own, then around all parameter writes.
        Dim trans As New Transaction(document, "asdadsa")
        ' Kept so that both the success path and the error path can restore the view's detail
        ' level.
        Dim oldLevel As ViewDetailLevel = document.ActiveView.DetailLevel
        Try


            trans.Start()

            ' The Options below are tied to the active view, so the geometry UpDataRebarData reads
            ' depends on this detail level; it only looks for Line and Arc objects in it.
            document.ActiveView.DetailLevel = 1
            trans.Commit()
        Catch ex As Exception
            MsgBox(ex.Message & vbLf & ex.StackTrace, vbOKOnly, "提示")
            trans.RollBack()
        End Try
        trans.Start()
        Try

            Dim Options As New Options With {
                                                .ComputeReferences = True,
                                                .View = document.ActiveView}

            ' Every picked rebar is updated in one transaction, so a failure on any of them rolls
            ' back the writes for all of them.
            For i = 0 To RebarRefList.Count - 1
                Dim oneRebar As Rebar = uiDocument.Document.GetElement(RebarRefList(i).ElementId)
                UpDataRebarData(oneRebar, Options)

            Next

            document.ActiveView.DetailLevel = oldLevel
            trans.Commit()
        Catch ex As Exception
            ' The rollback undoes only this batch's parameter writes, because the detail-level
            ' change was committed separately; a third transaction is therefore needed to restore
            ' the view.
            trans.RollBack()
            MsgBox(ex.Message & vbLf & ex.StackTrace, vbOKOnly, "提示")
            trans.Start()
            document.ActiveView.DetailLevel = oldLevel
            trans.Commit()
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as OperationElement, but over every rebar in the document instead of a picked set,
    ''' and the form closes when done.
    ''' </summary>
    Private Sub btnS_Click(sender As Object, e As EventArgs) Handles btnS.Click
        Dim trans As New Transaction(document, "asdadsa")
        Dim oldLevel As ViewDetailLevel = document.ActiveView.DetailLevel
        Try


            trans.Start()

            document.ActiveView.DetailLevel = 1
            trans.Commit()
        Catch ex As Exception
            MsgBox(ex.Message & vbLf & ex.StackTrace, vbOKOnly, "提示")
            trans.RollBack()
        End Try
        trans.Start()
        Try

            Dim Options As New Options With {
                                                .ComputeReferences = True,
                                                .View = document.ActiveView}
            ' The category and class filters together keep only Rebar instances; WherePasses and
            ' OfClass narrow the collector itself, so their return values are not needed.
            Dim firstFilter = New FilteredElementCollector(document)
            Dim classFilter = New ElementCategoryFilter(BuiltInCategory.OST_Rebar)
            firstFilter.WherePasses(classFilter).OfClass(GetType(Rebar))
            For Each oneElement As Element In firstFilter.ToList()
                Dim oneRebar As Rebar = oneElement
                UpDataRebarData(oneRebar, Options)

            Next

            document.ActiveView.DetailLevel = oldLevel
            trans.Commit()
        Catch ex As Exception
            trans.RollBack()
            MsgBox(ex.Message & vbLf & ex.StackTrace, vbOKOnly, "提示")
            trans.Start()
            document.ActiveView.DetailLevel = oldLevel
            trans.Commit()
        End Try
        SimulateKeyboard.SendESC()
        ' Closing runs FormClosing, which raises both close flags.
        Me.Close()
    End Sub

    Private Sub RaberPropertySettingForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Both flags are raised on every close, whether it came from the button, a cancelled pick
        ' or the window itself.
        ExecuteEventFGConnect.isClose = True
        isClose = True
        SimulateKeyboard.SendESC()


    End Sub
    ''' <summary>
    ''' 更新钢筋参数
    ''' </summary>
    ''' <param name="rebarObj"></param>
    ''' <param name="Options"></param>
    Private Sub UpDataRebarData(rebarObj As Rebar, Options As Options)
        ' Bend radii of the rebar's bound arcs, in Revit internal units (feet), in geometry order.
        Dim dynamicRebarList As New List(Of Double)




        ' Bound straight segments in the order the geometry yields them; arcs are kept out of this
        ' list, so neighbouring entries meet across a bend.
        Dim curveLineList As New List(Of Curve)

        Dim geoElement As GeometryElement = rebarObj.Geometry(Options)

        For Each geoObject As GeometryObject In geoElement
            If TypeOf geoObject Is Line Then
                Dim oneLine As Line = geoObject
                ' GetEndPoint below needs end points, which an unbound line lacks.
                If Not oneLine.IsBound Then
                    Continue For
                End If
                curveLineList.Add(oneLine)

            ElseIf TypeOf geoObject Is Arc Then
                Dim oneArc As Curve = geoObject
                If Not oneArc.IsBound Then Continue For
                Dim arcObj As Arc = geoObject
                dynamicRebarList.Add(arcObj.Radius)
            End If
        Next

        Dim angleList As New List(Of Double)
        ' A bar with n lines gets n−1 joint angles, plus one more if the shape closes; a single
        ' straight bar gets none.
        If curveLineList.Count > 1 Then

            For i = 0 To curveLineList.Count - 2
                Dim oneLine0 As Curve = curveLineList(i)
                Dim oneLine1 As Curve = curveLineList(i + 1)
                ' v0 points back along line i from its end, and v1 points forward along line i+1
                ' from its start. AngleTo (0 to π) then gives the inside angle of the bend.
                ' Example: (0,0,0)→(1,0,0) followed by (1,0,0)→(1,1,0) gives v0 = (−1,0,0), v1 =
                ' (0,1,0) and π/2; a straight continuation gives π.
                Dim v0 As XYZ = oneLine0.GetEndPoint(0) - oneLine0.GetEndPoint(1)
                Dim v1 As XYZ = oneLine1.GetEndPoint(1) - oneLine1.GetEndPoint(0)
                Dim angle = v0.AngleTo(v1)
                angleList.Add(angle)
            Next
            Dim v00 As XYZ = curveLineList(0).GetEndPoint(0)
            Dim v01 As XYZ = curveLineList(curveLineList.Count - 1).GetEndPoint(1)
            ' The 0.01 tolerance is in feet. When the first start and the last end coincide, the
            ' joint from the last line back to the first is measured the same way, so a closed
            ' four-line stirrup yields four angles.
            If v00.DistanceTo(v01) < 0.01 Then     '闭合曲线
                Dim oneLine0 As Curve = curveLineList(curveLineList.Count - 1)
                Dim oneLine1 As Curve = curveLineList(0)
                Dim v0 As XYZ = oneLine0.GetEndPoint(0) - oneLine0.GetEndPoint(1)
                Dim v1 As XYZ = oneLine1.GetEndPoint(1) - oneLine1.GetEndPoint(0)
                Dim angle = v0.AngleTo(v1)
                angleList.Add(angle)
            End If

        End If

        Dim paramObj As Parameter


        ' AngleTo's radians are written as they are into 角度一 to 角度五, in order. With zero angles
        ' nothing is written and existing values stay; angles past the fifth are dropped.
        ' GetParameters(...)(0) throws if the rebar has no parameter of that name, and the
        ' caller's Catch turns that into a rollback.
        Select Case angleList.Count
            Case 0

            Case 1

                paramObj = rebarObj.GetParameters("角度一")(0)
                paramObj.Set(angleList(0))
            Case 2

                paramObj = rebarObj.GetParameters("角度一")(0)
                paramObj.Set(angleList(0))
                paramObj = rebarObj.GetParameters("角度二")(0)
                paramObj.Set(angleList(1))
            Case 3

                paramObj = rebarObj.GetParameters("角度一")(0)
                paramObj.Set(angleList(0))

                paramObj = rebarObj.GetParameters("角度二")(0)
                paramObj.Set(angleList(1))

                paramObj = rebarObj.GetParameters("角度三")(0)
                paramObj.Set(angleList(2))
            Case 4

                paramObj = rebarObj.GetParameters("角度一")(0)
                paramObj.Set(angleList(0))

                paramObj = rebarObj.GetParameters("角度二")(0)
                paramObj.Set(angleList(1))

                paramObj = rebarObj.GetParameters("角度三")(0)
                paramObj.Set(angleList(2))

                paramObj = rebarObj.GetParameters("角度四")(0)
                paramObj.Set(angleList(3))
            Case Else

                paramObj = rebarObj.GetParameters("角度一")(0)
                paramObj.Set(angleList(0))

                paramObj = rebarObj.GetParameters("角度二")(0)
                paramObj.Set(angleList(1))

                paramObj = rebarObj.GetParameters("角度三")(0)
                paramObj.Set(angleList(2))

                paramObj = rebarObj.GetParameters("角度四")(0)
                paramObj.Set(angleList(3))
                paramObj = rebarObj.GetParameters("角度五")(0)
                paramObj.Set(angleList(4))
        End Select

        ' Each radius is multiplied by 304.8, the millimetres in one foot, so a 0.1 ft radius is
        ' stored as 30.48. As with the angles, at most five are written, and none when the rebar
        ' has no bound arcs.
        Select Case dynamicRebarList.Count
            Case 0

            Case 1

                paramObj = rebarObj.GetParameters("角弯曲率一")(0)
                paramObj.Set(dynamicRebarList(0) * 304.8)
            Case 2

                paramObj = rebarObj.GetParameters("角弯曲率一")(0)
                paramObj.Set(dynamicRebarList(0) * 304.8)
                paramObj = rebarObj.GetParameters("角弯曲率二")(0)
                paramObj.Set(dynamicRebarList(1) * 304.8)
            Case 3

                paramObj = rebarObj.GetParameters("角弯曲率一")(0)
                paramObj.Set(dynamicRebarList(0) * 304.8)

                paramObj = rebarObj.GetParameters("角弯曲率二")(0)
                paramObj.Set(dynamicRebarList(1) * 304.8)

                paramObj = rebarObj.GetParameters("角弯曲率三")(0)
                paramObj.Set(dynamicRebarList(2) * 304.8)
            Case 4

                paramObj = rebarObj.GetParameters("角弯曲率一")(0)
                paramObj.Set(dynamicRebarList(0) * 304.8)

                paramObj = rebarObj.GetParameters("角弯曲率二")(0)
                paramObj.Set(dynamicRebarList(1) * 304.8)

                paramObj = rebarObj.GetParameters("角弯曲率三")(0)
                paramObj.Set(dynamicRebarList(2) * 304.8)

                paramObj = rebarObj.GetParameters("角弯曲率四")(0)
                paramObj.Set(dynamicRebarList(3) * 304.8)
            Case Else

                paramObj = rebarObj.GetParameters("角弯曲率一")(0)
                paramObj.Set(dynamicRebarList(0) * 304.8)

                paramObj = rebarObj.GetParameters("角弯曲率二")(0)
                paramObj.Set(dynamicRebarList(1) * 304.8)

                paramObj = rebarObj.GetParameters("角弯曲率三")(0)
                paramObj.Set(dynamicRebarList(2) * 304.8)

                paramObj = rebarObj.GetParameters("角弯曲率四")(0)
                paramObj.Set(dynamicRebarList(3) * 304.8)
                paramObj = rebarObj.GetParameters("角弯曲率五")(0)
                paramObj.Set(dynamicRebarList(4) * 304.8)

        End Select


    End Sub

End Class
''' <summary>
''' Selection filter for PickObjects: only elements of type Rebar can be picked.
''' </summary>
Public Class RebarSelectFilter
    Implements ISelectionFilter

    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        If TypeOf elem Is Rebar Then

            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Any reference on an allowed element is accepted.
    ''' </summary>
    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        ' 不做过多限制
        Return True
    End Function
End Class
''' <summary>
''' External event handler that runs OperationElement again and again on the form held in
''' CurrentFrm.
''' </summary>
Public Class ExecuteEventRaberProperty
    Implements IExternalEventHandler

    ''' <summary>
    ''' This is shared, so CurrentFrm must be set before Execute runs, or the first call in the loop
    ''' fails on Nothing.
    ''' </summary>
    Private Shared m_CurrentFrm As RaberPropertySettingForm
    Public Shared Property CurrentFrm() As RaberPropertySettingForm
        Get
            Return m_CurrentFrm
        End Get
        Set(ByVal value As RaberPropertySettingForm)
            m_CurrentFrm = value
        End Set
    End Property

    ''' <summary>
    ''' Shared stop flag, checked before each pass of Execute's loop.
    ''' </summary>
    Private Shared m_isClose As Boolean
    Public Shared Property isClose() As Boolean
        Get
            Return m_isClose
        End Get
        Set(ByVal value As Boolean)
            m_isClose = value
        End Set
    End Property

    ''' <summary>
    ''' Runs in Revit's API context, which lets OperationElement start transactions and prompt for
    ''' picks. Each pass asks for a new selection, and the loop ends only once isClose is True when
    ''' the next pass is about to start.
    ''' </summary>
    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute

        Dim doc As Document = app.ActiveUIDocument.Document
        Dim uidoc As UIDocument = app.ActiveUIDocument

        Do While Not isClose
            m_CurrentFrm.OperationElement()

        Loop
    End Sub
    Function GetName() As String Implements IExternalEventHandler.GetName
        ' Name that Revit reports for this handler.
        Return "Execute Event FGConnect"
    End Function


End Class
