' What 069's accessory conversion (BlackChange.AccessoryChange) calls on a run and on the document's creation object, from
' the MEP helpers of the conversion library (AZFMRevit), which the tree lacks; written from that caller.
Imports Autodesk.Revit.DB

Module MEPCurveExtension
    ''' <summary>
    ''' Splits the run at the point (on its line): the run keeps its start up to the point, a copy of it runs on from the
    ''' point to the old end and takes over what was joined there. Gives the new run.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function BreakCurve(ByVal run As MEPCurve, ByVal point As XYZ) As MEPCurve
        Dim doc = run.Document
        Dim location = CType(run.Location, LocationCurve)
        Dim startPt = location.Curve.GetEndPoint(0)
        Dim endPt = location.Curve.GetEndPoint(1)
        Dim copyId = ElementTransformUtils.CopyElement(doc, run.Id, XYZ.Zero).First()
        Dim copy = CType(doc.GetElement(copyId), MEPCurve)
        Dim oldEnd = run.ConnectorManager.Connectors.Cast(Of Connector)().First(Function(c) c.Origin.IsAlmostEqualTo(endPt))
        Dim joined = oldEnd.AllRefs.Cast(Of Connector)().ToList()
        For Each other In joined
            oldEnd.DisconnectFrom(other)
        Next
        location.Curve = Line.CreateBound(startPt, point)
        CType(copy.Location, LocationCurve).Curve = Line.CreateBound(point, endPt)
        Dim newEnd = copy.ConnectorManager.Connectors.Cast(Of Connector)().First(Function(c) c.Origin.IsAlmostEqualTo(endPt))
        For Each other In joined
            newEnd.ConnectTo(other)
        Next
        Return copy
    End Function
End Module

Namespace Global.AZFMRevit.Helper.Extension
    Public Module CreationDocumentExtension
        ''' <summary>
        ''' An instance of the symbol at the point on the level, turned about the vertical so that its X runs along the
        ''' direction; its schedule level (where it has one) is scheduleLevel.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function NewFamilyInstance(ByVal creator As Autodesk.Revit.Creation.Document, ByVal doc As Document, ByVal location As XYZ, ByVal symbol As FamilySymbol,
                                          ByVal direction As XYZ, ByVal level As Level, ByVal scheduleLevel As Level,
                                          ByVal structuralType As [Structure].StructuralType) As FamilyInstance
            Dim instance = creator.NewFamilyInstance(location, symbol, level, structuralType)
            Dim flat As New XYZ(direction.X, direction.Y, 0)
            If Not flat.IsZeroLength() Then
                Dim angle = XYZ.BasisX.AngleOnPlaneTo(flat, XYZ.BasisZ)
                If Math.Abs(angle) > 0.000001 Then
                    ElementTransformUtils.RotateElement(doc, instance.Id, Line.CreateBound(location, location + XYZ.BasisZ), angle)
                End If
            End If
            Dim scheduleParam = instance.Parameter(BuiltInParameter.INSTANCE_SCHEDULE_ONLY_LEVEL_PARAM)
            If scheduleLevel IsNot Nothing AndAlso scheduleParam IsNot Nothing AndAlso Not scheduleParam.IsReadOnly Then scheduleParam.Set(scheduleLevel.Id)
            Return instance
        End Function
    End Module
End Namespace
