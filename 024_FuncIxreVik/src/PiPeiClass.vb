' Turns floor-range strings such as "基础~3.6" into a Collection that maps each distinct floor token
' to a floor number, then uses that Collection to prefix level names with floor numbers.
' GetFloorNumCol first lets GetFloorLevels append level elevations read from the Revit document in
' doc, converted from feet to metres, and then numbers every token through the Collection overload
' of OrderByLeve. Both OrderByLeve overloads parse the same way: tokens are deduplicated, mapped
' to heights (numbers as written, 基础 or 地下室 as -100, 屋面 as 500) and sorted ascending.
' GetPPfloorNum needs the Collection built by GetFloorNumCol, while JXLeve parses a single range
' into lower and upper heights on its own.
Imports Autodesk.Revit.DB
Imports CxFmCommon
Imports GraphicsMathLib
Imports RevitLibIxreVik

Public Class PiPeiClass
    ''' <summary>
    ''' 获取容器内的信息与楼层序列的匹配树
    ''' </summary>
    Public Sub GetFloorNumCol(ByVal levelstrs() As String, ByRef floorNumCol As Collection)
        ' GetFloorLevels may lengthen levelstrs in place, so the numbering below also covers model
        ' elevations; Nothing or an empty array is left as is and yields an empty Collection.
        GetFloorLevels(levelstrs)
        OrderByLeve(levelstrs, floorNumCol)
    End Sub
    ''' <summary>
    ''' Appends model level elevations, as text in metres, after the caller's entries; the caller's
    ''' array is replaced because it is passed ByRef and resized.
    ''' </summary>
    Private Sub GetFloorLevels(ByRef levelstrs() As String)
        If levelstrs Is Nothing Then Exit Sub
        If levelstrs.Length = 0 Then Exit Sub
        Dim modelstrs() As String = Nothing
        ' GetRevitFloor supplies the floors, and each mElementId is resolved to a Level through
        ' doc.
        Dim floors As List(Of FloorDefinition) = RevitDBOClass.GetRevitFloor(doc)
        For Each tempfc In floors
            Dim temfc As Level = doc.GetElement(tempfc.mElementId)
            ' Elevation is in feet; times 304.8 gives millimetres and dividing by 1000 gives
            ' metres, e.g. 11.811 ft becomes about 3.6.
            Dim tempEle As Double = temfc.Elevation * 304.8 / 1000
            If modelstrs Is Nothing Then
                ReDim modelstrs(0)
            Else
                ' Grows the array by one slot; ReDim Preserve copies the existing items on every
                ' call.
                ReDim Preserve modelstrs(modelstrs.Length)
            End If
            modelstrs(modelstrs.Length - 1) = ComponentMath.CTDbl(tempEle)
        Next
        Dim xn() As Integer = Nothing
        Dim modelheight() As Double = Nothing
        ' The sorted heights are used only for their lowest values; with no model levels
        ' modelheight stays Nothing.
        OrderByLeve(modelstrs, modelheight)
        Dim levelheight() As Double = Nothing
        OrderByLeve(levelstrs, levelheight)
        Dim levelsNew() As String = Nothing
        If Not levelheight Is Nothing Then
            ' -100 means the lowest listed token is a foundation or basement.
            If levelheight(0) = -100 Then
                If Not modelheight Is Nothing Then
                    ' When the listed level above the foundation is higher than the lowest model
                    ' elevation, that lowest model elevation is left out. Example: levels
                    ' {"基础~3.6"} give heights {-100, 3.6}; model texts {"0", "3.6", "7.2"} have
                    ' lowest 0 < 3.6, so levelsNew is {"3.6", "7.2"} and levelstrs ends as
                    ' {"基础~3.6", "3.6", "7.2"}.
                    If levelheight.Length > 1 AndAlso levelheight(1) > modelheight(0) Then
                        For i = 0 To modelstrs.Length - 1
                            ' Matches by text, so the skip depends on the stored string equalling
                            ' the Double's ToString form.
                            If modelstrs(i) = modelheight(0).ToString Then
                                Continue For
                            End If
                            If levelsNew Is Nothing Then
                                ReDim levelsNew(0)
                            Else
                                ReDim Preserve levelsNew(levelsNew.Length)
                            End If
                            levelsNew(levelsNew.Length - 1) = modelstrs(i)
                        Next
                    End If
                End If
            End If
        End If
        ' Either the filtered list or, when no filtering applied, every model elevation is
        ' appended; repeats of the caller's own tokens are dropped later by OrderByLeve.
        If Not levelsNew Is Nothing Then
            For i = 0 To levelsNew.Length - 1
                ReDim Preserve levelstrs(levelstrs.Length)
                levelstrs(levelstrs.Length - 1) = levelsNew(i)
            Next
        Else
            If Not modelstrs Is Nothing Then
                For i = 0 To modelstrs.Length - 1
                    ReDim Preserve levelstrs(levelstrs.Length)
                    levelstrs(levelstrs.Length - 1) = modelstrs(i)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' 获取高度上下限
    ''' </summary>
    Public Sub JXLeve(ByVal levelstr As String, ByRef downheight As Double, ByRef upheight As Double)
        ' Both bounds start at 0, which is also the result for Nothing, empty text or text that
        ' does not split into exactly two parts on "~".
        downheight = 0
        upheight = 0
        If levelstr Is Nothing Then Exit Sub
        If levelstr = "" Then Exit Sub
        Dim strs() As String = levelstr.Split("~")
        Dim xn() As Integer = Nothing
        If strs.Length = 2 Then
            Dim tempstr As String = strs(0)
            ' Numeric text is taken as the height itself, e.g. "3.6~7.2" gives 3.6 and 7.2.
            If IsNumeric(tempstr) Then
                downheight = CType(tempstr, Double)
            Else
                ' Keywords set a fixed bound whichever side they appear on: 基础 or 地下室 sets
                ' downheight to -100 and 屋面 sets upheight to 500, so "基础~3.6" yields -100 and 3.6.
                If tempstr.Contains("基础") OrElse tempstr.Contains("地下室") Then
                    downheight = -100
                ElseIf tempstr.Contains("屋面") Then
                    upheight = 500
                Else
                    ' Any other text resets both bounds and stops, even when the other side was
                    ' already parsed.
                    downheight = 0
                    upheight = 0
                    Exit Sub
                End If

            End If
            ' The upper side is read second, so a number here overwrites an upheight of 500 set
            ' from the lower side.
            tempstr = strs(1)
            If IsNumeric(tempstr) Then
                upheight = CType(tempstr, Double)
            Else
                If tempstr.Contains("基础") OrElse tempstr.Contains("地下室") Then
                    downheight = -100
                ElseIf tempstr.Contains("屋面") Then
                    upheight = 500
                Else
                    downheight = 0
                    upheight = 0
                    Exit Sub
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' 根据容器内的字符串信息生成数字序列
    ''' </summary>
    Private Sub OrderByLeve(ByVal levelstr() As String, ByRef orderNums() As Double)
        ' Leaves orderNums untouched when there is no input or no usable token, so callers must
        ' test it for Nothing.
        If levelstr Is Nothing Then Exit Sub
        Dim newflrstr() As String = Nothing
        Dim haveHao As Boolean = False
        Dim flrCol As New Collection  '只用于判断output中是否有重复层
        ' Each entry is split on "~"; single tokens containing 高 or 号 are skipped, entries with
        ' more than two parts are ignored, and every other token is kept once in first-seen order.
        For i = 0 To levelstr.Length - 1
            Dim str As String = levelstr(i)
            Dim lvstr() As String = str.Split("~")
            Dim xn() As Integer = Nothing
            If lvstr.Length = 1 Then
                If lvstr(0).Contains("高") Then
                    Continue For
                ElseIf lvstr(0).Contains("号") Then
                    haveHao = True
                    Continue For
                Else
                    ' flrCol keys give the duplicate check, so "3.6" appearing in two ranges
                    ' yields one token.
                    If flrCol.Contains(lvstr(0)) Then
                        Continue For
                    Else
                        flrCol.Add(lvstr(0), lvstr(0))
                        If newflrstr Is Nothing Then
                            ReDim newflrstr(0)
                        Else
                            ReDim Preserve newflrstr(newflrstr.Length)
                        End If
                        newflrstr(newflrstr.Length - 1) = lvstr(0)
                    End If
                End If
            ElseIf lvstr.Length = 2 Then
                ' Both ends of a range become tokens, e.g. "0~3.6" adds "0" and "3.6".
                If Not flrCol.Contains(lvstr(0)) Then
                    flrCol.Add(lvstr(0), lvstr(0))
                    If newflrstr Is Nothing Then
                        ReDim newflrstr(0)
                    Else
                        ReDim Preserve newflrstr(newflrstr.Length)
                    End If
                    newflrstr(newflrstr.Length - 1) = lvstr(0)
                End If
                If flrCol.Contains(lvstr(1)) Then
                    Continue For
                Else
                    flrCol.Add(lvstr(1), lvstr(1))
                    If newflrstr Is Nothing Then
                        ReDim newflrstr(0)
                    Else
                        ReDim Preserve newflrstr(newflrstr.Length)
                    End If
                    newflrstr(newflrstr.Length - 1) = lvstr(1)
                End If
            End If
        Next
        If newflrstr Is Nothing OrElse newflrstr.Length = 0 Then Exit Sub
        ' Replaces the caller's array; tokens that are neither numeric nor a known keyword keep
        ' the default height 0.
        ReDim orderNums(newflrstr.Length - 1)
        For i = 0 To newflrstr.Length - 1
            Dim temp As String = newflrstr(i)
            If IsNumeric(temp) Then
                orderNums(i) = CType(temp, Double)
            Else
                If temp.Contains("基础") OrElse temp.Contains("地下室") Then
                    orderNums(i) = -100
                ElseIf temp.Contains("屋面") Then
                    orderNums(i) = 500
                Else
                End If
            End If
        Next
        ' Exchange sort into ascending height; newflrstr is swapped in step so each token stays
        ' paired with its height.
        For i = 0 To orderNums.Length - 2
            For j = i To orderNums.Length - 1
                If orderNums(i) > orderNums(j) Then
                    Dim t As Double = orderNums(i)
                    orderNums(i) = orderNums(j)
                    orderNums(j) = t
                    Dim tt As String = newflrstr(i)
                    newflrstr(i) = newflrstr(j)
                    newflrstr(j) = tt
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' 根据容器内的字符串信息生成楼层号集合
    ''' </summary>
    Private Sub OrderByLeve(ByVal levelstr() As String, ByRef floorNumCol As Collection)
        floorNumCol = New Collection
        If levelstr Is Nothing Then Exit Sub
        Dim newflrstr() As String = Nothing
        Dim haveHao As Boolean = False
        Dim flrCol As New Collection  '只用于判断output中是否有重复层
        Dim orderNums() As Double
        Dim temporderNums() As Integer
        ' Token collection and sorting repeat the Double overload; only the numbering after the
        ' sort is added.
        For i = 0 To levelstr.Length - 1
            Dim str As String = levelstr(i)
            Dim lvstr() As String = str.Split("~")
            Dim xn() As Integer = Nothing
            If lvstr.Length = 1 Then
                If lvstr(0).Contains("高") Then
                    Continue For
                ElseIf lvstr(0).Contains("号") Then
                    haveHao = True
                    Continue For
                Else
                    If flrCol.Contains(lvstr(0)) Then
                        Continue For
                    Else
                        flrCol.Add(lvstr(0), lvstr(0))
                        If newflrstr Is Nothing Then
                            ReDim newflrstr(0)
                        Else
                            ReDim Preserve newflrstr(newflrstr.Length)
                        End If
                        newflrstr(newflrstr.Length - 1) = lvstr(0)
                    End If
                End If
            ElseIf lvstr.Length = 2 Then
                If Not flrCol.Contains(lvstr(0)) Then
                    flrCol.Add(lvstr(0), lvstr(0))
                    If newflrstr Is Nothing Then
                        ReDim newflrstr(0)
                    Else
                        ReDim Preserve newflrstr(newflrstr.Length)
                    End If
                    newflrstr(newflrstr.Length - 1) = lvstr(0)
                End If
                If flrCol.Contains(lvstr(1)) Then
                    Continue For
                Else
                    flrCol.Add(lvstr(1), lvstr(1))
                    If newflrstr Is Nothing Then
                        ReDim newflrstr(0)
                    Else
                        ReDim Preserve newflrstr(newflrstr.Length)
                    End If
                    newflrstr(newflrstr.Length - 1) = lvstr(1)
                End If
            End If
        Next
        If newflrstr Is Nothing OrElse newflrstr.Length = 0 Then Exit Sub
        ReDim orderNums(newflrstr.Length - 1)
        For i = 0 To newflrstr.Length - 1
            Dim temp As String = newflrstr(i)
            If IsNumeric(temp) Then
                orderNums(i) = CType(temp, Double)
            Else
                If temp.Contains("基础") OrElse temp.Contains("地下室") Then
                    orderNums(i) = -100
                ElseIf temp.Contains("屋面") Then
                    orderNums(i) = 500
                Else
                End If
            End If
        Next
        For i = 0 To orderNums.Length - 2
            For j = i To orderNums.Length - 1
                If orderNums(i) > orderNums(j) Then
                    Dim t As Double = orderNums(i)
                    orderNums(i) = orderNums(j)
                    orderNums(j) = t
                    Dim tt As String = newflrstr(i)
                    newflrstr(i) = newflrstr(j)
                    newflrstr(j) = tt
                End If
            Next
        Next
        '根据在资料中顺序赋值
        ReDim temporderNums(orderNums.Length - 1)
        ' The first non-negative height, the lowest level at or above ground, is numbered 1 and
        ' the loop stops after numbering outward from it; if every height is negative, all numbers
        ' stay 0.
        For i = 0 To orderNums.Length - 1
            If orderNums(i) >= 0 Then
                Dim t As Integer = 1
                temporderNums(i) = t
                If i > 0 Then
                    ' Walking down, each distinct lower height takes the next lower number with 0
                    ' skipped, while heights within 0.001 of the one above share its number.
                    ' Example: sorted {-6, -3, 0, 3} gives 0 → 1, -3 → -1, -6 → -2.
                    For j = i - 1 To 0 Step -1
                        If Math.Abs(orderNums(j + 1) - orderNums(j)) < 0.001 Then
                            temporderNums(j) = t
                        Else
                            t -= 1
                            If t = 0 Then
                                t = -1
                            End If
                            temporderNums(j) = t
                        End If
                    Next
                End If
                t = 1
                ' Walking up, each distinct higher height adds one, so the example continues with
                ' 3 → 2; tokens such as "3.6" and "3.60" with equal heights share a number.
                For j = i + 1 To orderNums.Length - 1
                    If Math.Abs(orderNums(j - 1) - orderNums(j)) < 0.001 Then
                        temporderNums(j) = t
                    Else
                        t += 1
                        temporderNums(j) = t
                    End If
                Next
                Exit For
            End If
        Next
        ' A single token containing 号 anywhere in the input makes every number -1.
        If haveHao = True Then
            For i = 0 To temporderNums.Length - 1
                temporderNums(i) = -1
            Next
        End If
        ' Keys are the token texts and values their floor numbers; the keys are unique because
        ' flrCol filtered duplicates.
        For i = 0 To newflrstr.Length - 1
            floorNumCol.Add(temporderNums(i), newflrstr(i))
        Next

    End Sub
    ''' <summary>
    ''' 将楼层号显现到3D图的标注内
    ''' </summary>
    Public Sub GetPPfloorNum(ByVal floorNumCol As Collection, ByRef levelName As String)
        ' Leaves levelName unchanged when any part is not a key in floorNumCol or when it splits
        ' into more than two parts.
        Dim tempstrs() As String = levelName.Split("~")
        Dim xn() As Integer = Nothing
        If tempstrs.Length = 1 Then
            If Not floorNumCol.Contains(tempstrs(0)) Then
                Exit Sub
            Else
                ' A single level is labelled with its number plus one, e.g. "3.6" numbered 2
                ' becomes "3(3.6)".
                levelName = CType(CInt(floorNumCol(tempstrs(0))) + 1, String) & "(" & levelName & ")"
            End If
        ElseIf tempstrs.Length = 2 Then
            If Not floorNumCol.Contains(tempstrs(0)) OrElse Not floorNumCol.Contains(tempstrs(1)) Then
                Exit Sub
            Else
                Dim downNum As Integer = CType(floorNumCol(tempstrs(0)), Integer)
                Dim upNum As Integer = CType(floorNumCol(tempstrs(1)), Integer)
                ' Adjacent numbers label only the upper floor, e.g. "0~3.6" numbered 1 and 2 gives
                ' "2(0~3.6)".
                If (upNum - downNum = 1) Then
                    levelName = upNum.ToString & "(" & levelName & ")"
                Else
                    '起始状态
                    If downNum = -1 Then
                        ' A range from -1 spans the skipped 0, so -1 to 1 is labelled floor 1
                        ' alone and -1 to 3 becomes "1~3", e.g. "基础~7.2" gives "1~3(基础~7.2)".
                        If upNum = 1 Then
                            levelName = CType(upNum, String) & "(" & levelName & ")"
                        Else
                            levelName = CType(1, String) & "~" & CType(upNum, String) & "(" & levelName & ")"
                        End If
                    Else
                        ' Other ranges start one above the lower number, e.g. numbers 1 and 3 give
                        ' "2~3(...)".
                        levelName = CType(downNum + 1, String) & "~" & CType(upNum, String) & "(" & levelName & ")"
                    End If
                End If
            End If
        End If
    End Sub
End Class
