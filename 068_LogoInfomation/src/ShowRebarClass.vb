' Creates a new isometric 3D view that shows only the selected elements and the rebar hosted by
' them. It first requires a check to pass and a non-empty selection. It then picks a unique view
' name, collects hosted rebar by host id, creates the view from the first 3D view family type, and
' activates it. Finally it makes the isolation permanent and sets rebar to display solid and
' unobscured.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class ShowRebarClass
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Try
            ' If this check returns False or throws, the command fails before reading any
            ' selection.
            If LockClass.WELSAVIOLockClass.GJCheckDog() = False Then Return Result.Failed
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Result.Failed
        End Try
        Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim doc As Autodesk.Revit.DB.Document = commandData.Application.ActiveUIDocument.Document
        Dim eleids As New HashSet(Of ElementId)
        Dim rebarids As New List(Of ElementId)
        Dim selconcretes As List(Of Element) = RevitLib.RevitVersionClass.GetSelectElems(commandData.Application.ActiveUIDocument)
        If selconcretes.Count = 0 Then
            MsgBox("请选择有显示的构件", , "提示")
            Return Result.Succeeded
        End If
        For Each elem As Element In selconcretes
            eleids.Add(elem.Id)
            ' The selected elements themselves go into the isolation list, so the hosts remain
            ' visible beside their bars.
            rebarids.Add(elem.Id)
        Next
        ''获取所以三维视图的名称
        Dim alldviews3d = New FilteredElementCollector(doc).OfClass(GetType(View3D)).OfCategory(BuiltInCategory.OST_Views).ToElements
        Dim allnames As New HashSet(Of String)
        Dim viewname As String = "三维钢筋"
        For Each sd As View3D In alldviews3d
            allnames.Add(sd.Name)
        Next
        Dim viewnumber As Integer = 1

        ' Names are numbered starting at 1. If "三维钢筋1" and "三维钢筋2" already exist, the loop settles
        ' on "三维钢筋3". Only 3D view names are checked.
        While True
            If allnames.Contains(viewname & viewnumber) = True Then
                viewnumber += 1
            Else
                viewname = viewname & viewnumber
                Exit While
            End If
        End While

        Dim allrebarsids As List(Of ElementId) = (New FilteredElementCollector(doc)).WherePasses(New ElementMulticlassFilter(New List(Of Type) From {GetType(Autodesk.Revit.DB.Structure.Rebar), GetType(Autodesk.Revit.DB.Structure.RebarInSystem)})).ToElementIds()
        For Each ind As ElementId In allrebarsids
            Dim potrebar As Element = doc.GetElement(ind)
            Dim potrebar1 As Autodesk.Revit.DB.Structure.Rebar = TryCast(potrebar, Autodesk.Revit.DB.Structure.Rebar)
            ' The multiclass filter yields only Rebar or RebarInSystem, so anything that is not
            ' Rebar can be cast directly to RebarInSystem to read its host.
            Dim hostid As ElementId = If(potrebar1 IsNot Nothing, potrebar1.GetHostId(), DirectCast(potrebar, Autodesk.Revit.DB.Structure.RebarInSystem).GetHostId())
            If eleids.Contains(hostid) = False Then Continue For
            rebarids.Add(ind)
        Next
        ''找到三维
        Dim type As ViewFamilyType = Nothing
        Dim views As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ViewFamilyType)).ToElements()
        For Each v As Element In views
            Dim viewI3D As ViewFamilyType = TryCast(v, ViewFamilyType)
            If viewI3D Is Nothing Then
                Continue For
            End If
            ' The first 3D family type found is used. If there is none, type stays Nothing, and
            ' type.Id throws inside the Try below, which rolls back and returns Failed.
            If viewI3D.ViewFamily = ViewFamily.ThreeDimensional Then
                type = viewI3D
                Exit For
            End If
        Next
        Dim t As New Transaction(doc, "EvenThing")
        Dim view3 As View3D = Nothing
        Try
            t.Start()
            view3 = View3D.CreateIsometric(doc, type.Id)
            view3.DetailLevel = ViewDetailLevel.Fine
            view3.DisplayStyle = DisplayStyle.ShadingWithEdges
            view3.Name = viewname
            t.Commit()
        Catch ex As Exception
            t.RollBack()
            message = ex.Message
            Return Result.Failed
        End Try

        ' The new view is activated outside any transaction, between the two commits. From here
        ' on, doc.ActiveView refers to it.
        uidoc.ActiveView = view3
        Try
            t.Start()
            ' Temporary isolation is converted to permanent, so everything outside the list stays
            ' hidden in this view after the command ends.
            doc.ActiveView.IsolateElementsTemporary(rebarids)
            doc.ActiveView.ConvertTemporaryHideIsolateToPermanent()
            ' Solid and unobscured display is set on every rebar in the document, not only the
            ' isolated ones. This has no visible effect on bars hidden by the isolation.
            For Each rebarId As ElementId In allrebarsids
                Dim ele As Element = doc.GetElement(rebarId)
                If TypeOf ele Is Autodesk.Revit.DB.Structure.Rebar Then
                    DirectCast(ele, Autodesk.Revit.DB.Structure.Rebar).SetSolidInView(doc.ActiveView, True)
                End If
                If TypeOf ele Is Autodesk.Revit.DB.Structure.Rebar Then
                    DirectCast(ele, Autodesk.Revit.DB.Structure.Rebar).SetUnobscuredInView(doc.ActiveView, True)
                End If
                If TypeOf ele Is Autodesk.Revit.DB.Structure.RebarInSystem Then
                    DirectCast(ele, Autodesk.Revit.DB.Structure.RebarInSystem).SetSolidInView(doc.ActiveView, True)
                End If
                If TypeOf ele Is Autodesk.Revit.DB.Structure.RebarInSystem Then
                    DirectCast(ele, Autodesk.Revit.DB.Structure.RebarInSystem).SetUnobscuredInView(doc.ActiveView, True)
                End If
            Next

            t.Commit()
        Catch ex As Exception
            t.RollBack()
            message = ex.Message
            Return Result.Failed
        End Try
        Return Result.Succeeded
    End Function

End Class
