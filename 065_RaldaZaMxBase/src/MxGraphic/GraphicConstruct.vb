Imports MxDrawXLib

' GraphicConstruct and GraphicEdit (absent from the tree): making and copying drawing points, texts, entities, blocks and
' hatches, and the colour of a block's contents, as GraphicParameter, MxCadService, ReadDwg and MxCadDraw call them.
Namespace MxGraphic
    Public Class GraphicConstruct
        Public Shared Function ConstructPoint(ByVal x As Double, ByVal y As Double, ByVal z As Double) As MxDrawPoint
            Dim pt As New MxDrawPointClass
            pt.x = x
            pt.y = y
            pt.z = z
            Return pt
        End Function

        Public Shared Function ClonePoint(ByVal pt As MxDrawPoint) As MxDrawPoint
            If pt Is Nothing Then Return Nothing
            Return ConstructPoint(pt.x, pt.y, pt.z)
        End Function

        ''' <summary>A copy of the entity that belongs to no drawing; Nothing for an object that is no entity.</summary>
        Public Shared Function CloneEntity(ByVal obj As MxDrawMcDbObject) As MxDrawEntity
            Dim ent As MxDrawEntity = TryCast(obj, MxDrawEntity)
            If ent Is Nothing Then Return Nothing
            Return ent.Clone()
        End Function

        ''' <summary>A copy of the text (an attribute definition gives a text of its own); Nothing for anything else.</summary>
        Public Shared Function CloneText(ByVal obj As MxDrawMcDbObject) As MxDrawText
            Dim text As MxDrawText = TryCast(obj, MxDrawText)
            If text Is Nothing Then Return Nothing
            Dim result As New MxDrawText
            result.TextString = text.TextString
            result.Height = text.Height
            result.Rotation = text.Rotation
            result.horizontalMode = text.horizontalMode
            result.verticalMode = text.verticalMode
            result.Position = text.Position
            result.AlignmentPoint = text.AlignmentPoint
            result.Layer = text.Layer
            result.colorIndex = text.colorIndex
            Return result
        End Function

        ''' <summary>A single-line text at the position, turned by angle (degrees), of the height.</summary>
        Public Shared Function ConstructText(ByVal textString As String, ByVal position As MxDrawPoint, ByVal angle As Double, ByVal height As Double) As MxDrawText
            Dim result As New MxDrawText
            result.TextString = textString
            result.Position = position
            result.AlignmentPoint = position
            result.Rotation = angle * Math.PI / 180
            result.Height = height
            Return result
        End Function

        ''' <summary>
        ''' A new block (of that name; empty: an anonymous one) made of copies of the entities, its base point at basePt,
        ''' and a reference of it at basePt: added to the control's drawing (addToSpace), the entities that are in the
        ''' drawing erased (eraseSource).
        ''' </summary>
        Public Shared Function ConstructBlockReference(ByVal mxDraw As AxMxDrawXLib.AxMxDrawX, ByVal ents As MxDrawEntity(), ByVal basePt As MxDrawPoint,
                                                       ByVal blockName As String, ByVal eraseSource As Boolean, ByVal addToSpace As Boolean) As MxDrawBlockReference
            Dim db As MxDrawDatabase = mxDraw.GetDatabase()
            Dim record As MxDrawBlockTableRecord = db.GetBlockTable().AddBlock(blockName)
            record.Origin = basePt
            For Each ent As MxDrawEntity In ents
                record.AddEntity(ent)
                If eraseSource AndAlso ent.Database Is db Then ent.Erase()
            Next
            If addToSpace Then
                Dim blkRef As MxDrawBlockReference = db.CurrentSpace.InsertBlock(record.BlockName, basePt, 1, 0)
                mxDraw.UpdateDisplay()
                Return blkRef
            End If
            Dim result As New MxDrawBlockReference
            result.Name = record.BlockName
            result.Position = basePt
            Return result
        End Function

        ''' <summary>A hatch (of no drawing) filling the polyline's outline, of the transparency (0 opaque to 255), pickable or not.</summary>
        Public Shared Function ConstructHatch(ByVal profile As MxDrawPolyline, ByVal transparency As Integer, ByVal canSelect As Boolean) As MxDrawHatch
            Dim hatch As New MxDrawHatch
            hatch.AppendLoop(profile)
            hatch.Transparency = transparency
            hatch.Selectable = canSelect
            Return hatch
        End Function
    End Class

    Public Class GraphicEdit
        ''' <summary>
        ''' The entities of the reference's block (and of the blocks nested in it) take the colour ByBlock, so the block
        ''' is drawn in the reference's colour.
        ''' </summary>
        Public Shared Sub SetBlockColorByBlock(ByVal blockRef As MxDrawBlockReference)
            If blockRef Is Nothing Then Exit Sub
            Dim record As MxDrawBlockTableRecord = blockRef.BlockTableRecord
            If record Is Nothing Then Exit Sub
            Dim it As MxDrawBlockTableRecordIterator = record.NewIterator()
            it.Start(True, True)
            While Not it.Done()
                Dim ent As MxDrawEntity = it.GetEntity()
                ent.colorIndex = MCAD_COLOR.mcByBlock
                If TypeOf ent Is MxDrawBlockReference AndAlso Not ReferenceEquals(ent, blockRef) Then SetBlockColorByBlock(CType(ent, MxDrawBlockReference))
                it.Step(True, True)
            End While
        End Sub
    End Class
End Namespace
