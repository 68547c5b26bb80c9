' Sorts the model elements whose boxes meet a given element into per-category collections kept on
' the class, and declares a nested holder for per-element intersection lists. The categories come
' from each element's component class name. For a few categories, the host element also decides
' where an element goes. All target collections and curEle must already be set before the method
' runs, since it only calls Add on them and reads curEle's id.
Imports System.Windows.Media.Media3D
Imports Autodesk.Revit.DB
Imports BaseControlLib.Win32ApiClass
Imports ComponentProper
Imports CptLib.GlobalClass
Imports CptLib.RevitDBClass
Imports ElevationLib
Imports GraphicsMathLib
Imports RevitLib
Imports RevitLib.CADDocClass
Imports RevitLib.Control3DClass
Imports TJReportData
Imports RevitLib.OpenGroupClass
Imports btFy13pd5uf4WC4h18

Partial Public Class DLCTClass
    Inherits BasicClass

    ''' <summary>
    ''' Gets candidates from GetAllIntersectElemInBox with all three flags False and classifies them
    ''' one by one. A Nothing result adds nothing.
    ''' </summary>
    Private Sub GetAllDLCTInterElems(doc As Document, dlct As Element)
        Dim elems As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, dlct, False, False, False)
        If elems IsNot Nothing Then
            For Each elem As Element In elems
                ' Compares integer ids so the element being examined is never classified against
                ' itself.
                If elem.Id.IntegerValue <> dlct.Id.IntegerValue Then
                    Dim className, slabType As String
                    If TypeOf elem Is SlabEdge Then
                        slabType = RevitDBOClass.GetProperValue(elem, doc, kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                        ' AndAlso binds tighter than OrElse, so a slab edge is skipped when its
                        ' value is Nothing or matches neither accepted string. A slab edge that
                        ' passes is still classified by class name below.
                        If slabType Is Nothing OrElse slabType <> kgbOBx7BanbFa22Hp9.ol99ukmDA(7970) AndAlso slabType <> kgbOBx7BanbFa22Hp9.ol99ukmDA(7986) Then
                            Continue For
                        End If
                        colSlabEdge.Add(elem)
                    End If
                    ' The class name is read through the element's own document, not doc. A name
                    ' with no matching case leaves the element uncollected, apart from a slab edge
                    ' already added. Several cases feed two collections.
                    className = MemoryProperDataClass.GetComponentClassName(elem, elem.Document, kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                    Select Case className
                        Case kgbOBx7BanbFa22Hp9.ol99ukmDA(7390)
                            colMtj.Add(elem)
                        Case kgbOBx7BanbFa22Hp9.ol99ukmDA(2142)
                            colJCL.Add(elem)
                        Case kgbOBx7BanbFa22Hp9.ol99ukmDA(3206), kgbOBx7BanbFa22Hp9.ol99ukmDA(6780), kgbOBx7BanbFa22Hp9.ol99ukmDA(6788)
                            colGirder.Add(elem)
                        Case kgbOBx7BanbFa22Hp9.ol99ukmDA(6798)
                            colLL.Add(elem)
                        Case kgbOBx7BanbFa22Hp9.ol99ukmDA(2174)
                            colJKKW.Add(elem)
                            colTf.Add(elem)
                        Case kgbOBx7BanbFa22Hp9.ol99ukmDA(3334)
                            colPole.Add(elem)
                        Case kgbOBx7BanbFa22Hp9.ol99ukmDA(6850)
                            colKJZ.Add(elem)
                            colPole.Add(elem)
                        Case kgbOBx7BanbFa22Hp9.ol99ukmDA(6860)
                            colQZ.Add(elem)
                            colPole.Add(elem)
                        Case kgbOBx7BanbFa22Hp9.ol99ukmDA(4478), kgbOBx7BanbFa22Hp9.ol99ukmDA(4468)
                            colTQ.Add(elem)
                        Case kgbOBx7BanbFa22Hp9.ol99ukmDA(3796)
                            colXJB.Add(elem)
                        Case kgbOBx7BanbFa22Hp9.ol99ukmDA(7402)
                            colDLJC.Add(elem)
                            ' The split uses curEle, not dlct. For example, id 100 against curEle
                            ' 150 goes to colDLCT1. An equal or larger id goes to colDLCT2.
                            If elem.Id.IntegerValue < curEle.Id.IntegerValue Then
                                colDLCT1.Add(elem)
                            Else
                                colDLCT2.Add(elem)
                            End If
                        Case kgbOBx7BanbFa22Hp9.ol99ukmDA(2164)
                            colJSJ.Add(elem)
                        Case kgbOBx7BanbFa22Hp9.ol99ukmDA(7424)
                            ' Every element of this class is recorded here, even one without a
                            ' host. Only elements hosted by something other than dlct reach
                            ' colDc2. Of those, elements whose host's property equals the string
                            ' used for the colJCL case also go to colJCLDc.
                            colDc1.Add(elem)
                            Dim host As Element = GetComponentHost(elem)
                            If host Is Nothing OrElse host.Id = dlct.Id Then
                                Continue For
                            End If
                            colDc2.Add(elem)
                            If RevitDBOClass.GetPropertyValue(host, kgbOBx7BanbFa22Hp9.ol99ukmDA(4326), doc) = kgbOBx7BanbFa22Hp9.ol99ukmDA(2142) Then
                                colJCLDc.Add(elem)
                            End If
                        Case kgbOBx7BanbFa22Hp9.ol99ukmDA(7432)
                            Dim host As Element = GetComponentHost(elem)
                            ' Same pattern as above: colZM1 takes all such elements, and colZM2
                            ' only those with a host other than dlct.
                            colZM1.Add(elem)
                            If host Is Nothing OrElse host.Id = dlct.Id Then
                                Continue For
                            End If
                            colZM2.Add(elem)
                        Case kgbOBx7BanbFa22Hp9.ol99ukmDA(3816)
                            Dim host As Element = GetComponentHost(elem)
                            If host Is Nothing OrElse host.Id = dlct.Id Then
                                Continue For
                            End If
                            ' colTf can also receive elements from the colJKKW case, so it mixes
                            ' two classes. Here it only takes elements whose host is neither
                            ' missing nor dlct.
                            colTf.Add(elem)
                        Case kgbOBx7BanbFa22Hp9.ol99ukmDA(7440)
                            colTXJC.Add(elem)
                        Case kgbOBx7BanbFa22Hp9.ol99ukmDA(7462)
                            colZD.Add(elem)
                        Case kgbOBx7BanbFa22Hp9.ol99ukmDA(2350), kgbOBx7BanbFa22Hp9.ol99ukmDA(2380), kgbOBx7BanbFa22Hp9.ol99ukmDA(2394), kgbOBx7BanbFa22Hp9.ol99ukmDA(2360)
                            colZJ.Add(elem)
                    End Select
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Groups one Collection per intersection category for a single element. The fields are not
    ''' created here, so each stays Nothing until it is assigned.
    ''' </summary>
    Private Class DLJCInterElem
        Public colInterZj As Collection
        Public colInterMtj As Collection
        Public colInterSlabEdge As Collection
        Public colInterDLJC As Collection
        Public colInterDLJC1 As Collection
        Public colInterDLJC2 As Collection
        Public colInterZD As Collection
        Public colInterJSJ As Collection
        Public colInterJCL As Collection
        Public colInterTXJC As Collection
        Public colInterDC As Collection
        Public colInterZM As Collection
        Public colInterKJZ As Collection
        Public colInterQZ As Collection
        Public colInterGirder As Collection
        Public colInterLL As Collection
        Public colInterTQ As Collection
        Public colInterXJB As Collection
    End Class

End Class
