' Shared helpers for a Revit drawing add-in that turn floor numbers into Chinese numeral labels
' and back, collect element ids by component class name, and apply per-element graphic overrides
' taken from a list of picture styles. SetElement picks a component list from the view type's
' name, asks GeteleidByClassname for the matching ids, builds an ElementViewSetting with
' GetelemSetting and passes it to SetElementOverrides. Most of these methods read the document
' from FuncIxreVik.PubModule.doc instead of taking it as a parameter, so that field must point at
' the document that owns the views. Other helpers find or create annotation types by name, build
' stable references and filter reference geometry for dimensions, gather cylindrical faces and
' rooms, and convert Revit curves into GraphicsBlock shapes in millimetres. The helpers that
' duplicate types, set parameters, create paths or change overrides modify the document, so they
' need an open transaction.
Imports GraphicsMathLib
Imports CadLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FuncIxreVik
Imports RevitLibIxreVik
''' <summary>
''' Stateless holder: every member except TestAllOverloads is Shared, so callers use the class
''' without creating an instance.
''' </summary>
Public Class MethodPublicClass
    ''' <summary>
    ''' Builds a floor label from digit characters, e.g. "12" gives "十二层" and "105" gives "一百零五层".
    ''' Each digit takes the unit for its distance from the end, so a leading "-" does not shift the
    ''' units, but the sign is only skipped; the basement prefix comes from isMinus alone.
    ''' Characters must be '0' to '9' or '-', and at most nine digits fit the unit list.
    ''' </summary>
    Public Shared Function ReturnStr(inputNum As Char(), Optional isMinus As Boolean = False) As String
        ' Index is the digit value: Asc(c) - 48 maps '0'..'9' to 0..9.
        Dim listNum As List(Of String) = "零,一,二,三,四,五,六,七,八,九".Split(",").ToList()
        ' Index is the digit's distance from the end. Entry 0 is empty so units digits get no
        ' suffix, and the units after 万 repeat 十, 百, 千 before 亿.
        Dim listSub As List(Of String) = ",十,百,千,万,十,百,千,亿".Split(",").ToList()
        Dim resultStr As String = ""
        For index As Integer = 0 To inputNum.Length - 1
            If inputNum(index) = "-" Then
                Continue For
            End If
            ' Any character other than a digit or '-' gives an index outside 0..9 here.
            Dim num As String = listNum(Asc(inputNum(index)) - 48)
            If inputNum(index) = "0" Then
                ' Collapses a run of zeros into one "零". For "100", the second zero trims the "零"
                ' left by the first, and the trim after the loop removes the last one, leaving
                ' "一百".
                resultStr = resultStr.TrimEnd("零")

            End If
            resultStr += num
            If inputNum(index) <> "0" Then
                ' Zeros get no unit, so "105" becomes "一百" then "一百零" then "一百零五".
                resultStr += listSub(inputNum.Length - 1 - index)
            End If
        Next
        resultStr = resultStr.TrimEnd("零")
        ' Drops the leading one before ten, so "一十二" becomes "十二". It also applies inside longer
        ' numbers: "110" builds "一百一十" and becomes "一百十".
        resultStr = resultStr.Replace("一十", "十")
        '添加"地下"
        If isMinus Then
            resultStr = "地下" & resultStr
        End If
        resultStr += "层"
        Return resultStr
    End Function
    ''' <summary>
    ''' Parses a Chinese numeral back to an Integer. tempC holds the pending digit and resultStr the
    ''' running total. Characters that are neither digits nor units are ignored, so "地下二层" parses as
    ''' 2 and the sign is not returned. Example "二十三": 二 sets tempC to 2, 十 adds 2 × 10 to the
    ''' total, 三 leaves tempC at 3, and the final add gives 23.
    ''' </summary>
    Public Shared Function TurnToNum(inputNum As Char()) As Integer
        Dim listNum As List(Of String) = "零,一,二,三,四,五,六,七,八,九".Split(",").ToList()
        Dim listSub As List(Of String) = ",十,百,千,万,十,百,千,亿".Split(",").ToList()
        Dim resultStr As Integer = 0
        Dim tempC As Integer = 0
        For index As Integer = 0 To inputNum.Length - 1
            If (listNum.Contains(inputNum(index).ToString())) Then
                tempC = GetListNum(listNum, inputNum(index).ToString())

            ElseIf listSub.Contains(inputNum(index).ToString()) Then
                If tempC = 0 Then
                    If resultStr = 0 Then
                        ' A unit with no digit before it and nothing accumulated counts as one of
                        ' that unit: a leading "十" gives 10, so "十二" ends as 10 + 2 = 12.
                        resultStr = 1 * 10 ^ GetListNum(listSub, inputNum(index).ToString())
                    Else
                        ' A unit larger than the total so far scales it: "一百万" gives
                        ' 100 × 10^4 = 1000000. A smaller one adds one of that unit, so "一百十"
                        ' gives 110 and "一千零十" gives 1010.
                        Dim unitVal As Double = 10 ^ GetListNum(listSub, inputNum(index).ToString())
                        If unitVal > resultStr Then
                            resultStr = resultStr * unitVal
                        Else
                            resultStr = resultStr + unitVal
                        End If
                    End If
                Else
                    ' Digit times unit is added to the total and the pending digit is cleared, so
                    ' "二万" adds 2 × 10^4 = 20000.
                    tempC = tempC * 10 ^ GetListNum(listSub, inputNum(index).ToString())
                    resultStr += tempC
                End If
                tempC = 0

            End If
        Next

        ' A trailing digit with no unit after it, such as the 二 in "十二", is added here.
        resultStr += tempC
        Return resultStr
    End Function
    ''' <summary>
    ''' Linear search that returns the index of the first equal entry. When nothing matches it
    ''' returns 0, the same as a match at index 0, so callers check Contains first.
    ''' </summary>
    Public Shared Function GetListNum(strArr As List(Of String), str1 As String) As Integer
        Dim resultIndex As Integer
        For index As Integer = 0 To strArr.Count - 1
            If strArr(index) = str1 Then
                resultIndex = index
                Exit For
            End If
        Next
        Return resultIndex
    End Function
    ''' <summary>
    ''' Swaps full-width parentheses and the long dash for their ASCII forms character by character;
    ''' the two lookup strings pair up by position. Having no As clause, the function returns the
    ''' new String typed as Object.
    ''' </summary>
    Public Shared Function TransFormToEnglish(ByVal s As String)
        Dim Chinese As String = "（）—"
        Dim Engligsh As String = "()-"
        Dim arr = s.ToCharArray()
        For i As Integer = 0 To arr.Length - 1
            Dim index = Chinese.IndexOf(arr(i))
            If index <> -1 Then
                arr(i) = Engligsh(index)
            End If
        Next
        Return New String(arr)
    End Function

    ''' <summary>
    ''' Grows the box by exp on every side in its own coordinate frame, keeping its Transform. A
    ''' negative exp shrinks it, and one past half a side would leave Min above Max on that axis.
    ''' </summary>
    Public Shared Function ZoomBox(box As BoundingBoxXYZ, exp As Double) As BoundingBoxXYZ
        Dim newBox As New BoundingBoxXYZ
        newBox.Transform = box.Transform
        newBox.Min = New XYZ(box.Min.X - exp, box.Min.Y - exp, box.Min.Z - exp)
        newBox.Max = New XYZ(box.Max.X + exp, box.Max.Y + exp, box.Max.Z + exp)
        Return newBox
    End Function

    ''' <summary>
    ''' Collects ids for every class name in comlist. Section views, or any view when isFoun is
    ''' True, search by class name across the document; other views are limited to the level box of
    ''' needview.GenLevel. Ids are appended without removing duplicates, and the result is typed as
    ''' Object.
    ''' </summary>
    Public Shared Function GetNeed(comlist As List(Of String), needview As View, Optional isFoun As Boolean = False)
        Dim neweleid As New List(Of ElementId)
        For Each ele In comlist
            If TypeOf needview Is ViewSection Or isFoun = True Then
                Dim elids As List(Of ElementId) =
                    GetRevitElementClass.GetElementIdByClassName(FuncIxreVik.PubModule.doc, ele).ToList
                neweleid.AddRange(elids)

            Else
                Dim elids As List(Of ElementId) =
                    GetRevitElementClass.GetLevelBoxElementIdByClassName(FuncIxreVik.PubModule.doc, ele, needview.GenLevel).ToList
                neweleid.AddRange(elids)
            End If
        Next
        Return neweleid
    End Function

    ''' <summary>
    ''' Returns the first plan view, in collector order, that has a crop box and is not excludeview,
    ''' or Nothing when there is none.
    ''' </summary>
    Public Shared Function GetViewPlane(doc As Document, Optional excludeview As View = Nothing) As ViewPlan
        Dim Listview As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).ToList
        Dim viewplan As ViewPlan = Nothing
        For j = 0 To Listview.Count - 1
            If TypeOf Listview(j) Is ViewPlan Then
                If Not CType(Listview(j), ViewPlan).CropBox Is Nothing Then
                    If excludeview Is Nothing OrElse Listview(j).Id <> excludeview.Id Then
                        viewplan = Listview(j)
                        Exit For
                    End If
                End If
            End If
        Next

        Return viewplan
    End Function

    ''' <summary>
    ''' Maps a component class name to element ids in a view. "砼墙" and "砌体墙" expand to their inner
    ''' and outer wall names. For those two, isFoun = False or a section view gives view-filtered
    ''' lookups; stairs, railings, curtain walls, doors and windows are always view-filtered. For
    ''' any other name the meaning is reversed: a section or isFoun = True filters by view, and
    ''' isFoun = False uses the level box of needview.GenLevel.
    ''' </summary>
    Public Shared Function GeteleidByClassname(classname As String, needview As View, Optional isFoun As Boolean = False)
        Dim neweleid As New List(Of ElementId)
        If classname = "砼墙" Then
            If TypeOf needview Is ViewSection OrElse isFoun = False Then
                neweleid.AddRange(GetRevitElementClass.GetElementIdByClassName(FuncIxreVik.PubModule.doc, "砼内墙", needview).ToList)
                neweleid.AddRange(GetRevitElementClass.GetElementIdByClassName(FuncIxreVik.PubModule.doc, "砼外墙", needview).ToList)

            Else
                If isFoun = True Then
                    ' A non-section view with isFoun True lands here and takes concrete walls from
                    ' the whole document, without filtering by view.
                    neweleid.AddRange(GetRevitElementClass.GetElementIdByClassName(FuncIxreVik.PubModule.doc, "砼内墙").ToList)
                    neweleid.AddRange(GetRevitElementClass.GetElementIdByClassName(FuncIxreVik.PubModule.doc, "砼外墙").ToList)
                Else
                    neweleid.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(FuncIxreVik.PubModule.doc, "砼内墙", needview.GenLevel).ToList)
                    neweleid.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(FuncIxreVik.PubModule.doc, "砼外墙", needview.GenLevel).ToList)
                End If

            End If

        ElseIf classname = "砌体墙" Then

            If TypeOf needview Is ViewSection OrElse isFoun = False Then
                neweleid.AddRange(GetRevitElementClass.GetElementIdByClassName(FuncIxreVik.PubModule.doc, "砌体内墙", needview).ToList)
                neweleid.AddRange(GetRevitElementClass.GetElementIdByClassName(FuncIxreVik.PubModule.doc, "砌体外墙", needview).ToList)
            Else
                ' Masonry walls in a non-section view with isFoun True are bounded by the level
                ' box of the view's GenLevel.
                neweleid.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(FuncIxreVik.PubModule.doc, "砌体内墙", needview.GenLevel).ToList)
                neweleid.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(FuncIxreVik.PubModule.doc, "砌体外墙", needview.GenLevel).ToList)

            End If
        ElseIf classname = "楼梯" OrElse classname = "栏杆" OrElse classname = "幕墙" OrElse classname = "门" OrElse classname = "窗" Then
            neweleid.AddRange(GetRevitElementClass.GetElementIdByClassName(FuncIxreVik.PubModule.doc, classname, needview).ToList)
        Else
            If TypeOf needview Is ViewSection OrElse isFoun = True Then
                neweleid.AddRange(GetRevitElementClass.GetElementIdByClassName(FuncIxreVik.PubModule.doc, classname, needview).ToList)
            Else
                neweleid.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(FuncIxreVik.PubModule.doc, classname, needview.GenLevel).ToList)
            End If
        End If
        Return neweleid
    End Function


    ''' <summary>
    ''' Applies overrides for every component class the current view type supports. The view type's
    ''' name selects both the CompentList list and the drawing name passed to GetelemSetting, and
    ''' that name must equal PicNameClass.StylePic for any style to match. View types not listed
    ''' change nothing. The function returns nothing of its own.
    ''' </summary>
    Public Shared Function SetElement(viewPla As Autodesk.Revit.DB.View, applyPic As List(Of PlotSettingFrm.PicNameClass))
        Dim comViewName As New newComViewName
        Dim cplist As New CompentList
        Select Case FuncIxreVik.PubModule.doc.GetElement(viewPla.GetTypeId()).Name
            Case "板图"
                For Each ele In cplist.banlist
                    Dim eleid As List(Of ElementId) = GeteleidByClassname(ele, viewPla)
                    ' Classes with no elements in the view are skipped, so no style lookup or
                    ' override happens for them.
                    If eleid.Count = 0 Then
                        Continue For
                    Else
                        Dim elementSet As ElementViewSetting = GetelemSetting(ele, "结构板平面", applyPic)
                        SetElementOverrides(viewPla, eleid, elementSet)
                    End If
                Next

            Case "柱墙图"
                For Each ele In cplist.colandwall
                    Dim eleid As List(Of ElementId) = GeteleidByClassname(ele, viewPla)
                    If eleid.Count = 0 Then
                        Continue For
                    Else
                        Dim elementSet As ElementViewSetting = GetelemSetting(ele, "墙柱平面", applyPic)
                        SetElementOverrides(viewPla, eleid, elementSet)
                    End If

                Next
            Case "梁图"
                For Each ele In cplist.beam
                    Dim eleid As List(Of ElementId) = GeteleidByClassname(ele, viewPla)
                    If eleid.Count = 0 Then
                        Continue For
                    Else
                        Dim elementSet As ElementViewSetting = GetelemSetting(ele, "结构梁平面", applyPic)
                        SetElementOverrides(viewPla, eleid, elementSet)
                    End If

                Next
            Case "建筑平面图"

                For Each ele In cplist.architecture
                    Dim eleid As List(Of ElementId) = GeteleidByClassname(ele, viewPla)
                    If eleid.Count = 0 Then
                        Continue For
                    Else
                        Dim elementSet As ElementViewSetting = GetelemSetting(ele, "建筑平面", applyPic)
                        SetElementOverrides(viewPla, eleid, elementSet)
                    End If

                Next

            Case "楼梯平面图"
                For Each ele In cplist.stairs
                    ' The stairs-plan, foundation, foundation-beam and bottom-slab cases pass
                    ' isFoun True, which changes how GeteleidByClassname searches.
                    Dim eleid As List(Of ElementId) = GeteleidByClassname(ele, viewPla, True)
                    If eleid.Count = 0 Then
                        Continue For
                    Else
                        Dim elementSet As ElementViewSetting = GetelemSetting(ele, "楼梯平面", applyPic)
                        SetElementOverrides(viewPla, eleid, elementSet)
                    End If

                Next
            Case "独立基础图"

                For Each ele In cplist.foundation
                    Dim eleid As List(Of ElementId) = GeteleidByClassname(ele, viewPla, True)
                    If eleid.Count = 0 Then
                        Continue For
                    Else
                        Dim elementSet As ElementViewSetting = GetelemSetting(ele, "基础平面", applyPic)
                        SetElementOverrides(viewPla, eleid, elementSet)
                    End If

                Next
            Case "基础梁图"
                For Each ele In cplist.foundationBeam
                    Dim eleid As List(Of ElementId) = GeteleidByClassname(ele, viewPla, True)
                    If eleid.Count = 0 Then
                        Continue For
                    Else
                        Dim elementSet As ElementViewSetting = GetelemSetting(ele, "地基梁平面", applyPic)
                        SetElementOverrides(viewPla, eleid, elementSet)
                    End If

                Next

            Case "底板图"
                For Each ele In cplist.bottBan
                    Dim eleid As List(Of ElementId) = GeteleidByClassname(ele, viewPla, True)
                    If eleid.Count = 0 Then
                        Continue For
                    Else
                        Dim elementSet As ElementViewSetting = GetelemSetting(ele, "基础底板平面", applyPic)
                        SetElementOverrides(viewPla, eleid, elementSet)
                    End If

                Next

            Case "立面图"
                For Each ele In cplist.elevation
                    Dim eleid As List(Of ElementId) = GeteleidByClassname(ele, viewPla)
                    If eleid.Count = 0 Then
                        Continue For
                    Else
                        Dim elementSet As ElementViewSetting = GetelemSetting(ele, "立面", applyPic)
                        SetElementOverrides(viewPla, eleid, elementSet)
                    End If
                Next
            Case "建筑剖面"

                For Each ele In cplist.pm
                    Dim eleid As List(Of ElementId) = GeteleidByClassname(ele, viewPla)
                    If eleid.Count = 0 Then
                        Continue For
                    Else
                        Dim elementSet As ElementViewSetting = GetelemSetting(ele, "剖面图", applyPic)
                        SetElementOverrides(viewPla, eleid, elementSet)
                    End If
                Next

            ' The drawing names "楼梯剖图" here and "楼梯平面" in the stairs-plan case also make
            ' SetElementOverrides leave projection fill off.
            Case "楼梯剖图"
                For Each ele In cplist.ltpm
                    Dim eleid As List(Of ElementId) = GeteleidByClassname(ele, viewPla)
                    If eleid.Count = 0 Then
                        Continue For
                    Else
                        Dim elementSet As ElementViewSetting = GetelemSetting(ele, "楼梯剖图", applyPic)
                        SetElementOverrides(viewPla, eleid, elementSet)
                    End If
                Next

            Case "三维图"
                For Each ele In cplist.TreedView
                    Dim eleid As List(Of ElementId) = GeteleidByClassname(ele, viewPla)
                    If eleid.Count = 0 Then
                        Continue For
                    Else
                        Dim elementSet As ElementViewSetting = GetelemSetting(ele, "三维图", applyPic)
                        SetElementOverrides(viewPla, eleid, elementSet)
                    End If
                Next
        End Select

    End Function
    ''' <summary>
    ''' Builds the override setting for one component class. DrawName is always v, even when no
    ''' style matches. The first style whose StylePic equals v and StyleName equals oneCom supplies
    ''' the colours and patterns. Without a match, the colours and pattern ids keep whatever a new
    ''' ElementViewSetting starts with.
    ''' </summary>
    Public Shared Function GetelemSetting(oneCom As String, v As String, applyPic As List(Of PlotSettingFrm.PicNameClass))
        Dim newElementSetting As New ElementViewSetting

        newElementSetting.DrawName = v
        For Each Pic In applyPic
            If Pic.StylePic = v Then
                If Pic.StyleName = oneCom Then
                    newElementSetting.FillColor = Drawing.Color.FromArgb(Pic.FillColor.A, Pic.FillColor.R, Pic.FillColor.G, Pic.FillColor.B)

                    If Not String.IsNullOrEmpty(Pic.FillPic) Then
                        ' Pattern names are compared after spaces, ASCII and full-width
                        ' parentheses, angle brackets and 《》 are removed from both sides, so "实线
                        ' (1)" and "实线（1）" both reduce to "实线1". The first fill pattern that
                        ' matches wins.
                        Dim fille = New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfClass(GetType(FillPatternElement)).FirstOrDefault(Function(f) f.Name.Replace(" ", "").Replace("(", "").Replace(")", "").Replace("（", "").Replace("）", "").Replace("<", "").Replace(">", "").Replace("《", "").Replace("》", "").Equals(Pic.FillPic.Replace(" ", "").Replace("(", "").Replace(")", "").Replace("（", "").Replace("）", "").Replace("<", "").Replace(">", "").Replace("《", "").Replace("》", "")))
                        ' Stays Nothing when no pattern name matches, and SetElementOverrides then
                        ' clears the fill pattern override.
                        newElementSetting.FillPartId = fille?.Id
                    End If

                    newElementSetting.LineColor = Drawing.Color.FromArgb(Pic.LineColor.A, Pic.LineColor.R, Pic.LineColor.G, Pic.LineColor.B)
                    If Not String.IsNullOrEmpty(Pic.LineStyle) Then
                        Dim linep = New FilteredElementCollector(FuncIxreVik.PubModule.doc).OfClass(GetType(LinePatternElement)).FirstOrDefault(Function(f) f.Name.Replace(" ", "").Replace("(", "").Replace(")", "").Replace("（", "").Replace("）", "").Replace("<", "").Replace(">", "").Replace("《", "").Replace("》", "").Equals(Pic.LineStyle.Replace(" ", "").Replace("(", "").Replace(")", "").Replace("（", "").Replace("）", "").Replace("<", "").Replace(">", "").Replace("《", "").Replace("》", "")))
                        newElementSetting.LinePartId = linep?.Id
                    End If
                    ' Only the first matching style is used; later duplicates are ignored.
                    Exit For
                End If
            End If
        Next


        Return newElementSetting
    End Function

    ''' <summary>
    ''' Reads each element's current overrides, changes fill colour, fill pattern, line colour, line
    ''' pattern and pattern visibility, then writes them back. Nothing happens when the setting is
    ''' Nothing. For the stairs drawings "楼梯剖图" and "楼梯平面", projection fill colour is left alone and
    ''' projection fill pattern and background are turned off, while cut fill is still applied.
    ''' </summary>
    Public Shared Sub SetElementOverrides(View As View,
                                             listElemId As IEnumerable(Of ElementId),
                                             elemViewSetting As ElementViewSetting)
        If elemViewSetting IsNot Nothing Then
            For Each elemId As ElementId In listElemId
                Try
                    Dim eleOverrides As OverrideGraphicSettings = View.GetElementOverrides(elemId)

                    Dim cFillColor As System.Drawing.Color = elemViewSetting.FillColor
                    Dim fillColor As Autodesk.Revit.DB.Color = New Autodesk.Revit.DB.Color(cFillColor.R, cFillColor.G, cFillColor.B)
                    If fillColor IsNot Nothing Then
                        ' A colour with A, R, G and B all zero means no override: the fill colours
                        ' are reset to InvalidColorValue instead of being set to black.
                        If cFillColor.A = 0 AndAlso cFillColor.R = 0 AndAlso cFillColor.B = 0 AndAlso cFillColor.G = 0 Then
                            If elemViewSetting.DrawName <> "楼梯剖图" AndAlso elemViewSetting.DrawName <> "楼梯平面" Then
                                RevitLibIxreVik.RevitVersionClass.SetProjectionFillColor(eleOverrides, Autodesk.Revit.DB.Color.InvalidColorValue)
                            End If

                            RevitLibIxreVik.RevitVersionClass.SetCutFillColor(eleOverrides, Autodesk.Revit.DB.Color.InvalidColorValue)

                        Else
                            If elemViewSetting.DrawName <> "楼梯剖图" AndAlso elemViewSetting.DrawName <> "楼梯平面" Then
                                RevitLibIxreVik.RevitVersionClass.SetProjectionFillColor(eleOverrides, fillColor)
                            End If

                            RevitLibIxreVik.RevitVersionClass.SetCutFillColor(eleOverrides, fillColor)

                        End If

                    End If

                    Dim fillPattId As Autodesk.Revit.DB.ElementId = elemViewSetting.FillPartId
                    If fillPattId IsNot Nothing Then
                        If elemViewSetting.DrawName <> "楼梯剖图" AndAlso elemViewSetting.DrawName <> "楼梯平面" Then
                            RevitLibIxreVik.RevitVersionClass.SetProjectionFillPatternId(eleOverrides, fillPattId)
                        Else
                            ' For stairs drawings only the cut fill gets the pattern; the
                            ' projection pattern is cleared with the invalid id (-1).
                            RevitLibIxreVik.RevitVersionClass.SetProjectionFillPatternId(eleOverrides, New ElementId(-1))
                        End If
                        RevitLibIxreVik.RevitVersionClass.SetCutFillPatternId(eleOverrides, fillPattId)

                    Else
                        RevitLibIxreVik.RevitVersionClass.SetProjectionFillPatternId(eleOverrides, New ElementId(-1))
                        RevitLibIxreVik.RevitVersionClass.SetCutFillPatternId(eleOverrides, New ElementId(-1))

                    End If

                    Dim cLineColor As System.Drawing.Color = elemViewSetting.LineColor
                    Dim lineColor As Autodesk.Revit.DB.Color = New Autodesk.Revit.DB.Color(cLineColor.R, cLineColor.G, cLineColor.B)
                    If lineColor IsNot Nothing Then
                        ' Same all-zero rule as for fill colour: it clears the line colour
                        ' overrides.
                        If cLineColor.A = 0 AndAlso cLineColor.R = 0 AndAlso cLineColor.B = 0 AndAlso cLineColor.G = 0 Then
                            eleOverrides.SetProjectionLineColor(Autodesk.Revit.DB.Color.InvalidColorValue)
                            eleOverrides.SetCutLineColor(Autodesk.Revit.DB.Color.InvalidColorValue)

                        Else
                            eleOverrides.SetProjectionLineColor(lineColor)
                            eleOverrides.SetCutLineColor(lineColor)
                        End If
                    End If

                    Dim lineStyleId As Autodesk.Revit.DB.ElementId = elemViewSetting.LinePartId
                    If lineStyleId IsNot Nothing Then
                        eleOverrides.SetProjectionLinePatternId(lineStyleId)
                        eleOverrides.SetCutLinePatternId(lineStyleId)
                    Else
                        ' Without a line pattern id, both line pattern overrides are reset with
                        ' the invalid id.
                        eleOverrides.SetProjectionLinePatternId(New ElementId(-1))
                        eleOverrides.SetCutLinePatternId(New ElementId(-1))
                    End If
                    If elemViewSetting.DrawName <> "楼梯剖图" AndAlso elemViewSetting.DrawName <> "楼梯平面" Then
                        RevitLibIxreVik.RevitVersionClass.SetProjectionFillPatternVisible(eleOverrides, True)
                        RevitLibIxreVik.RevitVersionClass.SetSurfaceBackgroundPatternVisible(eleOverrides, True)
                    Else
                        RevitLibIxreVik.RevitVersionClass.SetProjectionFillPatternVisible(eleOverrides, False)
                        RevitLibIxreVik.RevitVersionClass.SetSurfaceBackgroundPatternVisible(eleOverrides, False)

                    End If
                    ' Each element is written before the next is read, so if a later element
                    ' throws, the loop stops and the elements already processed keep their new
                    ' overrides.
                    View.SetElementOverrides(elemId, eleOverrides)
                Catch ex As Exception
                    Throw ex
                End Try
            Next
        End If
    End Sub
    ''' <summary>
    ''' Hides nine categories in the given plan view, passing raw BuiltInCategory values. The
    ''' categories come from PubModule.doc, so the view must belong to that document.
    ''' </summary>
    Public Shared Sub ViewStairsSetting(ByVal Viewpm As ViewPlan)
        RevitLibIxreVik.RevitVersionClass.SetCategoryHidden(Viewpm, FuncIxreVik.PubModule.doc.Settings.Categories(CType(-2000931, BuiltInCategory)), True)
        RevitLibIxreVik.RevitVersionClass.SetCategoryHidden(Viewpm, FuncIxreVik.PubModule.doc.Settings.Categories(CType(-2000124, BuiltInCategory)), True)
        RevitLibIxreVik.RevitVersionClass.SetCategoryHidden(Viewpm, FuncIxreVik.PubModule.doc.Settings.Categories(CType(-2000935, BuiltInCategory)), True)
        RevitLibIxreVik.RevitVersionClass.SetCategoryHidden(Viewpm, FuncIxreVik.PubModule.doc.Settings.Categories(CType(-2000937, BuiltInCategory)), True)
        RevitLibIxreVik.RevitVersionClass.SetCategoryHidden(Viewpm, FuncIxreVik.PubModule.doc.Settings.Categories(CType(-2000933, BuiltInCategory)), True)
        RevitLibIxreVik.RevitVersionClass.SetCategoryHidden(Viewpm, FuncIxreVik.PubModule.doc.Settings.Categories(CType(-2000132, BuiltInCategory)), True)
        RevitLibIxreVik.RevitVersionClass.SetCategoryHidden(Viewpm, FuncIxreVik.PubModule.doc.Settings.Categories(CType(-2000950, BuiltInCategory)), True)
        RevitLibIxreVik.RevitVersionClass.SetCategoryHidden(Viewpm, FuncIxreVik.PubModule.doc.Settings.Categories(CType(-2000951, BuiltInCategory)), True)
        RevitLibIxreVik.RevitVersionClass.SetCategoryHidden(Viewpm, FuncIxreVik.PubModule.doc.Settings.Categories(CType(-2000161, BuiltInCategory)), True)

    End Sub
#Region "画楼梯走道"
    ''' <summary>
    ''' Adds a stairs path annotation for each stair in the view and returns the ids of the paths
    ''' that were created. It first finds or creates an arrow type, a text note type and a stairs
    ''' path type by name, then points the path type at the arrow and text types. That order
    ''' matters: the path type's parameters need both ids.
    ''' </summary>
    Public Shared Function DrawStairsPath(ByVal doc As Document, ByVal StairsIdlist As List(Of ElementId), viewpm As View) As List(Of ElementId)
        Dim NewStairsPathIdList As New List(Of ElementId)
        Dim newstairsPath As Autodesk.Revit.DB.Architecture.StairsPathType = Nothing
        Dim newType As ElementType = Nothing
        Dim noteType As TextNoteType = Nothing
        Dim elemts As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.Architecture.StairsPathType)).ToElements().ToList
        Dim listtype As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ElementType)).ToElements().ToList
        Dim listnote As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(TextNoteType)).ToElements().ToList
        ' No Exit For here, so if several types share the name, the last one found is used.
        For Each itemtype As ElementType In listtype
            If itemtype.Name = "实心箭头 15 度" Then
                newType = itemtype
            End If
        Next
        If newType Is Nothing Then
            For index_list = 0 To listtype.Count - 1
                If CType(listtype(index_list), ElementType).FamilyName = "箭头" Then
                    ' Duplicates the first type whose family name is "箭头", then sets its style,
                    ' width angle and tick size through parameters named in Chinese.
                    newType = CType(listtype(index_list), ElementType).Duplicate("实心箭头 15 度")
                    newType.GetParameters("箭头样式")(0).SetValueString("箭头")
                    newType.GetParameters("箭头宽度角")(0).SetValueString("15.00°")
                    newType.GetParameters("记号尺寸")(0).SetValueString("3.0000 mm")

                    Exit For
                End If
            Next

        End If
        For Each itemnote As TextNoteType In listnote
            If itemnote.Name = "3.0_仿宋_0.7" Then
                noteType = itemnote
            End If
        Next
        If noteType Is Nothing Then
            For index_list = 0 To listnote.Count - 1
                If DirectCast(listnote(index_list), TextNoteType).FamilyName = "文字" Then
                    noteType = CType(listnote(index_list), TextNoteType).Duplicate("3.0_仿宋_0.7")

                    ' The width parameter may exist under either of two names; the first one found
                    ' is set to 0.7.
                    If noteType.LookupParameter("宽度系数") IsNot Nothing Then
                        noteType.GetParameters("宽度系数")(0).SetValueString("0.7")
                    ElseIf noteType.LookupParameter("宽度因子") IsNot Nothing Then
                        noteType.GetParameters("宽度因子")(0).SetValueString("0.7")
                    End If

                    noteType.GetParameters("文字大小")(0).SetValueString("3.0000 mm")
                    noteType.GetParameters("文字字体")(0).SetValueString("FangSong_GB2312")

                    Exit For
                End If
            Next

        End If


        For Each itemclass As Element In elemts

            ' A path type is reused only when both its name and its family name match.
            If itemclass.Name = "实心箭头 15度_3.0_仿宋_0.7" AndAlso CType(itemclass, Autodesk.Revit.DB.Architecture.StairsPathType).FamilyName = "自动选择向上/向下方向" Then
                newstairsPath = CType(itemclass, Autodesk.Revit.DB.Architecture.StairsPathType)
                Exit For
            End If
        Next
        If newstairsPath Is Nothing Then
            For index_list = 0 To elemts.Count - 1
                If CType(elemts(index_list), Autodesk.Revit.DB.Architecture.StairsPathType).FamilyName = "自动选择向上/向下方向" Then

                    If CType(elemts(index_list), Autodesk.Revit.DB.Architecture.StairsPathType).GetParameters("记号") IsNot Nothing Then
                        ' Duplicates the first path type of that family and gives it the combined
                        ' name.
                        newstairsPath = CType(elemts(index_list), Autodesk.Revit.DB.Architecture.StairsPathType).Duplicate("实心箭头 15度_3.0_仿宋_0.7")
                        Exit For
                    End If

                End If
            Next
        End If
        Try
            ' Sets the arrow type, text type and start extension on the path type. Any exception
            ' stops the remaining settings and is shown in a message box; execution continues.
            For Each param As Parameter In newstairsPath.Parameters
                If param.Definition.Name = "箭头类型" Then
                    param.Set(newType.Id)
                End If
                If param.Definition.Name = "文字类型" Then
                    param.Set(noteType.Id)
                End If
                If param.Definition.Name = "开始延伸" Then
                    param.SetValueString("2.0000 mm")
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try

        For Each stairid As ElementId In StairsIdlist
            ' Wraps the stair id as a LinkElementId without a link instance, so it names a stair
            ' in the host document.
            Dim linkid As New LinkElementId(stairid)
            Dim sps As Architecture.StairsPath = Nothing

            Try
                ' A failed creation is swallowed, so that stair gets no path and does not appear
                ' in the returned list.
                sps = Architecture.StairsPath.Create(doc, linkid, newstairsPath.Id, viewpm.Id)

            Catch ex As Exception

            End Try

            If sps IsNot Nothing Then
                sps.DownText = "下"
                sps.ShowDownText = True
                sps.UpText = "上"
                sps.ShowUpText = True
                NewStairsPathIdList.Add(sps.Id)
            End If

        Next

        Return NewStairsPathIdList
    End Function
#End Region

    ''' <summary>
    ''' Returns a spot elevation type for plan views or for other views, reusing one by name or
    ''' creating and configuring one. The two cases differ only in the symbol and type names, which
    ''' say whether the horizontal line is visible. Returns Nothing when no existing type belongs to
    ''' the "高程点" family.
    ''' </summary>
    Public Shared Function GetSpotElevationType(ByVal doc As Document, Optional IsViewPlan As Boolean = True) As SpotDimensionType
        Dim SpotElType As SpotDimensionType = Nothing
        Dim familysymbol As FamilySymbol = Nothing
        Dim SpotElTypeList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(SpotDimensionType)).ToElements().ToList
        Dim FamSymbol As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).ToElements().ToList

        For Each itemsymbol As FamilySymbol In FamSymbol
            If IsViewPlan = True Then
                If itemsymbol.Name = "高程点+水平线可见" Then
                    familysymbol = itemsymbol
                End If
            Else

                If itemsymbol.Name = "高程点+水平线不可见" Then
                    familysymbol = itemsymbol
                End If
            End If

        Next
        ' When no matching symbol exists, it loads the "CX_高程点" family and takes its first symbol
        ' for plans and its second otherwise, so the result depends on the order GetFamilySymbols
        ' returns.
        If familysymbol Is Nothing Then
            Dim strfam = "CX_高程点"
            Dim fam = RevitLibIxreVik.CreateDetailElement.GetFamily(doc, strfam)
            Dim fambol = RevitLibIxreVik.RevitVersionClass.GetFamilySymbols(fam)
            If IsViewPlan Then
                familysymbol = fambol(0)
            Else
                familysymbol = fambol(1)
            End If

        End If

        For Each item As SpotDimensionType In SpotElTypeList
            If IsViewPlan = True Then
                If item.Name = "高程点_3.0000 mm_RomanD_0.7_水平线可见" Then
                    SpotElType = item
                End If
            Else
                If item.Name = "高程点_3.0000 mm_RomanD_0.7_水平线不可见" Then
                    SpotElType = item
                End If
            End If

        Next
        If SpotElType Is Nothing Then
            For index As Integer = 0 To SpotElTypeList.Count - 1
                If DirectCast(SpotElTypeList(index), SpotDimensionType).FamilyName = "高程点" Then
                    If IsViewPlan = True Then
                        ' Duplicates the first spot type of the "高程点" family. Each text parameter
                        ' below is set only if it exists on that type.
                        SpotElType = DirectCast(SpotElTypeList(index), SpotDimensionType).Duplicate("高程点_3.0000 mm_RomanD_0.7_水平线可见")
                    Else
                        SpotElType = DirectCast(SpotElTypeList(index), SpotDimensionType).Duplicate("高程点_3.0000 mm_RomanD_0.7_水平线不可见")
                    End If

                    If SpotElType.LookupParameter("宽度系数") IsNot Nothing Then
                        SpotElType.GetParameters("宽度系数")(0).SetValueString("0.7")
                    ElseIf SpotElType.LookupParameter("宽度因子") IsNot Nothing Then
                        SpotElType.GetParameters("宽度因子")(0).SetValueString("0.7")
                    End If

                    If SpotElType.GetParameters("文字大小").Count > 0 Then
                        SpotElType.GetParameters("文字大小")(0).SetValueString("3.0000 mm")
                    End If
                    If SpotElType.GetParameters("文字字体").Count > 0 Then
                        SpotElType.GetParameters("文字字体")(0).Set("RomanD")
                    End If
                    If SpotElType.GetParameters("文字背景").Count > 0 Then
                        SpotElType.GetParameters("文字背景")(0).Set(1)
                    End If
                    If SpotElType.GetParameters("文字与符号的偏移量").Count > 0 Then
                        SpotElType.GetParameters("文字与符号的偏移量")(0).SetValueString("9.0000 mm")
                    End If
                    ' Unit formatting is switched off the project default, to metres with 0.001
                    ' accuracy, so an elevation of 3.5 m shows as 3.500.
                    Dim ops As FormatOptions = RevitLibIxreVik.RevitVersionClass.GetUnitsFormatOptions(SpotElType)
                    If ops IsNot Nothing Then
                        ops.UseDefault = False
                        RevitLibIxreVik.RevitVersionClass.SetUnitsFormatMeters(ops)
                        ops.Accuracy = 0.001
                        RevitLibIxreVik.RevitVersionClass.SetUnitsFormatOptions(SpotElType, ops)
                    End If

                    ' The symbol found or loaded above is attached last, after the text and unit
                    ' settings.
                    SpotElType.GetParameters("符号")(0).Set(familysymbol.Id)
                    Exit For
                End If
            Next
        End If

        Return SpotElType
    End Function
    ''' <summary>
    ''' Rebuilds a reference so it points through the element instance. The instance's UniqueId and
    ''' ":0:INSTANCE:" are prefixed to the reference's stable string, which is then parsed back.
    ''' Example: UniqueId "abc" and stable string "def:7:SURFACE" give
    ''' "abc:0:INSTANCE:def:7:SURFACE".
    ''' </summary>
    Public Shared Function ToStableReference(ByVal doc As Document, ByVal ele As Element, ByVal ref As Reference) As Reference
        Dim uniqueId = ele.UniqueId & ":0:INSTANCE:"
        Return Reference.ParseFromStableRepresentation(doc, uniqueId & ref.ConvertToStableRepresentation(doc))
    End Function
    ''' <summary>
    ''' Same as the overload above, after looking up the element for the id.
    ''' </summary>
    Public Shared Function ToStableReference(ByVal doc As Document, ByVal eleId As ElementId, ByVal ref As Reference) As Reference
        Dim uniqueId = CType(doc.GetElement(eleId), Element).UniqueId & ":0:INSTANCE:"
        Return Reference.ParseFromStableRepresentation(doc, uniqueId & ref.ConvertToStableRepresentation(doc))
    End Function
    ''' <summary>
    ''' Removes reference objects that sit at the same position along xdir. A local frame is built
    ''' with xdir as X and world up as Z. Each face origin or curve midpoint goes into that frame,
    ''' and its X becomes the key. Example: xdir = (1,0,0) makes the key world X, so faces at x =
    ''' 1.0000 and 1.0004 collapse to the first when Precision is 0.001. Types other than the four
    ''' handled are dropped. xdir should be a horizontal unit vector so the frame stays orthonormal.
    ''' </summary>
    Public Shared Function RemoveSameRefObj(ByVal xdir As XYZ, ByVal ObjList As IEnumerable(Of Object), Optional ByVal Precision As Double = 0.001) As List(Of Object)
        Dim tran As Autodesk.Revit.DB.Transform = Autodesk.Revit.DB.Transform.Identity
        tran.BasisX = xdir
        tran.BasisZ = XYZ.BasisZ
        tran.BasisY = XYZ.BasisZ.CrossProduct(xdir)
        Dim objdic As New Dictionary(Of Double, Object)
        For Each item As Object In ObjList
            If TypeOf item Is PlanarFace Then
                Dim num As Double = tran.Inverse.OfPoint(CType(item, PlanarFace).Origin).X
                ' Precision must be positive: with zero, an exactly equal key would reach
                ' Dictionary.Add and throw.
                If Not IsSameNum(num, objdic.Keys.ToList(), Precision) Then
                    objdic.Add(num, item)
                End If
            ElseIf TypeOf item Is Edge Then
                Dim num As Double = tran.Inverse.OfPoint(CType(item, Edge).Evaluate(0.5)).X
                If Not IsSameNum(num, objdic.Keys.ToList(), Precision) Then
                    objdic.Add(num, item)
                End If
            ElseIf TypeOf item Is Grid Then
                Dim num As Double = tran.Inverse.OfPoint(CType(item, Grid).Curve.Evaluate(0.5, True)).X
                If Not IsSameNum(num, objdic.Keys.ToList(), Precision) Then
                    objdic.Add(num, item)
                End If
            ElseIf TypeOf item Is DetailLine Then
                Dim num As Double = tran.Inverse.OfPoint(CType(item, DetailLine).GeometryCurve.Evaluate(0.5, True)).X
                If Not IsSameNum(num, objdic.Keys.ToList(), Precision) Then
                    objdic.Add(num, item)
                End If
            End If

        Next
        ' The survivors are then thinned to one object for each line or face they share.
        Return JudgeOnline(objdic.Values.ToList())

    End Function
    ''' <summary>
    ''' Compares every pair of survivors. An object is added only when JudgeHave finds nothing
    ''' already kept on the same line or face, so each such group keeps the first member reached.
    ''' The nested loops over the list, plus JudgeHave's scan, make the cost cubic in the number of
    ''' objects.
    ''' </summary>
    Private Shared Function JudgeOnline(toList As List(Of Object))
        Dim newlist As New List(Of Object)
        Dim newCurve As New List(Of Curve)
        For Each item In toList
            Dim pface As PlanarFace = Nothing
            Dim cur As Curve = Nothing
            GetTypeObj(item, pface, cur)
            For Each ite In toList
                Dim pface1 As PlanarFace = Nothing
                Dim cur1 As Curve = Nothing
                GetTypeObj(ite, pface1, cur1)
                If Not JudgeOnSameline(pface, pface1, cur, cur1) Then
                    If Not newlist.Contains(ite) Then
                        If Not JudgeHave(newlist, ite) Then
                            newlist.Add(ite)
                            newCurve.Add(cur1)
                        End If
                    End If
                    If Not newlist.Contains(item) Then
                        If Not JudgeHave(newlist, item) Then
                            newCurve.Add(cur)
                            newlist.Add(item)
                        End If
                    End If
                Else
                    If Not newlist.Contains(ite) Then
                        If Not JudgeHave(newlist, ite) Then
                            newlist.Add(ite)
                            newCurve.Add(cur1)
                        End If
                    End If

                End If
            Next
        Next
        Return newlist

    End Function
    ''' <summary>
    ''' True when secobect lies on the same line or face as any object already in newList, tested
    ''' with JudgeOnSameline.
    ''' </summary>
    Private Shared Function JudgeHave(newList As List(Of Object), secobect As Object) As Boolean
        Dim bResult As Boolean = False
        Dim pface As PlanarFace = Nothing
        Dim cur As Curve = Nothing
        GetTypeObj(secobect, pface, cur)
        For Each item In newList
            Dim pface1 As PlanarFace = Nothing
            Dim cur1 As Curve = Nothing
            GetTypeObj(item, pface1, cur1)
            If JudgeOnSameline(pface1, pface, cur1, cur) Then
                bResult = True
                Exit For
            End If
        Next
        Return bResult
    End Function
    ''' <summary>
    ''' Compares a face with a curve, in either order, by testing whether Face.Intersect returns the
    ''' enum value 16, and compares two curves with GridClass.IsSameLine. Two faces never count as
    ''' the same.
    ''' </summary>
    Private Shared Function JudgeOnSameline(pface As PlanarFace, pface1 As PlanarFace, cur As Curve, cur1 As Curve) As Boolean
        Dim bReult As Boolean = False
        If pface IsNot Nothing AndAlso cur1 IsNot Nothing Then
            If pface.Intersect(cur1) = CType(16, SetComparisonResult) Then
                bReult = True
            End If

        End If

        If cur IsNot Nothing AndAlso pface1 IsNot Nothing Then
            If pface1.Intersect(cur) = CType(16, SetComparisonResult) Then
                bReult = True
            End If

        End If
        If cur IsNot Nothing AndAlso cur1 IsNot Nothing Then
            If GridClass.IsSameLine(cur1, cur) Then
                bReult = True
            End If
        End If

        Return bReult
    End Function

    ''' <summary>
    ''' Sets pface for a PlanarFace, or cur from an Edge, Grid or DetailLine. The other output keeps
    ''' the value passed in, which callers set to Nothing.
    ''' </summary>
    Private Shared Sub GetTypeObj(firObject As Object, ByRef pface As PlanarFace, ByRef cur As Curve)
        If TypeOf firObject Is PlanarFace Then
            pface = firObject
        End If
        If TypeOf firObject Is Edge Then
            cur = CType(firObject, Edge).AsCurve()
        End If
        If TypeOf firObject Is Grid Then
            cur = CType(firObject, Grid).Curve

        End If
        If TypeOf firObject Is DetailLine Then
            cur = CType(firObject, DetailLine).GeometryCurve
        End If

    End Sub
    ''' <summary>
    ''' True when any list value is strictly closer than Precision to Num; an empty list gives
    ''' False.
    ''' </summary>
    Public Shared Function IsSameNum(ByVal Num As Double, ByVal NumList As List(Of Double), Optional ByVal Precision As Double = 0.001) As Boolean
        For Each item As Double In NumList
            If Math.Abs(item - Num) < Precision Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Converts every reference in the array with ToStableReference for the same element and
    ''' returns a new array, typed as Object.
    ''' </summary>
    Public Shared Function ToRightDimension(ByVal doc As Document, ByVal ele As Element, ByVal ref As ReferenceArray)
        Dim newref As New ReferenceArray
        For Each item As Reference In ref
            newref.Append(ToStableReference(doc, ele, item))
        Next
        Return newref
    End Function
    Public Shared Function ToRightDimension(ByVal doc As Document, ByVal ele As ElementId, ByVal ref As ReferenceArray)
        Dim newref As New ReferenceArray
        For Each item As Reference In ref
            newref.Append(ToStableReference(doc, ele, item))
        Next
        Return newref
    End Function

    ''' <summary>
    ''' Appends one end-point reference: from the first non-cyclic edge whose start or end lies
    ''' within IsSameXyz tolerance of SamePt. Cyclic edges have no end points and are skipped.
    ''' Nothing is appended when no edge matches.
    ''' </summary>
    Public Shared Sub AddRefArray(ByVal listedge As List(Of Edge), ByVal SamePt As XYZ, ByVal OtherPt As XYZ, ByRef rerArr As ReferenceArray)
        For Each itemedge As Autodesk.Revit.DB.Edge In listedge
            If itemedge.AsCurve.IsCyclic Then

            Else
                If IsSameXyz(SamePt, itemedge.Evaluate(0)) Then
                    rerArr.Append(itemedge.GetEndPointReference(0))
                    Exit For
                ElseIf IsSameXyz(SamePt, itemedge.Evaluate(1)) Then
                    rerArr.Append(itemedge.GetEndPointReference(1))
                    Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each axis is compared separately against per (0.001 feet by default), so the matching region is
    ''' a cube, not a sphere.
    ''' </summary>
    Public Shared Function IsSameXyz(ByVal pt1 As XYZ, ByVal pt2 As XYZ, Optional per As Double = 0.001) As Boolean
        If Math.Abs(pt1.X - pt2.X) < per AndAlso Math.Abs(pt1.Y - pt2.Y) < per AndAlso Math.Abs(pt1.Z - pt2.Z) < per Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Collects referenceable cylindrical faces of an element. References are computed and hidden
    ''' geometry is included so the faces can be used for dimensions. Direct solids are searched
    ''' first; instance geometry is searched only when they give no cylindrical face, so an element
    ''' with any direct one never returns nested faces.
    ''' </summary>
    Public Shared Function GetAllCylinFaceList(doc As Document, landing As Element) As List(Of CylindricalFace)
        Dim op As Options = doc.Application.Create.NewGeometryOptions()
        op.ComputeReferences = True
        op.IncludeNonVisibleObjects = True
        Dim listgeometry As New List(Of CylindricalFace)
        Dim geomElem As GeometryElement = landing.Geometry(op)
        If geomElem IsNot Nothing AndAlso geomElem.Count > 0 Then
            Dim bResult As Boolean = False
            bResult = GetAllCylinFaceGroup(geomElem, listgeometry)
            If Not bResult Then
                For Each gobj As GeometryObject In geomElem
                    If TypeOf gobj Is GeometryInstance Then
                        Dim geomInst As GeometryInstance = CType(gobj, GeometryInstance)
                        Dim geomSymElem As GeometryElement = geomInst.Symbol.Geometry(op)
                        If geomSymElem IsNot Nothing Then
                            ' Symbol geometry is in family coordinates; applying the instance
                            ' transform puts the faces in model coordinates.
                            geomSymElem = geomSymElem.GetTransformed(geomInst.Transform)
                            GetAllCylinFaceGroup(geomSymElem, listgeometry)
                        End If
                    End If
                Next
            End If

        End If
        Return listgeometry
    End Function

    ''' <summary>
    ''' Adds every cylindrical face with a reference from the top-level solids to DFaces and returns
    ''' True when at least one was added. Other face types and nested instances are ignored.
    ''' </summary>
    Public Shared Function GetAllCylinFaceGroup(ByVal Geometry As GeometryElement, ByVal DFaces As List(Of CylindricalFace)) As Boolean
        Dim bResult As Boolean = False
        For Each gobj As GeometryObject In Geometry
            If TypeOf gobj Is Solid Then
                Dim geomSolid As Solid = CType(gobj, Solid)
                Dim geoIterator As FaceArrayIterator = geomSolid.Faces.ForwardIterator
                While geoIterator.MoveNext
                    Dim geoFace As CylindricalFace = TryCast(geoIterator.Current, CylindricalFace)
                    If geoFace Is Nothing Then Continue While
                    If geoFace.Reference Is Nothing Then Continue While
                    bResult = True
                    DFaces.Add(geoFace)
                End While
            End If
        Next
        Return bResult
    End Function
    ''' <summary>
    ''' Returns the rooms on a level, or an empty list when the level is Nothing. A room of zero
    ''' area, which Revit reports for unplaced or unenclosed rooms, is left out.
    ''' </summary>
    Public Shared Function GetRooms(ByVal doc As Document, ByVal level As Level) As List(Of Architecture.Room)
        Dim re As New List(Of Architecture.Room)
        If level Is Nothing Then
            Return re
        End If
        Dim lelf As ElementLevelFilter = New ElementLevelFilter(level.Id)
        Dim f As New Architecture.RoomFilter

        Dim laf As LogicalAndFilter = New LogicalAndFilter(lelf, f)
        Dim collector = New FilteredElementCollector(doc).WherePasses(laf)
        Dim ite As FilteredElementIterator = collector.GetElementIterator()
        ite.Reset()
        While ite.MoveNext()
            Dim curObj As Object = ite.Current
            ' The exact type comparison keeps only Room objects from what the collector returns.
            If curObj.GetType() Is GetType(Architecture.Room) Then
                Dim room As Architecture.Room = CType(curObj, Architecture.Room)
                If room.Area.Equals(0) Then
                    Continue While
                End If
                re.Add(room)
            End If
        End While
        Return re
    End Function
    Public Shared Sub SetWallTrans(ByVal listWallTrans As List(Of ElementId), ByVal drawingViewPlan As ViewPlan)
        For Each elemId In listWallTrans
            Dim ov As OverrideGraphicSettings = drawingViewPlan.GetElementOverrides(elemId)
            ' Transparency ranges from 0 to 100, so 100 makes the surfaces fully transparent in
            ' this view.
            ov.SetSurfaceTransparency(100)
            drawingViewPlan.SetElementOverrides(elemId, ov)

        Next
    End Sub
    ''' <summary>
    ''' Offsets a closed profile inward by dic. Each block in the UnionBlock becomes a straight line
    ''' through its begin and end points. It is moved sideways by dic, and if the moved midpoint
    ''' falls outside pGra it is moved the other way instead. Consecutive lines, the last paired
    ''' with the first, are then intersected to give the new corners. The blocks must follow each
    ''' other around the outline, and neighbouring lines must not be parallel.
    ''' </summary>
    Public Shared Function ShrinkProfile(ByVal pGra As GraphicsBlock, ByVal dic As Double) As GraphicsBlock
        Dim linelist As New List(Of List(Of PointDouble))
        For Each item As GraphicsBlock In CType(pGra, UnionBlock).data
            Dim beginP As New PointDouble
            Dim endP As New PointDouble

            item.GetBegEndPoint(beginP, endP)
            GraphicsMathLib.ComponentMath.MoveByCross(beginP, endP, dic)
            Dim newmiddlePoint = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(LayerObjectClass.ConstructGraphy(beginP, endP))
            If OverlayClass.IsPointInGraphy(pGra, newmiddlePoint) Then
                linelist.Add(New PointDouble() {beginP, endP}.ToList())
            Else
                ' Re-reads the original points because the first move changed beginP and endP, so
                ' the opposite move starts from the unshifted segment.
                item.GetBegEndPoint(beginP, endP)
                GraphicsMathLib.ComponentMath.MoveByCross(beginP, endP, -dic)
                linelist.Add(New PointDouble() {beginP, endP}.ToList())
            End If

        Next
        Dim newpointlist As New List(Of PointDouble)
        For i = 0 To linelist.Count - 1
            Dim newIndex = i + 1
            If newIndex = linelist.Count Then
                newIndex = 0
            End If
            ' Corner i joins line i and line i + 1, so the first corner sits at the end of the
            ' first segment, not at its start.
            newpointlist.Add(ComponentMath.GetTowLineIntersecPt(linelist(i)(0), linelist(i)(1), linelist(newIndex)(0), linelist(newIndex)(1)))
        Next
        ' Repeating the first corner closes the polyline.
        newpointlist.Add(newpointlist(0))
        Return LayerObjectClass.ConstructGraphy1(newpointlist.ToArray)
    End Function
    ''' <summary>
    ''' Ensures a Lines subcategory named str exists with projection line weight 4. A new
    ''' subcategory also gets linecolor, but an existing one keeps its colour. Errors are shown in a
    ''' message box and not rethrown.
    ''' </summary>
    Public Shared Sub CreateLineCategory(ByVal doc As Document, ByVal str As String, ByVal linecolor As Autodesk.Revit.DB.Color)
        Dim subcat As Category = Nothing
        Dim linecat As Category = doc.Settings.Categories.Item(BuiltInCategory.OST_Lines)
        Try
            If doc.Settings.Categories(BuiltInCategory.OST_Lines).SubCategories.Contains(str) = False Then
                subcat = doc.Settings.Categories.NewSubcategory(linecat, str)
                subcat.LineColor = linecolor
                subcat.SetLineWeight(4, GraphicsStyleType.Projection)
            Else
                subcat = doc.Settings.Categories(BuiltInCategory.OST_Lines).SubCategories(str)
                subcat.SetLineWeight(4, GraphicsStyleType.Projection)
            End If

        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.OkOnly, "错误提示")
        End Try
    End Sub

    ''' <summary>
    ''' Converts a Revit curve into a GraphicsBlock in millimetres, at 304.8 mm per foot, and drops
    ''' Z. A bound arc becomes an arc block after TransAngle converts its end parameters. An unbound
    ''' arc, a full circle, is added to fbjlist as two half arcs and the function returns Nothing,
    ''' so fbjlist must then be supplied. Any other curve becomes a straight segment between its end
    ''' points.
    ''' </summary>
    Public Shared Function GetLineOrArc_Curev(ByVal fbjCurve As Curve, Optional ByRef fbjlist As List(Of GraphicsBlock) = Nothing) As GraphicsBlock
        Dim fbjUpperWg As GraphicsBlock = Nothing
        If TypeOf fbjCurve Is Arc Then
            Dim fbjArc As Arc = DirectCast(fbjCurve, Arc)
            Dim fbjRadius As Double = fbjArc.Radius * 304.8
            Dim fbjPtCenter As XYZ = fbjArc.Center
            Dim fbjPtCenter1 As New PointDouble(fbjPtCenter.X * 304.8, fbjPtCenter.Y * 304.8)
            If fbjCurve.IsBound Then
                Dim fbjbegAngleArc As Double = fbjCurve.GetEndParameter(0)
                Dim fbjendAngleArc As Double = fbjCurve.GetEndParameter(1)
                RevitCXConversionLib.TransformGraphy.TransAngle(fbjArc, fbjbegAngleArc, fbjendAngleArc)
                fbjUpperWg = LayerObjectClass.ConstructGraphy1(fbjPtCenter1, fbjRadius, fbjbegAngleArc, fbjendAngleArc)
            Else
                If Not fbjCurve.IsBound Then
                    fbjlist.Add(LayerObjectClass.ConstructGraphy1(fbjPtCenter1, fbjRadius, 180, 0))
                    fbjlist.Add(LayerObjectClass.ConstructGraphy1(fbjPtCenter1, fbjRadius, 360, 180))
                Else
                    fbjUpperWg = LayerObjectClass.ConstructGraphy(fbjPtCenter1, fbjRadius)
                End If
            End If
        Else
            ' Splines and other non-arc curves are reduced to the chord between their ends.
            Dim startPt As New PointDouble(fbjCurve.GetEndPoint(0).X * 304.8, fbjCurve.GetEndPoint(0).Y * 304.8)
            Dim endPt As New PointDouble(fbjCurve.GetEndPoint(1).X * 304.8, fbjCurve.GetEndPoint(1).Y * 304.8)
            fbjUpperWg = LayerObjectClass.ConstructGraphy(startPt, endPt)
        End If
        Return fbjUpperWg
    End Function
    ''' <summary>
    ''' Tries a series of NewFamilyInstance overloads in turn, one for each index from 1 to 20, on
    ''' the active view's sketch plane and level. It stops when the index reaches 21. A failing
    ''' overload is skipped, and each instance created gets its index written to an "InstanceIndex"
    ''' parameter when that parameter exists.
    ''' </summary>
    Private Sub TestAllOverloads(doc As Document, startPoint As XYZ, endPoint As XYZ, familySymbol As FamilySymbol)
        Dim nonStruc As Autodesk.Revit.DB.Structure.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.NonStructural
        Dim structBeam As Autodesk.Revit.DB.Structure.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.Beam
        Dim creator As Autodesk.Revit.Creation.Document = doc.Create
        Dim activeview As Autodesk.Revit.DB.View = doc.ActiveView
        Dim sketchPlane As SketchPlane = activeview.SketchPlane
        Dim level As Level = activeview.GenLevel
        Dim curve As Curve = DirectCast(Line.CreateBound(startPoint, endPoint), Curve)
        Dim vector As XYZ = endPoint - startPoint
        Dim finished As Boolean = False
        Dim index As Integer = 1
        While Not finished
            Dim familyInstance As FamilyInstance = Nothing
            Try
                Select Case index
                    Case 1
                        familyInstance = creator.NewFamilyInstance(startPoint, familySymbol, nonStruc)
                        ' Exit Select leaves only the Select; the loop still goes on to index +=
                        ' 1.
                        Exit Select
                    Case 2
                        familyInstance = creator.NewFamilyInstance(startPoint, familySymbol, structBeam)
                        Exit Select
                    Case 3
                        ' Index 3 creates nothing, so no instance carries index 3.
                        Exit Select
                    Case 4
                        familyInstance = creator.NewFamilyInstance(startPoint, familySymbol, activeview)
                        Exit Select
                    Case 5
                        familyInstance = creator.NewFamilyInstance(startPoint, familySymbol, sketchPlane, nonStruc)
                        Exit Select
                    Case 6
                        familyInstance = creator.NewFamilyInstance(startPoint, familySymbol, sketchPlane, structBeam)
                        Exit Select
                    Case 7
                        familyInstance = creator.NewFamilyInstance(startPoint, familySymbol, vector, sketchPlane, nonStruc)
                        Exit Select
                    Case 8
                        familyInstance = creator.NewFamilyInstance(startPoint, familySymbol, vector, sketchPlane, structBeam)
                        Exit Select
                    Case 9
                        familyInstance = creator.NewFamilyInstance(curve, familySymbol, DirectCast(Nothing, Level), nonStruc)
                        Exit Select
                    Case 10
                        familyInstance = creator.NewFamilyInstance(curve, familySymbol, DirectCast(Nothing, Level), structBeam)
                        Exit Select
                    Case 11
                        familyInstance = creator.NewFamilyInstance(curve, familySymbol, level, nonStruc)
                        Exit Select
                    Case 12
                        familyInstance = creator.NewFamilyInstance(curve, familySymbol, level, structBeam)
                        Exit Select
                    Case 13
                        familyInstance = creator.NewFamilyInstance(startPoint, familySymbol, DirectCast(Nothing, Level), nonStruc)
                        Exit Select
                    Case 14
                        familyInstance = creator.NewFamilyInstance(startPoint, familySymbol, DirectCast(Nothing, Level), structBeam)
                        Exit Select
                    Case 15
                        familyInstance = creator.NewFamilyInstance(startPoint, familySymbol, level, nonStruc)
                        Exit Select
                    Case 16
                        familyInstance = creator.NewFamilyInstance(startPoint, familySymbol, level, structBeam)
                        Exit Select
                    Case 17
                        familyInstance = creator.NewFamilyInstance(startPoint, familySymbol, DirectCast(Nothing, Level), nonStruc)
                        Exit Select
                    Case 18
                        familyInstance = creator.NewFamilyInstance(startPoint, familySymbol, DirectCast(Nothing, Level), structBeam)
                        Exit Select
                    Case 19
                        familyInstance = creator.NewFamilyInstance(startPoint, familySymbol, sketchPlane, nonStruc)
                        Exit Select
                    Case 20
                        familyInstance = creator.NewFamilyInstance(startPoint, familySymbol, sketchPlane, structBeam)
                        Exit Select
                    Case Else
                        finished = True
                        Exit Select
                End Select
            Catch ex As Exception
                ' Continue with the loop and try the next overload.
            End Try
            If familyInstance IsNot Nothing Then
                Dim p As Parameter = familyInstance.LookupParameter("InstanceIndex")
                If p IsNot Nothing Then
                    p.Set(index)
                End If
            End If
            index += 1
        End While
    End Sub
    ''' <summary>
    ''' Looks up a dimension type and a text element type by name, then hands both, with the full
    ''' dimension type list and the names, to DrawNameLogoClass.CreateDimen. dimensionTypeDoorWin
    ''' gets the last type named dimenName and keeps the value passed in when none matches, while
    ''' the text type is the first match or Nothing.
    ''' </summary>
    Public Shared Sub GetDimensionType(doc As Document, dimenName As String, eleTypeName As String, ByRef dimensionTypeDoorWin As DimensionType)
        Dim listDimension As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(DimensionType)).ToElements().ToList()
        Dim textTypeDoorWin As ElementType = Nothing
        Dim listTextType As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ElementType)).ToElements().ToList()
        Dim textType As ElementType = Nothing
        For Each el As Element In listDimension
            If el.Name = dimenName Then
                dimensionTypeDoorWin = el
            End If
        Next
        For Each itemla As ElementType In listTextType
            If itemla.Name = eleTypeName Then
                textType = itemla
                Exit For
            End If
        Next
        DrawNameLogoClass.CreateDimen(dimensionTypeDoorWin, listDimension, textType, dimenName, eleTypeName, 1.4, doc)
    End Sub
End Class
