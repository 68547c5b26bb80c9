' Gathers the obj block from each BlockInfoDic entry into one array and shows them together in a
' single DrawGraphydlg; an empty dictionary gets the msgNoDraw message instead.
Imports Func
Imports CadLib
Imports GraphicsMathLib
Public Module GraphicsBlockDataClassExtensions
    Public Sub Show(ByVal girderClass As GraphicsBlockDataClass)
        Dim listobj() As GraphicsBlock = Nothing
        Dim str As New Func.DrawGraphydlg
        For Each kv As KeyValuePair(Of Integer, GraphicsMathLib.BlockInfo) In girderClass.BlockInfoDic
            If listobj Is Nothing Then
                ReDim listobj(0)
            Else
                ' Grows the array by one slot per entry, keeping earlier blocks.
                ReDim Preserve listobj(listobj.Length)
            End If
            listobj(listobj.Length - 1) = kv.Value.obj
        Next
        If listobj IsNot Nothing AndAlso listobj.Length > 0 Then
            str.graphys = listobj
            str.ShowDialog()
        Else
            MsgBox(Global.CPTCalc.My.Resources.PubStrs.msgNoDraw)
        End If
    End Sub
End Module
