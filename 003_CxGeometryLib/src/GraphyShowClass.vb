' Displays geometry in a modal GraphyShowForm. ShowObject converts a mixed list of curves, solids,
' faces, points and curve loops into GraphicsBlock items and passes them to TestShowGraphy.
' TestShowGraphy runs them through GetLineAndArcBlock before opening the dialog.
' GetLineAndArcBlock flattens union blocks into their members and assigns cycling pen codes,
' changing the passed blocks in place.
Imports CadLib
Imports CXSolidClass
Imports GraphicsMathLib

Public Class GraphyShowClass
    Sub New()
    End Sub
    Shared Sub TestShowGraphy(objs() As GraphicsBlock)
        If objs Is Nothing Then Exit Sub
        Dim f As New GraphyShowForm
        f.graphys = GetLineAndArcBlock(objs)
        f.ShowDialog()
    End Sub
    Shared Sub TestShowGraphy(objs() As GraphicsBlock, formName As String, explain As String)
        If objs Is Nothing Then Exit Sub
        Dim f As New GraphyShowForm
        f.Text = formName
        ' The explanation is shown after a fixed label.
        f.ExplainText.Text = "说明：" & explain
        f.graphys = GetLineAndArcBlock(objs)
        f.ShowDialog()
    End Sub
    Shared Function GetLineAndArcBlock(objs() As GraphicsBlock) As GraphicsBlock()
        Dim outobjs() As GraphicsBlock = Nothing
        ' k is the pen code for the next top-level object; every member of a union shares its
        ' union's code.
        Dim k As Integer = 1
        For Each obj As GraphicsBlock In objs
            Dim j As Integer = k
            obj.PatternCode = 0
            If TypeOf obj Is UnionBlock Then
                For i As Integer = 1 To CType(obj, UnionBlock).data.Count
                    Dim tmp As GraphicsBlock = CType(obj, UnionBlock).data.Item(i)
                    tmp.PenCode = k
                    tmp.PatternCode = 0
                    ' The output array starts as Nothing and grows by one element per block, so an
                    ' empty input returns Nothing.
                    If outobjs Is Nothing Then ReDim outobjs(0) Else ReDim Preserve outobjs(outobjs.Length)
                    outobjs(outobjs.Length - 1) = tmp
                Next
                k += 1
            Else
                obj.PenCode = k
                If outobjs Is Nothing Then ReDim outobjs(0) Else ReDim Preserve outobjs(outobjs.Length)
                outobjs(outobjs.Length - 1) = obj
                k += 1
            End If
            ' Pen codes cycle through 1 to 19: after the 19th top-level object k reaches 20, so
            ' the 20th gets 1 again.
            If k > 19 Then k = 1
        Next
        GetLineAndArcBlock = outobjs
    End Function

    Shared Sub ShowObject(ilist As IList)
        Dim listobjs As New List(Of GraphicsBlock)
        Dim b As GraphicsBlock
        For i As Integer = 0 To ilist.Count - 1
            Dim t = ilist(i)
            If TypeOf t Is CxCurve Then
                b = TransformCx2DAnd3D.CxCurveToGraphicsBlock(t)
                listobjs.Add(b)
            ElseIf TypeOf t Is CxSolid Then
                ' A solid contributes one outline block per face and a curve loop one block per
                ' curve; items of any other type are skipped.
                For Each face As CxFace In CType(t, CxSolid).Faces
                    Dim tb As GraphicsBlock = TransformCx2DAnd3D.OutLineToGraphicsBlock(face)
                    listobjs.Add(tb)
                Next
            ElseIf TypeOf t Is CxFace Then
                b = TransformCx2DAnd3D.OutLineToGraphicsBlock(t)
                listobjs.Add(b)
            ElseIf TypeOf t Is CxXYZ Then
                Dim tp = TransformCx2DAnd3D.CxXYZToPointDouble(t)
                Dim gb = LayerObjectClass.ConstructGraphy(tp, 10)
                listobjs.Add(gb)
            ElseIf TypeOf t Is CxCurveLoop Then
                For Each curve As CxCurve In CType(t, CxCurveLoop).ToLoopList()
                    Dim tb = TransformCx2DAnd3D.CxCurveToGraphicsBlock(curve)
                    listobjs.Add(tb)
                Next
            End If
        Next
        TestShowGraphy(listobjs.ToArray)
    End Sub
End Class
