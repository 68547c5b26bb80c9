' Static helpers around the MxDraw CAD control explode compound entities, count and search the
' contents of block definitions, render entities or regions to images, and read text and dimension
' values. Exploding goes one of two ways: through the entity's "ExplodeEx" property, which yields
' a buffer of part objects, or through the control's CallEx command protocol. In that protocol the
' reply buffer holds a status string at index 0, "Ok" on success, followed by the result values.
' Several text helpers depend on the corner order produced by GetTextBoundPts. Result buffers and
' iterators are released with Marshal.ReleaseComObject once read. Option Strict Off permits the
' implicit narrowing casts used throughout, such as assigning an MxDrawMcDbObject or Object to a
' typed entity variable.
Option Strict Off
Imports MxDrawXLib
Imports RaldaZa.MxBase.MxMath
Imports RaldaZa.MxBase.MxMath.GeometryMath
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Drawing

Namespace MxGraphic
''' <summary>
''' Only Shared functions and no fields, so calls share no state beyond the control and entities
''' passed in and the fixed temp file names used for images.
''' </summary>
Public Class GraphicParameter
    ''' <summary>
    ''' 分解实体 （适用于多实体对象： blockrecord, dimension, hatch, face， solid, text, mtext）
    ''' </summary>
    ''' <param name="entityObj"></param>
    ''' <param name="recursive"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ExplodeEntity(ByVal entityObj As MxDrawEntity, Optional recursive As Boolean = False) As MxDrawEntity()
        Dim resBuf As MxDrawResbuf
        ' An entity that yields no ExplodeEx buffer makes the function return Nothing, not an
        ' empty array, so callers must handle both Nothing and zero parts.
        resBuf = entityObj.GetProp("ExplodeEx")
        If resBuf Is Nothing Then
            Return Nothing
        End If
        Dim lstEntity As List(Of MxDrawEntity) = New List(Of MxDrawEntity)
        For index As Integer = 0 To resBuf.Count - 1
            Dim tmpObj As MxDrawMcDbObject
            tmpObj = resBuf.AtObject(index)
            If tmpObj Is Nothing Then
                Continue For
            End If
            Dim tmpEntity As MxDrawEntity
            tmpEntity = tmpObj
            ' With recursive set, nested block references are exploded further and only their leaf
            ' parts are collected; the references themselves are not added.
            If recursive AndAlso TypeOf tmpEntity Is MxDrawBlockReference Then
                lstEntity.AddRange(ExplodeEntity(tmpEntity, True))
            Else
                ' Parts are cloned through GraphicConstruct.CloneEntity before the buffer is
                ' released below; a part whose clone comes back Nothing is dropped.
                Dim newEntity As MxDrawEntity = GraphicConstruct.CloneEntity(tmpObj)
                If newEntity IsNot Nothing Then
                    lstEntity.Add(newEntity)
                End If
            End If
        Next
        Marshal.ReleaseComObject(resBuf)
        Return lstEntity.ToArray
    End Function

    ''' <summary>
    ''' 分解实体 （适用于多实体对象： blockrecord, dimension, hatch, face， solid, text, mtext）
    ''' 分解管道(分类管道，二维管道)
    ''' </summary>
    ''' <param name="entityObj"></param>
    ''' <param name="recursive"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ExplodeEntity2D(ByVal entityObj As MxDrawEntity, Optional recursive As Boolean = False) As MxDrawEntity()
        Dim resBuf As MxDrawResbuf
        resBuf = entityObj.GetProp("ExplodeEx")
        If resBuf Is Nothing Then
            Return Nothing
        End If
        Dim lstEntity As List(Of MxDrawEntity) = New List(Of MxDrawEntity)
        For index As Integer = 0 To resBuf.Count - 1
            Dim tmpObj As MxDrawMcDbObject
            tmpObj = resBuf.AtObject(index)
            If tmpObj Is Nothing Then
                Continue For
            End If
            Dim tmpEntity As MxDrawEntity
            tmpEntity = tmpObj
            If recursive AndAlso TypeOf tmpEntity Is MxDrawBlockReference Then
                lstEntity.AddRange(ExplodeEntity2D(tmpEntity, True))
            Else
                ' Unlike ExplodeEntity, each part is added exactly as returned by the buffer, with
                ' no clone made.
                lstEntity.Add(tmpObj)
            End If
        Next
        Return lstEntity.ToArray
    End Function

    ''' <summary>
    ''' 分解实体(适用于多实体对象： blockrecord, dimension, hatch, face， solid, text, mtext)
    ''' </summary>
    ''' <param name="mxCadObj">cad控件对象</param>
    ''' <param name="entityObj">图元对象</param>
    ''' <returns></returns>
    Public Shared Function ExplodeEntity(mxCadObj As AxMxDrawXLib.AxMxDrawX, ByVal entityObj As MxDrawEntity) As MxDrawEntity()

        ' Dim result(-1) makes a zero-length array, so a failed explode returns an empty array
        ' rather than Nothing.
        Dim result(-1) As MxDrawEntity
        Dim resBuf As MxDrawResbuf = New MxDrawResbufClass
        resBuf.AddObjectId(entityObj.ObjectID)
        ' The reply carries the status at index 0 and the parts from index 1 on. Count 4 therefore
        ' means three parts, and ReDim result(Count - 2) gives slots 0 to 2 for items 1 to 3.
        Dim res0 As MxDrawResbuf = mxCadObj.CallEx("Mx_Explode", resBuf)
        If res0.AtString(0) = "Ok" Then
            ReDim result(res0.Count - 2)
            For i As Integer = 1 To res0.Count - 1
                result(i - 1) = res0.AtObject(i)
            Next
        End If
        Marshal.ReleaseComObject(resBuf)
        Marshal.ReleaseComObject(res0)
        Return result
    End Function

    ''' <summary>
    ''' 分解实体(适用于多实体对象： blockrecord, dimension, hatch, face， solid, text, mtext)                       
    ''' </summary>
    ''' <param name="mxCadObj">cad控件对象</param>
    ''' <param name="entityObj">图元对象</param>
    ''' <param name="isErase">是否删除源对象</param>
    ''' <returns></returns>
    Public Shared Function ExplodeEntity(mxCadObj As AxMxDrawXLib.AxMxDrawX, entityObj As MxDrawEntity, isErase As Boolean) As List(Of MxDrawEntity)

        ' Returns Nothing both when the command does not answer "Ok" and when it answers "Ok" with
        ' no parts, never an empty list.
        Dim resBuf As MxDrawResbuf = New MxDrawResbufClass
        resBuf.AddObjectId(entityObj.ObjectID)
        Dim result As List(Of MxDrawEntity) = Nothing
        Dim arrEntity As MxDrawResbuf = mxCadObj.CallEx("Mx_Explode", resBuf)
        If arrEntity.AtString(0) = "Ok" Then
            result = New List(Of MxDrawEntity)
            ' When erasing, each part is cloned before Erase is called, so the list holds copies
            ' that survive the erased originals.
            If isErase Then
                For i As Integer = 1 To arrEntity.Count - 1
                    Dim entity As MxDrawEntity = arrEntity.AtObject(i)
                    result.Add(entity.Clone())
                    entity.Erase()
                Next
            Else
                For i As integer = 1 To arrEntity.Count - 1
                    result.Add(arrEntity.AtObject(i))
                Next
            End If
            
        End If

        Marshal.ReleaseComObject(resBuf)
        Marshal.ReleaseComObject(arrEntity)
        If result IsNot Nothing AndAlso result.Count > 0 Then
            Return result
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取块中实体的【总】数量
    ''' </summary>
    ''' <param name="recBlock">块定义</param>
    ''' <param name="recursive">是否递归下钻</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetBlockEntityCount(ByVal recBlock As MxDrawBlockTableRecord, ByVal recursive As Boolean) As Integer
        ' Plain entities are counted directly, and block references are set aside so they can be
        ' either counted once or expanded. Example: a definition with 3 lines and 2 references to
        ' a 4-line block gives 5 without recursion and 3 + 4 + 4 = 11 with it.
        Dim nCount As Integer = 0
        Dim modelIt As MxDrawBlockTableRecordIterator
        modelIt = recBlock.NewIterator()

        Dim lstBlockRef As New List(Of MxDrawBlockReference)
        While modelIt.Done() = False
            Dim pEntity As MxDrawEntity = modelIt.GetEntity()
            If TypeOf pEntity Is MxDrawBlockReference Then
                lstBlockRef.Add(pEntity)
            Else
                nCount += 1
            End If
            modelIt.Step(True, True)
        End While
        ' The iterator is released before recursing; the collected references stay usable because
        ' only the iterator object is released.
        Marshal.ReleaseComObject(modelIt)

        If recursive Then
            For Each blockRef As MxDrawBlockReference In lstBlockRef
                ' In recursive mode a reference contributes the count of its own definition, not
                ' 1, so nested levels add up fully.
                nCount += GetBlockEntityCount(blockRef.BlockTableRecord, recursive)
            Next
        Else
            nCount += lstBlockRef.Count
        End If

        Return nCount
    End Function

    ''' <summary>
    ''' 获取实体的旋转框
    ''' </summary>
    ''' <param name="blockEntity">实体块</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetBlockRotateBoundPts(ByVal blockEntity As MxDrawBlockReference) As MxDrawPoints
        ' The bounding box of a rotated block is axis-aligned in world space. The rotation is
        ' therefore zeroed first so the box fits the block's own frame.
        Dim blockAngle As Double = blockEntity.Rotation
        Dim b0Rotate As Boolean = blockAngle <> 0
        If b0Rotate Then
            blockEntity.Rotation = 0
        End If
        Dim minPt As MxDrawPoint = Nothing
        Dim maxPt As MxDrawPoint = Nothing
        blockEntity.GetBoundingBox(minPt, maxPt)
        Dim result As MxDrawPoints = New MxDrawPointsClass
        ' The four corners go min, (max.x, min.y), max, (min.x, max.y). Each corner is rotated
        ' about the block's Position by the original angle, so the result traces the tight rotated
        ' rectangle.
        result.Add2(RotatePointByRadian(blockEntity.Position, minPt, blockAngle))
        result.Add2(RotatePointByRadian(blockEntity.Position, GraphicConstruct.ConstructPoint(maxPt.x, minPt.y, 0), blockAngle))
        result.Add2(RotatePointByRadian(blockEntity.Position, maxPt, blockAngle))
        result.Add2(RotatePointByRadian(blockEntity.Position, GraphicConstruct.ConstructPoint(minPt.x, maxPt.y, 0), blockAngle))
        ' Restoring the rotation is required because the entity itself was modified to measure it;
        ' skipping this leaves the block unrotated in the drawing.
        If b0Rotate Then
            blockEntity.Rotation = blockAngle
        End If
        Return result
    End Function

    ''' <summary>
    ''' 获取文本实体的内容
    ''' </summary>
    ''' <param name="entityObj">文本或多行文本实体</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTextObjContent(ByVal entityObj As MxDrawEntity) As String
        ' Returns TextString for single-line text and Contents for multi-line text. Any other
        ' entity gives an empty string, never Nothing.
        If TypeOf entityObj Is MxDrawText Then
            Return CType(entityObj, MxDrawText).TextString
        ElseIf TypeOf entityObj Is MxDrawMText Then
            Return CType(entityObj, MxDrawMText).Contents
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' 获取区域的图像数据
    ''' </summary>
    ''' <param name="mxCadObj">cad实体</param>
    ''' <param name="minPoint">包围框的最小点</param>
    ''' <param name="maxPoint">包围框的最大点</param>
    ''' <param name="width">图片的宽度(默认=200)</param>
    ''' <param name="height">图片的高度(默认=100)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRangeBitmap(ByVal mxCadObj As AxMxDrawXLib.AxMxDrawX, minPoint As MxDrawPoint, maxPoint As MxDrawPoint, Optional width As Integer = 200, Optional height As Integer = 100) As Bitmap
        ' The region is rendered to a fixed file name in the temp folder and then read back.
        Dim jpegFile As String = Path.GetTempPath & "Range.JPEG"
        Dim bResult As Boolean = mxCadObj.DrawToJpg(jpegFile, minPoint.x, minPoint.y, maxPoint.x, maxPoint.y, width, height, 0)
        If bResult Then
            Dim bmpImage As Bitmap = Nothing
            ' A Bitmap loaded from a file keeps the file locked. Copying it and disposing the
            ' original inside Using frees the file so File.Delete can succeed.
            Using tmpImage As New Bitmap(jpegFile)
                bmpImage = New Bitmap(tmpImage)
            End Using
            File.Delete(jpegFile)
            Return bmpImage
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取实体的图像数据(时间0.1秒)
    ''' </summary>
    ''' <param name="mxCadObj">cad控件对象</param>
    ''' <param name="entityId">实体的objectid编号</param>
    ''' <param name="width">图片的宽度(默认=200)</param>
    ''' <param name="height">图片的高度(默认=100)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetEntityBitmap(ByVal mxCadObj As AxMxDrawXLib.AxMxDrawX, ByVal entityId As Long, Optional width As Integer = 200, Optional height As Integer = 100) As Byte()
        ' Returns the raw JPEG bytes from the temp file, or Nothing when the control reports a
        ' failed render.
        Dim jpegFile As String = Path.GetTempPath & "Block.JPEG"
        Dim entity As Object = mxCadObj.ObjectIdToObject(entityId)
        ' Block references are passed to GraphicEdit.SetBlockColorByBlock before rendering, and
        ' the drawn image reflects whatever that call leaves on the entity.
        If TypeOf entity Is MxDrawBlockReference Then
            Call GraphicEdit.SetBlockColorByBlock(entity)
        End If
        Dim bResult As Boolean = mxCadObj.DrawEntityToJpg(entityId, jpegFile, width, height, 0)
        If bResult Then
            Dim arrImage As Byte() = File.ReadAllBytes(jpegFile)
            File.Delete(jpegFile)
            Return arrImage
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' bytBitmap is filled ByRef with the same JPEG bytes as the returned Bitmap, so a caller can
    ''' keep both without rendering twice.
    ''' </summary>
    Public Shared Function GetEntityBitmap2(ByVal cadObj As AxMxDrawXLib.AxMxDrawX, ByVal entityId As Long, Optional ByRef bytBitmap As Byte() = Nothing, Optional width As Integer = 200, Optional height As Integer = 100) As Bitmap
        bytBitmap = GetEntityBitmap(cadObj, entityId, width, height)
        If bytBitmap Is Nothing Then
            Return Nothing
        End If

        ' A Bitmap built from a stream needs that stream to stay open. Returning a copy lets both
        ' the stream and the temporary image be disposed here.
        Using stream As New MemoryStream(bytBitmap)
            Using tmpImage As New Bitmap(stream)
                Return New Bitmap(tmpImage)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' 获取实体集合的大矩形包围框
    ''' </summary>
    ''' <param name="entityObjs">图元实体</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetEntitiesRecBound(ByVal entityObjs As MxDrawEntity()) As KeyValuePair(Of MxDrawPoint, MxDrawPoint)
        ' Starting the minimums at Double.MaxValue and the maximums at Double.MinValue lets the
        ' first entity's box set all four values.
        Dim minX As Double = Double.MaxValue
        Dim minY As Double = Double.MaxValue
        Dim maxX As Double = Double.MinValue
        Dim maxY As Double = Double.MinValue
        Dim minPoint As MxDrawPoint = Nothing
        Dim maxPoint As MxDrawPoint = Nothing

        For Each tmpEntity In entityObjs
            ' Example: boxes (0,0)-(2,1) and (1,-1)-(3,0.5) merge to (0,-1)-(3,1).
            tmpEntity.GetBoundingBox(minPoint, maxPoint)
            If minX > minPoint.x Then minX = minPoint.x
            If minY > minPoint.y Then minY = minPoint.y
            If maxX < maxPoint.x Then maxX = maxPoint.x
            If maxY < maxPoint.y Then maxY = maxPoint.y
        Next
        ' The point objects returned by the last GetBoundingBox call are reused to carry the
        ' merged extents.
        minPoint.x = minX : minPoint.y = minY
        maxPoint.x = maxX : maxPoint.y = maxY

        Dim result As New KeyValuePair(Of MxDrawPoint, MxDrawPoint)(minPoint, maxPoint)
        Return result
    End Function

    ''' <summary>
    ''' 获取实体所在的组名称
    ''' </summary>
    ''' <param name="mxCAD">mxCad控件对象</param>
    ''' <param name="graphicEntity">待查找的图元数据</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetGroupNameByEntity(ByVal mxCAD As AxMxDrawXLib.AxMxDrawX, ByVal graphicEntity As MxDrawEntity) As String
        ' Returns Nothing unless the "Mx_GetGroupForEntity" command answers "Ok", in which case
        ' the group name is item 1.
        Dim result As String = Nothing
        Dim resBuf As MxDrawResbuf = New MxDrawResbufClass
        resBuf.AddObjectId(graphicEntity.ObjectID)
        Dim res0 As MxDrawResbuf
        res0 = mxCAD.CallEx("Mx_GetGroupForEntity", resBuf)
        If res0.AtString(0) = "Ok" Then
            result = res0.AtString(1)
        End If
        Marshal.ReleaseComObject(resBuf)
        Marshal.ReleaseComObject(res0)
        Return result
    End Function
    ''' <summary>
    ''' The explicit cast to MxDrawEntity selects the general overload. Without it, overload
    ''' resolution would pick this same function and recurse endlessly.
    ''' </summary>
    Public Shared Function GetGroupNameByEntity(ByVal mxCAD As AxMxDrawXLib.AxMxDrawX, ByVal blockEntity As MxDrawBlockReference) As String
        Return GetGroupNameByEntity(mxCAD, CType(blockEntity, MxDrawEntity))
    End Function
    ''' <summary>
    ''' Same cast as above, for custom entities.
    ''' </summary>
    Public Shared Function GetGroupNameByEntity(ByVal mxCAD As AxMxDrawXLib.AxMxDrawX, ByVal blockEntity As MxDrawCustomEntity) As String
        Return GetGroupNameByEntity(mxCAD, CType(blockEntity, MxDrawEntity))
    End Function

    ''' <summary>
    ''' Same status protocol, using "Mx_GetMTextContent"; the content is item 1 and the result is
    ''' Nothing when the status is not "Ok".
    ''' </summary>
    Public Shared Function GetMTextContent(ByVal cadObj As AxMxDrawXLib.AxMxDrawX, ByVal mTextObj As MxDrawMText) As String
        Dim result As String = Nothing
        Dim resBuf As MxDrawResbuf = New MxDrawResbufClass
        resBuf.AddObjectId(mTextObj.ObjectID)
        Dim res0 As MxDrawResbuf
        res0 = cadObj.CallEx("Mx_GetMTextContent", resBuf)
        If res0.AtString(0) = "Ok" Then
            result = res0.AtString(1)
        End If
        Marshal.ReleaseComObject(resBuf)
        Marshal.ReleaseComObject(res0)
        Return result
    End Function

    ''' <summary>
    ''' 获取尺寸实体的标注内容
    ''' </summary>
    ''' <param name="dimensionObj">长度实体</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDimensionText(ByVal dimensionObj As MxDrawDimension) As String
        ' An explicit DimensionText is used as-is. Only when it is empty is the dimension exploded
        ' so its drawn text parts can be scanned.
        Dim result As String = dimensionObj.DimensionText
        If result = "" Then
            Dim reBuf As MxDrawResbuf
            reBuf = dimensionObj.GetProp("ExplodeEx")
            For i As Integer = 0 To reBuf.Count - 1
                Dim tmpObj As MxDrawMcDbObject
                tmpObj = reBuf.AtObject(i)
                If TypeOf tmpObj Is MxDrawText Then
                    result = CType(tmpObj, MxDrawText).TextString
                    ' Formatting codes shaped like a backslash, word characters and a semicolon
                    ' are stripped, e.g. "\A1;12.5" becomes "12.5".
                    result = Regex.Replace(result, "\\\w+;", "")
                    ' Scanning stops at the first text part that holds a number. If none does,
                    ' result keeps the last text part scanned.
                    If Regex.IsMatch(result, "\d+(\.\d+)?") Then
                        Exit For
                    End If
                ElseIf TypeOf tmpObj Is MxDrawMText Then
                    result = CType(tmpObj, MxDrawMText).Contents
                    result = Regex.Replace(result, "\\\w+;", "")
                    If Regex.IsMatch(result, "\d+(\.\d+)?") Then
                        Exit For
                    End If
                End If
            Next
            Marshal.ReleaseComObject(reBuf)
        End If
        ' Only the first number is returned, e.g. "L=12.5mm" gives "12.5". Text with no digits
        ' yields an empty string.
        Dim objMatch As Match = Regex.Match(result, "(?<A>\d+(\.\d+)?)")
        Return objMatch.Groups("A").Value
    End Function

    ''' <summary>
    ''' 获取尺寸实体中的文本
    ''' </summary>
    ''' <param name="dimensionObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDimensionMxDrawText(ByVal dimensionObj As MxDrawDimension) As MxDrawText
        Dim result As MxDrawText = Nothing
        Dim reBuf As MxDrawResbuf
        reBuf = dimensionObj.GetProp("ExplodeEx")
        ' The loop never exits early, so the last text or multi-line text part in the buffer
        ' decides the result. The result is Nothing when there is none.
        For i As Integer = 0 To reBuf.Count - 1
            Dim tmpObj As MxDrawMcDbObject
            tmpObj = reBuf.AtObject(i)
            If TypeOf tmpObj Is MxDrawText Then
                result = GraphicConstruct.CloneText(tmpObj)
            ElseIf TypeOf tmpObj Is MxDrawMText Then
                Dim mtext As MxDrawMText = tmpObj
                ' Multi-line text is rebuilt as single-line text from its contents, location and
                ' rotation converted to degrees, with the fixed value 300 as the last argument.
                result = GraphicConstruct.ConstructText(mtext.Contents, mtext.Location, RadianToAngle(mtext.Rotation), 300)
            End If
        Next
        Marshal.ReleaseComObject(reBuf)
        Return result
    End Function

    ''' <summary>
    ''' 获取指定文本的外轮廓
    ''' </summary>
    ''' <param name="blockObj">需要检索的实体块</param>
    ''' <param name="searchText">检索的内容</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTextLocationInBlock(ByVal blockObj As MxDrawBlockReference, ByVal searchText As String) As MxDrawPoints()
        ' Gathers the GetBoundingBox2 outline of every text part whose content contains
        ' searchText, descending into nested references. The match is an ordinal, case-sensitive
        ' Contains, so an empty searchText matches every text.
        Dim lstPoints As New List(Of MxDrawPoints)
        Dim reBuf As MxDrawResbuf
        reBuf = blockObj.GetProp("ExplodeEx")
        For i As Integer = 0 To reBuf.Count - 1
            Dim tmpObj As MxDrawMcDbObject
            tmpObj = reBuf.AtObject(i)
            If tmpObj Is Nothing Then
                Continue For
            End If
            If TypeOf tmpObj Is MxDrawText Then
                Dim textObj As MxDrawText = tmpObj
                If textObj.TextString.Contains(searchText) Then
                    lstPoints.Add(textObj.GetBoundingBox2())
                End If

            ElseIf TypeOf tmpObj Is MxDrawMText Then
                Dim textObj As MxDrawMText = tmpObj
                If textObj.Contents.Contains(searchText) Then
                    lstPoints.Add(textObj.GetBoundingBox2())
                End If

            ElseIf TypeOf tmpObj Is MxDrawBlockReference Then
                Dim arrPoints As MxDrawPoints() = GetTextLocationInBlock(tmpObj, searchText)
                If arrPoints IsNot Nothing Then
                    For Each points As MxDrawPoints In arrPoints
                        lstPoints.Add(points)
                    Next
                End If
            End If
        Next
        Marshal.ReleaseComObject(reBuf)
        ' Nothing rather than an empty array signals no match, which the recursive call above
        ' relies on.
        If lstPoints.Count = 0 Then
            Return Nothing
        Else
            Return lstPoints.ToArray
        End If
    End Function

    ''' <summary>
    ''' 检查块表内容是否包含了查找的文本
    ''' </summary>
    ''' <param name="recBlock">块表实体</param>
    ''' <param name="searchText">查找文本</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsBlockRecorderContainsText(ByVal recBlock As MxDrawBlockTableRecord, ByVal searchText As String) As Boolean
        ' Walks the definition's own entities and stops at the first match, searching nested
        ' references through their definitions; the iterator is released after the loop even on an
        ' early exit.
        Dim bResult As Boolean = False
        Dim modelIt As MxDrawBlockTableRecordIterator
        modelIt = recBlock.NewIterator()

        While modelIt.Done() = False
            Dim pEntity As MxDrawEntity = modelIt.GetEntity()
            If TypeOf pEntity Is MxDrawText Then
                If CType(pEntity, MxDrawText).TextString.Contains(searchText) Then
                    bResult = True
                    Exit While
                End If
            ElseIf TypeOf pEntity Is MxDrawMText Then
                If CType(pEntity, MxDrawMText).Contents.Contains(searchText) Then
                    bResult = True
                    Exit While
                End If
            ElseIf TypeOf pEntity Is MxDrawBlockReference Then
                If IsBlockRecorderContainsText(CType(pEntity, MxDrawBlockReference).BlockTableRecord, searchText) Then
                    bResult = True
                    Exit While
                End If
            End If
            modelIt.Step(True, True)
        End While
        Marshal.ReleaseComObject(modelIt)
        Return bResult
    End Function

    ''' <summary>
    ''' 获取文本实体的overkill的几何坐标数据(无论文本是以那个点作为对齐点，这个方法总是返回左下坐标为第1个点位)
    ''' </summary>
    ''' <param name="textObj">文本实体</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTextBoundPts(ByVal textObj As MxDrawText) As MxDrawPoint()
        ' The four returned corners run around the rectangle, so indices 0 and 2 are always
        ' opposite corners. GetTextCenterPt and GetTextCenterLine depend on this order.
        Dim textAngle As Double = textObj.Rotation
        Dim textDegree As Double = RadianToAngle(textAngle)
        ' Within 1 degree of 0, 90, 180 or 270, the axis-aligned box from GetBoundingBox2 already
        ' fits the text. The other two corners are built by swapping the y values of its two
        ' points.
        If IsSameOrInverseAngle(0, textDegree, 1) OrElse IsSameOrInverseAngle(90, textDegree, 1) Then
            Dim pts As MxDrawPoints = textObj.GetBoundingBox2
            Dim pLB As MxDrawPoint = GraphicConstruct.ConstructPoint(pts.Item(0).x, pts.Item(1).y, 0)
            Dim pRT As MxDrawPoint = GraphicConstruct.ConstructPoint(pts.Item(1).x, pts.Item(0).y, 0)
            Return New MxDrawPoint() {pts.Item(0), pRT, pts.Item(1), pLB}
        End If
        ' Both anchor points are cloned before Rotation is changed, so their original places can
        ' be compared after the reset.
        Dim alignmentPt As MxDrawPoint = GraphicConstruct.ClonePoint(textObj.AlignmentPoint)
        Dim positionPt As MxDrawPoint = GraphicConstruct.ClonePoint(textObj.Position)
        Dim minPt As MxDrawPoint = Nothing
        Dim maxPt As MxDrawPoint = Nothing
        Dim lTPt As MxDrawPoint = New MxDrawPointClass
        Dim rBPt As MxDrawPoint = New MxDrawPointClass
        Dim rPt As MxDrawPoint
        ' The entity is unrotated temporarily to measure its unrotated box; Rotation is restored
        ' before returning.
        textObj.Rotation = 0

        ' The pivot is whichever anchor stayed within tolerance 1 when the rotation was reset.
        ' Rotating back about that point returns the corners to the text's real place, and
        ' Position is the fallback.
        If textObj.Position.IsEqualTo(positionPt, 1) Then
            rPt = positionPt
        ElseIf textObj.AlignmentPoint.IsEqualTo(alignmentPt, 1) Then
            rPt = alignmentPt
        Else
            rPt = positionPt
        End If

        textObj.GetBoundingBox(minPt, maxPt)

        rBPt.x = minPt.x
        rBPt.y = maxPt.y
        lTPt.x = maxPt.x
        lTPt.y = minPt.y
        ' The polyline serves only to rotate the four corners together. Its vertices go min,
        ' (max.x, min.y), max, (min.x, max.y), whatever the names lTPt and rBPt suggest.
        Dim polyline As MxDrawPolyline = New MxDrawPolylineClass
        polyline.AddVertexAt(minPt, 0, -1, -1)
        polyline.AddVertexAt(lTPt, 0, -1, -1)
        polyline.AddVertexAt(maxPt, 0, -1, -1)
        polyline.AddVertexAt(rBPt, 0, -1, -1)
        polyline.Rotate(rPt, textAngle)
        ' pointsBound(3) has four slots, matching the four vertices added above.
        Dim pointsBound(3) As MxDrawPoint
        For index As Integer = 0 To polyline.NumVerts - 1
            pointsBound(index) = polyline.GetPointAt(index)
        Next
        textObj.Rotation = textAngle
        Return pointsBound
    End Function

    ''' <summary>
    ''' 获取文本水平方向角度的总长度
    ''' </summary>
    ''' <param name="textObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTextLength(ByVal textObj As MxDrawText) As Double
        ' Edges 0-1 and 1-2 are adjacent sides of the box. Example: text at 90 degrees takes the
        ' near-axis branch, where edge 0-1 is horizontal, so the vertical edge 1-2 is measured as
        ' the length.
        Dim ptArr As MxDrawPoint() = GetTextBoundPts(textObj)
        Dim textAngle As Double = RadianToAngle(textObj.Rotation)
        Dim result As Double
        ' The rotation is converted to degrees to match GetLineAngle. The 0-1 distance is used
        ' when that direction matches the text angle within 1 degree; otherwise the 1-2 distance
        ' is used.
        If IsSameOrInverseAngle(GetLineAngle(ptArr(0), ptArr(1)), textAngle, 1) Then
            result = ptArr(0).DistanceTo(ptArr(1))
        Else
            result = ptArr(1).DistanceTo(ptArr(2))
        End If
        Return result
    End Function

    ''' <summary>
    ''' 获取文本的中心点
    ''' </summary>
    ''' <param name="pText">文本</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTextCenterPt(ByVal pText As MxDrawText) As MxDrawPoint
        ' The center is the midpoint of the diagonal from corner 0 to corner 2, which
        ' GetTextBoundPts keeps opposite in both of its branches.
        Dim arrPts As MxDrawPoint() = GetTextBoundPts(pText)
        Return GetCenterPoint(arrPts(0), arrPts(2))
    End Function

    ''' <summary>
    ''' 获取文本水平方向的中心直线
    ''' </summary>
    ''' <param name="pText">文本</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTextCenterLine(ByVal pText As MxDrawText) As MxDrawLine
        Dim textPoints As MxDrawPoint() = GetTextBoundPts(pText)
        Dim textAngle As Double = RadianToAngle(pText.Rotation)
        Dim textPtsLineAngle As Double = GeometryMath.GetLineAngle(textPoints(0), textPoints(1))
        Dim result As New MxDrawLine
        ' When edge 0-1 runs along the text, the line joins the midpoints of the two short sides
        ' 0-3 and 1-2. Otherwise it joins the midpoints of 0-1 and 3-2, so it always follows the
        ' reading direction through the middle of the text.
        If GeometryMath.IsSameOrInverseAngle(textAngle, textPtsLineAngle, 1) Then
            result.StartPoint = GeometryMath.GetCenterPoint(textPoints(0), textPoints(3))
            result.EndPoint = GeometryMath.GetCenterPoint(textPoints(1), textPoints(2))
        Else
            result.StartPoint = GeometryMath.GetCenterPoint(textPoints(0), textPoints(1))
            result.EndPoint = GeometryMath.GetCenterPoint(textPoints(3), textPoints(2))
        End If
        Return result
    End Function
End Class
End Namespace
