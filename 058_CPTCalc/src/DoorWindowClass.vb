' Builds volume and area figures for the parts around a door or window opening in a Revit model:
' top, bottom and side skins, holes, and a block of wall taken out around the opening. Each
' calculation reads rule codes from arrRule to decide which parts count. It shows the millimetre
' inputs in metres in a readable formula string and writes that formula and the numeric total into
' calcResult. The Yd methods compute the removed-wall quantity, subtracting intersecting columns
' and walls taken from the colPole and colTWall fields, and return a formula and value that the Pc
' methods append when their rule code is present. Every method ends by passing calcResult and
' countItem to GetDedectionsCheckContent.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Structure
Imports CPTCalc.Const_Renamed
Imports CptLib

Partial Public Class DoorWindowClass
    Inherits BaseGraphy
    Public Shared ReadOnly MFno As Int32 = 501
    ''' <summary>
    ''' Class-level width, read by the hole term in CalcPcArea1 in place of that method's dzWidth
    ''' parameter.
    ''' </summary>
    Private width As Int32
    Private height As Int32
    Private height1 As Int32
    Private len1 As Int32
    Private len2 As Int32
    Private Wall1Ply As Int32
    Private Wall2Ply As Int32
    '墙内的柱
    Dim colPole As Microsoft.VisualBasic.Collection = Nothing
    '目标墙内的墙
    Dim colTWall As Microsoft.VisualBasic.Collection = Nothing

    '计算平齐体积
    '参数说明：
    'toplenght            ‘上皮长
    'topwidth             ‘上皮宽度
    'topheight            ‘上皮厚
    'bottomlenght         ‘下皮长
    'bottomwidth          ‘下皮宽
    'bottomheight         ‘下皮高
    'sideLenght           ‘侧皮长
    'topBottomHeight      ‘上皮下皮高度
    'leftwidth            ‘左侧皮宽
    'rightwidth           ‘右侧皮宽
    'dzlenght             ‘洞长度
    'dzWidth              ‘洞宽度
    'dzHeight             ‘洞高度
    'calcYDVolFormula     ‘计算扣墙体积的计算式
    'calcYDVolResult      ‘计算扣墙体积的计算结果
    'isHaveTop            ‘是否存在上皮
    'isHaveLeft           ‘是否存在左侧皮
    'isHaveRight          ‘是否存在右侧皮
    'arrRule              ‘相交/不相交图元的规则信息
    'calcResult           ‘计算结果
    'countItem              门窗洞对象用于计算
    Private Sub CalcPcVol1(ByVal toplenght As Double, ByVal topwidth As Double, ByVal topheight As Double, ByVal bottomlenght As Double, _
                ByVal bottomwidth As Double, ByVal bottomheight As Double, ByVal sideLenght As Double, _
                ByVal topBottomHeight As Double, ByVal leftwidth As Double, ByVal rightwidth As Double, _
        ByVal dzlenght As Double, ByVal dzWidth As Double, ByVal dzHeight As Double, _
                ByVal calcYDVolFormula As String, ByVal calcYDVolResult As Double, _
                ByVal isHaveTop As Boolean, ByVal isHaveLeft As Boolean, ByVal isHaveRight As Boolean, _
        ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, _
                                     countItem As String)
        '2018-03-16 增加 相交柱体积和相交墙体积的计算式的拼写


        '是否扣除上皮 
        Dim top As Boolean = False

        Dim bot As Boolean = False

        Dim leftS As Boolean = False

        Dim righT As Boolean = False

        Dim dz As Boolean = False

        '相交墙的信息
        Dim colTWall As New Collection
        ' Each rule code present in arrRule switches on one part of the sum. With a Nothing or
        ' empty list every flag stays False, so nothing is written and calcResult keeps whatever
        ' it already held.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("U12930007") Then
                top = True
            End If
            ' The same code U12930008 also makes CalcYdVol1 and CalcYdArea1 use the
            ' intersecting-wall collection, so one rule entry affects both the bottom skin here
            ' and the removed-wall figure.
            If arrRule.Contains("U12930008") Then
                bot = True
            End If
            If arrRule.Contains("U12930009") Then
                leftS = True
            End If
            ' U13060010 sets righT, which below gates the removed-wall volume passed in, not the
            ' right side skin.
            If arrRule.Contains("U13060010") Then
                righT = True
            End If
            If arrRule.Contains("U12930010") Then
                dz = True
            End If

        End If

        '上皮体积
        If isHaveTop Then
            '上皮前是否的洞 
            '上皮体积=上皮体积-上皮前是洞体积
            '计算式拼接
            If top Then
                ' Only this branch assigns rather than appends, so when the top skin is skipped
                ' the later &= and += parts build on whatever calcResult already held. Volumes
                ' divide by 1000 three times, e.g. 1200*240*120 mm gives 0.03456 m³.
                calcResult.formula = "上皮长L*宽B*高H=" & CTDbl(toplenght / 1000) & "*" & CTDbl(topwidth / 1000) & "*" & CTDbl(topheight / 1000) & "--"
                calcResult.result = toplenght * topwidth * topheight / 1000 / 1000 / 1000



            End If
        End If
        '下皮体积
        If bot Then
            '计算式 拼接
            calcResult.formula &= "下皮长L*宽B*高H=" & CTDbl(bottomlenght / 1000) & "*" & CTDbl(bottomwidth / 1000) & "*" & CTDbl(bottomheight / 1000) & "--"
            ' Appending to a Nothing string in VB yields just the new text, so the bottom part
            ' works even when no top part was written.
            calcResult.result += bottomlenght * bottomwidth * bottomheight / 1000 / 1000 / 1000

        End If
        If isHaveLeft Then

            If leftS Then
                '计算式 拼接
                calcResult.formula &= "左侧皮长L*宽B*高H=" & CTDbl(sideLenght / 1000) & "*" & CTDbl(leftwidth / 1000) & "*" & CTDbl(topBottomHeight / 1000) & "--"
                ' Side skins share sideLenght and topBottomHeight and use each side's own width;
                ' e.g. 800*240*2100 mm adds 0.4032 m³.
                calcResult.result += sideLenght * leftwidth * topBottomHeight / 1000 / 1000 / 1000


            End If
        End If

        If isHaveRight Then

            If leftS Then
                '计算式 拼接
                calcResult.formula &= "右侧皮长L*宽B*高H=" & CTDbl(sideLenght / 1000) & "*" & CTDbl(rightwidth / 1000) & "*" & CTDbl(topBottomHeight / 1000) & "--"
                calcResult.result += sideLenght * rightwidth * topBottomHeight / 1000 / 1000 / 1000


            End If
        End If


        ' The hole block L*B*H is added to the running total, not subtracted.
        If dz Then
            '计算式 拼接
            calcResult.formula &= "洞长L*宽B*高H=" & CTDbl(dzlenght / 1000) & "*" & CTDbl(dzWidth / 1000) & "*" & CTDbl(dzHeight / 1000) & "--"
            calcResult.result += dzlenght * dzWidth * dzHeight / 1000 / 1000 / 1000


        End If
        ' calcYDVolFormula and calcYDVolResult are used as given. To include the removed-wall
        ' block, they must first be produced by CalcYdVol1 or CalcYdVol2, whose ByRef outputs
        ' carry these same values.
        If righT Then
            '计算式 拼接
            calcResult.formula &= "扣墙体积V=" & calcYDVolFormula & "--"
            calcResult.result += calcYDVolResult
        End If
        ' When the text ends with the "--" part separator, its final character is dropped. The
        ' check is skipped if no part wrote a formula and calcResult held none.
        If calcResult.formula IsNot Nothing Then
            If calcResult.formula.EndsWith("--") Then
                calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
            End If
        End If
        ' Runs after the formula is final. colTWall here is the new empty local Collection that
        ' hides the class field of the same name, so the field is not what gets passed.
        GetDedectionsCheckContent(Me.curEle, colTWall, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    '参数说明:
    'ydSolid               '扣墙实体
    'bottomlenght          '底边长度
    'ydleftlenght          '左扣墙的长度
    'ydrightlenght         '右扣墙的长度
    'wallply               '墙的厚度
    'ydheight              '扣墙的长和高
    'calcYDVolFormula      '体积计算式
    'calcYDVolResult       '体积值
    'arrRule               '相交和不相交的规则
    'calcResult            
    'countItem              门窗洞对象用于计算
    Private Sub CalcYdVol1(ByVal ydSolid As Solid, ByVal bottomlenght As Double, ByVal ydLeftLenght As Double, _
        ByVal ydRightLenght As Double, ByVal wallply As Double, ByVal ydHeight As Double, _
        ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByRef calcYDVolFormula As String, _
                           ByRef calcYDVolResult As Double, countItem As String)
        '初始化相交柱的集合
        Dim colPole As Collection = Nothing
        '初始化相交墙的集合
        Dim colTWall As Collection = Nothing
        ' This empty Collection only goes to GetDedectionsCheckContent at the end. The sets used
        ' for subtraction are colPole and colTWall.
        Dim dedectIon As New Collection
        ' Intersecting columns (U4980003) and walls (U12930008) are considered only when their
        ' code is present. Otherwise Nothing is passed for that kind.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("U4980003") Then
                colPole = Me.colPole
            End If
            If arrRule.Contains("U12930008") Then
                '界墙
                colTWall = Me.colTWall
            End If

        End If
        '相交柱体积
        Dim KZV As Double = 0
        '相交墙体积
        Dim KSV As Double = 0
        ' KZV and KSV start at zero, and whatever they hold after GetInterVol is subtracted in
        ' cubic millimetres, like the strip itself. The strip is bottom+left+right long, wallply
        ' thick and ydHeight high; e.g. (1000+200+200)*240*300 = 100800000 mm³, 0.1008 m³ before
        ' intersections come off.
        GetInterVol(ydSolid, colPole, colTWall, KZV, KSV, countItem)
        'V
        '拼接 计算式  计算结果
        '(左长L+右长L+下长l)*宽B*高H-KZV-KSV
        calcYDVolFormula = "V=(" & CTDbl(bottomlenght / 1000 + (ydLeftLenght + ydRightLenght) / 1000) & "*" & CTDbl(wallply / 1000) & "*" & CTDbl(ydHeight / 1000) & "-" & CTDbl(KZV / 1000 / 1000 / 1000) & "-" & CTDbl(KSV / 1000 / 1000 / 1000)

        '(左长L+右长L+下长l)*宽B*高H-KZV-KSV
        calcYDVolResult = ((bottomlenght + (ydLeftLenght + ydRightLenght)) * wallply * ydHeight - KZV - KSV) / 1000 / 1000 / 1000

        '体积
        '计算式拼接 
        calcResult.formula = calcYDVolFormula
        '计算结果拼接 
        calcResult.result = calcYDVolResult
        ' By now calcResult holds only the removed-wall volume, overwritten rather than appended.
        ' The same values also go back through the ByRef calcYDVolFormula and calcYDVolResult.
        GetDedectionsCheckContent(Me.curEle, dedectIon, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


    '参数说明：
    'toplenght        上皮长 
    'topwidth         上皮宽  
    'topheight        上皮厚  
    'bottomlenght     下皮长  
    'bottomwidth      下皮宽  
    'bottomheight     下皮高  
    'sideLenght       侧皮长  
    'topBottomHeight  上下皮高度 
    'leftwidth        左侧皮宽  
    'rightwidth       右侧皮宽  
    'lenght           孔模型长度  
    'count            洞的个数  
    'dzWidth          孔的宽度  
    'dzHeight         孔的高度  
    'calcYDAreaFormula  扣墙面积的计算式  
    'calcYDAreaResult   扣墙面积的面积值  
    'isHaveTop        是否存在上皮 
    'isHaveLeft       是否存在左侧皮  
    'isHaveRight      是否存在右侧皮
    'arrRule           规则
    'calcResult        计算的结果
    'countItem 信息（用于检测用  平齐侧面积： 不填  页岩
    Private Sub CalcPcArea1(ByVal toplenght As Double, ByVal topwidth As Double, ByVal topheight As Double, _
                       ByVal bottomlenght As Double, ByVal bottomwidth As Double, ByVal bottomheight As Double, _
                       ByVal sideLenght As Double, ByVal topBottomHeight As Double, ByVal leftwidth As Double, _
                       ByVal rightwidth As Double, ByVal lenght As Double, ByVal count As Integer, _
                       ByVal dzWidth As Double, ByVal dzHeight As Double, _
                       ByVal calcYDAreaFormula As String, ByVal calcYDAreaResult As Double, _
                       ByVal isHaveTop As Boolean, ByVal isHaveLeft As Boolean, ByVal isHaveRight As Boolean, _
                       ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, _
                       countItem As String)
        '2018-03-16  calcResult.formula中增或添加 相交柱体积  

        '标记是够扣除上皮面积
        Dim top As Boolean = False
        '标记是否扣除下皮面积
        Dim bot As Boolean = False
        '标记是个扣除左侧皮面积
        Dim leftS As Boolean = False
        '标记是否扣除右侧皮面积
        Dim righT As Boolean = False
        '标记是否扣除洞的面积
        Dim DZ As Boolean = False
        '设置规则所代表的的意义
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' Area rules use their own codes, U12930011 to U12930015, separate from the volume
            ' codes in CalcPcVol1.
            If arrRule.Contains("U12930011") Then
                top = True
            End If
            If arrRule.Contains("U12930012") Then
                bot = True
            End If

            If arrRule.Contains("U12930013") Then
                leftS = True
            End If
            If arrRule.Contains("U12930014") Then
                ' U12930014 sets righT, which gates the removed-wall area below rather than the
                ' right side skin.
                righT = True
            End If
            If arrRule.Contains("U12930015") Then
                DZ = True
            End If



        End If
        '检测内容
        Dim dedectIon As New Collection
        If isHaveTop Then
            '上皮是否扣除
            If top Then


                calcResult.formula = "上皮长L*宽B=" & CTDbl(toplenght / 1000) & "*" & CTDbl(topwidth / 1000) & "+(长L+2*宽B)*高H=" & CTDbl(toplenght / 1000) & "+2*" & CTDbl(topwidth / 1000) & "*" & CTDbl(topheight / 1000) & "--"
                ' Top skin area is its face L*B plus the faces around its thickness (L+2B)*H,
                ' divided by 1000 twice for m². For example, L=1200, B=240, H=120 gives
                ' 288000+201600 = 489600 mm², or 0.4896 m². Only this branch resets calcResult;
                ' later parts append.
                calcResult.result = (toplenght * topwidth + (toplenght + 2 * topwidth) * topheight) / 1000 / 1000

            End If
        End If
        If bot Then
            calcResult.formula &= "下皮长L*宽B=" & CTDbl(bottomlenght / 1000) & "*" & CTDbl(bottomwidth / 1000) & "+(长L+2*宽B)*高H=" & CTDbl(bottomlenght / 1000) & "+2*" & CTDbl(bottomwidth / 1000) & "*" & CTDbl(bottomheight / 1000) & "--"
            ' Bottom skin uses the same surface rule with its own sizes.
            calcResult.result += (bottomlenght * bottomwidth + (bottomlenght + 2 * bottomwidth) * bottomheight) / 1000 / 1000
        End If


        If isHaveLeft Then
            '左侧皮
            If leftS Then

                calcResult.formula &= "左侧皮(侧皮长L+侧皮长L+侧皮宽B）*侧皮高H=（" & CTDbl(sideLenght / 1000) & "+" & CTDbl(leftwidth / 1000) & "）*" & CTDbl(topBottomHeight / 1000) & "--"
                ' Each side skin counts both long faces plus its width, times the height between
                ' the skins: (2*sideLenght+width)*topBottomHeight.
                calcResult.result += (sideLenght * 2 + leftwidth) * topBottomHeight / 1000 / 1000

            End If
        End If
        If isHaveRight Then
            If leftS Then

                calcResult.formula &= "右侧皮(侧皮长L+侧皮长L+侧皮宽B）*侧皮高H=（" & CTDbl(sideLenght / 1000) & "+" & CTDbl(rightwidth / 1000) & "）*" & CTDbl(topBottomHeight / 1000) & "+--"
                calcResult.result += (sideLenght * 2 + rightwidth) * topBottomHeight / 1000 / 1000

            End If
        End If

        If DZ Then


            calcResult.formula &= "孔面积2 *2*(长L+宽B)*宽度*n=2*2*(" & CTDbl(lenght / 1000) & "+" & CTDbl(width / 1000) & ")*" & count.ToString & "*+" & CTDbl((lenght - dzWidth * count) / 1000) & "*" & CTDbl((width - dzWidth) / 1000) & "*" & count.ToString & "*" & CTDbl(dzHeight / 1000) & "--"
            ' Uses the class field width together with count. For example, lenght 1000, width 240,
            ' count 2, dzWidth 100, dzHeight 50 gives (1000+480+1000-200+280)*50 = 128000 mm², or
            ' 0.128 m².
            calcResult.result += (lenght + width * count + lenght - dzWidth * count + (width - dzWidth) * count) * dzHeight / 1000 / 1000
        End If


        If righT Then
            '计算式 拼接
            calcResult.formula &= "扣墙面积S=" & calcYDAreaFormula & "--"
            ' calcYDAreaResult has already been scaled by CalcYdArea1, so it is added as is.
            calcResult.result += calcYDAreaResult
        End If
        If calcResult.formula IsNot Nothing Then
            If calcResult.formula.EndsWith("--") Then
                calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
            End If
        End If
        ' dedectIon is still the empty Collection created above.
        GetDedectionsCheckContent(Me.curEle, dedectIon, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub
    '参数说明：
    'ydSolid          '扣墙实体
    'listFace         '扣墙实体的正面和背面
    'listAllFace      '所有面
    'bottomlenght     '底边长度
    'bottomheight     '底边高度
    'ydleftlenght      '左扣墙的长度
    'ydrightlenght     '右扣墙的长度
    'wallply           '墙的厚度
    'ydheight          '扣墙的长和高
    'arrRule           规则
    'calcResult        返回值
    'calcYDAreaFormula '计算式
    'calcYDAreaResult  '面积值
    'countItem 信息（用于检测用  平齐侧面积： 不填  页岩
    Private Sub CalcYdArea1(ByVal ydSolid As Solid, ByVal listFace As List(Of Face), ByVal listAllFace As List(Of Face), ByVal bottomlenght As Double, ByVal bottomheight As Double, ByVal ydLeftLenght As Double, _
    ByVal ydRightLenght As Double, ByVal wallply As Double, ByVal ydHeight As Double, _
    ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, _
                            ByRef calcYDAreaFormula As String, ByRef calcYDAreaResult As Double, countItem As String)
        Dim colPole As Collection = Nothing
        Dim colTWall As Collection = Nothing
        ' Without rule U4790006, only listFace, the front and back faces, is passed to
        ' GetInterArea.
        Dim listFaceObj As List(Of Face) = listFace
        '内表面面积
        Dim faceArea As Double = 0
        Dim dedectIon As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("U4980003") Then
                colPole = Me.colPole
            End If
            If arrRule.Contains("U12930008") Then
                '界墙
                colTWall = Me.colTWall
            End If
            ' U4790006 switches the faces used for intersections to listAllFace and adds faceArea
            ' = 2*wallply*ydHeight in mm²; e.g. 240 by 300 adds 144000 mm².
            If arrRule.Contains("U4790006") Then
                '内表面
                listFaceObj = listAllFace
                '对内表面
                faceArea = wallply * ydHeight * 2

            End If
        End If
        '相交柱面积 相交柱的面积
        Dim KZV As Double = 0
        ' KZV and KSV start at zero and are read after GetInterArea. Unlike the other terms, they
        ' are subtracted after the division by 1000000, without that scaling.
        Dim KSV As Double = 0
        '获取相交的面积值
        GetInterArea(ydSolid, listFaceObj, colPole, colTWall, KZV, KSV, countItem)
        'S=(bottomlenght+ydLeftLenght + ydRightLenght) * 2*扣墙高面积

        calcYDAreaFormula = "S=(" & CTDbl(bottomlenght / 1000 + (ydLeftLenght + ydRightLenght) / 1000) & "*" & CTDbl(ydHeight / 1000) & "*2+" & CTDbl(faceArea / 1000 / 1000) & "-" & CTDbl(bottomlenght / 1000) & "*" & CTDbl(bottomheight / 1000) & "-" & CTDbl(KZV) & "-" & CTDbl(KSV)



        ' Counts both faces of the strip (bottom+left+right)*ydHeight, adds faceArea, and removes
        ' the opening bottomlenght*bottomheight. For example, 1400*2*300 + 144000 - 1000*100 =
        ' 884000 mm², or 0.884 m², before KZV and KSV.
        calcYDAreaResult = ((bottomlenght + (ydLeftLenght + ydRightLenght)) * 2 * ydHeight + faceArea - bottomlenght * bottomheight) / 1000 / 1000 - (KZV + KSV)

        '面积
        '计算式拼接
        calcResult.formula = calcYDAreaFormula
        '计算结果拼接
        calcResult.result = calcYDAreaResult
        ' calcResult now holds only this area, and the caller gets the same values through
        ' calcYDAreaFormula and calcYDAreaResult for CalcPcArea1.
        GetDedectionsCheckContent(Me.curEle, dedectIon, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' Variant whose top and bottom skins each have two lengths, computed as (L1+L2)/2*B*H, with no
    ''' side skins. The removed-wall part is taken as given, in the form CalcYdVol2 returns.
    ''' </summary>
    Private Sub CalcPcVol2(ByVal isHaveTop As Boolean, _
        ByVal toplenght1 As Double, ByVal toplenght2 As Double, ByVal topwidth As Double, ByVal topheight As Double, _
        ByVal bottomlenght1 As Double, ByVal bottomlenght2 As Double, ByVal bottomwidth As Double, ByVal bottomheight As Double, _
        ByVal dzlenght1 As Double, ByVal dzlenght3 As Double, ByVal dzWidth As Double, ByVal dzHeight As Double, _
        ByVal calcYDVolFormula As String, ByVal calcYDVolResult As Double, _
         ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String)

        Dim top As Boolean = False
        Dim bot As Boolean = False
        Dim dz As Boolean = False
        Dim yd As Boolean = False
        ' The codes match CalcPcVol1, but here U13060010 sets dz, which gates the removed-wall
        ' part, and U12930010 sets yd, which gates the hole.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("U12930007") Then
                top = True
            End If
            If arrRule.Contains("U12930008") Then
                bot = True
            End If
            If arrRule.Contains("U13060010") Then
                dz = True
            End If
            If arrRule.Contains("U12930010") Then
                yd = True
            End If
        End If
        If isHaveTop Then

            If top Then


                '1 计算式拼接
                '2 计算后拼接结果
                calcResult.formula = "（上皮长L1+上皮长L2)*宽B/2*高H=（" & CTDbl(toplenght1 / 1000) & "+" & CTDbl(toplenght2 / 1000) & ")*" & CTDbl(topwidth / 1000) & "/2*" & CTDbl(topheight / 1000) & "--"
                ' For example, L1=1200, L2=1000, B=240, H=120 mm gives 2200*240/2*120 = 31680000
                ' mm³, or 0.03168 m³. This branch assigns, so later parts append to it or to
                ' calcResult's earlier contents.
                calcResult.result = (toplenght1 + toplenght2) * topwidth / 2 * topheight / 1000 / 1000 / 1000

            End If
        End If

        If bot Then
            calcResult.formula &= "下皮(下长l1+下长l2-底长l)*宽度B/2*高H=（" & CTDbl(bottomlenght1 / 1000) & "+" & CTDbl(bottomlenght2 / 1000) & ")*" & CTDbl(bottomwidth / 1000) & "/2*" & CTDbl(bottomheight / 1000) & "--"
            calcResult.result += (bottomlenght1 + bottomlenght2) * bottomwidth / 2 * bottomheight / 1000 / 1000 / 1000
        End If


        If yd Then

            calcResult.formula &= "孔V*n=" & CTDbl((dzlenght1 + dzlenght3 * 2) / 1000) & "*" & CTDbl(dzWidth / 1000) & "*" & CTDbl(dzHeight / 1000) & "--"
            ' The hole length is dzlenght1 plus twice dzlenght3, times the hole section, added to
            ' the total.
            calcResult.result += (dzlenght1 + dzlenght3 * 2) * dzWidth * dzHeight / 1000 / 1000 / 1000

        End If


        If dz Then

            calcResult.formula &= "扣墙体积V=" & calcYDVolFormula & "--"
            calcResult.result += calcYDVolResult
        End If

        If calcResult.formula IsNot Nothing Then
            If calcResult.formula.EndsWith("--") Then
                calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
            End If
        End If
        ' An empty Collection, as in the other methods.
        Dim dedectIon As New Collection
        GetDedectionsCheckContent(Me.curEle, dedectIon, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    '扣墙体积
    '参数说明：
    'ydSolid               '扣墙实体
    'bottomlenght          '底边长度
    'ydleftlenght          '左扣墙的长度
    'ydrightlenght         '右扣墙的长度
    'wallply               '墙的厚度
    'ydheight              '扣墙的长和高
    'calcYDVolFormula      '体积计算式
    'calcYDVolResult       '体积值
    'arrRule               '相交和不相交的规则
    'calcResult        
    'countItem 信息（用于检测用  平齐侧面积： 不填  页岩
    Private Sub CalcYdVol2(ByVal ydSolid As Solid, ByVal bottomlenght2 As Double, ByVal ydLeftLenght As Double, _
        ByVal ydRightLenght As Double, ByVal wallply As Double, ByVal ydHeight As Double, _
       ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByRef calcYDVolFormula As String, _
                ByRef calcYDVolResult As Double, countItem As String)
        '初始化相交柱的集合
        Dim colPole As Collection = Nothing
        '初始化相交墙的集合
        Dim colTWall As Collection = Nothing

        ' Same selection of intersecting columns and walls as CalcYdVol1. U12930008 also switches
        ' on the bottom skin in CalcPcVol2.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("U4980003") Then
                colPole = Me.colPole
            End If
            If arrRule.Contains("U12930008") Then
                '界墙
                colTWall = Me.colTWall
            End If

        End If
        '相交柱体积
        Dim KZV As Double = 0
        '相交墙体积
        Dim KSV As Double = 0
        ' Same strip volume as CalcYdVol1, with bottomlenght2 as the bottom length. For example,
        ' 1000 with sides 200 and 200, 240 thick and 300 high gives 0.1008 m³ less KZV and KSV,
        ' which are scaled down with the rest.
        GetInterVol(ydSolid, colPole, colTWall, KZV, KSV, countItem)
        'V
        '拼接 计算式  计算结果
        '(左长L+右长L+下长l)*宽B*高H-KZV-KSV
        calcYDVolFormula = "V=(" & CTDbl(bottomlenght2 / 1000 + (ydLeftLenght + ydRightLenght) / 1000) & "*" & CTDbl(wallply / 1000) & "*" & CTDbl(ydHeight / 1000) & "-" & CTDbl(KZV / 1000 / 1000 / 1000) & "-" & CTDbl(KSV / 1000 / 1000 / 1000)

        '(左长L+右长L+下长l)*宽B*高H-KZV-KSV
        calcYDVolResult = ((bottomlenght2 + (ydLeftLenght + ydRightLenght)) * wallply * ydHeight - KZV - KSV) / 1000 / 1000 / 1000

        '体积
        '计算式拼接 
        calcResult.formula = calcYDVolFormula
        '计算结果拼接 
        calcResult.result = calcYDVolResult
        Dim dedectIon As New Collection
        ' calcResult has been overwritten with the removed-wall volume alone before this call.
        GetDedectionsCheckContent(Me.curEle, dedectIon, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
