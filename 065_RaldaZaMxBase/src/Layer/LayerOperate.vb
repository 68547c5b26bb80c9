Imports AxMxDrawXLib
Imports MxDrawXLib

' RaldaZa.MxBase.Layer.LayerOperate (absent from the tree): the layers of a drawing control's drawing, written from the
' calls of MxCadDraw and 009.
Namespace Layer
    Public Class LayerOperate
        Public Shared Function IsHaveLayer(mxDraw As AxMxDrawX, layName As String) As Boolean
            Return mxDraw.GetDatabase().GetLayerTable().Has(layName)
        End Function

        ''' <summary>The layer of that name (an existing one is kept) gets the colour and is locked or not.</summary>
        Public Shared Function CreateLayer(mxDraw As AxMxDrawX, layName As String, color As MxDrawMcCmColor, isLocked As Boolean) As MxDrawLayerTableRecord
            Dim rec As MxDrawLayerTableRecord = mxDraw.GetDatabase().GetLayerTable().Add(layName)
            rec.Color = color
            rec.Lock = isLocked
            Return rec
        End Function

        ''' <summary>The layer's colour (RGB); a layer that is not there is left alone.</summary>
        Public Shared Sub SetLayerColor(mxDraw As AxMxDrawX, layName As String, pColor As Color)
            Dim rec As MxDrawLayerTableRecord = mxDraw.GetDatabase().GetLayerTable().GetAt(layName, False)
            If rec Is Nothing Then Return
            Dim cmColor As MxDrawMcCmColor = New MxDrawMcCmColorClass()
            cmColor.SetRGB(pColor.R, pColor.G, pColor.B)
            rec.Color = cmColor
        End Sub

        Public Shared Sub SetAllLayerLocked(mxDraw As AxMxDrawX, isLocked As Boolean)
            Dim it As MxDrawLayerTableIterator = mxDraw.GetDatabase().GetLayerTable().NewIterator()
            While Not it.Done()
                it.GetRecord().Lock = isLocked
                it.Step(True, True)
            End While
        End Sub

        Public Shared Sub SetLayerLocked(mxDraw As AxMxDrawX, layName As String, isLocked As Boolean)
            Dim rec As MxDrawLayerTableRecord = mxDraw.GetDatabase().GetLayerTable().GetAt(layName, False)
            If rec IsNot Nothing Then rec.Lock = isLocked
        End Sub
    End Class
End Namespace
