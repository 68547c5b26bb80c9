' Revit external command that splits selected floors along the beams and thick floors above them.
' It runs a licence check, gathers floors from the current selection or an interactive pick, then
' opens one transaction over all of them. For each floor it collects overlapping beams and
' structurally thick floors, and draws their plan outlines with the floor's top-face edges into a
' 2D graphics block. It finds the closed loops in that block and builds new boards from each loop.
' Floors for which boards were created are deleted at the end, and the transaction is committed.
Imports System.IO

Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Architecture


Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.UI.Events

Imports RevitLibIxreVik
Imports ComponentFunctionLib
Imports FuncIxreVik
Imports NetExtension
Imports GraphicsMathLib
Imports RevitTranCxSolid

''' <summary>
''' Manual transaction mode means Revit opens no transaction for the command, so LevelFloors must
''' start and commit its own.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual), Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual), Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
Public Class TPSBClass
    Implements Autodesk.Revit.UI.IExternalCommand
    ''' <summary>
    ''' These fields are set at the start of LevelFloors and shared by the rest of that run.
    ''' </summary>
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        ' Only the first item of the returned tuple is checked; when it is False the command shows
        ' a dialog and fails before touching the document.
        Dim res = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.ZDBH)
        If Not res.Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        Return LevelFloors(commandData)
    End Function

    ''' <summary>What the command runs once its licence check has passed.</summary>
    Private Function LevelFloors(ByVal commandData As ExternalCommandData) As Result
        ' The command refuses to run while the shared handler already holds a form.
        If FuncIxreVik.PubModule.m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        Dim floors As New List(Of Element)
        Dim selEles As New List(Of Element)

        ' Floors already selected are used first; the interactive pick below runs only when none
        ' of the preselected elements is a Floor.
        selEles = RevitVersionClass.GetSelectElems(m_revit.Application.ActiveUIDocument)

        For Each el In selEles
            If TypeOf el Is Floor Then
                floors.Add(el)
            End If
        Next
        Dim selEles2 = New List(Of Element)
        If floors.Count = 0 Then
            Dim pkrefs As IList(Of Reference) = Nothing
            TPSelectFilter.FilDoc = m_activeDoc
            Try
                pkrefs = m_revit.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New TPSelectFilter, "选择板")

            Catch ex As Exception
                ' Cancelling or otherwise failing the pick ends the command as Succeeded with
                ' nothing changed.
                Return Result.Succeeded
            End Try
            For Each m_ref In pkrefs
                Dim el = m_activeDoc.GetElement(m_ref.ElementId)
                selEles2.Add(el)
            Next
        End If

        For Each el In selEles2

            ' This compares the exact runtime type name, so a subclass of Floor would not match
            ' here, unlike the TypeOf test above.
            If el.GetType().ToString() = "Autodesk.Revit.DB.Floor" Then
                floors.Add(el)
            End If

        Next

        Dim delIds As New List(Of ElementId)
        ' All floors are processed and deleted inside this single transaction, so one commit
        ' applies every change.
        Dim trans As New Transaction(m_activeDoc, "tpMove")

        trans.Start()

        For Each el1 In floors
            Dim isMove As Boolean = False
            Dim coverList As New List(Of Element)
            Dim girderList As New List(Of Element)

            Dim allEles As New List(Of Element)
            Dim floorBox As BoundingBoxXYZ = el1.get_BoundingBox(m_activeDoc.GetElement(el1.OwnerViewId))
            ' The box's top is raised by this many internal feet so that elements well above the
            ' floor fall inside the search.
            floorBox.Max = New XYZ(floorBox.Max.X, floorBox.Max.Y, floorBox.Max.Z + 328.0839895013123)
            Dim outls = RevitIntersectClass.GetElementByBox(m_activeDoc, floorBox)

            If outls Is Nothing Then
                Continue For
            End If
            Dim topFaces1 As New CurveArray
            Dim faces1 = GeometryClass.GetUFaceFromInstance1(m_activeDoc, m_app, el1)

            If faces1.Count > 0 Then
                For Each face1 In faces1


                    For Each fCurveloop In face1.GetEdgesAsCurveLoops

                        For Each fCurve In fCurveloop
                            topFaces1.Append(fCurve)
                        Next
                    Next
                Next

            End If
            For Each outItem In outls
                If outItem.GetType().ToString() = "Autodesk.Revit.DB.Floor" Then
                    Dim descrip = GetFloorDescrip(m_activeDoc.GetElement(outItem.GetTypeId()), m_activeDoc)
                    ' A floor whose structural layers sum to 80 mm or more counts as a cover. For
                    ' example, structure layers of 50 mm and 40 mm give 90, so it is added. Such
                    ' an element skips the beam test below.
                    If descrip >= 80 Then
                        coverList.Add(outItem)
                        allEles.Add(outItem)
                        Continue For
                    End If
                End If
                If TypeOf outItem Is FamilyInstance Then
                    If outItem.Category IsNot Nothing Then
                        ' Family instances of this one category are collected as girders.
                        If outItem.Category.Id.IntegerValue = -2001320 Then
                            girderList.Add(outItem)
                            allEles.Add(outItem)
                            Continue For
                        End If
                    End If
                End If

            Next
            ' A floor with nothing over it gets no new boards and is never deleted.
            If coverList.Count > 0 OrElse girderList.Count > 0 Then

                Dim graphic As CadLib.GraphicsBlock = Nothing
                Graphics2DLib.Graphics2D.GetBoardGraphy(m_activeDoc, m_app, el1, graphic)

                Dim tzPath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\Data\Default\"
                Dim cadCoreObj As New CadLib.CadCore
                Dim fno = cadCoreObj.GetRealFno(1, 99)

                Dim graphData1 As New GraphicsBlockDataClass
                Dim curves As List(Of CustomCurveData) = GeometryClass.GetElemsCurve(m_activeDoc, girderList)
                ' The floor's own top-face edges join the girder curves, so closed loops can form
                ' between the floor boundary and the beams.
                For Each cve1 As Curve In topFaces1
                    Dim custmCurve1 As New CustomCurveData
                    custmCurve1.Curve = cve1
                    custmCurve1.HostElemId = el1.Id
                    curves.Add(custmCurve1)

                Next
                For Each itmCurve In curves

                    If TypeOf itmCurve.Curve Is Line Then
                        ' Endpoints are converted from feet to millimetres and Z is dropped,
                        ' flattening every curve onto plan. Each segment is tagged with its host
                        ' element id times 10.
                        Dim stp = New CadLib.PointDouble(itmCurve.Curve.GetEndPoint(0).X * 304.8, itmCurve.Curve.GetEndPoint(0).Y * 304.8)
                        Dim edp = New CadLib.PointDouble(itmCurve.Curve.GetEndPoint(1).X * 304.8, itmCurve.Curve.GetEndPoint(1).Y * 304.8)
                        graphData1.DrawLine(stp, edp, itmCurve.HostElemId.IntegerValue * 10)
                    ElseIf TypeOf itmCurve.Curve Is Arc Then
                        Dim el2222 As Arc = itmCurve.Curve
                        Dim cen As CadLib.PointDouble = New CadLib.PointDouble(el2222.Center.X * 304.8, el2222.Center.Y * 304.8)
                        Dim startAngle As Double = 0.0
                        Dim endAngle As Double = 90.0
                        ' startAngle and endAngle start at 0 and 90 and are handed to TransAngle
                        ' with the arc before it is drawn.
                        RevitCXConversionLib.TransformGraphy.TransAngle(el2222, startAngle, endAngle)
                        graphData1.DrawArc(cen, el2222.Radius * 304.8, startAngle, endAngle, itmCurve.HostElemId.IntegerValue * 10)

                    End If

                Next

                Dim newclosecls1 As New CloseClassNew
                Dim closels As Collection() = Nothing
                ' The tagged segments and block info are loaded so GetAllClose can return the
                ' closed loops formed by the drawn curves.
                newclosecls1.SetData(graphData1.Tkeylist, graphData1.BlockInfoDic)

                newclosecls1.GetAllClose(closels)


                Dim outId As Integer() = Nothing
                GeometryClass.GetOutfid(closels, outId)
                Dim groupName1 As String = ""
                For j = 0 To closels.Length - 1
                    ' Each closed loop becomes a board that uses the source floor's type and
                    ' level, based at the floor's minimum Z. isMove is checked after the loop to
                    ' decide whether the source floor is removed.
                    GeometryClass.CreateOutMidBoardByTP(m_revit.Application, m_activeDoc, graphData1, closels(j), outId, CType(m_activeDoc.GetElement(el1.GetTypeId()), FloorType), m_activeDoc.GetElement(el1.LevelId), floorBox.Min.Z, isMove, graphic, el1)

                Next

                cadCoreObj.Cancel()
            End If

            If isMove Then

                delIds.Add(el1.Id)
            End If

        Next

        ' Deletion waits until every floor has been handled, so no floor is removed while others
        ' are still being measured.
        If delIds.Count > 0 Then
            m_activeDoc.Delete(delIds)
        End If

        trans.Commit()


        Return Autodesk.Revit.UI.Result.Succeeded
    End Function



    ''' <summary>
    ''' Returns the total width, in millimetres, of the layers whose function is Structure. A type
    ''' without a compound structure returns 0.
    ''' </summary>
    Function GetFloorDescrip(ByVal elem As Element, ByVal doc As Document) As Double
        Dim m_type As FloorType = Nothing
        Dim width As Double = 0
        ' The implicit conversion requires elem to be a FloorType; any other element type fails
        ' here.
        m_type = elem
        Dim structV = m_type.GetCompoundStructure
        If structV IsNot Nothing Then
            Dim lys = structV.GetLayers()
            If lys IsNot Nothing Then

                For Each ly In lys
                    Dim lyType = ly.Function
                    If MaterialFunctionAssignment.Structure = lyType Then
                        width += ly.Width * 304.8
                    End If
                Next
            End If
        End If

        Return width


    End Function

End Class
