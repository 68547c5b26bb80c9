' Reads layer data from a CAD import in Revit and controls which of its layers show in the active
' view. InitData must run first: it sets the shared document and clears the shared collections.
' Tiqu lets the user pick a point on an import and hands the instance to TiquAll. TiquAll caches
' the import's transform and bounding box, then calls GetDwgLayerData, which walks the Revit
' geometry into curves grouped by layer and reads text from the source DWG through CADImport. The
' picked layer name goes into a caller's collection that SetSelectedLayerVisible later uses. Grid
' dimensioning, point and box picking, and DWG import helpers share the same static state.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class RevitDwgClass
    ''' <summary>
    ''' Set by InitData; PickPoint and PickBox reach the active UI document through it.
    ''' </summary>
    Private Shared m_commandData As ExternalCommandData
    ''' <summary>
    ''' Document used for every element lookup and active-view change here; InitData assigns it from
    ''' the command data.
    ''' </summary>
    Public Shared doc As Document
    Public Shared m_uiapp As UIApplication
    ''' <summary>
    ''' Transform of the import last handled by TiquAll; ImportText maps DWG text points through it,
    ''' so it must be set before any text is read.
    ''' </summary>
    Public Shared m_Transform As Transform = Nothing
    ''' <summary>
    ''' Replaced with a new Collection on each GetDwgLayerData call; the two ImportText overloads
    ''' without a ByRef argument append their results here.
    ''' </summary>
    Private Shared m_layerData As Collection
    ''' <summary>
    ''' Box of the last import in its owner view; GetDwgData compares its XY centre, scaled by
    ''' 304.8, with the DWG layout centre.
    ''' </summary>
    Public Shared m_boundingbox As BoundingBoxXYZ = Nothing
    ''' <summary>
    ''' Import origin in X and Y, with Z replaced by the level elevation when a level is found;
    ''' ImportText uses its Z for text top-left points.
    ''' </summary>
    Public Shared m_Offset As XYZ = XYZ.Zero
    ''' <summary>
    ''' Angle between the import's X basis and global X; XYZ.AngleTo gives a value from 0 to π, so
    ''' it carries no direction sign.
    ''' </summary>
    Public Shared m_Angle As Double = 0
    ''' <summary>
    ''' Name of the layer (graphics style category) under the geometry last picked in Tiqu.
    ''' </summary>
    Public Shared m_selectLayerName As String
    ''' <summary>
    ''' Every subcategory name of each import passed to TiquAll is appended, so repeated calls on
    ''' the same import add the names again.
    ''' </summary>
    Public Shared m_AllLayerName As New List(Of String)
    ''' <summary>
    ''' ZFCol, ZLCol and GJCol hold layer names keyed by the name itself; SetSelectedLayerVisible
    ''' maps LayerTarget 1, 2 and 3 to them in that order.
    ''' </summary>
    Public Shared ZFCol As New Collection
    Public Shared ZLCol As New Collection
    Public Shared GJCol As New Collection
    ''' <summary>
    ''' Per-layer data from GetDwgLayerData (curves and TextData), keyed by layer name; Tiqu clears
    ''' it before each rebuild.
    ''' </summary>
    Public Shared AllLayerCol As New Collection
    ''' <summary>
    ''' Import instances keyed by their Name; a VB Collection is 1-based, which is why the loops
    ''' below run from 1 to Count.
    ''' </summary>
    Public Shared CADGroupCol As New Collection
    ''' <summary>
    ''' Sets the visibility of every subcategory (layer) of each recorded import in the active view;
    ''' as a view change it needs an open transaction.
    ''' </summary>
    Public Shared Sub SetSelectedDwgVisible(ByVal Visible As Boolean)
        ' When no layer has been picked into any of the three sets, the argument is overridden and
        ' the whole drawing is shown.
        If ZFCol.Count = 0 AndAlso ZLCol.Count = 0 AndAlso GJCol.Count = 0 Then
            Visible = True
        End If
        Dim count As Integer = CADGroupCol.Count
        For i As Integer = 1 To count
            Dim impputInstance As ImportInstance = CADGroupCol(i)
            For Each objcate As Category In impputInstance.Category.SubCategories
                objcate.Visible(doc.ActiveView) = Visible
            Next

        Next

    End Sub
    ''' <summary>
    ''' LayerTarget -1 applies to all three name sets, while 1, 2 or 3 applies to one; any other
    ''' value changes nothing. Only subcategories whose names are in the chosen set change, and the
    ''' rest keep their state. For example, LayerTarget 2 with ZLCol holding only "A" toggles layer
    ''' A in each import.
    ''' </summary>
    Public Shared Sub SetSelectedLayerVisible(ByVal Visible As Boolean, Optional ByVal LayerTarget As Integer = -1)
        If Not ZFCol Is Nothing AndAlso (LayerTarget = -1 OrElse LayerTarget = 1) Then
            Dim count As Integer = CADGroupCol.Count
            For i As Integer = 1 To count
                Dim impputInstance As ImportInstance = CADGroupCol(i)
                For Each objcate As Category In impputInstance.Category.SubCategories
                    ' Collection.Contains tests keys, which works because Tiqu adds each name with
                    ' itself as the key.
                    If ZFCol.Contains(objcate.Name) Then
                        objcate.Visible(doc.ActiveView) = Visible
                    End If

                Next

            Next

        End If
        If Not ZLCol Is Nothing AndAlso (LayerTarget = -1 OrElse LayerTarget = 2) Then
            Dim valueStr1 As String = ""
            Dim count As Integer = CADGroupCol.Count
            For i As Integer = 1 To count
                Dim impputInstance As ImportInstance = CADGroupCol(i)
                For Each objcate As Category In impputInstance.Category.SubCategories
                    If ZLCol.Contains(objcate.Name) Then
                        objcate.Visible(doc.ActiveView) = Visible
                    End If
                Next

            Next

        End If
        If Not GJCol Is Nothing AndAlso (LayerTarget = -1 OrElse LayerTarget = 3) Then
            Dim valueStr1 As String = ""
            Dim count As Integer = CADGroupCol.Count
            For i As Integer = 1 To count
                Dim impputInstance As ImportInstance = CADGroupCol(i)
                For Each objcate As Category In impputInstance.Category.SubCategories
                    If GJCol.Contains(objcate.Name) Then
                        objcate.Visible(doc.ActiveView) = Visible
                    End If

                Next

            Next

        End If
    End Sub
    ''' <summary>
    ''' Registers an import and rebuilds its per-layer data into AllLayerCol. bText and bGemotry
    ''' pass through to GetDwgLayerData. Any exception, including the ones GetDwgData throws for a
    ''' missing DWG, is swallowed here, so a failure leaves whatever was added before it.
    ''' </summary>
    Public Shared Sub TiquAll(ByVal ImportElem As ImportInstance, Optional bText As Boolean = True, Optional bGemotry As Boolean = True)
        Try
            ' Instances are keyed by Name, so a second instance with the same name is not recorded
            ' again.
            If Not CADGroupCol.Contains(ImportElem.Name) Then
                CADGroupCol.Add(ImportElem, ImportElem.Name)
            End If
            m_Transform = ImportElem.GetTransform()
            ' For an import not owned by a view, OwnerViewId is invalid, GetElement returns
            ' Nothing, and BoundingBox(Nothing) gives the model box.
            m_boundingbox = ImportElem.BoundingBox(doc.GetElement(ImportElem.OwnerViewId))

            ' This must come after the two assignments above, because GetDwgData and ImportText
            ' read m_boundingbox and m_Transform.
            Dim layerDic = GetDwgLayerData(doc, ImportElem, bText, bGemotry)
            For Each objcate As Category In ImportElem.Category.SubCategories
                m_AllLayerName.Add(objcate.Name)
                ' Only layers that received curves or text reach AllLayerCol. A layer name already
                ' keyed there makes Add throw, and the catch then ends this loop early.
                If layerDic.Contains(objcate.Name) Then
                    AllLayerCol.Add(layerDic(objcate.Name), objcate.Name)
                End If
            Next
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Prompts for a point on a CAD import, rebuilds that import's layer data, and adds the picked
    ''' geometry's layer name to layerCol. Returns the picked point in model coordinates. Returns
    ''' Nothing on any exception, including the one PickObject throws when the user presses Esc.
    ''' </summary>
    Public Shared Function Tiqu(ByVal layerCol As Collection, Optional ByVal bText As Boolean = False, Optional ByVal bGemotry As Boolean = True) As XYZ
        Dim bl As Boolean = True
        Dim refer As Reference = Nothing

        Try
            refer = m_uiapp.ActiveUIDocument.Selection.PickObject(Selection.ObjectType.PointOnElement, New ComponentFunctionLib.ImportCadSelectFilter, "拾取CAD")

            Dim elem As Element = doc.GetElement(refer)
            Dim impputInstance As ImportInstance = elem
            If bl Then
                bl = False
                ' AllLayerCol is emptied, so the data afterwards comes only from this import.
                AllLayerCol.Clear()
                TiquAll(impputInstance, bText, bGemotry)
            End If
            If Not CADGroupCol.Contains(impputInstance.Name) Then
                CADGroupCol.Add(impputInstance, impputInstance.Name)
            End If
            Dim geom = impputInstance.GetGeometryObjectFromReference(refer)
            ' A picked Mesh only triggers a message box; processing then continues.
            If TypeOf (geom) Is Mesh Then
                MsgBox("该图层的线条样式厚度不为0，请将厚度设置为0。", vbOKOnly, "提示：")
            End If
            ' The graphics style's category name is the DWG layer name; the same name keys
            ' AllLayerCol and the three layer sets.
            Dim objectStyle = TryCast(doc.GetElement(geom.GraphicsStyleId), GraphicsStyle)

            m_selectLayerName = objectStyle.GraphicsStyleCategory.Name
            ' The key and the value are both the name, so picking the same layer twice adds
            ' nothing.
            If Not layerCol.Contains(m_selectLayerName) Then
                layerCol.Add(m_selectLayerName, m_selectLayerName)
            End If


        Catch ex As Exception
            Return Nothing
        End Try

        Return refer.GlobalPoint
    End Function

#Region "数据获取"

    ''' <summary>
    ''' Returns a Collection keyed by layer name. Each value is a Collection of model-space curves
    ''' (when bGeometry is set) and TextData (when bText is set). As side effects it sets m_Offset
    ''' and m_Angle and replaces m_layerData.
    ''' </summary>
    Public Shared Function GetDwgLayerData(doc As Document, ImportElem As ImportInstance, Optional bText As Boolean = False, Optional ByVal bGeometry As Boolean = True) As Collection
        ' When FAMILY_LEVEL_PARAM names no level, the active view's GenLevel is used instead; that
        ' can be Nothing for non-plan views, and then the origin Z is kept.
        Dim levelId As ElementId = ImportElem.Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM).AsElementId
        Dim level As Level = doc.GetElement(levelId)
        If level Is Nothing Then
            level = doc.ActiveView.GenLevel

        End If
        ' Example: with origin (10, 20, 3) and a level at elevation 0, m_Offset becomes (10, 20,
        ' 0).
        m_Offset = New XYZ(ImportElem.GetTransform().Origin.X, ImportElem.GetTransform().Origin.Y, If(level Is Nothing, ImportElem.GetTransform().Origin.Z, level.Elevation))
        m_Angle = ImportElem.GetTransform().BasisX.AngleTo(XYZ.BasisX)
        If (ImportElem.GetTransform().BasisY.Y < 0) Then
        End If
        Dim layerCol As New Collection
        m_layerData = New Collection
        ' References are computed and non-visible objects are included, so geometry on hidden
        ' layers is still collected.
        Dim opt As Options = doc.Application.Create.NewGeometryOptions
        opt.ComputeReferences = True
        opt.IncludeNonVisibleObjects = True
        If bGeometry Then
            Dim elemGeo As GeometryElement = ImportElem.Geometry(opt)
            If Not elemGeo Is Nothing Then
                ' Only GeometryInstance items at the top level are walked; other top-level objects
                ' are skipped.
                For Each item In elemGeo
                    If TypeOf item Is GeometryInstance Then
                        ' Passing Nothing makes the instance's own transform the starting
                        ' transform.
                        GetGeometryInstanceData(layerCol, item, Nothing)
                    End If
                Next
            End If
        End If

        If bText Then
            ' Text is read from the source DWG file on disk, not from the Revit geometry.
            GetDwgData(layerCol, doc, ImportElem)
        End If

        Return layerCol
    End Function

#Region "遍历几何"
    ''' <summary>
    ''' Turns each solid edge into a curve, moves it by the accumulated block transform and files it
    ''' under its style's category name, creating the layer bucket on first use.
    ''' </summary>
    Private Shared Sub GetSolidData(ByRef reColl As Collection, ByVal solid As Solid, Transform As Transform)
        Dim edgeArray As EdgeArray
        Dim edge As Edge
        Dim edgeI As IEnumerator
        Dim objectStyle As GraphicsStyle
        Dim lcollectionX As Collection
        Dim curve As Curve
        edgeArray = solid.Edges
        edgeI = edgeArray.GetEnumerator
        Do While (edgeI.MoveNext() = True)
            edge = edgeI.Current
            ' An edge with style id -1 ends the walk for this whole solid, not just this edge.
            If (edge.GraphicsStyleId.IntegerValue = -1) Then
                Exit Do
            End If
            objectStyle = TryCast(doc.GetElement(edge.GraphicsStyleId), GraphicsStyle)
            ' Edges whose style is not a GraphicsStyle are skipped without creating a bucket.
            If (objectStyle Is Nothing) Then
                Continue Do
            End If

            lcollectionX = Nothing
            If (reColl.Contains(objectStyle.GraphicsStyleCategory.Name)) Then
                lcollectionX = reColl.Item(objectStyle.GraphicsStyleCategory.Name)
            Else
                lcollectionX = New Collection
                reColl.Add(lcollectionX, objectStyle.GraphicsStyleCategory.Name)
            End If
            curve = edge.AsCurve.CreateTransformed(Transform)
            lcollectionX.Add(curve)
            Continue Do
        Loop
    End Sub
    ''' <summary>
    ''' Recursively walks block geometry into per-layer curve buckets. Transforms compose parent
    ''' first: an outer translation of (100, 0, 0) with a nested one of (0, 50, 0) moves the nested
    ''' block's origin to (100, 50, 0).
    ''' </summary>
    Private Shared Sub GetGeometryInstanceData(ByRef reCol As Collection, ByVal geometryInst As GeometryInstance, Transform As Transform)
        Dim blockTransform As Transform = Nothing
        If Transform Is Nothing Then
            blockTransform = geometryInst.Transform
        Else
            blockTransform = Transform.Multiply(geometryInst.Transform)
        End If
        Dim geoObje As GeometryObject
        Dim objectStyle As GraphicsStyle
        Dim lcollection As Collection
        ' SymbolGeometry is in the block's own coordinates, which is why every curve below is
        ' transformed by blockTransform.
        For Each geoObje In geometryInst.SymbolGeometry

            ' Solids and nested instances are handed off first. The code below still runs for
            ' them: a nested instance may create a bucket under its style name but adds nothing to
            ' it.
            If TypeOf geoObje Is Solid Then
                GetSolidData(reCol, CType(geoObje, Solid), blockTransform)
            ElseIf TypeOf geoObje Is GeometryInstance Then
                GetGeometryInstanceData(reCol, CType(geoObje, GeometryInstance), blockTransform)
            End If
            If (geoObje.GraphicsStyleId.IntegerValue = -1) Then
                Continue For
            End If
            objectStyle = TryCast(doc.GetElement(geoObje.GraphicsStyleId), GraphicsStyle)
            If (objectStyle Is Nothing) Then
                Continue For
            End If

            lcollection = Nothing
            If (reCol.Contains(objectStyle.GraphicsStyleCategory.Name)) Then
                lcollection = reCol.Item(objectStyle.GraphicsStyleCategory.Name)
            Else
                lcollection = New Collection
                reCol.Add(lcollection, objectStyle.GraphicsStyleCategory.Name)
            End If

            If TypeOf geoObje Is GeometryInstance Then
            ElseIf TypeOf geoObje Is Arc Then
                Dim arc As Arc = geoObje
                ' An unbound arc is a full circle, so it is stored as two bound half arcs (0 to π
                ' and π to 2π), each transformed like any other curve.
                If arc.IsBound = False Then
                    Dim part1 As Arc = arc.Create(arc.Center, arc.Radius, 0, Math.PI, XYZ.BasisX, XYZ.BasisY)
                    Dim curve As Curve = part1.CreateTransformed(blockTransform)
                    Dim part2 As Arc = arc.Create(arc.Center, arc.Radius, Math.PI, Math.PI * 2, XYZ.BasisX, XYZ.BasisY)
                    Dim curve2 As Curve = part2.CreateTransformed(blockTransform)
                    lcollection.Add(curve)
                    lcollection.Add(curve2)
                Else
                    Dim curve As Curve = arc.CreateTransformed(blockTransform)
                    lcollection.Add(curve)

                End If
            ElseIf TypeOf geoObje Is Line Then
                Dim line As Line = geoObje
                Dim curve As Curve = line.CreateTransformed(blockTransform)
                lcollection.Add(curve)

            ElseIf TypeOf geoObje Is PolyLine Then

                Dim polyline As PolyLine = TryCast(geoObje, PolyLine)
                ' GetTransformed returns a new polyline in model coordinates, and its vertices are
                ' then joined into single line segments.
                polyline = polyline.GetTransformed(blockTransform)
                Dim plgPts = polyline.GetCoordinates
                Dim firPt = True
                Dim Spt As XYZ = XYZ.Zero
                Dim ept As XYZ = XYZ.Zero
                For Each pt In plgPts
                    If firPt Then
                        Spt = pt
                        ept = pt
                        firPt = False
                        Continue For
                    End If
                    Spt = ept
                    ept = pt
                    ' A segment shorter than Precision2 is skipped, but its end still becomes the
                    ' next start. For example, points (0,0), (0,0.0001), (5,0) give a single line
                    ' from (0,0.0001) to (5,0).
                    If Spt.DistanceTo(ept) < ComponentFunctionLib.GeometryMath.Precision2 Then
                        Continue For
                    End If
                    Dim line As Line = ComponentFunctionLib.GeometryClass.CreateLine(Spt, ept)
                    ' CreateLine can return Nothing; only real lines are stored.
                    If line IsNot Nothing Then
                        lcollection.Add(line)
                    End If
                Next

            End If

        Next
    End Sub
#End Region

#Region "文本，对象"
    ''' <summary>
    ''' Finds the file path of the CAD link that backs an import. It reads the transmission data of
    ''' the saved project and matches each CAD link's file name against the import's category name.
    ''' The stored path is used when it exists; otherwise leading ".." parts are resolved against
    ''' the project folder. Later matches overwrite earlier ones, and the result is Nothing when
    ''' nothing matches.
    ''' </summary>
    Private Shared Function GetImportCadPath(ByVal doc As Document, ByVal ImportElem As ImportInstance) As String

        Dim path As String = Nothing
        Dim modelPath = ModelPathUtils.ConvertUserVisiblePathToModelPath(doc.PathName)
        Dim transData = TransmissionData.ReadTransmissionData(modelPath)
        ' ReadTransmissionData gives Nothing when the file has no transmission data, and the
        ' result then stays Nothing.
        If (transData IsNot Nothing) Then
            Dim externalReferenceIds As ICollection(Of ElementId) = transData.GetAllExternalFileReferenceIds()
            For Each refId In externalReferenceIds
                Dim extRef = transData.GetLastSavedReferenceData(refId)
                ' Only CAD links are considered, not other external references.
                If extRef.ExternalFileReferenceType = ExternalFileReferenceType.CADLink Then

                    ' get its reference path (saved in project file)
                    ' This code will also working in Open BIM FIle scenario,
                    ' in which case we cannot assume that a full path is provided, some cases we have
                    ' only relative path
                    Dim refPath As String = ModelPathUtils.ConvertModelPathToUserVisiblePath(
                        extRef.GetPath())

                    Dim lStr As String = refPath
                    Dim ptx As Integer
                    ptx = lStr.LastIndexOf("\")
                    Dim lName = lStr.Substring(ptx + 1)
                    ' The comparison uses only the part after the last backslash of the stored
                    ' path.
                    If ImportElem.Category.Name = lName Then
                        Dim bl As Boolean = System.IO.File.Exists(refPath)
                        If bl Then

                            path = refPath
                        Else
                            ' Example: project folder C:\p\q and stored "..\cad\x.dwg" strip one
                            ' ".." and one folder, giving C:\p\cad\x.dwg.
                            Dim lPrjPath As String = doc.PathName
                            ptx = lPrjPath.LastIndexOf("\")
                            lPrjPath = lPrjPath.Substring(0, ptx)
                            Do While (True)
                                ptx = refPath.IndexOf("\")
                                If ptx = -1 Then
                                    Exit Do
                                End If
                                Dim Pstr As String = refPath.Substring(0, ptx)
                                If Pstr = ".." Then
                                    refPath = refPath.Substring(ptx + 1)
                                    ptx = lPrjPath.LastIndexOf("\")

                                    lPrjPath = lPrjPath.Substring(0, ptx)

                                Else
                                    Exit Do
                                End If


                            Loop
                            path = lPrjPath + "\" + refPath
                        End If
                    End If


                End If
            Next
        End If
        Return path
    End Function

    ''' <summary>
    ''' Loads the DWG with CADImport and collects its text into reCol, keyed by layer name, as
    ''' TextData. It handles text-like entities at the top level, inside inserts that carry their
    ''' own entities, and in block entities up to one nested insert deep. It throws when the file
    ''' cannot be found or opened, and TiquAll swallows that.
    ''' </summary>
    Private Shared Sub GetDwgData(ByVal reCol As Collection, ByVal doc As Document, ByVal ImportElem As ImportInstance)
        Dim ltempCol As New Collection

        Dim path As String = GetImportCadPath(doc, ImportElem)

        ' An empty path still reaches the File.Exists check below, which returns False for it, so
        ' the method then throws.
        If path Is Nothing OrElse path = "" Then
            MsgBox("链接CAD文件源文件可能丢失需要重新载入！" + path, vbOKOnly, "提示：")
            doc.Save()
        End If
        If Not System.IO.File.Exists(path) Then
            MsgBox("链接CAD文件源文件在指定的路劲不存在,需要重新载入！", vbOKOnly, "提示：")
            Throw New Exception("链接CAD文件源文件在指定的路劲不存在, 需要重新载入！")

        End If
        Dim image = CADImport.CADImage.CreateImageByExtension(path)
        If image Is Nothing Then
            MsgBox("链接CAD文件源文件丢失需要重新载入！", vbOKOnly, "提示：")
            Throw New Exception("链接CAD文件源文件丢失需要重新载入！")
        End If
        image.LoadFromFile(path)
        ' A layout with no entities yields no text and no error.
        If image.CurrentLayout.Count = 0 Then
            Return
        End If
        Dim extend = image.CurrentLayout.Box.Center
        Dim dwgstPt = New CadLib.PointDouble(extend.X, extend.Y)
        ' The bounding box centre is multiplied by 304.8, the number of millimetres in a foot, to
        ' compare it with the layout centre in drawing units.
        Dim boundPt As New CadLib.PointDouble((m_boundingbox.Max.X + m_boundingbox.Min.X) / 2 * 304.8, (m_boundingbox.Max.Y + m_boundingbox.Min.Y) / 2 * 304.8)

        ' The angle and distance from the bounding box centre to the layout centre are passed to
        ' every ImportText call.
        Dim Angle As Double = GraphicsMathLib.ComponentMath.GetLineAngle(boundPt, dwgstPt)
        Dim length = GraphicsMathLib.ComponentMath.CalcDistance(dwgstPt, boundPt)
        For Each ent In image.CurrentLayout.Entities
            Dim entLayer = ent.Layer
            If (TypeOf (ent) Is CADImport.CADMText Or TypeOf (ent) Is CADImport.CADAttdef _
                Or TypeOf (ent) Is CADImport.CADAttrib) OrElse TypeOf (ent) Is CADImport.CADText _
                OrElse TypeOf (ent) Is CADImport.CADProxy Then

                Dim LayerName As String = entLayer.Name

                Dim lcollection As Collection = Nothing
                If (reCol.Contains(LayerName)) Then
                    lcollection = reCol.Item(LayerName)
                Else
                    lcollection = New Collection
                    reCol.Add(lcollection, LayerName)
                End If
                Dim txtData As TextData
                ' Inside a proxy entity, only Text, Attdef and Attrib children are taken; MText
                ' children are not.
                Select Case ent.EntType
                    Case CADImport.EntityType.MText
                        txtData = ImportText(Angle, length, CType(ent, CADImport.CADMText))
                        lcollection.Add(txtData)
                    Case CADImport.EntityType.Text, CADImport.EntityType.Attdef, CADImport.EntityType.Attrib
                        txtData = ImportText(Angle, length, CType(ent, CADImport.CADText))
                        lcollection.Add(txtData)
                    Case CADImport.EntityType.Proxy
                        For Each subEntity As CADImport.CADEntity In ent.Entities
                            If (subEntity.EntType = CADImport.EntityType.Text OrElse subEntity.EntType = CADImport.EntityType.Attdef) _
                                OrElse subEntity.EntType = CADImport.EntityType.Attrib Then
                                lcollection.Add(ImportText(Angle, length, CType(subEntity, CADImport.CADText)))
                            End If
                        Next
                End Select
            ElseIf TypeOf (ent) Is CADImport.CADInsert Then
                Dim ImportInst As CADImport.CADInsert = ent
                If ImportInst.Entities.Count > 0 Then
                    For j As Integer = 0 To ImportInst.Entities.Count - 1
                        Dim entityX As CADImport.CADEntity = ImportInst.Entities.Item(j)
                        entLayer = entityX.Layer

                        Dim layerNameX As String = entLayer.Name

                        Dim lcollectionX As Collection = Nothing
                        If (reCol.Contains(layerNameX)) Then
                            lcollectionX = reCol.Item(layerNameX)
                        Else
                            lcollectionX = New Collection
                            reCol.Add(lcollectionX, layerNameX)
                        End If
                        Select Case entityX.EntType
                            Case CADImport.EntityType.MText
                                lcollectionX.Add(ImportText(Angle, length, CType(entityX, CADImport.CADMText)))
                            Case CADImport.EntityType.Text, CADImport.EntityType.Attdef, CADImport.EntityType.Attrib
                                lcollectionX.Add(ImportText(Angle, length, CType(entityX, CADImport.CADText)))
                            Case CADImport.EntityType.Proxy
                                For Each subEntity As CADImport.CADEntity In entityX.Entities
                                    If (subEntity.EntType = CADImport.EntityType.Text OrElse subEntity.EntType = CADImport.EntityType.Attdef) _
                                        OrElse subEntity.EntType = CADImport.EntityType.Attrib Then
                                        lcollectionX.Add(ImportText(Angle, length, CType(subEntity, CADImport.CADText)))
                                    End If
                                Next
                        End Select

                    Next
                Else

                    ' Block entities are in block coordinates; only text from a nested insert
                    ' inside them goes through TransInsert or TransYCPt.
                    If CType(ImportInst.Block, CADImport.CADGroup).Entities.Count > 0 Then
                        For j As Integer = 0 To CType(ImportInst.Block, CADImport.CADGroup).Entities.Count - 1
                            Dim entityX As CADImport.CADEntity = CType(ImportInst.Block, CADImport.CADGroup).Entities.Item(j)
                            If TypeOf (entityX) Is CADImport.CADInsert Then
                                Dim ImportInstX As CADImport.CADInsert = entityX
                                If ImportInstX.Entities.Count > 0 Then
                                    For jj As Integer = 0 To ImportInstX.Entities.Count - 1
                                        Dim entityXX As CADImport.CADEntity = ImportInstX.Entities.Item(jj)
                                        entLayer = entityXX.Layer

                                        Dim layerNameX As String = entLayer.Name

                                        Dim lcollectionX As Collection = Nothing
                                        If (reCol.Contains(layerNameX)) Then
                                            lcollectionX = reCol.Item(layerNameX)
                                        Else
                                            lcollectionX = New Collection
                                            reCol.Add(lcollectionX, layerNameX)
                                        End If
                                        Dim txt As TextData = Nothing
                                        Select Case entityXX.EntType
                                            Case CADImport.EntityType.MText
                                                ' Nested MText is converted with the ByRef overload
                                                ' and then passed through TransYCPt, without the
                                                ' outer insert's angle, scale or position.
                                                ImportText(Angle, length, CType(entityXX, CADImport.CADMText), txt)
                                                TransYCPt(txt)

                                                lcollectionX.Add(txt)
                                            Case CADImport.EntityType.Text, CADImport.EntityType.Attdef, CADImport.EntityType.Attrib
                                                ImportText(Angle, length, CType(entityXX, CADImport.CADText), txt)
                                                ' The outer insert's angle, point and scale are
                                                ' applied, with the block base at the origin.
                                                TransInsert(txt, ImportInst.Angle, ImportInst.Point, ImportInst.Scale, New CADImport.DPoint(0, 0, 0), New CADImport.DPoint(0, 0, 0))

                                                lcollectionX.Add(txt)
                                            Case CADImport.EntityType.Proxy
                                                For Each subEntity As CADImport.CADEntity In entityXX.Entities
                                                    If (subEntity.EntType = CADImport.EntityType.Text OrElse subEntity.EntType = CADImport.EntityType.Attdef) _
                                                        OrElse subEntity.EntType = CADImport.EntityType.Attrib Then
                                                        lcollectionX.Add(ImportText(Angle, length, CType(subEntity, CADImport.CADText)))
                                                    End If
                                                Next
                                        End Select

                                    Next
                                End If

                            Else
                                ' Direct block entities keep their block-space coordinates, and no
                                ' insert transform is applied to them.
                                entLayer = entityX.Layer

                                Dim layerName As String = entLayer.Name

                                Dim lcollection As Collection = Nothing
                                If (reCol.Contains(layerName)) Then
                                    lcollection = reCol.Item(layerName)
                                Else
                                    lcollection = New Collection
                                    reCol.Add(lcollection, layerName)
                                End If
                                Dim txtData As TextData
                                Select Case entityX.EntType
                                    Case CADImport.EntityType.MText
                                        txtData = ImportText(Angle, length, CType(entityX, CADImport.CADMText))
                                        lcollection.Add(txtData)
                                    Case CADImport.EntityType.Text, CADImport.EntityType.Attdef, CADImport.EntityType.Attrib
                                        txtData = ImportText(Angle, length, CType(entityX, CADImport.CADText))
                                        lcollection.Add(txtData)
                                    Case CADImport.EntityType.Proxy
                                        For Each subEntity As CADImport.CADEntity In entityX.Entities
                                            If (subEntity.EntType = CADImport.EntityType.Text OrElse subEntity.EntType = CADImport.EntityType.Attdef) _
                                                OrElse subEntity.EntType = CADImport.EntityType.Attrib Then
                                                lcollection.Add(ImportText(Angle, length, CType(subEntity, CADImport.CADText)))
                                            End If
                                        Next
                                End Select
                            End If

                        Next
                    End If


                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Scales pt1 about pt separately in X and Y, then rotates it about pt by angle. For example,
    ''' pt1 (3, 1) about (1, 1) with an X scale of 2 becomes (5, 1) before the rotation.
    ''' </summary>
    Private Shared Sub RoatScalPt(ByRef pt1 As CadLib.PointDouble, angle As Double, xScaline As Double, yScaline As Double, pt As CadLib.PointDouble)
        pt1.X = (pt1.X - pt.X) * xScaline + pt.X
        pt1.Y = (pt1.Y - pt.Y) * yScaline + pt.Y
        GraphicsMathLib.ComponentMath.RotatePoint(pt1, angle, pt)

    End Sub
    ''' <summary>
    ''' Maps a text's point and top-left corner from block space into the insert's space and adds
    ''' the insert angle. For example, with angle 0, scale (2,2), block base (0,0) and insert point
    ''' (100,50), the point (10,0) becomes (20,0). Then (20+100, 0+50) = (120,50).
    ''' </summary>
    Private Shared Sub TransInsert(ByRef txtdata As TextData, ByVal Angle As Double, ByVal insertPt As CADImport.DPoint, ByVal scalePt As CADImport.DPoint, ByVal blockPt As CADImport.DPoint, ByVal blcokscalePt As CADImport.DPoint)
        ' A Nothing TextData is left untouched.
        If Not txtdata Is Nothing Then
            Dim lPtDown As New CadLib.PointDouble(txtdata.Point.X, txtdata.Point.Y)
            RoatScalPt(lPtDown, Angle, scalePt.X, scalePt.Y,
                       New CadLib.PointDouble(blockPt.X, blockPt.Y))
            lPtDown.X = lPtDown.X - blockPt.X + insertPt.X
            lPtDown.Y = lPtDown.Y - blockPt.Y + insertPt.Y

            lPtDown = GraphicsMathLib.ComponentMath.PointDoubleToXYZ(lPtDown)
            txtdata.Point = New XYZ(lPtDown.X, lPtDown.Y, txtdata.Point.Z)

            Dim lPt As New CadLib.PointDouble(txtdata.TopLeftPt.X, txtdata.TopLeftPt.Y)
            RoatScalPt(lPt, Angle, scalePt.X, scalePt.Y,
                       New CadLib.PointDouble(blockPt.X, blockPt.Y))
            lPt.X = lPt.X - blockPt.X + insertPt.X
            lPt.Y = lPt.Y - blockPt.Y + insertPt.Y
            lPt = GraphicsMathLib.ComponentMath.PointDoubleToXYZ(lPt)

            txtdata.TopLeftPt = New XYZ(lPt.X, lPt.Y, txtdata.TopLeftPt.Z)
            ' The insert's rotation is added to the text's own angle.
            txtdata.Angle += Angle
        End If
    End Sub

    ''' <summary>
    ''' Passes the Point and TopLeftPt XY through PointDoubleToXYZ and keeps each Z; it applies no
    ''' insert transform.
    ''' </summary>
    Private Shared Sub TransYCPt(ByRef txtdata As TextData)
        If Not txtdata Is Nothing Then
            Dim lPtDown As New CadLib.PointDouble(txtdata.Point.X, txtdata.Point.Y)
            lPtDown = GraphicsMathLib.ComponentMath.PointDoubleToXYZ(lPtDown)
            txtdata.Point = New XYZ(lPtDown.X, lPtDown.Y, txtdata.Point.Z)

            Dim lPt As New CadLib.PointDouble(txtdata.TopLeftPt.X, txtdata.TopLeftPt.Y)
            lPt = GraphicsMathLib.ComponentMath.PointDoubleToXYZ(lPt)

            txtdata.TopLeftPt = New XYZ(lPt.X, lPt.Y, txtdata.TopLeftPt.Z)
        End If
    End Sub


    ''' <summary>
    ''' Removes multiline text formatting and returns the first non-empty paragraph. For example,
    ''' "{\fArial;AB}\PCD" gives "AB". Paragraphs are split on \P. Only when all paragraphs are
    ''' empty is the CRLF-joined text returned.
    ''' </summary>
    Private Shared Function GetMTextContents(ByVal str As String) As String
        ' VB strings have no escape sequences, so "\P" is the two literal characters the DWG uses
        ' as a paragraph break.
        Dim strArr() As String = str.Split(New String() {"\P"}, StringSplitOptions.None)
        Dim i As Integer = 0
        For i = 0 To strArr.Length - 1

            ' Strips unescaped braces, the \O, \L, \P and \~ codes, and the \C, \F, \H, \T, \Q, \W
            ' and \A codes up to their semicolon.
            strArr(i) = System.Text.RegularExpressions.Regex.Replace(strArr(i), "(?<!\\)[{}]|\\[OLP\~]|\\[CFHTQWA][^;]*;", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' Turns a stacked fraction such as \S1/2; or \S1^2; into (1/2).
            strArr(i) = System.Text.RegularExpressions.Regex.Replace(strArr(i), "\\S(.*?)[/#\^](.*?)(;|$)", "($1/$2)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' Unescapes \{ and \} to plain braces last, so the first pattern does not strip them.
            strArr(i) = System.Text.RegularExpressions.Regex.Replace(strArr(i), "\\([{}])", "$1")

        Next
        For i = 0 To strArr.Length - 1
            If strArr(i).Length > 0 Then
                Return strArr(i)
            End If
        Next
        Return String.Join(vbCrLf, strArr)

    End Function

    ''' <summary>
    ''' Converts an MText to TextData. The insertion point is divided by 304.8 for X and Y only,
    ''' then mapped through m_Transform. The top-left point is also converted to feet but not
    ''' transformed, and it takes its Z from m_Offset. The raw formatted text is kept in a new
    ''' CADText, and the result is appended to m_layerData.
    ''' </summary>
    Private Shared Function ImportText(ByVal Ang As Double, ByVal Len As Double, ByVal sender As CADImport.CADMText) As TextData
        Dim pointDown As New XYZ(sender.Point.X / 304.8, sender.Point.Y / 304.8, sender.Point.Z)
        pointDown = m_Transform.OfPoint(pointDown)
        Dim contentStr As String = sender.Text
        contentStr = GetMTextContents(contentStr)
        Dim Angle As Double = sender.Angle
        Dim topleftPoint As New XYZ(sender.Box.TopLeft.X / 304.8, sender.Box.TopLeft.Y / 304.8, m_Offset.Z)

        Dim width As Double = Math.Abs(sender.Box.Width / 304.8)
        Dim height As Double = Math.Abs(sender.Box.Height / 304.8)

        Dim txtData As New TextData
        txtData.Text = contentStr
        txtData.Point = pointDown
        txtData.Angle = Angle
        txtData.TopLeftPt = topleftPoint
        txtData.Width = width
        txtData.Height = height
        Dim CADTextX As New CADImport.CADText
        CADTextX.Text = sender.Text
        txtData.CADText = CADTextX

        m_layerData.Add(txtData)
        Return txtData
    End Function
    ''' <summary>
    ''' Same as the MText overload above, except that the top-left point keeps drawing units, the
    ''' result is also returned through txtdata, and nothing is added to m_layerData.
    ''' </summary>
    Private Shared Function ImportText(ByVal Ang As Double, ByVal Len As Double, ByVal sender As CADImport.CADMText, ByRef txtdata As TextData) As TextData
        Dim pointDown As New XYZ(sender.Point.X / 304.8, sender.Point.Y / 304.8, sender.Point.Z)
        pointDown = m_Transform.OfPoint(pointDown)
        Dim contentStr As String = sender.Text
        contentStr = GetMTextContents(contentStr)
        Dim Angle As Double = sender.Angle
        Dim topleftPoint As New XYZ(sender.Box.TopLeft.X, sender.Box.TopLeft.Y, m_Offset.Z)

        Dim width As Double = Math.Abs(sender.Box.Width / 304.8)
        Dim height As Double = Math.Abs(sender.Box.Height / 304.8)

        Dim newTxtData As New TextData
        newTxtData.Text = contentStr
        newTxtData.Point = pointDown
        newTxtData.Angle = Angle
        newTxtData.TopLeftPt = topleftPoint
        newTxtData.Width = width
        newTxtData.Height = height
        Dim CADTextX As New CADImport.CADText
        CADTextX.Text = sender.Text
        newTxtData.CADText = CADTextX
        txtdata = newTxtData

        Return newTxtData
    End Function

    ''' <summary>
    ''' Angle is 0 here because the caller adds the insert rotation through TransInsert. Width is
    ''' estimated as height times XScale times the character count; for example, 350 × 0.7 × 4 /
    ''' 304.8 gives about 3.215. The CADImport entity is kept as CADText, and nothing is added to
    ''' m_layerData.
    ''' </summary>
    Private Shared Function ImportText(ByVal Ang As Double, ByVal Len As Double, ByVal sender As CADImport.CADText, ByRef txtdata As TextData) As TextData
        Dim pointDown As New XYZ(sender.Point.X / 304.8, sender.Point.Y / 304.8, sender.Point.Z)
        pointDown = m_Transform.OfPoint(pointDown)
        Dim contentStr As String = sender.Text
        ' Unicode text replaces the plain text when the entity carries it.
        If sender.IsUnicodeText Then
            contentStr = sender.UnicodeText
        End If
        Dim Angle As Double = 0
        Dim topleftPoint As New XYZ(sender.Box.TopLeft.X, sender.Box.TopLeft.Y, m_Offset.Z)

        Dim width As Double = sender.Height * sender.XScale * contentStr.Length / 304.8

        Dim height As Double = sender.Height / 304.8

        Dim newTxtData As New TextData
        newTxtData.Text = contentStr
        newTxtData.Point = pointDown
        newTxtData.Angle = Angle
        newTxtData.TopLeftPt = topleftPoint
        newTxtData.Width = width
        newTxtData.Height = height
        newTxtData.CADText = sender
        txtdata = newTxtData
        Return newTxtData
    End Function

    ''' <summary>
    ''' Top-level text conversion: the angle comes from the entity's Rotation, no TopLeftPt or
    ''' CADText is set, and the result is appended to m_layerData.
    ''' </summary>
    Private Shared Function ImportText(ByVal Ang As Double, ByVal Len As Double, ByVal sender As CADImport.CADText) As TextData
        Dim pointDown As New XYZ(sender.Point.X / 304.8, sender.Point.Y / 304.8, sender.Point.Z)
        pointDown = m_Transform.OfPoint(pointDown)
        Dim pointUp As New CadLib.PointDouble(sender.Point.X, sender.Point.Y)
        Dim extendPt = GraphicsMathLib.ComponentMath.GetExtendPt(pointUp, Ang, Len)
        Dim contentStr As String = sender.Text
        If sender.IsUnicodeText Then
            contentStr = sender.UnicodeText
        End If
        Dim Angle As Double = sender.Rotation
        Dim width As Double = sender.Height * sender.XScale * contentStr.Length / 304.8

        Dim height As Double = sender.Height / 304.8

        Dim txtData As New TextData
        txtData.Text = contentStr
        txtData.Point = pointDown
        txtData.Angle = Angle
        txtData.Width = width
        txtData.Height = height
        m_layerData.Add(txtData)
        Return txtData
    End Function
    Private Shared Function ImportLine(ByVal cenPt As CADImport.DPoint, ByVal cenpt1 As BoundingBoxXYZ, ByVal sender As CADImport.CADLine) As TextData

    End Function
#End Region

#End Region

    ''' <summary>
    ''' Must run before the other members here, because it sets doc and m_commandData. Shared fields
    ''' outlive a single command, so the collections are cleared to drop data from earlier runs.
    ''' m_Transform, m_boundingbox and m_Angle are not reset here.
    ''' </summary>
    Public Shared Sub InitData(ByVal commandData As ExternalCommandData)
        m_commandData = commandData
        doc = commandData.Application.ActiveUIDocument.Document
        If (Not m_layerData Is Nothing) Then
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
    ''' Dimensions the distance between two grids along curve in the active view, using whole-grid
    ''' references; the caller must hold an open transaction. Failures show a message box, and an
    ''' arc curve creates nothing.
    ''' </summary>
    Public Shared Sub CreateGridDimension(doc As Document, ByVal curve As Curve, ByVal grid1 As Grid, ByVal grid2 As Grid)

        Dim referArr = New ReferenceArray
        Dim dimension As Dimension
        Dim vertSelectorFirstGrid1 As [Structure].AnalyticalModelSelector = New [Structure].AnalyticalModelSelector(grid1.Curve)
        vertSelectorFirstGrid1.CurveSelector = [Structure].AnalyticalCurveSelector.StartPoint
        referArr.Append(New Reference(grid1))

        vertSelectorFirstGrid1 = New [Structure].AnalyticalModelSelector(grid2.Curve)
        vertSelectorFirstGrid1.CurveSelector = [Structure].AnalyticalCurveSelector.EndPoint
        referArr.Append(New Reference(grid2))
        If TypeOf (curve) Is Line Then

            Try
                dimension = doc.Create.NewDimension(doc.ActiveView, curve, referArr)
            Catch ex As Exception
                MsgBox("尺寸标注绘制失败！", vbOKOnly, "提示：")
            End Try

        ElseIf TypeOf (curve) Is Arc Then

        End If

        ' The reference array is emptied once the dimension call has used it.
        referArr.Clear()
    End Sub
    ''' <summary>
    ''' PickPoint works on the active view's work plane and throws when the user presses Esc.
    ''' </summary>
    Public Shared Function PickPoint() As XYZ
        Return m_commandData.Application.ActiveUIDocument.Selection.PickPoint()
    End Function
    ''' <summary>
    ''' Returns the picked box with Min holding the smaller X and Y and both Z values set to 0. For
    ''' example, dragging from (10, 5) to (2, 8) gives Min (2, 5) and Max (10, 8).
    ''' </summary>
    Public Shared Function PickBox() As Selection.PickedBox
        Dim lbox = m_commandData.Application.ActiveUIDocument.Selection.PickBox(Selection.PickBoxStyle.Crossing)
        Dim mx1 As Double = 0
        Dim my1 As Double = 0
        Dim mx2 As Double = 0
        Dim my2 As Double = 0
        If lbox.Min.X < lbox.Max.X Then
            mx1 = lbox.Min.X
            mx2 = lbox.Max.X
        Else
            mx1 = lbox.Max.X
            mx2 = lbox.Min.X
        End If
        If lbox.Min.Y < lbox.Max.Y Then
            my1 = lbox.Min.Y
            my2 = lbox.Max.Y
        Else
            my1 = lbox.Max.Y
            my2 = lbox.Min.Y
        End If
        lbox.Min = New XYZ(mx1, my1, 0)
        lbox.Max = New XYZ(mx2, my2, 0)
        Return lbox
    End Function
    ''' <summary>
    ''' Imports a DWG into the plan view whose GenLevel is the given level, and returns False when
    ''' there is none. Import needs an open transaction, and the new element id is not returned.
    ''' </summary>
    Public Shared Function ImportDWG(doc As Document, path As String, level As Level, Optional ByVal color As ImportColorMode = ImportColorMode.Inverted, Optional ByVal uint As ImportUnit = ImportUnit.Millimeter) As Boolean

        Dim opt As Autodesk.Revit.DB.DWGImportOptions = New Autodesk.Revit.DB.DWGImportOptions()
        opt.ColorMode = color '颜色类别
        opt.CustomScale = 0
        opt.OrientToView = True
        ' Shared placement positions the DWG by shared coordinates.
        opt.Placement = Autodesk.Revit.DB.ImportPlacement.Shared '放置类型
        opt.ThisViewOnly = False
        opt.Unit = uint '单位类型
        opt.VisibleLayersOnly = True '可见
        Dim viewPlan As ViewPlan = Nothing
        Dim ViewPlans = RevitLibIxreVik.RevitFloorClass.GetFloorViewPs(doc)

        ' The loop does not stop at a match, so the last matching plan view is used.
        For Each item In ViewPlans
            If item.GenLevel.Id = level.Id Then
                viewPlan = item
            End If
        Next
        If viewPlan Is Nothing Then
            Return False
        End If
        Dim nID As ElementId = Nothing
        Return doc.Import(path, opt, viewPlan, nID)
    End Function


End Class
