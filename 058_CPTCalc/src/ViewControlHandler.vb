' An external event handler that changes the active Revit view inside the API context. Each run
' opens one transaction and unhides, in the active view, every non-type element whose class value
' is listed in the form's shared selection array. It then acts on m_type: 0 temporarily isolates,
' 1 fits a padded section box in a 3D view, and 2 turns off temporary hide/isolate and resets a
' built-in view parameter. m_range picks the element list m_listElemId (0) or the single element
' m_elem (1). Execute takes no arguments, so the caller must set these public fields before
' raising the event.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9
Imports GraphicsMathLib.ApiType
Imports RevitLib.RevitDBOClass
Imports RevitLib.RevitClass

Public Class ViewControlHandler
    Implements IExternalEventHandler
    ''' <summary>
    ''' Chooses the action in Execute: 0 isolates, 1 sets a section box, 2 resets the view. Any
    ''' other value only runs the unhide step.
    ''' </summary>
    Public m_type As Integer = 0
    ''' <summary>
    ''' 0 acts on m_listElemId and 1 acts on m_elem. Any other value makes modes 0 and 1 do nothing.
    ''' </summary>
    Public m_range As Integer = 0
    Public m_elem As Element
    Public m_listElemId As List(Of ElementId)
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim dbDoc As Document = app.ActiveUIDocument.Document
        ' One transaction wraps both the unhide step and the mode action, so they are committed
        ' together.
        Dim t_ As New Transaction(dbDoc, ol99ukmDA(45908))
        t_.Start()

        Dim listAll As List(Of Element) = New FilteredElementCollector(dbDoc).WhereElementIsNotElementType().ToElements()

        Dim listId As New List(Of ElementId)
        For Each elem In listAll
            If elem IsNot Nothing AndAlso elem.Id.IntegerValue <> -1 Then
                Dim cn As String = GetProperValue(elem, dbDoc, ol99ukmDA(4326))
                ' Only elements whose class value is non-blank and found in the form's shared
                ' selection array are collected for unhiding.
                If Not String.IsNullOrWhiteSpace(cn) AndAlso FaceSelectionFrm.s_selClassnameArr.Contains(cn) Then
                    listId.Add(elem.Id)
                End If
            End If
        Next
        If listId.Count > 0 Then
            UnhideElements(dbDoc, dbDoc.ActiveView, listId)
        End If

        Try
            Select Case m_type
                Case 0
                    ' Isolation is skipped while a temporary hide/isolate is already active, so an
                    ' existing one is not replaced. Mode 2 is what clears it.
                    If Not dbDoc.ActiveView.IsTemporaryHideIsolateActive Then
                        If m_range = 0 Then
                            If m_listElemId IsNot Nothing AndAlso m_listElemId.Count > 0 Then
                                dbDoc.ActiveView.IsolateElementsTemporary(m_listElemId)
                            End If
                        ElseIf m_range = 1 Then
                            dbDoc.ActiveView.IsolateElementTemporary(m_elem.Id)
                        End If
                    End If
                Case 1
                    If TypeOf dbDoc.ActiveView Is View3D Then

                        If m_range = 0 Then
                            If m_listElemId IsNot Nothing AndAlso m_listElemId.Count > 0 Then
                                Dim box As New BoundingBoxXYZ
                                ' Max values start at Double.MinValue and Min values at
                                ' Double.MaxValue, so the first bounding box found sets all six.
                                Dim XMax As Double = Double.MinValue
                                Dim YMax As Double = Double.MinValue
                                Dim ZMax As Double = Double.MinValue
                                Dim XMin As Double = Double.MaxValue
                                Dim YMin As Double = Double.MaxValue
                                Dim ZMin As Double = Double.MaxValue
                                For Each idTemp In m_listElemId
                                    Dim bouding As BoundingBoxXYZ = dbDoc.GetElement(idTemp).BoundingBox(dbDoc.ActiveView)
                                    If bouding IsNot Nothing Then
                                        XMax = Math.Max(XMax, bouding.Max.X)
                                        YMax = Math.Max(YMax, bouding.Max.Y)
                                        ZMax = Math.Max(ZMax, bouding.Max.Z)
                                        XMin = Math.Min(XMin, bouding.Min.X)
                                        YMin = Math.Min(YMin, bouding.Min.Y)
                                        ZMin = Math.Min(ZMin, bouding.Min.Z)
                                    End If
                                Next
                                ' Each side of the box is padded by this many feet. For example, a
                                ' merged Min (0,0,0) and Max (10,5,3) gives a section box from
                                ' (-0.328,-0.328,-0.328) to (10.328,5.328,3.328).
                                Dim num As Double = 0.32808398950131235
                                Dim off As New XYZ(num, num, num)
                                ' XMin stays above XMax only when no listed element has a bounding
                                ' box in this view, and then no section box is set.
                                If XMin <= XMax Then
                                    box.Max = New XYZ(XMax, YMax, ZMax) + off
                                    box.Min = New XYZ(XMin, YMin, ZMin) - off
                                    DirectCast(dbDoc.ActiveView, View3D).SetSectionBox(box)
                                End If
                            End If
                        ElseIf m_range = 1 Then
                            If m_elem IsNot Nothing Then
                                Dim bounding As BoundingBoxXYZ = m_elem.BoundingBox(dbDoc.ActiveView)
                                If bounding IsNot Nothing Then
                                    Dim box As New BoundingBoxXYZ
                                    Dim num As Double = 0.32808398950131235
                                    Dim off As New XYZ(num, num, num)
                                    ' X and Y are shifted by the bounding box transform's origin,
                                    ' while Z uses the box's own values.
                                    box.Min = New XYZ(bounding.Min.X + bounding.Transform.Origin.X, bounding.Min.Y + bounding.Transform.Origin.Y, bounding.Min.Z) - off
                                    box.Max = New XYZ(bounding.Max.X + bounding.Transform.Origin.X, bounding.Max.Y + bounding.Transform.Origin.Y, bounding.Max.Z) + off
                                    DirectCast(dbDoc.ActiveView, View3D).SetSectionBox(box)
                                End If
                            End If
                        End If
                    End If

                Case 2
                    If dbDoc.ActiveView.IsTemporaryHideIsolateActive Then
                        dbDoc.ActiveView.DisableTemporaryViewMode(TemporaryViewMode.TemporaryHideIsolate)
                    End If
                    If TypeOf dbDoc.ActiveView Is View3D Then
                        ' When this built-in view parameter reads 1 it is set to 0. Any other
                        ' value is left as it is.
                        If DirectCast(dbDoc.ActiveView, View3D).Parameter(CType(-1005113, BuiltInParameter)).AsInteger = 1 Then
                            DirectCast(dbDoc.ActiveView, View3D).Parameter(CType(-1005113, BuiltInParameter)).Set(0)
                        End If
                    End If
            End Select
        Catch ex As Exception
        End Try
        ' Commit also runs after an exception is caught, so the unhide step is kept even if the
        ' mode action failed.
        t_.Commit()
    End Sub
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        ' Returns the event name from the same string lookup that supplies the transaction name.
        Return ol99ukmDA(45920)
    End Function

End Class
