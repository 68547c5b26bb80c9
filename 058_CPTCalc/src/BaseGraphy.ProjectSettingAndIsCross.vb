' Helpers of BaseGraphy for quantity calculation on a Revit model: they classify elements by
' component class, find the host of an attached element through a stored element id, read project
' settings and the ±0 elevation, build 2D graphics from railing and stair paths, and compare
' vertical height ranges. Most lookups go through the shared document m_doc and the component
' class names from MemoryProperDataClass. Host lookup reads an id string from a parameter or from
' extensible storage, converts it with CInt and fetches it from m_doc, so the stored text must be
' an integer id. Height ranges are passed as top/bottom pairs: IsCross and GetCrossHeight measure
' overlap length, IsCrossMax returns the enclosing range and IsCrossAbsoluteHeight the shared
' range.
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports CadLib
Imports CadLib.LineClasses
Imports CPTCalc.Models
Imports CPTCalc.UI
Imports ElevationLib
Imports GraphicsMathLib
Imports LockClass
Imports Func
Imports System.Windows.Forms

Partial Public Class BaseGraphy

    ''' <summary>
    ''' True only when the component class read through the JSLXStr key is one of the two wall kinds
    ''' tested below; an element with no class gives an empty string and so False.
    ''' </summary>
    Public Function IsQWall(elem As Element) As Boolean
        Dim componentClass As String = MemoryProperDataClass.GetComponentClassName(elem, m_doc, ElevationLib.JSLXStr)
        If componentClass = ElevationLib.structQWall _
           Or componentClass = ElevationLib.structQFirstWall _
           Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Drops a trailing "×1" factor from a formula string, so "2.4×3.0×1" becomes "2.4×3.0", while
    ''' "2.4×1.5" is returned unchanged.
    ''' </summary>
    Public Function ClearQXXS(formula As String) As String
        If formula Is Nothing Then Return formula
        ' A formula of two characters or fewer cannot hold a factor and a "×", so it is returned
        ' as is.
        If formula.Length <= 2 Then Return formula
        Dim idx As Integer = formula.LastIndexOf("×"c)
        If idx < 0 Then Return formula
        ' Takes the text after the last "×"; if the formula ends with "×" this is empty, IsNumeric
        ' fails and nothing is removed.
        Dim num As String = formula.Substring(idx + 1, formula.Length - idx - 1)
        If IsNumeric(num) Then
            ' The tolerance also strips near-one values, such as "×1.00005".
            If Math.Abs(CDbl(num) - 1) < 0.0001 Then
                formula = formula.Substring(0, idx)
                Return formula
            Else
                Return formula
            End If
        Else
            Return formula
        End If
    End Function

    '获取项目文件的正负零点
    Public Shared Function GetProjZrdpbg() As Double
        ' Returns the project ±0 elevation in metres, built from the stored project zero value
        ' plus the height of the project base point.
        Dim projZrdp As String = ""
        projZrdp = SqlDbOperating.DBOperationClass.GetPrj_Information(g_str.ProjZero)
        Dim prjZrdp As Double = 0
        ' A missing, empty or non-numeric stored value leaves the offset at 0.
        If projZrdp IsNot Nothing AndAlso projZrdp.Length > 0 AndAlso IsNumeric(projZrdp) Then prjZrdp = projZrdp

        Dim prjBaesBase = New XYZ(0, 0, 0)
        Dim prjBaesBaseMax = New XYZ(0, 0, 0)
        ' Only the first project base point found is used; if there is none, or it has no bounding
        ' box in its owner view, the base height stays 0.
        Dim basePointList As List(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(BasePoint)).OfCategory(BuiltInCategory.OST_ProjectBasePoint).ToElements()
        If basePointList IsNot Nothing AndAlso basePointList.Count > 0 Then
            Dim basePoint As BasePoint = basePointList(0)
            Dim worldBox As BoundingBoxXYZ = basePoint.BoundingBox(m_doc.GetElement(basePoint.OwnerViewId))
            If worldBox IsNot Nothing Then prjBaesBase = worldBox.Min : prjBaesBaseMax = worldBox.Max
        End If

        ' Revit stores lengths in feet, and 304.8 / 1000 turns feet into metres; for example a
        ' stored value of 1.5 and a base point Min.Z of 10 ft give 1.5 + 3.048 = 4.548.
        Dim projZeroHeight As Double = prjZrdp + prjBaesBase.Z * 304.8 / 1000

        Return projZeroHeight
    End Function

    Public Shared Function GetProjectSettingFeature() As Collection
        ' Returns the four PROJECT_SETTING values keyed by their own setting names, so callers can
        ' read them by name, for example features("PROJECT_SETTING_2").
        Dim features As New Collection
        Dim setting1 As String = SqlDbOperating.DBOperationClass.GetPrj_Information("PROJECT_SETTING_1")
        Dim setting2 As String = SqlDbOperating.DBOperationClass.GetPrj_Information("PROJECT_SETTING_2")
        Dim setting3 As String = SqlDbOperating.DBOperationClass.GetPrj_Information("PROJECT_SETTING_3")
        Dim setting4 As String = SqlDbOperating.DBOperationClass.GetPrj_Information("PROJECT_SETTING_4")
        features.Add(setting1, "PROJECT_SETTING_1")
        features.Add(setting2, "PROJECT_SETTING_2")
        features.Add(setting3, "PROJECT_SETTING_3")
        features.Add(setting4, "PROJECT_SETTING_4")
        Return features
    End Function

    '工程信息参数
    Public Shared Function GetZrdpbg() As Double
        ' In single-component mode the ±0 elevation is worked out exactly as in GetProjZrdpbg;
        ' otherwise the shared Zrdp value is returned unchanged.
        Dim resultZrdp As Double = 0.000

        If IsSingleComponentCalc Then
            Dim projZrdp As String = ""
            projZrdp = SqlDbOperating.DBOperationClass.GetPrj_Information(g_str.ProjZero)
            Dim prjZrdp As Double = 0
            If projZrdp IsNot Nothing AndAlso projZrdp.Length > 0 AndAlso IsNumeric(projZrdp) Then prjZrdp = projZrdp

            Dim prjBaesBase = New XYZ(0, 0, 0)
            Dim prjBaesBaseMax = New XYZ(0, 0, 0)
            Dim basePointList As List(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(BasePoint)).OfCategory(BuiltInCategory.OST_ProjectBasePoint).ToElements()
            If basePointList IsNot Nothing AndAlso basePointList.Count > 0 Then
                Dim basePoint As BasePoint = basePointList(0)
                Dim worldBox As BoundingBoxXYZ = basePoint.BoundingBox(m_doc.GetElement(basePoint.OwnerViewId))
                If worldBox IsNot Nothing Then prjBaesBase = worldBox.Min : prjBaesBaseMax = worldBox.Max
            End If

            Dim calcZrdp As Double = prjZrdp + prjBaesBase.Z * 304.8 / 1000
            resultZrdp = calcZrdp
        Else
            resultZrdp = Zrdp
        End If

        Return resultZrdp
    End Function

    Public Shared Function GetHjdElemInGroup(doc As Document, groupElem As Element) As Element
        ' Picks one family instance from a group: first one whose attached host is a waist or
        ' upper girder, otherwise the first one lying on a nearly level curve, otherwise Nothing.
        Dim familyInstanceIdlist As New List(Of ElementId)
        ' A non-group element leaves the list empty, so the method returns Nothing.
        If TypeOf groupElem Is Group Then
            Dim children As List(Of ElementId) = DirectCast(groupElem, Group).GetMemberIds
            For Each singleChildId In children
                If TypeOf doc.GetElement(singleChildId) Is FamilyInstance Then
                    familyInstanceIdlist.Add(singleChildId)
                End If
            Next
        End If
        If familyInstanceIdlist Is Nothing OrElse familyInstanceIdlist.Count = 0 Then
            Return Nothing
        End If
        For Each singleFamilyInstanceId In familyInstanceIdlist
            Dim singleFamilyInstance = doc.GetElement(singleFamilyInstanceId)
            If singleFamilyInstance Is Nothing Then
                Continue For
            End If
            Dim hostElemIdStr As String = RevitLib.RevitDBOClass.GetProperValue(singleFamilyInstance, m_doc, g_str.ComponentAttachComponetId)
            If hostElemIdStr Is Nothing OrElse hostElemIdStr.Length = 0 Then
                Continue For
            End If
            ' The host id is read as text and converted with CInt, so it must hold an integer
            ' element id.
            Dim hostElem As Element = m_doc.GetElement(New ElementId(CInt(hostElemIdStr)))
            If hostElem Is Nothing Then
                Continue For
            End If
            Dim componnetJslx As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(hostElem, m_doc, ElevationLib.JSLXStr)
            ' This first pass wins over the geometric test below, even when a level instance comes
            ' earlier in the member list.
            If componnetJslx = ElevationLib.structWaistGirder OrElse componnetJslx = ElevationLib.structUpGirder Then
                Return singleFamilyInstance
            End If
        Next
        For Each singleFamilyInstanceId In familyInstanceIdlist
            Dim singleFamilyInstance = doc.GetElement(singleFamilyInstanceId)
            Dim locate = singleFamilyInstance.Location
            If TypeOf locate Is LocationCurve Then
                Dim curve = DirectCast(locate, LocationCurve).Curve
                Dim beginZ = curve.GetEndPoint(0).Z
                Dim endZ = curve.GetEndPoint(1).Z
                ' The ends must differ by less than 0.01 ft in height for the curve to count as
                ' level.
                If Math.Abs(beginZ - endZ) < 0.01 Then
                    Return singleFamilyInstance
                End If
            End If
        Next
        Return Nothing
    End Function

    Public Shared Function GetZmElemInGroup(doc As Document, groupElem As Element) As Element
        ' Returns the first Wall member of a group, in the order GetMemberIds gives, or Nothing
        ' when the element is not a group or has no walls.
        Dim zmIdList As New List(Of ElementId)
        If TypeOf groupElem Is Group Then
            Dim children As List(Of ElementId) = DirectCast(groupElem, Group).GetMemberIds
            For Each singleChildId In children
                If TypeOf doc.GetElement(singleChildId) Is Wall Then
                    zmIdList.Add(singleChildId)
                End If
            Next
        End If
        If zmIdList Is Nothing OrElse zmIdList.Count = 0 Then
            Return Nothing
        End If
        Dim result As Element = doc.GetElement(zmIdList(0))
        Return result
    End Function

    ''' <summary>
    ''' Finds the host of an attached element and returns it through hostElem; hostElem is assigned
    ''' only when True is returned, so on False the caller's value is kept.
    ''' </summary>
    Public Shared Function IsAttachElem(attachElem As Element, ByRef hostElem As Element) As Boolean
        If attachElem Is Nothing Then
            Return False
        End If
        Dim hostElemIdStr As String = ""
        Dim attachComponentClass As String = MemoryProperDataClass.GetComponentClassName(attachElem, m_doc, ElevationLib.JSLXStr)
        ' A group counts as attached through its first wall member, and only when that wall's
        ' component class is structWall; otherwise control falls through to the class test below
        ' using the group's own class.
        If TypeOf attachElem Is Group Then
            Dim newHostElem As Element = GetZmElemInGroup(m_doc, attachElem)
            If newHostElem IsNot Nothing AndAlso MemoryProperDataClass.GetComponentClassName(newHostElem, m_doc, ElevationLib.JSLXStr) = ElevationLib.structWall Then
                hostElemIdStr = RevitLib.RevitDBOClass.GetProperValue(newHostElem, m_doc, g_str.ComponentAttachComponetId)
                If hostElemIdStr Is Nothing OrElse hostElemIdStr.Length = 0 Then
                    Return False
                End If
                Dim newHostElemId = New ElementId(CInt(hostElemIdStr))
                Dim newHostElemObj = m_doc.GetElement(newHostElemId)
                If newHostElemObj Is Nothing Then
                    Return False
                End If
                hostElem = newHostElemObj
                Return True
            End If
        ElseIf TypeOf attachElem Is SlabEdge Then
            If attachComponentClass <> "" Then
                Return False
            End If
            hostElemIdStr = GetExtensibleStorageValue(attachElem, g_str.ComponentAttachComponetId)
            If hostElemIdStr Is Nothing OrElse hostElemIdStr.Length = 0 Then
                Return False
            End If
            Dim newHostElemId = New ElementId(CInt(hostElemIdStr))
            Dim newHostElemObj = m_doc.GetElement(newHostElemId)
            If newHostElemObj Is Nothing Then
                Return False
            End If
            hostElem = newHostElemObj
            Return True
        End If
        ' Among classified elements only structCJBTLASymbol resolves a host; structBlockLASymbol
        ' and all other classes give False.
        Select Case attachComponentClass
            Case structCJBTLASymbol
                hostElemIdStr = RevitLib.RevitDBOClass.GetProperValue(attachElem, m_doc, g_str.ComponentAttachComponetId)
                If hostElemIdStr Is Nothing OrElse hostElemIdStr.Length = 0 Then
                    Return False
                End If
                Dim newHostElemId = New ElementId(CInt(hostElemIdStr))
                Dim newHostElemObj = m_doc.GetElement(newHostElemId)
                If newHostElemObj Is Nothing Then
                    Return False
                End If
                hostElem = newHostElemObj
                Return True
            Case structBlockLASymbol
            Case Else

        End Select
        Return False
    End Function

    ''' <summary>
    ''' Walks the element's extensible storage schemas and returns the first non-empty string in the
    ''' field named key; the result is empty when nothing is found.
    ''' </summary>
    Public Shared Function GetExtensibleStorageValue(elem As Element, key As String) As String
        Dim strValue As String = String.Empty
        For Each sguid In elem.GetEntitySchemaGuids
            Dim entity = elem.GetEntity(Autodesk.Revit.DB.ExtensibleStorage.Schema.Lookup(sguid))
            Try
                ' The search stops and returns what it has at the first schema whose entity is
                ' Nothing or which has no fields, without looking at later schemas.
                If entity Is Nothing OrElse Autodesk.Revit.DB.ExtensibleStorage.Schema.Lookup(sguid).ListFields.Count = 0 Then
                    Return strValue
                End If
                Dim field = Autodesk.Revit.DB.ExtensibleStorage.Schema.Lookup(sguid).GetField(key)
                strValue = entity.Get(Of String)(field)
                If strValue IsNot Nothing AndAlso strValue.Length > 0 Then Return strValue
            Catch ex As Exception
            End Try
        Next
        Return strValue
    End Function


    ''' <summary>
    ''' Converts only the first Line or Arc of the railing path into a graphics block; other curve
    ''' types before it are skipped, and Nothing is returned when there is no such segment or the
    ''' element is not a railing.
    ''' </summary>
    Private Function GetHandRailsGraphy(rail As Element) As CadLib.GraphicsBlock
        Dim colLine As New Collection
        If TypeOf rail Is Railing Then
            Dim path As List(Of Curve) = DirectCast(rail, Railing).GetPath
            If path IsNot Nothing AndAlso path.Count > 0 Then
                For j = 0 To path.Count - 1
                    Dim srcCurve As Curve = path(j)
                    If TypeOf srcCurve Is Line Then
                        colLine.Add(DirectCast(srcCurve, Line))
                        Exit For
                    ElseIf TypeOf srcCurve Is Arc Then
                        colLine.Add(DirectCast(srcCurve, Arc))
                        Exit For
                    End If
                Next
            End If
        End If
        If colLine Is Nothing OrElse colLine.Count = 0 Then Return Nothing
        Dim railGraphy As CadLib.GraphicsBlock = Nothing
        Graphics2DLib.Graphics2D.GetGraphyByObjCol(colLine, railGraphy)
        Return railGraphy
    End Function

    ''' <summary>
    ''' Builds a graphics block from a stair path, using the first run of a Stairs element or the
    ''' StairsRun itself, and returns the first path curve that gives a non-Nothing block.
    ''' </summary>
    Public Function GetStairsGraphy(elm As Element) As CadLib.GraphicsBlock
        If TypeOf elm Is Stairs Then
            Dim stairsArr As List(Of ElementId) = DirectCast(elm, Stairs).GetStairsRuns()
            If Not stairsArr Is Nothing AndAlso stairsArr.Count > 0 Then
                Dim singleElm = CType(m_doc.GetElement(stairsArr(0)), StairsRun)
                ' Each curve of the loop is converted alone in a fresh collection, so the result
                ' is one segment, not the whole path.
                Dim curveArray = singleElm.GetStairsPath().GetCurveLoopIterator
                Do While curveArray.MoveNext
                    Dim colLine As New Collection
                    If TypeOf curveArray.Current Is Line Then
                        colLine.Add(DirectCast(curveArray.Current, Line))
                    ElseIf TypeOf curveArray.Current Is Arc Then
                        colLine.Add(DirectCast(curveArray.Current, Arc))
                    End If

                    Dim stairsGraphy As CadLib.GraphicsBlock = Nothing
                    Graphics2DLib.Graphics2D.GetGraphyByObjCol(colLine, stairsGraphy)
                    If Not stairsGraphy Is Nothing Then
                        Return stairsGraphy
                    End If
                Loop
            End If
        ElseIf TypeOf elm Is StairsRun Then
            Dim curveArray = DirectCast(elm, StairsRun).GetStairsPath().GetCurveLoopIterator
            Do While curveArray.MoveNext
                Dim colLine As New Collection
                If TypeOf curveArray.Current Is Line Then
                    colLine.Add(DirectCast(curveArray.Current, Line))
                ElseIf TypeOf curveArray.Current Is Arc Then
                    colLine.Add(DirectCast(curveArray.Current, Arc))
                End If

                Dim stairsGraphy As CadLib.GraphicsBlock = Nothing
                Graphics2DLib.Graphics2D.GetGraphyByObjCol(colLine, stairsGraphy)
                If Not stairsGraphy Is Nothing Then
                    Return stairsGraphy
                End If
            Loop
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Passes False as the last argument to LayerObjectClass.GetExtenGraphy and returns the result
    ''' through reGraphy.
    ''' </summary>
    Public Sub GetExtenGraphy(graphy As GraphicsBlock, length As Double, ByRef reGraphy As GraphicsBlock)
        LayerObjectClass.GetExtenGraphy(graphy, length, reGraphy, False)
    End Sub

    ''' <summary>
    ''' Integer form of IsCrossDouble: gives the overlap length of the ranges [downHeight1,
    ''' upheight1] and [downHeight2, upheight2] in CrossHeight, and 0 with False when they do not
    ''' overlap.
    ''' </summary>
    Public Shared Function IsCross(upheight1 As Integer, downHeight1 As Integer, ByVal upheight2 As Integer, _
                                   downHeight2 As Integer, ByRef CrossHeight As Integer) As Boolean
        CrossHeight = 0
        Dim llHeight As Double = 0
        If IsCrossDouble(upheight1, downHeight1, upheight2, downHeight2, llHeight) Then
            CrossHeight = CInt(llHeight) : Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Overlap = lower top minus higher bottom; for example tops 3000 and 2000 with bottoms 1000
    ''' and 500 give 2000 - 1000 = 1000.
    ''' </summary>
    Private Shared Function IsCrossDouble(upheight1 As Double, downHeight1 As Double, ByVal upheight2 As Double, _
                                   downHeight2 As Double, ByRef CrossHeight As Double) As Boolean
        CrossHeight = 0
        If upheight1 > upheight2 Then
            ' The check is strict, so ranges that only touch (upheight2 = downHeight1) do not
            ' count as crossing.
            If upheight2 > downHeight1 Then
                If downHeight1 > downHeight2 Then
                    CrossHeight = upheight2 - downHeight1
                Else
                    CrossHeight = upheight2 - downHeight2
                End If
                Return True
            Else
                Return False
            End If
        ElseIf upheight1 < upheight2 Then
            If upheight1 > downHeight2 Then
                If downHeight1 > downHeight2 Then
                    CrossHeight = upheight1 - downHeight1
                Else
                    CrossHeight = upheight1 - downHeight2
                End If
                Return True
            Else
                Return False
            End If
        Else
            ' Equal tops always count as crossing, and the overlap is measured from the higher of
            ' the two bottoms.
            If downHeight1 >= downHeight2 Then
                CrossHeight = upheight1 - downHeight1
            Else
                CrossHeight = upheight2 - downHeight2
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' On overlap returns the range that covers both, made of the higher top and the lower bottom;
    ''' for 3000/1000 and 2000/500 that is 3000/500. The outputs are not set when False is returned.
    ''' </summary>
    Public Function IsCrossMax(upheight1 As Integer, downHeight1 As Integer, ByVal upheight2 As Integer, _
                                   downHeight2 As Integer, ByRef rUpHeight As Integer, ByRef rDownHeight As Integer) As Boolean
        If upheight1 > upheight2 Then
            If upheight2 > downHeight1 Then
                If downHeight1 > downHeight2 Then
                    rUpHeight = upheight1
                    rDownHeight = downHeight2
                Else
                    rUpHeight = upheight1
                    rDownHeight = downHeight1
                End If
                Return True
            Else
                Return False
            End If
        ElseIf upheight1 < upheight2 Then
            If upheight1 > downHeight2 Then
                If downHeight1 > downHeight2 Then
                    rUpHeight = upheight2
                    rDownHeight = downHeight2
                Else
                    rUpHeight = upheight2
                    rDownHeight = downHeight1
                End If
                Return True
            Else
                Return False
            End If
        Else
            If downHeight1 >= downHeight2 Then
                rUpHeight = upheight2
                rDownHeight = downHeight2
            Else
                rUpHeight = upheight1
                rDownHeight = downHeight1
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' On overlap returns the shared part itself, made of the lower top and the higher bottom; for
    ''' 3000/1000 and 2000/500 that is 2000/1000. The outputs are not set when False is returned.
    ''' </summary>
    Public Function IsCrossAbsoluteHeight(upheight1 As Integer, downHeight1 As Integer, ByVal upheight2 As Integer, _
                                   downHeight2 As Integer, ByRef rUpHeight As Integer, ByRef rDownHeight As Integer) As Boolean
        If upheight1 > upheight2 Then
            If upheight2 > downHeight1 Then
                If downHeight1 > downHeight2 Then
                    rUpHeight = upheight2 : rDownHeight = downHeight1
                Else
                    rUpHeight = upheight2 : rDownHeight = downHeight2
                End If
                Return True
            Else
                Return False
            End If
        ElseIf upheight1 < upheight2 Then
            If upheight1 > downHeight2 Then
                If downHeight1 > downHeight2 Then
                    rUpHeight = upheight1 : rDownHeight = downHeight1
                Else
                    rUpHeight = upheight1 : rDownHeight = downHeight2
                End If
                Return True
            Else
                Return False
            End If
        Else
            If downHeight1 >= downHeight2 Then
                rUpHeight = upheight1
                rDownHeight = downHeight1
            Else
                rUpHeight = upheight2
                rDownHeight = downHeight2
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Sums how much of [downHeight, upheight] is covered by the ranges in upHs/downHs, first
    ''' trimming those ranges against each other so that shared height is counted once; downHs must
    ''' be at least as long as upHs.
    ''' </summary>
    Public Function GetCrossHeight(upheight As Integer, downHeight As Integer, ByVal upHs As Integer(), downHs As Integer()) As Integer
        If upHs Is Nothing OrElse upHs.Length = 0 Then Return 0
        Dim lh As Integer = 0
        ' The pair pass writes into the caller's arrays, since arrays are passed as references; a
        ' range set to 0/0 is treated as removed and skipped.
        For i = 0 To upHs.Length - 2
            Dim newUpH As Integer = upHs(i)
            Dim newDownH As Integer = downHs(i)
            If newUpH = 0 AndAlso newDownH = 0 Then Continue For
            For j = i + 1 To upHs.Length - 1
                Dim uph As Integer = upHs(j)
                Dim downh As Integer = downHs(j)
                If uph = 0 AndAlso downh = 0 Then Continue For
                If newUpH > uph Then
                    If uph > newDownH Then
                        ' Range j sticks out below range i, so its top is cut down to i's bottom;
                        ' a range j lying wholly inside i is removed instead.
                        If newDownH > downh Then
                            uph = newDownH : downh = downh
                            upHs(j) = uph
                            downHs(j) = downh
                        Else
                            upHs(j) = 0
                            downHs(j) = 0
                        End If
                    End If
                ElseIf newUpH < uph Then
                    If newUpH > downh Then
                        ' Range i lies wholly inside range j, so i is removed and its inner loop
                        ' ends.
                        If newDownH > downh Then
                            upHs(i) = 0
                            downHs(i) = 0
                            Exit For
                        Else
                            ' Range j reaches above range i, so its bottom is raised to i's top;
                            ' for i = 1000..2000 and j = 1500..2500, j becomes 2000..2500.
                            uph = uph : downh = newUpH
                            upHs(j) = uph
                            downHs(j) = downh
                        End If
                    End If
                Else
                    ' With equal tops the range with the higher or equal bottom is contained in
                    ' the other and is removed.
                    If newDownH >= downh Then
                        upHs(i) = 0
                        downHs(i) = 0
                        Exit For
                    Else
                        upHs(j) = 0
                        downHs(j) = 0
                    End If
                End If
            Next
        Next
        Dim resultCrossHeight As Integer = 0
        ' Continuing the example above with target 0..3000, the trimmed ranges add 1000 + 500 =
        ' 1500; removed 0/0 entries add nothing.
        For n = 0 To upHs.Length - 1
            Dim singleH As Integer = 0
            If IsCross(upheight, downHeight, upHs(n), downHs(n), singleH) Then
                resultCrossHeight += singleH
            End If
        Next
        Return resultCrossHeight
    End Function

    Public Function IsAnPoleAndGrider(Fno As Integer, Fid As Integer, colWall As Collection) As Boolean
        Dim result As Boolean = False
        Return result
    End Function

    Private Function IsRevitGirder(girder As Element) As Boolean
        ' True when the name of the element's built-in category matches structblockLASymbol.
        If CType(girder.Category.Id.IntegerValue, BuiltInCategory).ToString = ElevationLib.structblockLASymbol Then
            Return True
        End If

        Return False
    End Function

End Class
