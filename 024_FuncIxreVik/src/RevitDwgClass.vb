' Extracts layer-keyed geometry and text from CAD imports placed in a Revit document, and keeps
' the results in shared fields that later commands read. InitData must run first, because almost
' every other method reads the command data and document it stores in m_commandData and m_doc. The
' Tiqu methods let the user pick a point on an import, register the import in CADGroupCol, and
' fill AllLayerCol or AllBlockLayerCol with collections keyed "<import id>-<layer name>".
' GetDwgLayerData and GetDwgBlockLayerData build those collections by walking the import's
' geometry instances recursively and moving each curve into model coordinates, while text and
' hatch data are read from the source file found through the document's transmission data. The
' visibility methods then switch sub-category visibility in the active view, using CADGroupCol and
' the name sets ZFCol, ZLCol and GJCol.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Structure
Imports System.Windows.Forms

Public Class RevitDwgClass

    ''' <summary>
    ''' Layer names of pen lines whose ZThick exceeds 0.01, keyed by the name itself. The
    ''' three-argument GetDwgData clears and refills it, and TiquAllByBoundbox lists its contents in
    ''' a warning.
    ''' </summary>
    Public Shared ZThickLayerCol As New Collection

    ''' <summary>
    ''' Set by InitData. The pick methods read the active UI document from it, so InitData must run
    ''' before any pick.
    ''' </summary>
    Public Shared m_commandData As ExternalCommandData
    ''' <summary>
    ''' Receives the CADTextData built by two of the ImportText overloads. GetDwgLayerData and
    ''' GetDwgBlockLayerData replace it with a new Collection on each call.
    ''' </summary>
    Public Shared m_layerData As Collection
    ''' <summary>
    ''' Document used by nearly every shared method. It is set only by InitData, although several
    ''' methods also take a document parameter that shadows it.
    ''' </summary>
    Public Shared m_doc As Document
    ''' <summary>
    ''' Last import the user picked. GetGeometryInstanceBlockData reads it to build block layer
    ''' keys, so it must refer to the import being processed.
    ''' </summary>
    Public Shared ImportElem As ImportInstance
    ''' <summary>
    ''' Transform of the import most recently handled. ImportText and NewHatchData use it to map CAD
    ''' points, already converted to feet, into model coordinates.
    ''' </summary>
    Public Shared m_Transform As Autodesk.Revit.DB.Transform = Nothing
    ''' <summary>
    ''' Bounding box of the last import handled, taken in its owner view. TiquAllByBoundbox and the
    ''' three-argument GetDwgData read its centre and extents.
    ''' </summary>
    Public Shared m_boundingbox As BoundingBoxXYZ = Nothing
    ''' <summary>
    ''' XY origin of the import's transform. The code shown only ever sets its Z to zero, and that Z
    ''' is used as the Z of the top-left points made by ImportText.
    ''' </summary>
    Public Shared m_Offset As XYZ = XYZ.Zero
    ''' <summary>
    ''' Angle in radians between the import's X basis and the model X axis. AngleTo gives an
    ''' unsigned value between 0 and pi, so rotations of +30 and -30 degrees both store about
    ''' 0.5236.
    ''' </summary>
    Public Shared m_Angle As Double = 0.0R
    ''' <summary>
    ''' Layer key "&lt;import id&gt;-&lt;layer name&gt;" of the geometry the user last picked.
    ''' </summary>
    Public Shared m_selectLayerName As String
    ''' <summary>
    ''' Layer keys TiquAll and TiquAllByBoundbox have already seen. Once a key is listed here, later
    ''' calls skip that layer even if it was not added to AllLayerCol.
    ''' </summary>
    Public Shared m_AllLayerName As New List(Of String)
    ''' <summary>
    ''' Name set tested by key against bare sub-category names in SetSelectedLayerVisible (target
    ''' 1). Together with ZLCol and GJCol, it decides whether SetSelectedDwgVisible may hide
    ''' anything.
    ''' </summary>
    Public Shared ZFCol As New Collection
    ''' <summary>
    ''' Name set for layer target 2 in SetSelectedLayerVisible, matched by key against bare
    ''' sub-category names.
    ''' </summary>
    Public Shared ZLCol As New Collection
    ''' <summary>
    ''' Name set for layer target 3 in SetSelectedLayerVisible, matched by key against bare
    ''' sub-category names.
    ''' </summary>
    Public Shared GJCol As New Collection
    Public Shared BZFCol As New Collection
    ''' <summary>
    ''' Per-layer data keyed "&lt;import id&gt;-&lt;layer name&gt;". Each value is a Collection that
    ''' can mix Curve objects, CADTextData and CADHatchData.
    ''' </summary>
    Public Shared AllLayerCol As New Collection
    ''' <summary>
    ''' Per-layer block data keyed "&lt;import id&gt;-&lt;layer name&gt;". Each value is a List(Of
    ''' Collection) holding one Collection of curves for each matching block instance.
    ''' </summary>
    Public Shared AllBlockLayerCol As New Collection
    ''' <summary>
    ''' Imports handled so far, keyed by their element id string so that the same import is never
    ''' added twice. The visibility methods iterate it with 1-based indexes, as VB Collections
    ''' require.
    ''' </summary>
    Public Shared CADGroupCol As New Collection
    ''' <summary>
    ''' Line colour of the first graphics style seen for each layer key. Later styles with the same
    ''' key do not replace it.
    ''' </summary>
    Public Shared ColorDic As New Dictionary(Of String, Autodesk.Revit.DB.Color)
    ''' <summary>
    ''' For each layer key, the curves grouped by the line colour of their style. Only
    ''' GetGeometryInstanceData fills it; the block path records colours in ColorDic but adds no
    ''' curves here.
    ''' </summary>
    Public Shared LineColorDic As New Dictionary(Of String, Dictionary(Of Autodesk.Revit.DB.Color, List(Of Curve)))

    ''' <summary>
    ''' Sets the visibility of every sub-category of each registered import in the active view. When
    ''' ZFCol, ZLCol and GJCol are all empty, the request is forced to True, so this call can then
    ''' only show layers. It returns at once when there is no active view.
    ''' </summary>
    Public Shared Sub SetSelectedDwgVisible(Visible As Boolean)
        If m_doc.ActiveView Is Nothing Then Return
        Dim closeLayerCount As Integer = 0

        Dim dwgId As String

        If ZFCol.Count = 0 AndAlso ZLCol.Count = 0 AndAlso GJCol.Count = 0 Then
            Visible = True
        End If

        Dim dwgLoop As Integer
        Dim iCount As Integer = CADGroupCol.Count
        For dwgLoop = 1 To iCount
            Dim imp As ImportInstance = CADGroupCol.Item(dwgLoop)
            ' When an import cannot be hidden in this view, a message is shown and Exit For stops
            ' the loop. Imports handled earlier keep their new visibility, and the rest stay
            ' unchanged.
            If Not imp.CanBeHidden(m_doc.ActiveView) Then
                MsgBox("在该图下不能被隐藏，可以把该视图名称改为'无'")
                Exit For
            End If
            ' Imports without a category have no sub-categories to toggle, so they are passed
            ' over.
            If imp.Category Is Nothing Then Continue For
            For Each cat As Category In imp.Category.SubCategories
                cat.Visible(m_doc.ActiveView) = Visible
            Next
        Next
    End Sub



    ''' <summary>
    ''' LayerTarget chooses the name set: -1 handles all three, 1 only ZFCol, 2 only ZLCol and 3
    ''' only GJCol. Any other value changes nothing. For example, Visible False with target 2 hides,
    ''' in every registered import, each sub-category whose name is a key in ZLCol.
    ''' </summary>
    Public Shared Sub SetSelectedLayerVisible(Visible As Boolean, Optional LayerTarget As Integer = -1)

        If ZFCol IsNot Nothing AndAlso (LayerTarget = -1 OrElse LayerTarget = 1) Then
            Dim dwgLoop As Integer
            Dim iCount As Integer = CADGroupCol.Count
            For dwgLoop = 1 To iCount
                Dim imp As ImportInstance = CADGroupCol.Item(dwgLoop)
                For Each cat As Category In imp.Category.SubCategories
                    ' Collection.Contains looks up keys, not values, so a name counts only if it
                    ' was added with itself as the key.
                    If ZFCol.Contains(cat.Name) Then
                        cat.Visible(m_doc.ActiveView) = Visible
                    End If
                Next
            Next
        End If

        If ZLCol IsNot Nothing AndAlso (LayerTarget = -1 OrElse LayerTarget = 2) Then
            Dim strZhuXian As String = ""
            Dim dwgLoop As Integer
            Dim iCount As Integer = CADGroupCol.Count

            For dwgLoop = 1 To iCount
                Dim imp As ImportInstance = CADGroupCol.Item(dwgLoop)
                For Each cat As Category In imp.Category.SubCategories
                    If ZLCol.Contains(cat.Name) Then
                        cat.Visible(m_doc.ActiveView) = Visible
                    End If
                Next

            Next
        End If

        If GJCol IsNot Nothing AndAlso (LayerTarget = -1 OrElse LayerTarget = 3) Then
            Dim strGuiHua As String = ""
            Dim dwgLoop As Integer
            Dim iCount As Integer = CADGroupCol.Count

            For dwgLoop = 1 To iCount
                Dim imp As ImportInstance = CADGroupCol.Item(dwgLoop)
                For Each cat As Category In imp.Category.SubCategories
                    If GJCol.Contains(cat.Name) Then
                        cat.Visible(m_doc.ActiveView) = Visible
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Registers the import, records its transform and bounding box, and builds its layer data. It
    ''' then copies into AllLayerCol the data of layers that are also sub-categories of the import
    ''' and have not been seen before. Exceptions are swallowed, so a failure part-way leaves the
    ''' shared fields partly updated, and the caller gets no error.
    ''' </summary>
    Public Shared Sub TiquAll(ImportElem As ImportInstance, Optional bText As Boolean = True, Optional bGemotry As Boolean = True, Optional getFillData As Boolean = True, Optional pGetSolidGeo As Boolean = True)
        Try
            ' Keyed by id string, so calling this again for the same import does not add a
            ' duplicate.
            If CADGroupCol.Contains(ImportElem.Id.ToString) = False Then
                CADGroupCol.Add(ImportElem, ImportElem.Id.ToString)
            End If

            m_Transform = ImportElem.GetTransform
            ' The box is taken in the import's owner view. Both TiquAllByBoundbox and the
            ' three-argument GetDwgData depend on this value being current for the import.
            m_boundingbox = ImportElem.get_BoundingBox(m_doc.GetElement(ImportElem.OwnerViewId))

            ' The two skipped arguments keep their defaults, so hatch and ellipse data are not
            ' collected here.
            Dim relayerDat As Collection = GetDwgLayerData(m_doc, ImportElem, bText, bGemotry, getFillData,,, pGetSolidGeo)

            For Each cat As Category In ImportElem.Category.SubCategories
                Dim layername As String = ImportElem.Id.ToString & "-" & cat.Name
                ' This guard stops reprocessing. For example, with import id 204518 and layer "A",
                ' the first call adds "204518-A" and may fill AllLayerCol, and every later call
                ' skips that key.
                If m_AllLayerName.Contains(layername) Then
                    Continue For
                Else
                    m_AllLayerName.Add(layername)
                End If
                ' Only layers that are sub-categories of the import and have collected data are
                ' copied. Text layers read from the CAD file whose names match no sub-category are
                ' dropped.
                If relayerDat.Contains(layername) AndAlso
                            AllLayerCol.Contains(layername) = False Then
                    AllLayerCol.Add(relayerDat(layername), layername)
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Block counterpart of TiquAll. It registers the import, refreshes m_Transform and
    ''' m_boundingbox, and keeps, for each sub-category key, the first list of block collections
    ''' stored. It has no m_AllLayerName guard, and exceptions are swallowed.
    ''' </summary>
    Public Shared Sub TiquBlockAll(ImportElem As ImportInstance, Optional bText As Boolean = True, Optional bGemotry As Boolean = True, Optional blockName As String = Nothing, Optional isSymbolName As Boolean = False)
        Try
            If CADGroupCol.Contains(ImportElem.Id.ToString) = False Then
                CADGroupCol.Add(ImportElem, ImportElem.Id.ToString)
            End If

            m_Transform = ImportElem.GetTransform
            m_boundingbox = ImportElem.get_BoundingBox(m_doc.GetElement(ImportElem.OwnerViewId))

            Dim relayerDatDic As Dictionary(Of String, List(Of Collection)) = GetDwgBlockLayerData(m_doc, ImportElem, bText, bGemotry, blockName, isSymbolName)

            For Each cat As Category In ImportElem.Category.SubCategories
                Dim layername As String = ImportElem.Id.ToString & "-" & cat.Name
                If relayerDatDic.ContainsKey(layername) AndAlso Not AllBlockLayerCol.Contains(layername) Then
                    AllBlockLayerCol.Add(relayerDatDic(layername), layername)
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Like TiquAll, but it first tests whether the import overlaps the box given by max and min,
    ''' and it returns without collecting data when they do not overlap. The import is added to
    ''' CADGroupCol before that test, so it stays registered even when it is skipped.
    ''' </summary>
    Public Shared Sub TiquAllByBoundbox(ImportElem As ImportInstance, max As XYZ, min As XYZ, Optional bText As Boolean = True, Optional bGemotry As Boolean = True)
        Try
            If CADGroupCol.Contains(ImportElem.Id.ToString) = False Then
                CADGroupCol.Add(ImportElem, ImportElem.Id.ToString)
            End If

            m_Transform = ImportElem.GetTransform
            m_boundingbox = ImportElem.get_BoundingBox(m_doc.GetElement(ImportElem.OwnerViewId))

            Dim cadMBR As New CadLib.MBRDoubleVar
            ' Both rectangles are compared in millimetres; 304.8 turns Revit's internal feet into
            ' millimetres. For example, 10 ft becomes 3048 mm. Only X and Y take part, so heights
            ' are ignored.
            cadMBR.XMax = m_boundingbox.Max.X * 304.8
            cadMBR.YMax = m_boundingbox.Max.Y * 304.8
            cadMBR.XMin = m_boundingbox.Min.X * 304.8
            cadMBR.YMin = m_boundingbox.Min.Y * 304.8

            Dim dwgMBR As New CadLib.MBRDoubleVar
            dwgMBR.XMax = max.X * 304.8
            dwgMBR.YMax = max.Y * 304.8
            dwgMBR.XMin = min.X * 304.8
            dwgMBR.YMin = min.Y * 304.8

            If GraphicsMathLib.OverlayClass.IsMbrOver(cadMBR, dwgMBR) = False Then
                Return
            End If

            ' No fill or solid flags are passed, so their defaults apply: invisible geometry and
            ' solid edges are both collected.
            Dim relayerDat As Collection = GetDwgLayerData(m_doc, ImportElem, bText, bGemotry)

            For Each cat As Category In ImportElem.Category.SubCategories
                Dim layername As String = ImportElem.Id.ToString & "-" & cat.Name
                If m_AllLayerName.Contains(layername) Then
                    Continue For
                Else
                    m_AllLayerName.Add(layername)
                End If
                If relayerDat.Contains(layername) AndAlso
                            AllLayerCol.Contains(layername) = False Then
                    AllLayerCol.Add(relayerDat(layername), layername)
                End If
            Next

            ' The list shown holds whatever the three-argument GetDwgData left in ZThickLayerCol.
            ' GetDwgLayerData calls the two-argument overload, which does not touch that
            ' collection.
            If ZThickLayerCol.Count > 0 Then '存在Z轴厚度大于0的层，弹出提示
                Dim strInfor As String = ""
                Dim i As Integer
                Dim iCount As Integer = ZThickLayerCol.Count
                For i = 1 To iCount
                    strInfor = strInfor & ZThickLayerCol(i).ToString & vbNewLine
                Next
                MsgBox(strInfor & "图层的线条样式厚度不为0，可能会有影响，请将厚度设置为0。", , "提示：")

            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Asks the user to pick a point on any import, collects all of its layer data through TiquAll,
    ''' and adds the picked object's layer key to layerCol. It returns the picked global point. A
    ''' cancelled pick or any exception returns Nothing, and layerCol is then left unchanged.
    ''' </summary>
    Public Shared Function Tiqu(ByVal layerCol As Collection, Optional bText As Boolean = False, Optional bGemotry As Boolean = True, Optional getFillData As Boolean = True, Optional GetSolidGeo As Boolean = True) As XYZ

        Dim ptRef As Reference = Nothing
        Try
            ' Cancelling the pick raises an exception, which the Catch below turns into a Nothing
            ' result.
            ptRef = m_commandData.Application.ActiveUIDocument.Selection.PickObject(ObjectType.PointOnElement, New ImportCadSelectFilter(), "拾取CAD")
            Dim elem As Element = m_doc.GetElement(ptRef)

            ' The selection filter admits only ImportInstance elements, so this implicit
            ' conversion from Element succeeds.
            ImportElem = elem

            TiquAll(ImportElem, bText, bGemotry, getFillData, GetSolidGeo)

            If CADGroupCol.Contains(ImportElem.Id.ToString) = False Then
                CADGroupCol.Add(ImportElem, ImportElem.Id.ToString)
            End If

            Dim geoObj As GeometryObject = ImportElem.GetGeometryObjectFromReference(ptRef)
            Dim mesh As Mesh = TryCast(geoObj, Mesh)
            ' A Mesh under the pick means the layer's lines have thickness. The user is warned,
            ' but the layer is still recorded.
            If mesh IsNot Nothing Then
                MsgBox("该图层的线条样式厚度不为0，请将厚度设置为0。", , "提示：")
            End If

            ' The layer of the picked object is the category of its graphics style, prefixed with
            ' the import id so it matches the AllLayerCol keys. For example, id 204518 and layer
            ' "WALL" give "204518-WALL".
            Dim grSty As GraphicsStyle = TryCast(m_doc.GetElement(geoObj.GraphicsStyleId), GraphicsStyle)
            m_selectLayerName = ImportElem.Id.ToString & "-" & grSty.GraphicsStyleCategory.Name

            ' The key equals the value, so later key lookups work and a second pick of the same
            ' layer adds nothing.
            If layerCol.Contains(m_selectLayerName) = False Then
                layerCol.Add(m_selectLayerName, m_selectLayerName)
            End If

        Catch ex As Exception
            Return Nothing
        End Try

        Return ptRef.GlobalPoint

    End Function

    ''' <summary>
    ''' Block version of Tiqu: the picked block's graphics-style category name chooses which block
    ''' instances TiquBlockAll collects. BlockLayerName is set only when the picked layer key is new
    ''' to layerCol. A cancelled pick, or a failure while collecting, returns Nothing.
    ''' </summary>
    Public Shared Function TiquBlock(ByVal layerCol As Collection, _
        Optional ByVal bText As Boolean = False, _
        Optional ByRef BlockLayerName As String = Nothing, _
                        Optional bGemotry As Boolean = True) As XYZ

        Dim ptRef As Reference = Nothing

        ' The pick runs inside this transaction, and Finally commits it even when the pick is
        ' cancelled.
        Dim accTrans As Transaction = New Transaction(m_doc, "Get CAD")
        Try
            accTrans.Start()
            ptRef = m_commandData.Application.ActiveUIDocument.Selection.PickObject(ObjectType.PointOnElement, New ImportCadBlockSelectFilter(), "拾取CAD块图层")
        Catch ex As Exception

            Return Nothing
        Finally
            accTrans.Commit()
        End Try

        Dim elem As Element = m_doc.GetElement(ptRef)
        ImportElem = elem
        ' Called after the first transaction has been committed, because GetBlockReferenceName
        ' opens and commits transactions of its own.
        Dim blockName As String = GetBlockReferenceName(ImportElem, ptRef)


        Try
            accTrans.Start()
            TiquBlockAll(ImportElem, bText, bGemotry, blockName, False)

            If CADGroupCol.Contains(ImportElem.Id.ToString) = False Then
                CADGroupCol.Add(ImportElem, ImportElem.Id.ToString)
            End If

            Dim geoObj As GeometryObject = ImportElem.GetGeometryObjectFromReference(ptRef)
            Dim mesh As Mesh = TryCast(geoObj, Mesh)
            If mesh IsNot Nothing Then
                MsgBox("该图层的线条样式厚度不为0，请将厚度设置为0。", , "提示：")
            End If

            Dim grSty As GraphicsStyle = TryCast(m_doc.GetElement(geoObj.GraphicsStyleId), GraphicsStyle)
            m_selectLayerName = ImportElem.Id.ToString & "-" & grSty.GraphicsStyleCategory.Name

            Dim blockLayerName1 As String = blockName
            If layerCol.Contains(m_selectLayerName) = False Then
                layerCol.Add(m_selectLayerName, m_selectLayerName)
                ' Left unchanged when the layer key was already in layerCol.
                BlockLayerName = blockLayerName1
            End If

        Catch ex As Exception
            Return Nothing
        Finally
            accTrans.Commit()
        End Try

        Return ptRef.GlobalPoint
    End Function

    ''' <summary>
    ''' Same flow as TiquBlock, but blocks are matched by the symbol name of the picked geometry
    ''' instance rather than by its layer category.
    ''' </summary>
    Public Shared Function TiquBlockBySymbolName(ByVal layerCol As Collection,
        Optional ByVal bText As Boolean = False,
        Optional ByRef BlockLayerName As String = Nothing,
        Optional bGemotry As Boolean = True) As XYZ

        Dim ptRef As Reference = Nothing

        Dim accTrans As Transaction = New Transaction(m_doc, "Get CAD")
        Try
            accTrans.Start()
            ptRef = m_commandData.Application.ActiveUIDocument.Selection.PickObject(ObjectType.PointOnElement, New ImportCadBlockSelectFilter(), "拾取CAD块图层")
        Catch ex As Exception

            Return Nothing
        Finally
            accTrans.Commit()
        End Try

        Dim elem As Element = m_doc.GetElement(ptRef)
        ImportElem = elem
        Dim blockName As String = GetBlockReferenceSymbolName(ImportElem, ptRef)

        Try
            accTrans.Start()
            TiquBlockAll(ImportElem, bText, bGemotry, blockName, True)

            If CADGroupCol.Contains(ImportElem.Id.ToString) = False Then
                CADGroupCol.Add(ImportElem, ImportElem.Id.ToString)
            End If

            Dim geoObj As GeometryObject = ImportElem.GetGeometryObjectFromReference(ptRef)
            Dim mesh As Mesh = TryCast(geoObj, Mesh)
            If mesh IsNot Nothing Then
                MsgBox("该图层的线条样式厚度不为0，请将厚度设置为0。", , "提示：")
            End If

            Dim grSty As GraphicsStyle = TryCast(m_doc.GetElement(geoObj.GraphicsStyleId), GraphicsStyle)
            m_selectLayerName = ImportElem.Id.ToString & "-" & grSty.GraphicsStyleCategory.Name

            ' Keeps the text after the last dot. For example, "A.B.Door" gives "Door". A name
            ' without a dot gives -1 + 1 = 0, so the whole name is kept.
            Dim blockLayerName1 As String = blockName.Substring(blockName.LastIndexOf("."c) + 1)
            If layerCol.Contains(m_selectLayerName) = False Then
                layerCol.Add(m_selectLayerName, m_selectLayerName)
                BlockLayerName = blockLayerName1
            End If

        Catch ex As Exception
            Return Nothing
        Finally
            accTrans.Commit()
        End Try

        Return ptRef.GlobalPoint
    End Function

    ''' <summary>
    ''' Returns the graphics-style category name of the block under the picked reference, or Nothing
    ''' on any failure. The picked geometry is copied into a temporary DirectShape in its own
    ''' transaction. The shape's geometry is then read back and the first GeometryInstance found
    ''' supplies the style, after which the shape is deleted in a second transaction.
    ''' </summary>
    Public Shared Function GetBlockReferenceName(importInstance As ImportInstance, reference As Autodesk.Revit.DB.Reference) As String
        Dim grStyName As String = Nothing
        Dim directShape As Autodesk.Revit.DB.DirectShape = Nothing
        Try
            Dim geoObj As Autodesk.Revit.DB.GeometryObject = importInstance.GetGeometryObjectFromReference(reference)

            Using trans As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(m_doc)
                trans.Start("Temp DirectShape")
                directShape = RevitLibIxreVik.RevitVersionClass.CreateDirectShape(m_doc)
                directShape.AppendShape(New List(Of Autodesk.Revit.DB.GeometryObject) From {geoObj})
                trans.Commit()
            End Using

            Dim opitons As New Autodesk.Revit.DB.Options() With {.ComputeReferences = True, .View = m_doc.ActiveView}
            Dim geoElem As GeometryElement = directShape.get_Geometry(opitons)
            ' When the shape's geometry holds no GeometryInstance, this yields Nothing. The next
            ' line then throws, and the Catch cleans up and returns Nothing.
            Dim geoInstance As GeometryInstance = TryCast(geoElem.FirstOrDefault(Function(i) TypeOf i Is GeometryInstance), GeometryInstance)
            Dim grSty As GraphicsStyle = TryCast(m_doc.GetElement(geoInstance.GraphicsStyleId), GraphicsStyle)
            grStyName = grSty.GraphicsStyleCategory.Name
            Using trans As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(m_doc)
                trans.Start("Temp DirectShape")
                m_doc.Delete(directShape.Id)
                trans.Commit()
            End Using

        Catch ex As Exception
            ' The shape is deleted only if it was created and is still valid, and a failure during
            ' that cleanup is ignored.
            If directShape IsNot Nothing AndAlso directShape.IsValidObject Then
                Try
                    Using trans As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(m_doc)
                        trans.Start("Temp DirectShape")
                        m_doc.Delete(directShape.Id)
                        trans.Commit()
                    End Using
                Catch ex1 As Exception
                End Try
            End If
        End Try
        Return grStyName
    End Function


    ''' <summary>
    ''' Same temporary-DirectShape method as GetBlockReferenceName, but it returns the Symbol name
    ''' of the first GeometryInstance instead of its layer category.
    ''' </summary>
    Public Shared Function GetBlockReferenceSymbolName(importInstance As ImportInstance, reference As Autodesk.Revit.DB.Reference) As String
        Dim grStyName As String = Nothing
        Dim directShape As Autodesk.Revit.DB.DirectShape = Nothing
        Try
            Dim geoObj As Autodesk.Revit.DB.GeometryObject = importInstance.GetGeometryObjectFromReference(reference)

            Using trans As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(m_doc)
                trans.Start("Temp DirectShape")
                directShape = RevitLibIxreVik.RevitVersionClass.CreateDirectShape(m_doc)
                directShape.AppendShape(New List(Of Autodesk.Revit.DB.GeometryObject) From {geoObj})
                trans.Commit()
            End Using

            Dim opitons As New Autodesk.Revit.DB.Options() With {.ComputeReferences = True, .View = m_doc.ActiveView}
            Dim geoElem As GeometryElement = directShape.get_Geometry(opitons)
            Dim geoInstance As GeometryInstance = TryCast(geoElem.FirstOrDefault(Function(i) TypeOf i Is GeometryInstance), GeometryInstance)
            Dim grSty As GraphicsStyle = TryCast(m_doc.GetElement(geoInstance.GraphicsStyleId), GraphicsStyle)
            grStyName = geoInstance.Symbol.Name
            Using trans As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(m_doc)
                trans.Start("Temp DirectShape")
                m_doc.Delete(directShape.Id)
                trans.Commit()
            End Using

        Catch ex As Exception
            If directShape IsNot Nothing AndAlso directShape.IsValidObject Then
                Try
                    Using trans As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(m_doc)
                        trans.Start("Temp DirectShape")
                        m_doc.Delete(directShape.Id)
                        trans.Commit()
                    End Using
                Catch ex1 As Exception
                End Try
            End If
        End Try
        Return grStyName
    End Function

    ''' <summary>
    ''' Builds a Collection keyed "&lt;import id&gt;-&lt;layer name&gt;", each value a Collection of
    ''' curves and, depending on the flags, CADTextData and CADHatchData. Geometry is gathered
    ''' first, then text, then hatches, so text and hatch items are added to the same per-layer
    ''' collections the geometry created. It also refreshes m_Offset and m_Angle, and resets
    ''' m_layerData.
    ''' </summary>
    Public Shared Function GetDwgLayerData(ByVal m_doc As Document,
    ByVal ImportElem As ImportInstance, _
    Optional bText As Boolean = False, _
                   Optional bGeometry As Boolean = True, _
                   Optional getFillData As Boolean = True, _
                   Optional getHatchData As Boolean = False,
                   Optional getEllipse As Boolean = False,
                   Optional GetSolidGeo As Boolean = True) As Collection

        Dim ElemLevelId As ElementId = ImportElem.Parameter(BuiltInParameter.IMPORT_BASE_LEVEL).AsElementId
        Dim ElemLevel As Level = m_doc.GetElement(ElemLevelId)
        If ElemLevel Is Nothing Then
            ElemLevel = m_doc.ActiveView.GenLevel
        End If
        m_Offset = New XYZ(ImportElem.GetTransform.Origin.X, ImportElem.GetTransform.Origin.Y, 0.0)
        ' AngleTo returns 0 to pi radians, so the direction of the rotation is lost.
        m_Angle = ImportElem.GetTransform.BasisX.AngleTo(XYZ.BasisX)

        '2015-11-28增加 判断是不是镜像图纸
        Dim isMirror As Boolean = False
        If ImportElem.GetTransform.BasisY.Y < 0 Then
            isMirror = True
        End If

        Dim reColl As New Collection
        m_layerData = New Collection
        Dim gOpt As Options
        gOpt = m_doc.Application.Create.NewGeometryOptions()
        ' References are computed and non-visible objects are returned. Those invisible objects
        ' are kept unless getFillData is False.
        gOpt.ComputeReferences = True
        gOpt.IncludeNonVisibleObjects = True
        If bGeometry Then
            GetGeometryData(ImportElem, reColl, gOpt, getFillData, getEllipse, GetSolidGeo)
        End If

        If bText Then
            ' The text is read from the source CAD file. If that file cannot be found, GetDwgData
            ' throws, and the exception reaches the caller of this function.
            GetDwgData(reColl, ImportElem)
        End If
        If getHatchData Then
            GetDwgHatchData(reColl, ImportElem)
        End If

        Return reColl
    End Function

    ''' <summary>
    ''' Walks only the top-level GeometryInstance objects of the import. Each is passed with a
    ''' Nothing transform, so GetGeometryInstanceData starts from that instance's own transform.
    ''' </summary>
    Public Shared Sub GetGeometryData(ByVal ImportElem As ImportInstance, ByRef relayerData As Collection, options As Autodesk.Revit.DB.Options,
          Optional getFillData As Boolean = True,
        Optional getEllipse As Boolean = False,
        Optional GetSolidGeo As Boolean = True)
        Dim geoElem As GeometryElement = ImportElem.get_Geometry(options)
        If geoElem Is Nothing Then
            Return
        End If
        For Each geoObj As GeometryObject In geoElem
            Dim geoInst As GeometryInstance = TryCast(geoObj, GeometryInstance)
            If geoInst IsNot Nothing Then
                GetGeometryInstanceData(relayerData, geoInst, Nothing, ImportElem.Id.IntegerValue, getFillData, getEllipse, GetSolidGeo)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Collects the curves of every block instance whose symbol name (isSymbolName True) or layer
    ''' category (False) equals BlockName. Each match gets a fresh Collection, added to the list
    ''' under "&lt;import id&gt;-&lt;category name&gt;", so two instances on one layer give a list
    ''' of two collections. Instances that do not match are searched further by
    ''' GetGeometryInstanceBlockData. An empty dictionary comes back when bGeometry is False or the
    ''' import has no geometry.
    ''' </summary>
    Public Shared Function GetDwgBlockLayerData(ByVal m_doc As Document,
    ByVal ImportElem As ImportInstance, _
                  ByVal bText As Boolean, _
                  ByVal bGeometry As Boolean, _
                  ByVal BlockName As String,
                  Optional isSymbolName As Boolean = False) As Dictionary(Of String, List(Of Collection))

        Dim ElemLevelId As ElementId = ImportElem.Parameter(BuiltInParameter.IMPORT_BASE_LEVEL).AsElementId
        Dim ElemLevel As Level = m_doc.GetElement(ElemLevelId)
        If ElemLevel Is Nothing Then
            ElemLevel = m_doc.ActiveView.GenLevel
        End If
        m_Offset = New XYZ(ImportElem.GetTransform.Origin.X, ImportElem.GetTransform.Origin.Y, 0.0)
        m_Angle = ImportElem.GetTransform.BasisX.AngleTo(XYZ.BasisX)

        '2015-11-28增加 判断是不是镜像图纸
        Dim isMirror As Boolean = False
        If ImportElem.GetTransform.BasisY.Y < 0 Then
            isMirror = True
        End If

        Dim reColl As New Collection
        Dim relayerDataDic As New Dictionary(Of String, List(Of Collection))
        m_layerData = New Collection
        Dim gOpt As Options
        gOpt = m_doc.Application.Create.NewGeometryOptions()
        gOpt.ComputeReferences = True
        gOpt.IncludeNonVisibleObjects = True
        If bGeometry Then
            Dim geoElem As GeometryElement = ImportElem.get_Geometry(gOpt)
            If geoElem Is Nothing Then
                Return relayerDataDic
            End If
            For Each geoObj As GeometryObject In geoElem
                If TypeOf geoObj Is GeometryInstance Then
                    ' The transform of a top-level instance that does not match is passed down, so
                    ' nested matches can combine their own transforms with it.
                    Dim Transform As Transform = TryCast(geoObj, GeometryInstance).Transform
                    Dim grSty As GraphicsStyle = TryCast(m_doc.GetElement(geoObj.GraphicsStyleId), GraphicsStyle)
                    If (isSymbolName AndAlso TryCast(geoObj, GeometryInstance).Symbol.Name = BlockName) OrElse (Not isSymbolName AndAlso grSty IsNot Nothing AndAlso grSty.GraphicsStyleCategory.Name = BlockName) Then
                        ' ElementId.ToString gives the same integer text as IntegerValue.ToString,
                        ' so these keys match the ones TiquBlockAll looks up.
                        Dim blockLayerName As String = ImportElem.Id.IntegerValue.ToString & "-" & grSty.GraphicsStyleCategory.Name
                        Dim relayerData1 As New Collection
                        Dim relayerDataList As List(Of Collection)
                        If relayerDataDic.ContainsKey(blockLayerName) Then
                            relayerDataList = relayerDataDic(blockLayerName)
                        Else
                            relayerDataList = New List(Of Collection)
                            relayerDataDic.Add(blockLayerName, relayerDataList)
                        End If
                        relayerDataList.Add(relayerData1)

                        ' Nothing is passed as the transform, so the matched instance's own
                        ' transform is the full placement.
                        GetBlockGeometryInstanceData(reColl, relayerData1, CType(geoObj, GeometryInstance), Nothing, ImportElem.Id.IntegerValue, BlockName, isSymbolName)
                    Else
                        GetGeometryInstanceBlockData(reColl, relayerDataDic, CType(geoObj, GeometryInstance), Transform, ImportElem.Id.IntegerValue, BlockName, isSymbolName)
                    End If
                End If
            Next
        End If
        Return relayerDataDic
    End Function

    ''' <summary>
    ''' Adds each edge of a solid, moved by Transform into model coordinates, to the collection of
    ''' its layer key in reColl.
    ''' </summary>
    Private Shared Sub GetSolidData(ByRef reColl As Collection, _
    ByVal solid As Solid, _
    ByVal Transform As Transform, _
    ByVal dwgid As Integer,
                Optional getFillData As Boolean = True)

        For Each geo In solid.Edges
            Dim edge As Edge = geo
            ' Invisible edges are skipped only when fill data is not wanted.
            If getFillData = False AndAlso
            edge.Visibility = Visibility.Invisible Then
                Continue For
            End If

            ' An edge with no graphics style (id -1) ends the loop, so the remaining edges of this
            ' solid are not collected.
            If edge.GraphicsStyleId.IntegerValue = -1 Then
                Exit For
            End If

            Dim grSty As GraphicsStyle = TryCast(m_doc.GetElement(edge.GraphicsStyleId), GraphicsStyle)
            If grSty Is Nothing Then
                Continue For
            Else
                Dim coll3 As Collection = Nothing
                Dim str As String = dwgid.ToString & "-" & grSty.GraphicsStyleCategory.Name
                If reColl.Contains(str) Then
                    coll3 = reColl(str)
                Else
                    coll3 = New Collection
                    reColl.Add(coll3, str)
                End If

                Dim grLine As Curve = edge.AsCurve.CreateTransformed(Transform)
                coll3.Add(grLine)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Recursive walk of one geometry instance. It sorts lines, arcs, ellipses and polylines into
    ''' per-layer collections of reCol and into the colour groups of LineColorDic, all in model
    ''' coordinates. Nested transforms are combined on the way down. For example, a parent
    ''' translation of (10,0,0) over a 90-degree child rotation maps the symbol point (1,0,0) to
    ''' (0,1,0) and then to (10,1,0). Any exception ends the walk of this instance silently.
    ''' </summary>
    Private Shared Sub GetGeometryInstanceData(ByRef reCol As Collection, _
        ByVal geometryInst As GeometryInstance,
                ByVal Transform As Transform, _
        ByVal dwgid As Integer, _
                    getFillData As Boolean, _
                    getEllipse As Boolean, _
                    Optional GetSolidGeo As Boolean = True)
        Try
            Dim bTransform As Transform = Nothing

            If Transform Is Nothing Then
                bTransform = geometryInst.Transform
            Else
                ' Multiply applies the child transform first and the parent transform second.
                bTransform = Transform.Multiply(geometryInst.Transform)
            End If
            For Each geoObj As GeometryObject In geometryInst.SymbolGeometry
                ' Solids are read only when GetSolidGeo is set, nested instances are recursed
                ' into, and meshes are ignored.
                If TypeOf geoObj Is Solid AndAlso GetSolidGeo = True Then
                    GetSolidData(reCol, geoObj, bTransform, dwgid, getFillData)
                ElseIf TypeOf geoObj Is GeometryInstance Then
                    GetGeometryInstanceData(reCol, geoObj, bTransform, dwgid, getFillData, getEllipse, GetSolidGeo)
                ElseIf TypeOf geoObj Is Mesh Then
                End If

                ' Every styled object, including solids and nested instances, creates its layer
                ' bucket and colour entries here. A layer can therefore appear in reCol even when
                ' it has no curves.
                If geoObj.GraphicsStyleId.IntegerValue = -1 Then
                Else
                    Dim grSty As GraphicsStyle = m_doc.GetElement(geoObj.GraphicsStyleId)
                    If grSty Is Nothing Then
                        Continue For
                    End If
                    Dim coll3 As Collection = Nothing
                    Dim str As String = dwgid.ToString & "-" & grSty.GraphicsStyleCategory.Name
                    If reCol.Contains(str) Then
                        coll3 = reCol(str)
                    Else
                        coll3 = New Collection
                        reCol.Add(coll3, str)
                    End If

                    Dim LinUtilColor As Autodesk.Revit.DB.Color = grSty.GraphicsStyleCategory.LineColor
                    Dim linColorList As List(Of Autodesk.Revit.DB.Color) = Nothing
                    ' Only the first colour seen for a layer key is stored.
                    If ColorDic.ContainsKey(str) = False Then
                        ColorDic.Add(str, LinUtilColor)
                    End If

                    Dim tmpDic As Dictionary(Of Autodesk.Revit.DB.Color, List(Of Curve)) = Nothing
                    Dim LinUtilList As List(Of Curve) = Nothing
                    ' Two-level lookup, layer key and then line colour, created on demand so every
                    ' curve below can be appended without further checks.
                    If LineColorDic.TryGetValue(str, tmpDic) = False Then
                        tmpDic = New Dictionary(Of Autodesk.Revit.DB.Color, List(Of Curve))
                        LineColorDic.Add(str, tmpDic)
                    End If

                    If tmpDic.TryGetValue(LinUtilColor, LinUtilList) = False Then
                        LinUtilList = New List(Of Curve)
                        tmpDic.Add(LinUtilColor, LinUtilList)
                    End If

                    ' Nested instances have already been walked above, so nothing more is
                    ' collected for them at this level.
                    If TypeOf geoObj Is GeometryInstance Then
                        Continue For
                    ElseIf TypeOf geoObj Is Arc Then
                        Dim arcObj As Arc = geoObj
                        If getFillData = False AndAlso
                        arcObj.Visibility = Visibility.Invisible Then
                            Continue For
                        End If

                        ' An unbound arc is a full circle. Radii under 0.001 ft or over 30000 ft
                        ' are dropped. Otherwise the circle is rebuilt as two half arcs, 0 to pi
                        ' and pi to 2*pi, on the X and Y axes around its centre, and then moved.
                        ' For example, centre (0,0) and radius 2 give halves from (2,0) to (-2,0)
                        ' and back.
                        If arcObj.IsBound = False Then
                            If arcObj.Radius < 0.001 Then
                                Continue For
                            End If
                            If arcObj.Radius > 30000 Then ' 圆弧半径超过圆半径  小概率 不处理
                                Continue For
                            End If
                            Dim tmpArc1 As Arc = Arc.Create(arcObj.Center, arcObj.Radius, 0, Math.PI, XYZ.BasisX, XYZ.BasisY)
                            Dim tmpArc11 As Curve = tmpArc1.CreateTransformed(bTransform)
                            Dim tmpArc2 As Arc = Arc.Create(arcObj.Center, arcObj.Radius, Math.PI, Math.PI * 2, XYZ.BasisX, XYZ.BasisY)

                            Dim tmpArc21 As Curve = tmpArc2.CreateTransformed(bTransform)

                            coll3.Add(tmpArc11)
                            coll3.Add(tmpArc21)
                            LinUtilList.Add(tmpArc11)
                            LinUtilList.Add(tmpArc21)
                        Else
                            Dim arcObj11 As Curve = arcObj.CreateTransformed(bTransform)
                            coll3.Add(arcObj11)
                            LinUtilList.Add(arcObj11)
                        End If
                    ElseIf TypeOf geoObj Is Line Then
                        Dim line As Line = geoObj
                        If getFillData = False AndAlso
                        line.Visibility = Visibility.Invisible Then
                            Continue For
                        End If
                        Dim line1 As Curve = line.CreateTransformed(bTransform)

                        coll3.Add(line1)
                        LinUtilList.Add(line1)
                    ElseIf TypeOf geoObj Is NurbSpline Then
                        Continue For

                    ElseIf TypeOf geoObj Is Ellipse Then
                        ' Ellipses are collected only when getEllipse is set.
                        If getEllipse = False Then
                            Continue For
                        End If
                        Dim arcObj As Ellipse = geoObj
                        If getFillData = False AndAlso
                        arcObj.Visibility = Visibility.Invisible Then
                            Continue For
                        End If
                        Dim arcObj11 As Curve = arcObj.CreateTransformed(bTransform)

                        coll3.Add(arcObj11)
                        LinUtilList.Add(arcObj11)
                    ElseIf TypeOf geoObj Is PolyLine Then
                        Dim polyline1 As PolyLine = TryCast(geoObj, PolyLine)
                        ' The polyline is moved before its visibility is tested, and each pair of
                        ' neighbouring points becomes one line segment.
                        polyline1 = polyline1.GetTransformed(bTransform)

                        If getFillData = False AndAlso
                    polyline1.Visibility = Visibility.Invisible Then
                            Continue For
                        End If

                        Dim isfirst As Boolean = True
                        Dim pt1 As XYZ = XYZ.Zero
                        Dim pt2 As XYZ = XYZ.Zero

                        For Each pt In polyline1.GetCoordinates
                            If isfirst = True Then
                                pt1 = pt
                                pt2 = pt
                                isfirst = False
                            Else
                                pt1 = pt2
                                pt2 = pt
                                ' A segment shorter than Precision2 is skipped, but pt2 has
                                ' already moved on. With points A, B and C, where B lies almost on
                                ' A, the output is the single segment B-C. The end point is not
                                ' joined back to the start.
                                If pt1.DistanceTo(pt2) < RevitLibIxreVik.Module1.Precision2 Then
                                    Continue For
                                End If
                                Dim aline As Line = RevitLibIxreVik.CreateDetailElement.CreateLine(pt1, pt2)
                                If aline IsNot Nothing Then

                                    coll3.Add(aline)
                                    LinUtilList.Add(aline)
                                End If
                            End If
                        Next

                    Else

                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Searches nested instances for ones matching BlockName, combining transforms through the
    ''' instances that do not match. Only GeometryInstance objects are looked at on this path. Each
    ''' match gets a new Collection added under its layer key, and its curves are gathered by
    ''' GetBlockGeometryInstanceData.
    ''' </summary>
    Private Shared Sub GetGeometryInstanceBlockData(ByRef reCol As Collection,
                                                    relayerDataDic As Dictionary(Of String, List(Of Collection)),
                                                   geometryInst As GeometryInstance,
                                                   pTransform As Autodesk.Revit.DB.Transform,
                                                   dwgid As Integer, BlockName As String, isSymbolName As Boolean)
        Dim bTransform As Autodesk.Revit.DB.Transform = pTransform
        For Each geoObj As GeometryObject In geometryInst.SymbolGeometry
            If TypeOf geoObj Is GeometryInstance Then
                Dim grSty As GraphicsStyle = TryCast(m_doc.GetElement(geoObj.GraphicsStyleId), GraphicsStyle)
                If (isSymbolName AndAlso TryCast(geoObj, GeometryInstance).Symbol.Name = BlockName) OrElse (Not isSymbolName AndAlso grSty IsNot Nothing AndAlso grSty.GraphicsStyleCategory.Name = BlockName) Then
                    ' The key uses the shared ImportElem, not dwgid, so ImportElem must be the
                    ' import being processed.
                    Dim blockLayerName As String = ImportElem.Id.IntegerValue.ToString & "-" & grSty.GraphicsStyleCategory.Name
                    Dim relayerData1 As New Collection
                    Dim relayerDataList As List(Of Collection)
                    If relayerDataDic.ContainsKey(blockLayerName) Then
                        relayerDataList = relayerDataDic(blockLayerName)
                    Else
                        relayerDataList = New List(Of Collection)
                        relayerDataDic.Add(blockLayerName, relayerDataList)
                    End If
                    relayerDataList.Add(relayerData1)

                    ' The combined parent transform is passed; GetBlockGeometryInstanceData then
                    ' multiplies in the matched instance's own transform.
                    GetBlockGeometryInstanceData(reCol, relayerData1, geoObj, bTransform, dwgid, BlockName, isSymbolName)
                Else
                    ' A non-matching instance adds its transform before the search continues into
                    ' its symbol geometry.
                    Dim newTransform As Autodesk.Revit.DB.Transform = bTransform.Multiply(CType(geoObj, GeometryInstance).Transform)
                    GetGeometryInstanceBlockData(reCol, relayerDataDic, geoObj, newTransform, dwgid, BlockName, isSymbolName)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Gathers the curves of one matched block into coll, in model coordinates. Nested instances
    ''' are followed only if they match BlockName themselves, and solid edges go to reCol instead of
    ''' coll. Unlike GetGeometryInstanceData, it applies no visibility filter, skips ellipses, and
    ''' records colours only in ColorDic.
    ''' </summary>
    Private Shared Sub GetBlockGeometryInstanceData(ByRef reCol As Collection,
                                                    ByRef coll As Collection,
                                                   geometryInst As GeometryInstance,
                                                   Transform As Autodesk.Revit.DB.Transform,
                                                   dwgid As Integer, BlockName As String, Optional isSymbolName As Boolean = False)
        Try

            Dim bTransform As Autodesk.Revit.DB.Transform = Nothing
            If Transform Is Nothing Then
                bTransform = geometryInst.Transform
            Else
                bTransform = Transform.Multiply(geometryInst.Transform)
            End If
            For Each geoObj As GeometryObject In geometryInst.SymbolGeometry
                If TypeOf geoObj Is Solid Then
                    ' The getFillData default is True, so invisible solid edges are kept on this
                    ' path.
                    GetSolidData(reCol, geoObj, bTransform, dwgid)
                ElseIf TypeOf geoObj Is GeometryInstance Then
                    Dim grSty As GraphicsStyle = TryCast(m_doc.GetElement(geoObj.GraphicsStyleId), GraphicsStyle)
                    If (isSymbolName AndAlso TryCast(geoObj, GeometryInstance).Symbol.Name <> BlockName) OrElse (Not isSymbolName AndAlso (grSty Is Nothing OrElse grSty.GraphicsStyleCategory.Name <> BlockName)) Then
                        Continue For
                    Else
                        GetBlockGeometryInstanceData(reCol, coll, geoObj, bTransform, dwgid, BlockName, isSymbolName)
                    End If
                End If

                If geoObj.GraphicsStyleId.IntegerValue = -1 Then

                Else
                    Dim grSty As GraphicsStyle = m_doc.GetElement(geoObj.GraphicsStyleId)
                    If grSty Is Nothing Then
                        Continue For
                    End If
                    Dim str As String = dwgid.ToString & "-" & grSty.GraphicsStyleCategory.Name

                    Dim LinUtilColor As Autodesk.Revit.DB.Color = grSty.GraphicsStyleCategory.LineColor
                    Dim linUtilList As List(Of Autodesk.Revit.DB.Color) = Nothing
                    If ColorDic.ContainsKey(str) = False Then
                        ColorDic.Add(str, LinUtilColor)
                    End If

                    If TypeOf geoObj Is Arc Then

                        Dim arcObj As Arc = geoObj
                        If arcObj.IsBound = False Then
                            ' Circles with a radius under 0.0001 ft are dropped. Those between
                            ' 0.0001 and 0.001 ft are kept whole rather than split. A radius of
                            ' exactly 0.0001 falls through to the two-half split below.
                            If arcObj.Radius < 0.0001 Then
                                Continue For
                            ElseIf arcObj.Radius > 0.0001 AndAlso
                        arcObj.Radius < 0.001 Then
                                Dim arcObj11 As Curve = arcObj.CreateTransformed(bTransform)
                                '  Transform 变换可能造成忽略
                                coll.Add(arcObj11)
                                Continue For
                            End If
                            If arcObj.Radius > 30000 Then ' 圆弧半径超过圆半径  小概率 不处理
                                Continue For
                            End If
                            Dim tmpArc1 As Arc = Arc.Create(arcObj.Center, arcObj.Radius, 0, Math.PI, XYZ.BasisX, XYZ.BasisY)
                            Dim tmpArc11 As Curve = tmpArc1.CreateTransformed(bTransform)
                            Dim tmpArc2 As Arc = Arc.Create(arcObj.Center, arcObj.Radius, Math.PI, Math.PI * 2, XYZ.BasisX, XYZ.BasisY)
                            Dim tmpArc21 As Curve = tmpArc2.CreateTransformed(bTransform)

                            coll.Add(tmpArc11)
                            coll.Add(tmpArc21)

                        Else
                            Dim arcObj11 As Curve = arcObj.CreateTransformed(bTransform)
                            coll.Add(arcObj11)

                        End If
                    ElseIf TypeOf geoObj Is Line Then
                        Dim line As Line = geoObj
                        Dim line1 As Curve = line.CreateTransformed(bTransform)

                        coll.Add(line1)

                    ElseIf TypeOf geoObj Is PolyLine Then
                        Dim polyline1 As PolyLine = TryCast(geoObj, PolyLine)
                        polyline1 = polyline1.GetTransformed(bTransform)


                        Dim isfirst As Boolean = True
                        Dim pt1 As XYZ = XYZ.Zero
                        Dim pt2 As XYZ = XYZ.Zero

                        ' Same pairwise segment build as in GetGeometryInstanceData: short pairs
                        ' are skipped, and the end point is not joined back to the start.
                        For Each pt In polyline1.GetCoordinates
                            If isfirst = True Then
                                pt1 = pt
                                pt2 = pt
                                isfirst = False
                            Else
                                pt1 = pt2
                                pt2 = pt
                                If pt1.DistanceTo(pt2) < RevitLibIxreVik.Module1.Precision2 Then
                                    Continue For
                                End If
                                Dim aline As Line = RevitLibIxreVik.CreateDetailElement.CreateLine(pt1, pt2)
                                If aline IsNot Nothing Then
                                    coll.Add(aline)
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Finds the disk path of the CAD file behind an import, or returns Nothing. It reads the
    ''' transmission data saved with the document and looks at each CAD link reference whose file
    ''' name equals the import's type name; if several match, the last one wins. The saved path is
    ''' used as is when the file exists. Otherwise each leading ".." segment removes one folder from
    ''' the document's folder, so "..\x.dwg" next to a model in folder root\proj gives root\x.dwg.
    ''' </summary>
    Public Shared Function GetImportCadPath(ByVal m_doc As Document, ByVal ImportElem As ImportInstance) As String
        Dim cadPath As String = Nothing
        Dim modelPath As ModelPath = ModelPathUtils.ConvertUserVisiblePathToModelPath(m_doc.PathName)
        Dim transData As TransmissionData = TransmissionData.ReadTransmissionData(modelPath)
        ' Documents saved without transmission data yield Nothing here, and the function then
        ' returns Nothing.
        If transData IsNot Nothing Then
            Dim externalIds As ICollection(Of ElementId) = transData.GetAllExternalFileReferenceIds()
            For Each refId As ElementId In externalIds
                Dim extRef As ExternalFileReference = transData.GetLastSavedReferenceData(refId)
                If extRef.ExternalFileReferenceType = ExternalFileReferenceType.CADLink Then
                    Dim refPath As String = ModelPathUtils.ConvertModelPathToUserVisiblePath(extRef.GetPath())
                    Dim index As Integer = refPath.LastIndexOf("\")
                    Dim fileName As String = refPath.Substring(index + 1)
                    ' The file-name part after the last backslash is compared with the name of the
                    ' import's type element.
                    If m_doc.GetElement(ImportElem.GetTypeId()).Name = fileName Then
                        Dim fileExists As Boolean = IO.File.Exists(refPath)
                        If fileExists Then
                            cadPath = refPath
                        Else
                            '相对路径，按项目文件所在目录还原
                            Dim docFolder As String = m_doc.PathName
                            index = docFolder.LastIndexOf("\")
                            docFolder = docFolder.Substring(0, index)
                            Do
                                index = refPath.IndexOf("\")
                                If index = -1 Then
                                    Exit Do
                                End If
                                Dim pathPart As String = refPath.Substring(0, index)
                                If pathPart = ".." Then
                                    refPath = refPath.Substring(index + 1)
                                    index = docFolder.LastIndexOf("\")
                                    docFolder = docFolder.Substring(0, index)
                                Else
                                    Exit Do
                                End If
                            Loop
                            cadPath = docFolder & "\" & refPath
                        End If
                    End If
                End If
            Next
        End If
        Return cadPath
    End Function

    ''' <summary>
    ''' Selection filter that admits any ImportInstance and every reference on it.
    ''' </summary>
    Public Class ImportCadSelectFilter
        Implements Autodesk.Revit.UI.Selection.ISelectionFilter

        Dim insertCount As Integer
        Sub New()
            insertCount = 0
        End Sub


        Public Function AllowElement(ByVal elem As Element) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowElement
            If TypeOf elem Is ImportInstance Then
                Return True
            End If

            Return False
        End Function

        Public Function AllowReference(ByVal reference As Reference, ByVal position As XYZ) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowReference
            Return True
        End Function

    End Class

    ''' <summary>
    ''' Selection filter for picking block geometry inside an import. AllowElement admits an import
    ''' that has nested block instances and records, for each instance, an outline and its curves.
    ''' AllowReference then accepts a point only if it lies inside one of those outlines and within
    ''' 0.1 ft of one of that outline's lines or arcs, with both flattened to Z = 0.
    ''' </summary>
    Public Class ImportCadBlockSelectFilter
        Implements Autodesk.Revit.UI.Selection.ISelectionFilter

        ''' <summary>
        ''' Id of the last import admitted. When Revit asks again about the same element, it is
        ''' admitted at once and the stored outlines are kept, so they change only when a different
        ''' import passes.
        ''' </summary>
        Dim elementid As Integer = -1
        Dim listOutline As New List(Of Outline)
        Dim listCurve As New List(Of List(Of Curve))

        Public Function AllowElement(ByVal elem As Element) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowElement ''允许对哪个图层进行选择
            Dim isfind As Boolean = False
            Dim geoElem As GeometryElement = elem.get_Geometry(New Options())
            If geoElem Is Nothing Then
                Return False
            End If
            If elementid = elem.Id.IntegerValue Then
                Return True
            End If

            Try
                For Each geoObj As GeometryObject In geoElem
                    Dim geoInst As GeometryInstance = TryCast(geoObj, GeometryInstance)
                    If geoInst Is Nothing Then
                        Continue For

                    End If
                    Dim Transform As Transform = geoInst.Transform
                    For Each geoObj1 As GeometryObject In geoInst.SymbolGeometry
                        If TypeOf geoObj1 Is GeometryInstance Then
                            Dim transform1 As Transform = geoInst.Transform
                            ' The lists are reset only before the first nested instance of this
                            ' element, so every block of the element adds to the same pair of
                            ' lists.
                            If isfind = False Then
                                listOutline = New List(Of Outline)
                                listCurve = New List(Of List(Of Autodesk.Revit.DB.Curve))
                            End If
                            GetGeometryInstanceData(geoObj1, transform1)
                            isfind = True
                        End If
                    Next
                Next
            Catch ex As Exception

            End Try
            ' An element is admitted only if at least one nested instance was found. Elements with
            ' only flat geometry are refused.
            If isfind = True Then
                elementid = elem.Id.IntegerValue
                Return True
            End If


            Return isfind

        End Function
        ''' <summary>
        ''' Adds one outline, and the matching list of curves, for this instance, then recurses into
        ''' nested instances. Each nested instance gets its own outline. An instance with no lines,
        ''' arcs or polylines adds nothing, so listOutline and listCurve stay the same length and
        ''' index-aligned.
        ''' </summary>
        Private Sub GetGeometryInstanceData(ByVal geometryInst As GeometryInstance, ByVal transform As Transform)
            Dim xMin As Double = Double.MaxValue
            Dim yMin As Double = Double.MaxValue
            Dim xMax As Double = Double.MinValue
            Dim yMax As Double = Double.MinValue
            Dim bFirst As Boolean = True
            Dim listcur As New List(Of Curve)

            Dim bTransform As Autodesk.Revit.DB.Transform = Nothing
            If transform Is Nothing Then
                bTransform = geometryInst.Transform
            Else
                bTransform = transform.Multiply(geometryInst.Transform)
            End If
            For Each geoObj As GeometryObject In geometryInst.SymbolGeometry
                If TypeOf geoObj Is GeometryInstance Then
                    GetGeometryInstanceData(geoObj, bTransform)
                    bFirst = True
                End If
                GetMbr(xMin, yMin, xMax, yMax, listcur, bTransform, geoObj)
            Next

            If listcur.Count > 0 Then
                Dim outline As New Outline(New XYZ(xMin, yMin, 0.0), New XYZ(xMax, yMax, 0.0))
                listOutline.Add(outline)
                listCurve.Add(listcur)
            End If
        End Sub

        ''' <summary>
        ''' Moves one curve object into model coordinates, adds the result to listcur, and widens
        ''' the running minimum and maximum. Only end points, or for polylines each vertex, feed the
        ''' extents. Other object types change nothing.
        ''' </summary>
        Private Shared Sub GetMbr(ByRef xMin As Double, ByRef yMin As Double, ByRef xMax As Double, ByRef yMax As Double, ByVal listcur As List(Of Curve), _
                  ByVal Transform_ As Transform, _
                          ByVal geometryObj_ As GeometryObject)
            If TypeOf geometryObj_ Is Arc Then
                Dim arcObj As Arc = geometryObj_
                If arcObj.IsBound = False Then
                    If arcObj.Radius < 0.001 Then
                        Return
                    End If
                    If arcObj.Radius > 30000 Then  '圆弧半径超过圆半径  小概率 不处理
                        Return
                    End If
                    ' A full circle is split into two half arcs, as in GetGeometryInstanceData,
                    ' with the same radius limits of 0.001 ft and 30000 ft.
                    Dim arc1 As Arc = Arc.Create(arcObj.Center, arcObj.Radius, 0, Math.PI, XYZ.BasisX, XYZ.BasisY)
                    Dim arc11 As Curve = arc1.CreateTransformed(Transform_)
                    listcur.Add(arc11)
                    Dim sPt As XYZ = Nothing
                    Dim ePt As XYZ = Nothing
                    sPt = arc11.GetEndPoint(0)
                    ePt = arc11.GetEndPoint(1)

                    If sPt.X > xMax Then xMax = sPt.X
                    If sPt.X < xMin Then xMin = sPt.X
                    If sPt.Y > yMax Then yMax = sPt.Y
                    If sPt.Y < yMin Then yMin = sPt.Y

                    If ePt.X > xMax Then xMax = ePt.X
                    If ePt.X < xMin Then xMin = ePt.X
                    If ePt.Y > yMax Then yMax = ePt.Y
                    If ePt.Y < yMin Then yMin = ePt.Y

                    Dim arc2 As Arc = Arc.Create(arcObj.Center, arcObj.Radius, Math.PI, Math.PI * 2, XYZ.BasisX, XYZ.BasisY)
                    Dim arc21 As Curve = arc2.CreateTransformed(Transform_)
                    listcur.Add(arc21)
                    sPt = arc21.GetEndPoint(0)
                    ePt = arc21.GetEndPoint(1)

                    If sPt.X > xMax Then xMax = sPt.X
                    If sPt.X < xMin Then xMin = sPt.X
                    If sPt.Y > yMax Then yMax = sPt.Y
                    If sPt.Y < yMin Then yMin = sPt.Y

                    If ePt.X > xMax Then xMax = ePt.X
                    If ePt.X < xMin Then xMin = ePt.X
                    If ePt.Y > yMax Then yMax = ePt.Y
                    If ePt.Y < yMin Then yMin = ePt.Y
                Else
                    Dim arcObj11 As Curve = arcObj.CreateTransformed(Transform_)
                    listcur.Add(arcObj11)
                    Dim sPt As XYZ = Nothing
                    Dim ePt As XYZ = Nothing
                    sPt = arcObj11.GetEndPoint(0)
                    ePt = arcObj11.GetEndPoint(1)

                    If sPt.X > xMax Then xMax = sPt.X
                    If sPt.X < xMin Then xMin = sPt.X
                    If sPt.Y > yMax Then yMax = sPt.Y
                    If sPt.Y < yMin Then yMin = sPt.Y

                    If ePt.X > xMax Then xMax = ePt.X
                    If ePt.X < xMin Then xMin = ePt.X
                    If ePt.Y > yMax Then yMax = ePt.Y
                    If ePt.Y < yMin Then yMin = ePt.Y
                End If
            ElseIf TypeOf geometryObj_ Is Line Then
                Dim line As Line = geometryObj_
                Dim line1 As Curve = line.CreateTransformed(Transform_)
                listcur.Add(line1)
                Dim sPt As XYZ = Nothing
                Dim ePt As XYZ = Nothing
                sPt = line1.GetEndPoint(0)
                ePt = line1.GetEndPoint(1)

                If sPt.X > xMax Then xMax = sPt.X
                If sPt.X < xMin Then xMin = sPt.X
                If sPt.Y > yMax Then yMax = sPt.Y
                If sPt.Y < yMin Then yMin = sPt.Y

                If ePt.X > xMax Then xMax = ePt.X
                If ePt.X < xMin Then xMin = ePt.X
                If ePt.Y > yMax Then yMax = ePt.Y
                If ePt.Y < yMin Then yMin = ePt.Y

            ElseIf TypeOf geometryObj_ Is PolyLine Then
                Dim polyline As PolyLine = TryCast(geometryObj_, PolyLine)
                polyline = polyline.GetTransformed(Transform_)
                Dim preXyz As XYZ = Nothing
                Dim curXyz As XYZ = Nothing

                Dim listPt As List(Of XYZ) = polyline.GetCoordinates
                ' An empty coordinate list adds nothing.
                If listPt IsNot Nothing AndAlso listPt.Count <= 0 Then
                    Exit Sub
                End If
                For i As Integer = 0 To listPt.Count - 1
                    curXyz = listPt(i)
                    ' The last vertex pairs with the first, so the polyline is closed here, unlike
                    ' in the extraction methods.
                    If (i = (listPt.Count - 1)) Then
                        preXyz = listPt(0)
                    Else
                        preXyz = listPt(i + 1)
                    End If
                    ' A segment whose X, Y and Z differences are all under 0.1 ft is skipped, and
                    ' only the current vertex updates the extents.
                    If ((Math.Abs((curXyz.X - preXyz.X)) < 0.1) AndAlso (Math.Abs((curXyz.Y - preXyz.Y)) < 0.1) AndAlso (Math.Abs((curXyz.Z - preXyz.Z)) < 0.1)) Then
                        Continue For
                    End If
                    listcur.Add(Line.CreateBound(curXyz, preXyz))

                    If curXyz.X > xMax Then xMax = curXyz.X
                    If curXyz.X < xMin Then xMin = curXyz.X
                    If curXyz.Y > yMax Then yMax = curXyz.Y
                    If curXyz.Y < yMin Then yMin = curXyz.Y
                Next
            End If
        End Sub

        ''' <summary>
        ''' Accepts only instance references. It scans the outlines in order; for each outline that
        ''' contains the pick position in X and Y, edges included, it tests the lines and arcs at
        ''' the same index with PtOnCurve_2D and returns True on the first hit. No outlines, no hit,
        ''' or any exception returns False.
        ''' </summary>
        Public Function AllowReference(ByVal reference As Reference, ByVal position As XYZ) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowReference


            If listOutline Is Nothing OrElse listOutline.Count = 0 Then
                Return False
            End If
            Try
                If (reference.ElementReferenceType = ElementReferenceType.REFERENCE_TYPE_INSTANCE) Then
                    For i As Integer = 0 To listOutline.Count - 1
                        Dim outline As Outline = listOutline(i)

                        If outline.MaximumPoint.X >= position.X AndAlso outline.MaximumPoint.Y >= position.Y AndAlso
                                    outline.MinimumPoint.X <= position.X AndAlso outline.MinimumPoint.Y <= position.Y Then

                        Else
                            Continue For
                        End If

                        Dim listcur As List(Of Curve) = listCurve(i)
                        For j As Integer = 0 To listcur.Count - 1
                            Dim cur As Curve = listcur(j)
                            If TypeOf cur Is Line Then
                                If PtOnCurve_2D(position, cur) Then
                                    Return True
                                Else

                                End If
                            ElseIf TypeOf cur Is Arc Then
                                If PtOnCurve_2D(position, cur) Then
                                    Return True
                                Else

                                End If
                            End If
                        Next
                    Next

                    Return False

                End If
            Catch ex As Exception

            End Try
            Return False
        End Function


        ''' <summary>
        ''' A point counts as on the curve when its distance is at most 0.1 ft. A missing curve, or
        ''' a Distance call that throws, gives False.
        ''' </summary>
        Public Shared Function PtOnCurve(pt As XYZ, ByVal curve As Curve) As Boolean
            If curve = Nothing Then
                Return False
            End If

            Try
                If curve.Distance(pt) > 0.1 Then
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' The point and the curve are both flattened onto the plane Z = 0 before the distance
        ''' test, so only plan position matters.
        ''' </summary>
        Public Shared Function PtOnCurve_2D(pt As XYZ, ByVal curve As Curve) As Boolean
            Dim plane As Plane = RevitLibIxreVik.RevitVersionClass.NewPlane(XYZ.BasisZ, New XYZ(0.0, 0.0, 0.0))
            Dim pt1 As XYZ = New XYZ(pt.X, pt.Y, 0.0)
            Dim cur As Curve = CurveToPlane(curve, plane)
            Return PtOnCurve(pt1, cur)
        End Function

        ''' <summary>
        ''' Projects a line or arc onto the plane through its two end points and its normalized
        ''' mid-parameter point, then rebuilds it: a line from the end points, an arc through all
        ''' three. Lines that shrink below 0.00263 ft, other curve types, and arcs whose creation
        ''' throws give Nothing.
        ''' </summary>
        Public Shared Function CurveToPlane(ByVal curve As Curve, ByVal plane As Plane) As Curve
            Dim stPt As XYZ = PtToPlane(curve.GetEndPoint(0), plane)
            Dim edPt As XYZ = PtToPlane(curve.GetEndPoint(1), plane)

            Dim midPt As XYZ = PtToPlane(curve.Evaluate(0.5, True), plane)
            Dim retCur As Curve = Nothing
            Try
                If TypeOf curve Is Line Then
                    If stPt.DistanceTo(edPt) < 0.00263 Then
                        Return Nothing
                    Else
                        retCur = Line.CreateBound(stPt, edPt)
                    End If
                ElseIf TypeOf curve Is Arc Then
                    retCur = Arc.Create(stPt, edPt, midPt)
                End If
            Catch ex As Exception

            End Try
            Return retCur
        End Function

        ''' <summary>
        ''' Moves a point onto the plane along the normal. The angle between the vector to the
        ''' origin and the normal sets the direction and gives the distance as cos(angle) times the
        ''' distance to the origin. For example, on the plane Z = 0, (3,4,5) is sqrt(50) from the
        ''' origin at a cosine of 5/sqrt(50), so it moves 5 along -Z to (3,4,0). Points already
        ''' within 0.000001 of the plane come back unchanged.
        ''' </summary>
        Public Shared Function PtToPlane(ByVal pt As XYZ, ByVal plane As Plane) As XYZ
            Dim planeOrigin As XYZ = plane.Origin
            Dim planeNormal As XYZ = plane.Normal
            Dim invPlaneNormal As XYZ = planeOrigin - pt
            Dim retv As XYZ = planeNormal
            Dim angle As Double = invPlaneNormal.AngleTo(planeNormal)

            If angle > Math.PI / 2 Then
                retv = -planeNormal
                angle = Math.PI - angle
            End If

            Dim dis As Double = pt.DistanceTo(planeOrigin)
            Dim pDis As Double = Math.Cos(angle) * dis
            If pDis < 0.000001 Then
                Return pt
            End If

            Return pt + retv * pDis

        End Function

    End Class

    ''' <summary>
    ''' Reads the text of the import's source file through CxFmCommon, one list per layer, and
    ''' appends a CADTextData for each item to the collection for "&lt;import id&gt;-&lt;layer&gt;",
    ''' creating that collection when needed. A missing path shows a message and saves the document.
    ''' The existence test that follows then fails and throws, so nothing is collected.
    ''' </summary>
    Private Shared Sub GetDwgData(ByRef reCol As Collection, ByVal ImportElem As ImportInstance)
        Dim path As String = GetImportCadPath(m_doc, ImportElem)
        If path Is Nothing OrElse path = "" Then
            MsgBox("链接CAD文件源文件可能丢失需要重新载入！" & path, , "提示：")
            m_doc.Save()
        End If
        If IO.File.Exists(path) = False Then
            MsgBox("'" & path & "'--路径不存在,需要重新载入！", , "提示：")
            Throw New Exception("链接CAD文件源文件在指定的路劲不存在, 需要重新载入！")
        End If


        Dim allTextDic As Dictionary(Of String, List(Of CxFmCommon.MBText)) = CxFmCommon.MxDbOperation.GetAllTextByPath(path)

        '创建一个Collection存放数据
        Dim coll As New Collection
        Dim pTransform As Autodesk.Revit.DB.Transform
        pTransform = ImportElem.GetTransform

        For Each layerName As String In allTextDic.Keys
            If reCol.Contains(ImportElem.Id.ToString & "-" & layerName) Then
                coll = reCol(ImportElem.Id.ToString & "-" & layerName)
            Else
                coll = New Collection
                reCol.Add(coll, ImportElem.Id.ToString & "-" & layerName)
            End If
            For Each pText As CxFmCommon.MBText In allTextDic(layerName)
                Dim txtData As CADTextData = NewTextData(pText)
                ' NewTextData has already turned millimetres into feet, so the import transform
                ' then places both anchor points in the model.
                txtData.Point = pTransform.OfPoint(txtData.Point)
                txtData.TopLeftPt = pTransform.OfPoint(txtData.TopLeftPt)
                coll.Add(txtData)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Same lookup and error handling as GetDwgData, but for hatches. m_Transform is set to this
    ''' import's transform first, because NewHatchData maps each boundary point with it.
    ''' </summary>
    Private Shared Sub GetDwgHatchData(ByRef reCol As Collection, ByVal ImportElem As ImportInstance)
        Dim path As String = GetImportCadPath(m_doc, ImportElem)
        If path Is Nothing OrElse path = "" Then
            MsgBox("链接CAD文件源文件可能丢失需要重新载入！" & path, , "提示：")
            m_doc.Save()
        End If
        If IO.File.Exists(path) = False Then
            MsgBox("'" & path & "'--路径不存在,需要重新载入！", , "提示：")
            Throw New Exception("链接CAD文件源文件在指定的路劲不存在, 需要重新载入！")
        End If
        Dim coll As New Collection
        m_Transform = ImportElem.GetTransform
        Dim allHatchDic As Dictionary(Of String, List(Of CxFmCommon.MBHatch)) = CxFmCommon.MxDbOperation.GetAllHATCHByPath(path)

        '创建一个Collection存放数据
        Dim coll1 As New Collection
        For Each layerName As String In allHatchDic.Keys
            If reCol.Contains(ImportElem.Id.ToString & "-" & layerName) Then
                coll = reCol(ImportElem.Id.ToString & "-" & layerName)
            Else
                coll = New Collection
                reCol.Add(coll, ImportElem.Id.ToString & "-" & layerName)
            End If
            Dim txtData As CADHatchData
            For Each pText In allHatchDic(layerName)
                txtData = NewHatchData(pText)

                coll.Add(txtData)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Reads text directly from the source file with CADImport, and records the layers of thick pen
    ''' lines in ZThickLayerCol. It covers top-level text, multiline text, attributes and proxies.
    ''' It also covers text inside block inserts, both where the insert carries its own entities and
    ''' where only the block definition holds them. m_boundingbox must belong to this import,
    ''' because its centre is compared with the drawing centre here.
    ''' </summary>
    Private Shared Sub GetDwgData(reCol As Collection, ByVal m_doc As Document, ByVal ImportElem As ImportInstance)

        '创建一个Collection存放数据
        Dim coll As New Collection
        Dim path As String = GetImportCadPath(m_doc, ImportElem)

        If path Is Nothing OrElse path = "" Then
            MsgBox("链接CAD文件源文件可能丢失需要重新载入！" & path, , "提示：")
            m_doc.Save()
        End If
        If IO.File.Exists(path) = False Then
            MsgBox("'" & path & "'--路径不存在,需要重新载入！", , "提示：")
            Throw New Exception("链接CAD文件源文件在指定的路劲不存在, 需要重新载入！")
        End If

        Dim cadImage As CADImport.CADImage = CADImport.CADImage.CreateImageByExtension(path)
        cadImage.LoadFromFile(path)

        If cadImage Is Nothing Then
            MsgBox("链接CAD文件源文件丢失需要重新载入！", , "提示：")
            Throw New Exception("链接CAD文件源文件丢失需要重新载入！")
        End If
        Dim cenPt As CADImport.DPoint = cadImage.CurrentLayout.Box.Center
        Dim cenPt1 As New CadLib.PointDouble(cenPt.X, cenPt.Y)
        ' Centre of the import's box in millimetres, matching the CAD units of cenPt1.
        Dim cenPt2 As New CadLib.PointDouble(((m_boundingbox.Max.X + m_boundingbox.Min.X) / 2) * 304.8, ((m_boundingbox.Max.Y + m_boundingbox.Min.Y) / 2) * 304.8)
        Dim ang As Double = GraphicsMathLib.ComponentMath.GetLineAngle(cenPt2, cenPt1)
        Dim len As Double = GraphicsMathLib.ComponentMath.CalcDistance(cenPt1, cenPt2)

        ZThickLayerCol.Clear()

        '遍历所有实体
        For Each ent As CADImport.CADEntity In cadImage.CurrentLayout.Entities
            If TypeOf ent Is CADImport.CADPenLine Then
                ' Pen lines thicker than 0.01 record their layer once, keyed by the layer name.
                If (DirectCast(ent, CADImport.CADPenLine).ZThick > 0.01) AndAlso Not ZThickLayerCol.Contains(ent.Layer.Name) Then
                    ZThickLayerCol.Add(ent.Layer.Name, ent.Layer.Name)
                End If
            End If
            '取实体的图层名
            Dim layer As CADImport.CADLayer = ent.Layer
            '没有比较，不管是否已忽略图层一样都生成
            If TypeOf ent Is CADImport.CADMText OrElse TypeOf ent Is CADImport.CADAttdef OrElse TypeOf ent Is CADImport.CADAttrib OrElse TypeOf ent Is CADImport.CADText OrElse TypeOf ent Is CADImport.CADProxy Then
                ' A collection for the layer key is created for any text-like entity, even a proxy
                ' that holds no text.
                Dim layername As String = ImportElem.Id.ToString & "-" & layer.Name
                Dim coll1 As Collection = Nothing
                If reCol.Contains(layername) Then
                    coll1 = reCol(layername)
                Else
                    coll1 = New Collection
                    reCol.Add(coll1, layername)
                End If

                Select Case ent.EntType
                    Case CADImport.EntityType.ctMText '如果是多重文本
                        coll1.Add(ImportText(ang, len, DirectCast(ent, CADImport.CADMText)))
                    Case CADImport.EntityType.ctAttdef, CADImport.EntityType.ctAttrib, CADImport.EntityType.ctText '如果是文本，判断是否是炸开的文本
                        coll1.Add(ImportText(ang, len, DirectCast(ent, CADImport.CADText)))
                    Case CADImport.EntityType.ctProxy '如果是炸开的文本
                        ' Only text, attribute and attribute-definition children of a proxy are
                        ' collected.
                        For Each pEntity As CADImport.CADEntity In ent.Entities
                            If pEntity.EntType = CADImport.EntityType.ctAttrib OrElse pEntity.EntType = CADImport.EntityType.ctAttdef OrElse pEntity.EntType = CADImport.EntityType.ctText Then
                                coll1.Add(ImportText(ang, len, DirectCast(pEntity, CADImport.CADText)))
                            End If
                        Next
                    Case Else
                End Select
            ElseIf TypeOf ent Is CADImport.CADInsert Then
                ' An exception inside one insert skips the rest of that insert only; the loop goes
                ' on with the next entity.
                Try
                    If DirectCast(ent, CADImport.CADInsert).Entities.Count > 0 Then
                        For i As Integer = 0 To DirectCast(ent, CADImport.CADInsert).Entities.Count - 1
                            Dim pEntity As CADImport.CADEntity = DirectCast(ent, CADImport.CADInsert).Entities(i)
                            layer = pEntity.Layer
                            Dim layername As String = ImportElem.Id.ToString & "-" & layer.Name
                            Dim coll1 As Collection = Nothing
                            If reCol.Contains(layername) Then
                                coll1 = reCol(layername)
                            Else
                                coll1 = New Collection
                                reCol.Add(coll1, layername)
                            End If

                            Select Case pEntity.EntType
                                Case CADImport.EntityType.ctMText
                                    coll1.Add(ImportText(ang, len, DirectCast(pEntity, CADImport.CADMText)))
                                Case CADImport.EntityType.ctAttdef, CADImport.EntityType.ctAttrib, CADImport.EntityType.ctText '如果是文本，判断是否是炸开的文本
                                    coll1.Add(ImportText(ang, len, DirectCast(pEntity, CADImport.CADText)))
                                Case CADImport.EntityType.ctProxy '如果是炸开的文本
                                    For Each pEntity1 As CADImport.CADEntity In pEntity.Entities
                                        If pEntity1.EntType = CADImport.EntityType.ctAttrib OrElse pEntity1.EntType = CADImport.EntityType.ctAttdef OrElse pEntity1.EntType = CADImport.EntityType.ctText Then
                                            coll1.Add(ImportText(ang, len, DirectCast(pEntity1, CADImport.CADText)))
                                        End If
                                    Next
                                Case Else
                            End Select
                        Next
                    Else
                        ' Inserts with neither their own entities nor a block definition are
                        ' skipped.
                        If DirectCast(ent, CADImport.CADInsert).Block Is Nothing Then
                            Continue For
                        End If

                        If DirectCast((DirectCast(ent, CADImport.CADInsert).Block), CADImport.CADGroup).Entities.Count > 0 Then

                            For i As Integer = 0 To DirectCast((DirectCast(ent, CADImport.CADInsert).Block), CADImport.CADGroup).Entities.Count - 1
                                Dim pEntity As CADImport.CADEntity = DirectCast((DirectCast(ent, CADImport.CADInsert).Block), CADImport.CADGroup).Entities(i)
                                '还是块
                                If TypeOf pEntity Is CADImport.CADInsert Then
                                    '块插入的实体个数大于0即需要更新插入实体（Revit插入实体后会分解到实体）
                                    If DirectCast(pEntity, CADImport.CADInsert).Entities.Count > 0 Then
                                        For j As Integer = 0 To DirectCast(pEntity, CADImport.CADInsert).Entities.Count - 1
                                            Dim pEntity1 As CADImport.CADEntity = DirectCast(pEntity, CADImport.CADInsert).Entities(j)
                                            layer = pEntity1.Layer

                                            Dim layername As String = ImportElem.Id.ToString & "-" & layer.Name
                                            Dim coll1 As Collection = Nothing
                                            If reCol.Contains(layername) Then
                                                coll1 = reCol(layername)
                                            Else
                                                coll1 = New Collection
                                                reCol.Add(coll1, layername)
                                            End If

                                            Dim ippp As CADTextData = Nothing
                                            Select Case pEntity1.EntType
                                                Case CADImport.EntityType.ctMText
                                                    ' Multiline text in a nested insert gets only the
                                                    ' TransYCPt conversion, while plain text below gets
                                                    ' the outer insert's angle, point and scale through
                                                    ' TransInsert. The base points passed are zero.
                                                    ImportText(ang, len, DirectCast(pEntity1, CADImport.CADMText), ippp)
                                                    TransYCPt(ippp)
                                                    coll1.Add(ippp)
                                                Case CADImport.EntityType.ctAttdef, CADImport.EntityType.ctAttrib, CADImport.EntityType.ctText '如果是文本，判断是否是炸开的文本
                                                    ImportText(ang, len, DirectCast(pEntity1, CADImport.CADText), ippp)
                                                    TransInsert(ippp, DirectCast(ent, CADImport.CADInsert).Angle, DirectCast(ent, CADImport.CADInsert).Point, DirectCast(ent, CADImport.CADInsert).Scale, New CADImport.DPoint(0, 0, 0), New CADImport.DPoint(0, 0, 0))
                                                    coll1.Add(ippp)
                                                Case CADImport.EntityType.ctProxy '如果是炸开的文本
                                                    For Each pEntity2 As CADImport.CADEntity In pEntity1.Entities
                                                        If pEntity2.EntType = CADImport.EntityType.ctAttrib OrElse pEntity2.EntType = CADImport.EntityType.ctAttdef OrElse pEntity2.EntType = CADImport.EntityType.ctText Then
                                                            coll1.Add(ImportText(ang, len, DirectCast(pEntity2, CADImport.CADText)))
                                                        End If
                                                    Next
                                                Case Else
                                            End Select
                                        Next
                                    Else
                                        '炸开过的块
                                    End If
                                    ' Nested inserts are fully handled above, so their own layer
                                    ' is not processed below.
                                    Continue For
                                End If

                                Dim layer1 As CADImport.CADLayer = pEntity.Layer
                                '相同图层，会重复采集，以前版本的会采取重复的！需要将已经采集的文字再从当前层中移除！====no
                                Dim layername1 As String = ImportElem.Id.ToString & "-" & layer1.Name
                                Dim coll12 As Collection = Nothing
                                If reCol.Contains(layername1) Then
                                    coll12 = reCol(layername1)
                                Else
                                    coll12 = New Collection
                                    reCol.Add(coll12, layername1)
                                End If

                                Select Case pEntity.EntType
                                    Case CADImport.EntityType.ctMText
                                        coll12.Add(ImportText(ang, len, DirectCast(pEntity, CADImport.CADMText)))
                                    Case CADImport.EntityType.ctAttdef, CADImport.EntityType.ctAttrib, CADImport.EntityType.ctText '如果是文本，判断是否是炸开的文本
                                        coll12.Add(ImportText(ang, len, DirectCast(pEntity, CADImport.CADText)))
                                    Case CADImport.EntityType.ctProxy '如果是炸开的文本
                                        For Each pEntity1 As CADImport.CADEntity In pEntity.Entities
                                            If pEntity1.EntType = CADImport.EntityType.ctAttrib OrElse pEntity1.EntType = CADImport.EntityType.ctAttdef OrElse pEntity1.EntType = CADImport.EntityType.ctText Then
                                                coll12.Add(ImportText(ang, len, DirectCast(pEntity1, CADImport.CADText)))
                                            End If
                                        Next
                                    Case Else
                                End Select

                            Next
                        End If

                    End If
                Catch ex As Exception
                End Try
            Else

            End If
        Next

    End Sub

    ''' <summary>
    ''' Scales pt1 about pt by the X and Y factors, then rotates it about pt through RotatePoint.
    ''' For example, pt1 (2,0) about (0,0) with X scale 3 becomes (6,0) before the rotation.
    ''' </summary>
    Private Shared Sub RoatScalPt(ByRef pt1 As CadLib.PointDouble, angle As Double, xScaline As Double, yScaline As Double, pt As CadLib.PointDouble)
        pt1.X = (pt1.X - pt.X) * xScaline + pt.X
        pt1.Y = (pt1.Y - pt.Y) * yScaline + pt.Y

        GraphicsMathLib.ComponentMath.RotatePoint(pt1, angle, pt)

    End Sub

    ''' <summary>
    ''' Places text from a block definition into drawing space. Both the insertion point and the
    ''' top-left point are scaled and rotated about blockPt, shifted by insertPt - blockPt, scaled
    ''' by scalePt once more, and passed through PointDoubleToXYZ, keeping their Z. With angle 0,
    ''' scale 1, blockPt (0,0) and insert (100,50), the point (10,5) becomes (110,55) before that
    ''' conversion. The insert angle is added to the text angle.
    ''' </summary>
    Private Shared Sub TransInsert(ByRef txtdata As CADTextData, _
                                       Angle As Double, _
                                   insertPt As CADImport.DPoint, _
                                   scalePt As CADImport.DPoint,
                                   blockPt As CADImport.DPoint,
                                   blcokscalePt As CADImport.DPoint)
        If (txtdata Is Nothing) Then
            Return
        End If
        Dim pt1 As New CadLib.PointDouble(txtdata.Point.X, txtdata.Point.Y)

        RoatScalPt(pt1, Angle, scalePt.X, scalePt.Y, New CadLib.PointDouble(blockPt.X, blockPt.Y))

        pt1.X = (pt1.X - blockPt.X + insertPt.X) * scalePt.X
        pt1.Y = (pt1.Y - blockPt.Y + insertPt.Y) * scalePt.Y

        pt1 = GraphicsMathLib.ComponentMath.PointDoubleToXYZ(pt1)

        txtdata.Point = New XYZ(pt1.X, pt1.Y, txtdata.Point.Z)

        Dim pt2 As New CadLib.PointDouble(txtdata.TopLeftPt.X, txtdata.TopLeftPt.Y)

        RoatScalPt(pt2, Angle, scalePt.X, scalePt.Y, New CadLib.PointDouble(blockPt.X, blockPt.Y))

        pt2.X = (pt2.X - blockPt.X + insertPt.X) * scalePt.X
        pt2.Y = (pt2.Y - blockPt.Y + insertPt.Y) * scalePt.Y

        pt2 = GraphicsMathLib.ComponentMath.PointDoubleToXYZ(pt2)
        txtdata.TopLeftPt = New XYZ(pt2.X, pt2.Y, txtdata.TopLeftPt.Z)

        txtdata.Angle += Angle

    End Sub

    ''' <summary>
    ''' Passes the text's insertion and top-left points through PointDoubleToXYZ, keeping their Z
    ''' values, with no insert transform.
    ''' </summary>
    Private Shared Sub TransYCPt(ByRef txtdata As CADTextData)
        If (txtdata Is Nothing) Then
            Return
        End If

        Dim pt1 As New CadLib.PointDouble(txtdata.Point.X, txtdata.Point.Y)
        pt1 = GraphicsMathLib.ComponentMath.PointDoubleToXYZ(pt1)
        txtdata.Point = New XYZ(pt1.X, pt1.Y, txtdata.Point.Z)

        Dim pt2 As New CadLib.PointDouble(txtdata.TopLeftPt.X, txtdata.TopLeftPt.Y)
        pt2 = GraphicsMathLib.ComponentMath.PointDoubleToXYZ(pt2)
        txtdata.TopLeftPt = New XYZ(pt2.X, pt2.Y, txtdata.TopLeftPt.Z)

    End Sub

    ''' <summary>
    ''' Returns only the first non-empty paragraph of an MText string. "\P" splits paragraphs.
    ''' Example: "{\fArial;AB}\PCD" gives "AB", because the font code and
    ''' braces are removed and "CD" is dropped. A stacked "\S1/2;" becomes "(1/2)".
    ''' </summary>
    Private Shared Function GetMTextContents(str As String) As String
        Dim pArr() As String = str.Split(New String() {"\P"}, StringSplitOptions.None)
        Dim i As Integer
        For i = 0 To pArr.Length - 1
            ' Besides font codes, this strips unescaped braces, the \O, \L, \P and \~ codes, and
            ' the \C, \H, \T, \Q, \W and \A codes up to their semicolon. The second pattern also
            ' accepts # and ^ as stack separators, and the last one unescapes \{ and \}.
            pArr(i) = System.Text.RegularExpressions.Regex.Replace(pArr(i), "(?<!\\)[{}]|\\[OLP\~]|\\[CFHTQWA][^;]*;", "",
                Text.RegularExpressions.RegexOptions.IgnoreCase)
            pArr(i) = System.Text.RegularExpressions.Regex.Replace(pArr(i), "\\S(.*?)[/#\^](.*?)(;|$)", "($1/$2)",
                Text.RegularExpressions.RegexOptions.IgnoreCase)
            pArr(i) = System.Text.RegularExpressions.Regex.Replace(pArr(i), "\\([{}])", "$1")
        Next
        For i = 0 To pArr.Length - 1
            If pArr(i).Length > 0 Then
                Return pArr(i)
            End If
        Next
        ' Reached only when every cleaned paragraph is empty.
        Return String.Join(vbNewLine, pArr)
    End Function

    ''' <summary>
    ''' Turns multiline text into CADTextData. The insertion point's X and Y go from millimetres to
    ''' feet, its raw Z is kept, and m_Transform places it. Width is set equal to the text height
    ''' rather than measured. The top-left point is converted to feet but not transformed. The
    ''' result also goes into m_layerData, and its CADText keeps the raw, uncleaned string.
    ''' </summary>
    Private Shared Function ImportText(Ang As Double, Len As Double, ByVal sender As CADImport.CADMText) As CADTextData
        Dim insertPt As New XYZ(sender.Point.X / 304.8, sender.Point.Y / 304.8, sender.Point.Z)
        insertPt = m_Transform.OfPoint(insertPt) ' //记录插入点
        Dim textContent As String = sender.Text   ' //记录文本
        textContent = GetMTextContents(textContent)
        Dim angle As Double = sender.Angle      ' //旋转角度
        Dim topleftPt As New XYZ(sender.Box.TopLeft.X / 304.8, sender.Box.TopLeft.Y / 304.8, m_Offset.Z)   ' 记录旋转点
        Dim textwidth As Double = 0 ' //记录文本的宽度
        Dim textheight As Double = 0 '//记录文本的高度
        textwidth = sender.Height / 304.8    ' // 在没有下换行符的情况下取得的是文本的最大宽度， CAD是按照Box的宽度的，有待商榷
        textheight = sender.Height / 304.8    ' //取得文本的高度
        Dim textData As New CADTextData With {.Text = textContent, .Point = insertPt, .Angle = angle, .TopLeftPt = topleftPt, .Width = textwidth, .Height = textheight}
        textData.CADText = New CADImport.CADText With {.Text = sender.Text}
        m_layerData.Add(textData)
        Return textData
    End Function
    ''' <summary>
    ''' Same as the multiline overload above, except the top-left point stays in raw CAD units, the
    ''' result is not added to m_layerData, and it is also returned through txtdata.
    ''' </summary>
    Private Shared Function ImportText(Ang As Double, Len As Double, ByVal sender As CADImport.CADMText, ByRef txtdata As CADTextData) As CADTextData
        Dim insertPt As New XYZ(sender.Point.X / 304.8, sender.Point.Y / 304.8, sender.Point.Z)
        insertPt = m_Transform.OfPoint(insertPt) ' //记录插入点
        Dim textContent As String = sender.Text   ' //记录文本
        textContent = GetMTextContents(textContent)
        Dim angle As Double = sender.Angle      ' //旋转角度
        Dim topleftPt As New XYZ(sender.Box.TopLeft.X, sender.Box.TopLeft.Y, m_Offset.Z)   ' 记录旋转点
        Dim textwidth As Double = 0 ' //记录文本的宽度
        Dim textheight As Double = 0 '//记录文本的高度
        textwidth = sender.Height / 304.8    ' // 在没有下换行符的情况下取得的是文本的最大宽度， CAD是按照Box的宽度的，有待商榷
        textheight = sender.Height / 304.8    ' //取得文本的高度
        Dim textData As New CADTextData With {.Text = textContent, .Point = insertPt, .Angle = angle, .TopLeftPt = topleftPt, .Width = textwidth, .Height = textheight}
        textData.CADText = New CADImport.CADText With {.Text = sender.Text}
        txtdata = textData
        Return textData
    End Function

    ''' <summary>
    ''' Single-line text overload used for nested inserts. Unicode content is preferred when
    ''' present. Width is estimated as height times XScale times character count: 300 mm, 0.8 and
    ''' "AB12" give 960 mm, about 3.15 ft. The top-left point stays in raw CAD units, and the source
    ''' entity itself is stored as CADText.
    ''' </summary>
    Private Shared Function ImportText(Ang As Double, Len As Double, sender As CADImport.CADText, ByRef txtdata As CADTextData) As CADTextData
        Dim insertPt As New XYZ(sender.Point.X / 304.8, sender.Point.Y / 304.8, sender.Point.Z)
        insertPt = m_Transform.OfPoint(insertPt) ' //记录插入点
        Dim textContent As String = sender.Text   ' //记录文本
        If sender.IsUnicodeText Then
            textContent = sender.UnicodeText
        End If
        Dim angle As Double = sender.Rotation      ' //旋转角度
        Dim topleftPt As New XYZ(sender.Box.TopLeft.X, sender.Box.TopLeft.Y, m_Offset.Z)   ' 记录旋转点
        Dim textwidth As Double = 0 ' //记录文本的宽度
        Dim textheight As Double = 0 '//记录文本的高度
        Dim textheight1 As Double = 0 '//记录文本的高度
        textwidth = sender.Height * sender.XScale * textContent.Length / 304.8    ' // 在没有下换行符的情况下取得的是文本的最大宽度， CAD是按照Box的宽度的，有待商榷
        textheight = sender.Height / 304.8    ' //取得文本的高度
        Dim textData As New CADTextData With {.Text = textContent, .Point = insertPt, .Angle = angle, .TopLeftPt = topleftPt, .Width = textwidth, .Height = textheight}
        textData.CADText = sender
        txtdata = textData
        Return textData
    End Function

    ''' <summary>
    ''' Single-line text overload that measures width from the text box when it is at least 1 unit
    ''' wide. A very long ray from the insertion point along the rotation is cut against the box
    ''' rectangle, and the length of the first overlap piece becomes the width. Narrow boxes, or no
    ''' overlap, fall back to the height times XScale times length estimate. No top-left point is
    ''' set, and the result goes into m_layerData.
    ''' </summary>
    Private Shared Function ImportText(Ang As Double, Len As Double, sender As CADImport.CADText) As CADTextData
        Dim insertPt As New XYZ(sender.Point.X / 304.8, sender.Point.Y / 304.8, sender.Point.Z)
        insertPt = m_Transform.OfPoint(insertPt) ' //记录插入点

        Dim textContent As String = sender.Text   ' //记录文本
        If sender.IsUnicodeText Then
            textContent = sender.UnicodeText
        End If
        Dim angle As Double = sender.Rotation      ' //旋转角度

        Dim textwidth As Double = 0 ' //记录文本的宽度
        Dim textheight As Double = 0 '//记录文本的高度
        Dim textheight1 As Double = 0 '//记录文本的高度
        If sender.Box.Width < 1 Then
            textwidth = sender.Height * sender.XScale * textContent.Length   ' // 在没有下换行符的情况下取得的是文本的最大宽度， CAD是按照Box的宽度的，有待商榷
        Else
            Dim pt(4) As CadLib.PointDouble
            Dim cenPt As New CadLib.PointDouble(sender.Box.Center.X, sender.Box.Center.Y)
            Dim twidth As Double = sender.Box.Width
            Dim theight As Double = sender.Box.Height
            pt(0) = New CadLib.PointDouble(cenPt.X - twidth / 2, cenPt.Y - theight / 2)
            pt(1) = New CadLib.PointDouble(pt(0).X + twidth, pt(0).Y)
            pt(2) = New CadLib.PointDouble(pt(1).X, pt(1).Y + theight)
            pt(3) = New CadLib.PointDouble(pt(2).X - twidth, pt(2).Y)
            ' The fifth point repeats the first to close the rectangle.
            pt(4) = pt(0)
            Dim gbc As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pt)

            Dim pt1, pt2 As New CadLib.PointDouble
            pt1 = New CadLib.PointDouble(sender.Point.X, sender.Point.Y)
            pt2 = GraphicsMathLib.ComponentMath.GetExtendPt(pt1, sender.Rotation, 1000000000)
            Dim gbc1 As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pt1, pt2)
            Dim ppts1() As CadLib.GraphicsBlock = Nothing
            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(Nothing, gbc1, gbc, ppts1)
            If ppts1 Is Nothing OrElse (ppts1.Length = 0) Then
                textwidth = sender.Height * sender.XScale * textContent.Length   ' // 在没有下换行符的情况下取得的是文本的最大宽度， CAD是按照Box的宽度的，有待商榷
            Else
                textwidth = ppts1(0).CalcLen()
            End If
        End If


        ' Both branches produce millimetres, so the width is converted to feet only here.
        textwidth /= 304.8

        textheight = sender.Height / 304.8    ' //取得文本的高度

        Dim textData As New CADTextData With {.Text = textContent, .Point = insertPt, .Angle = angle, .Width = textwidth, .Height = textheight}

        m_layerData.Add(textData)

        Return textData
    End Function
    Private Shared Function ImportLine(cenPt As CADImport.DPoint, cenpt1 As BoundingBoxXYZ, ByVal sender As CADImport.CADLine) As CADTextData
        Return New CADTextData
    End Function

    ''' <summary>
    ''' Must run at the start of each command: it stores the command data and document and clears
    ''' the per-command layer state. ZThickLayerCol, AllBlockLayerCol, ColorDic, LineColorDic,
    ''' m_Transform and m_boundingbox are not reset, so their contents carry over to the next
    ''' command.
    ''' </summary>
    Public Shared Sub InitData(commandData As ExternalCommandData)
        m_commandData = commandData
        m_doc = commandData.Application.ActiveUIDocument.Document
        If m_layerData IsNot Nothing Then
            m_layerData.Clear()
        End If
        m_Offset = XYZ.Zero
        m_selectLayerName = ""
        m_AllLayerName.Clear()
        ZFCol.Clear()
        ZLCol.Clear()
        GJCol.Clear()
        AllLayerCol.Clear()
        CADGroupCol.Clear()
    End Sub

    ''' <summary>
    ''' Dimensions the two grids along the given curve in the active view. A failure shows a
    ''' message, and nothing is created when the curve is not a Line.
    ''' </summary>
    Public Shared Sub CreateGridDimension(ByVal m_doc As Document, ByVal curve As Curve, grid1 As Grid, grid2 As Grid)


        Dim refArr = New ReferenceArray()
        Dim dimension As Dimension

        Dim selector As AnalyticalModelSelector = New AnalyticalModelSelector(grid1.Curve)
        selector.CurveSelector = AnalyticalCurveSelector.StartPoint
        Dim ref1 As New Reference(grid1)

        refArr.Append(ref1)

        Dim selector1 As AnalyticalModelSelector = New AnalyticalModelSelector(grid2.Curve)
        selector1.CurveSelector = AnalyticalCurveSelector.EndPoint
        Dim ref11 As New Reference(grid2)
        refArr.Append(ref11)

        If (TypeOf curve Is Line) Then
            Try
                dimension = m_doc.Create.NewDimension(m_doc.ActiveView, curve, refArr)
            Catch ex As Exception
                MsgBox("尺寸标注绘制失败！", , "提示：")
            End Try
        ElseIf (TypeOf curve Is Arc) Then

        End If
        refArr.Clear()

    End Sub

    ''' <summary>
    ''' A cancelled pick raises an exception that reaches the caller.
    ''' </summary>
    Public Shared Function PickPoint() As XYZ
        Return m_commandData.Application.ActiveUIDocument.Selection.PickPoint
    End Function

    ''' <summary>
    ''' Asks for a crossing box and normalizes it so Min holds the smaller X and Y, with Z set to 0.
    ''' For example, dragging from (5,2) to (1,8) gives Min (1,2,0) and Max (5,8,0).
    ''' </summary>
    Public Shared Function PickBox(Optional statusPrompt As String = "") As PickedBox
        Dim box1 As PickedBox = Nothing

        If String.IsNullOrEmpty(statusPrompt) Then
            box1 = m_commandData.Application.ActiveUIDocument.Selection.PickBox(PickBoxStyle.Crossing)
        Else
            box1 = m_commandData.Application.ActiveUIDocument.Selection.PickBox(PickBoxStyle.Crossing, statusPrompt)
        End If
        Dim minX As Double = 0.0
        Dim minY As Double = 0.0
        Dim maxX As Double = 0.0
        Dim maxY As Double = 0.0
        If (box1.Min.X < box1.Max.X) Then
            minX = box1.Min.X
            maxX = box1.Max.X
        Else
            minX = box1.Max.X
            maxX = box1.Min.X
        End If
        If (box1.Min.Y < box1.Max.Y) Then
            minY = box1.Min.Y
            maxY = box1.Max.Y
        Else
            minY = box1.Max.Y
            maxY = box1.Min.Y
        End If

        box1.Min = New XYZ(minX, minY, 0.0)
        box1.Max = New XYZ(maxX, maxY, 0.0)

        Return box1
    End Function


    ''' <summary>
    ''' Imports a DWG with shared placement into the plan view of the given level, visible in all
    ''' views and with only visible layers. If several plan views share the level, the last one
    ''' found is used. It returns False when no plan view has that level, and otherwise the result
    ''' of Document.Import.
    ''' </summary>
    Public Shared Function ImportDWG(ByVal m_doc As Document, ByVal path As String, ByVal level As Level, _
    Optional ByVal color As ImportColorMode = ImportColorMode.Inverted, _
    Optional ByVal [uint] As ImportUnit = ImportUnit.Millimeter) As Boolean

        Dim option_ As New DWGImportOptions
        option_.ColorMode = color
        option_.CustomScale = 0
        option_.OrientToView = True
        option_.Placement = ImportPlacement.[Shared]
        option_.ThisViewOnly = False
        option_.Unit = [uint]
        option_.VisibleLayersOnly = True

        Dim viewPlan As ViewPlan = Nothing

        Dim viewPlans As List(Of ViewPlan) = RevitLibIxreVik.RevitFloorClass.GetFloorViewPs(m_doc)
        For Each vp As ViewPlan In viewPlans
            If vp.GenLevel.Id = level.Id Then
                viewPlan = vp
            End If
        Next
        If viewPlan Is Nothing Then
            Return False
        End If

        Dim importID As ElementId = Nothing
        Return m_doc.Import(path, option_, viewPlan, importID)

    End Function

    ''' <summary>
    ''' Builds CADTextData from a CxFmCommon text item. From PointX and PointY in millimetres, it
    ''' moves half the height along angle+270 and then half the width along angle+180 to get Point.
    ''' TopLeftPt is that point moved the full height along angle+90. Angles are in degrees, wrapped
    ''' below 360: an angle of 100 gives directions 10 and 280. Width and height are kept in
    ''' millimetres for these offsets and turned into feet only at the end.
    ''' </summary>
    Private Shared Function NewTextData(ByVal pText As CxFmCommon.MBText) As CADTextData
        Dim ctxt As New CADTextData
        ctxt.Width = pText.Width
        ctxt.Height = pText.Height
        ctxt.Angle = pText.Angle
        ctxt.Text = pText.Text
        Dim pt As New CadLib.PointDouble
        pt.X = pText.PointX
        pt.Y = pText.PointY
        Dim tangle As Double = ctxt.Angle + 270
        If tangle >= 360 Then
            tangle -= 360
        End If
        Dim pt1 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(pt, tangle, ctxt.Height / 2)

        tangle = ctxt.Angle + 180
        If tangle >= 360 Then
            tangle -= 360
        End If
        Dim pt2 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(pt1, tangle, ctxt.Width / 2)

        ctxt.Point = New XYZ(pt2.X / 304.8, pt2.Y / 304.8, 0.0)

        Dim pt3 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(pt2, ctxt.Angle + 90, ctxt.Height)

        ctxt.TopLeftPt = New XYZ(pt3.X / 304.8, pt3.Y / 304.8, 0.0)

        ctxt.Width = pText.Width / 304.8
        ctxt.Height = pText.Height / 304.8

        Return ctxt
    End Function

    ''' <summary>
    ''' Turns each hatch boundary curve into a straight segment from its start point to its end
    ''' point. Each point is converted to feet, placed with m_Transform, and turned back into
    ''' millimetres. The segments are joined into one GraphicsBlock stored in CADGra; a hatch
    ''' without curves leaves CADGra unset.
    ''' </summary>
    Private Shared Function NewHatchData(ByVal pText As CxFmCommon.MBHatch) As CADHatchData
        Dim ctxt As New CADHatchData
        ctxt.HatchStyle = pText.HatchStyle
        ctxt.Layer = pText.Layer
        ctxt.PatternName = pText.PatternName
        Dim GBAry() As CadLib.GraphicsBlock = Nothing
        If pText.Curves IsNot Nothing Then
            For iloop As Integer = 0 To pText.Curves.Count - 1
                Dim spt As MxDrawXLib.MxDrawPoint = pText.Curves(iloop).GetStartPoint
                Dim sptM As XYZ = m_Transform.OfPoint(New XYZ(spt.x / 304.8, spt.y / 304.8, 0))
                Dim ept As MxDrawXLib.MxDrawPoint = pText.Curves(iloop).GetEndPoint
                Dim eptM As XYZ = m_Transform.OfPoint(New XYZ(ept.x / 304.8, ept.y / 304.8, 0))
                Dim ptS, ptE As New CadLib.PointDouble
                ptS = New CadLib.PointDouble(GraphicsMathLib.Unit.CovertToMilliMeters(sptM.X), GraphicsMathLib.Unit.CovertToMilliMeters(sptM.Y))
                ptE = New CadLib.PointDouble(GraphicsMathLib.Unit.CovertToMilliMeters(eptM.X), GraphicsMathLib.Unit.CovertToMilliMeters(eptM.Y))
                If GBAry Is Nothing Then
                    ReDim GBAry(0)
                Else
                    ' The array grows by one slot per curve, and the new segment fills the last
                    ' slot.
                    ReDim Preserve GBAry(GBAry.Length)
                End If
                GBAry(GBAry.Length - 1) = GraphicsMathLib.LayerObjectClass.ConstructGraphy(ptS, ptE)
            Next
            Dim gb As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(GBAry)
            ctxt.CADGra = gb
        End If

        Return ctxt

    End Function

End Class
