''' <summary>
''' SetColpt must run before PointComPole, because it sets the inherited collections and the point.
''' PointComPole fills a collection with GetCloseUnion and finds the first block that passes the
''' visibility or on-path test against the point. It passes that block to GetobjLines.
''' </summary>
Public Class PointComPoleClass
    Inherits ComPoleClass

    Public leftPoint As CadLib.PointDouble

    Public Sub SetColpt(ByVal zfcol As Collection, ByVal zlineCol As Collection, ByVal zbzlinecol As Collection, ByVal pt As CadLib.PointDouble)
        Me.ZFSignCol = zfcol
        Me.ZlGjCol = zlineCol
        Me.zbzlinecol = zbzlinecol
        Me.leftPoint = pt
    End Sub

    Public Sub PointComPole(ByRef lastPolesCol As Collection, ByRef NoNameZlineCol As Collection)

        Dim colUnion As New Collection

        GetCloseUnion(colUnion)

        ' With no candidates it returns and leaves both by-ref collections untouched.
        If colUnion.Count = 0 Then Exit Sub
        Dim newObj As CadLib.GraphicsBlock = Nothing
        Dim i As Integer
        Dim flag As Boolean = False

        For i = 1 To colUnion.Count
            newObj = colUnion(i)
            If Func.LayerObjectClass.IsVisible(newObj, leftPoint) Then
                flag = True
                Exit For
            ElseIf Func.OverlayClass.IsOnObjPath(newObj, leftPoint) Then
                flag = True
                Exit For
            End If
        Next
        ' Exit For keeps newObj as the first matching block, so later matches are ignored.
        If flag = False Then Exit Sub

        GetobjLines(newObj, ZFSignCol, lastPolesCol, NoNameZlineCol)
    End Sub

End Class
