' Resolves top and bottom elevations and size figures for drawing components, either from the
' in-memory tables in ProperData or, when IsSingleCalc is True, by passing the request to
' UpDownHeightClass, DBOperationClass, LayParamClass or GraphySizeClass. A typical lookup reads
' the component's GraphyRec through CadObj, maps Rec.status to a Lay_cpt_item and its id1 to a
' lay_cpt_property. Heights then come from instance parameters keyed by Rec.type when IsProper is
' 1, else from the stored height strings. Non-numeric results fall back to the floor height, a
' host component or 0, and bottoms of beams and boards are the top minus a thickness. ProperData
' must be filled before any call made with IsSingleCalc False.
Imports System.Data.SqlServerCe
Imports CadLib.CadCore
Imports CadLib
Imports System.Math
Public Class MemoryProperDataClass
    ''' <summary>
    ''' Mode switch shared by the whole class. When True, most methods hand the call on at their
    ''' first line and never touch ProperData. When False, answers come from ProperData.
    ''' GetCptUHeight, GetCPTBoardUpHeight, GetDLCTUpHeight, GetDLCTUDHeight, GetCTHeight,
    ''' GetMCDHeight, GetId and GetLayType have no check of their own. They still follow the flag
    ''' through the helpers they call. GetPub_cpt_item_property and GetIns_cpt_item_property read
    ''' ProperData whatever the flag is.
    ''' </summary>
    Public Shared IsSingleCalc As Boolean = False
    ''' <summary>
    ''' String-keyed Collection of lookup collections. The code reads these keys: "5" maps pub_id to
    ''' a collection of pub_cpt_item_param size values, "6" maps instance type to ins_cpt_item, "9"
    ''' maps record status to Lay_cpt_item, "11" maps id to lay_cpt_property, "12" holds tipboard
    ''' parameters and "10" pole parameters. "3", "2", "1" and "4" hold pub items, classes, types
    ''' and graphy rows. "7", "8" and "14" are nested by id and then by name, and "13" is keyed by
    ''' class name. Reading it while it is Nothing throws a NullReferenceException.
    ''' </summary>
    Public Shared ProperData As Collection
    ''' <summary>
    ''' Gives a pole its top and bottom. In table mode (IsProper 1) it reads the two elevation
    ''' parameters of its instance type. Otherwise it reads the stored UpHeight1 and DownHeight.
    ''' UpHeight2 is never used here. GetCPTUpHeight, by contrast, averages both stored tops.
    ''' </summary>
    Public Shared Sub GetPoleUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer, ByRef upHeight As Integer, ByRef downHeight As Integer)
        If IsSingleCalc = True Then
            UpDownHeightClass.GetPoleUDHeight(CadObj, fno, fid, floorHeight, upHeight, downHeight)
            Return
        End If
        Dim _lay_cpt_items As Lay_cpt_item = Nothing
        Dim _lay_cpt_property As lay_cpt_property = Nothing
        Dim Rec As New CadLib.GraphyRec
        ' GetRecByfid fills Rec. Rec.status is the key into ProperData "9", and the resulting id1
        ' is the key into "11". When either key is absent, a new, unfilled object is returned
        ' rather than Nothing, so the chain does not stop here.
        CadObj.GetRecByfid(fno, fid, Rec)
        _lay_cpt_items = GetLay_cpt_item(Rec.status)
        _lay_cpt_property = GetLay_cpt_property(_lay_cpt_items.id1)
        Dim strHeight As String = ""
        ' GetInsProperParam returns "" when the parameter is missing, and IsNumeric rejects that,
        ' so the fallbacks apply. For example, with no top parameter, no bottom parameter and
        ' floorHeight 3000, the pole gets upHeight 3000 and downHeight 0.
        If _lay_cpt_property.IsProper = 1 Then '按查表处理
            strHeight = GetInsProperParam(Rec.type, "楼层 顶标高(mm)")
            If Not IsNumeric(strHeight) Then
                upHeight = floorHeight
            Else
                upHeight = CInt(strHeight)
            End If
            strHeight = GetInsProperParam(Rec.type, "楼层 底标高(mm)")
            If Not IsNumeric(strHeight) Then
                downHeight = 0
            Else
                downHeight = CInt(strHeight)
            End If
        Else
            ' The same fallbacks apply to the stored strings. A blank or text UpHeight1 gives the
            ' floor height, and a blank DownHeight gives 0. CInt rounds a decimal string such as
            ' "2999.6" to 3000.
            If Not IsNumeric(_lay_cpt_property.UpHeight1) Then
                upHeight = floorHeight
            Else
                upHeight = CInt(_lay_cpt_property.UpHeight1)
            End If
            If Not IsNumeric(_lay_cpt_property.DownHeight) Then
                downHeight = 0
            Else
                downHeight = CInt(_lay_cpt_property.DownHeight)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Wall heights in memory mode are built from two independent lookups. The top comes from the
    ''' averaging GetWallUpHeight, which also knows the "栏板" and "栏杆" classes. The bottom comes from
    ''' GetCPTDowHeight, which returns 0 for fid 0, status 0 or a non-numeric value.
    ''' </summary>
    Public Shared Sub GetWallUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorheight As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        If IsSingleCalc = True Then
            UpDownHeightClass.GetWallUDHeight(CadObj, fno, fid, floorheight, upHeight, dowHeight)
            Return
        End If
        upHeight = GetWallUpHeight(CadObj, fno, fid, floorheight)
        dowHeight = GetCPTDowHeight(CadObj, fno, fid)
    End Sub
    ''' <summary>
    ''' Same as the overload above, except that the top is evaluated at pt. That lets a sloped wall
    ''' with two reference heights report the height where pt lies, rather than an average.
    ''' </summary>
    Public Shared Sub GetWallUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorheight As Integer, ByVal pt As PointDouble, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        If IsSingleCalc = True Then
            UpDownHeightClass.GetWallUDHeight(CadObj, fno, fid, floorheight, pt, upHeight, dowHeight)
            Return
        End If
        upHeight = GetWallUpHeight(CadObj, fno, fid, floorheight, pt)
        dowHeight = GetCPTDowHeight(CadObj, fno, fid)
    End Sub
    ''' <summary>
    ''' Gives an opening-type component its elevations. The bottom comes from the component's own
    ''' data and the top is the bottom plus its size height. For example, a bottom of 900 and a
    ''' height parameter of 1500 give upHeight 2400.
    ''' </summary>
    Public Shared Sub GetMCDUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorheight As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        If IsSingleCalc = True Then
            UpDownHeightClass.GetMCDUDHeight(CadObj, fno, fid, floorheight, upHeight, dowHeight)
            Return
        End If
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        dowHeight = GetCPTDowHeight(CadObj, fno, fid)
        ' GetMCDHeight returns the height out of GetMCDWH. For a size collection with only one
        ' value, or an unlisted graphytype, that height is 0, and the top then equals the bottom.
        Dim sradius As Integer = GetMCDHeight(Rec.type)
        upHeight = dowHeight + sradius
    End Sub
    ''' <summary>
    ''' Returns the average of two top strings, each replaced by floorHeight when it is not numeric.
    ''' For example, UpHeight1 "3000" with a blank UpHeight2 and floorHeight 2800 gives
    ''' (3000+2800)/2 = 2900. The "/" makes a Double, and the Integer return rounds halves to even,
    ''' so tops of 3000 and 3001 give 3000.
    ''' </summary>
    Public Shared Function GetCPTUpHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer) As Integer
        If IsSingleCalc = True Then
            Return UpDownHeightClass.GetCptUpHeight(CadObj, fno, fid, floorHeight)
        End If
        Dim _lay_cpt_items As Lay_cpt_item = Nothing
        Dim _lay_cpt_property As lay_cpt_property = Nothing
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        _lay_cpt_items = GetLay_cpt_item(Rec.status)
        _lay_cpt_property = GetLay_cpt_property(_lay_cpt_items.id1)
        Dim strUpHeight As String = ""
        Dim strDownHeight As String = ""
        If _lay_cpt_property.IsProper = 1 Then '按查表处理
            strUpHeight = GetInsProperParam(Rec.type, "楼层 顶标高(mm)")
            ' In table mode both ends take the same parameter, so the average equals that
            ' parameter.
            strDownHeight = strUpHeight
        Else
            strUpHeight = _lay_cpt_property.UpHeight1
            strDownHeight = _lay_cpt_property.UpHeight2
        End If
        If Not IsNumeric(strUpHeight) Then
            strUpHeight = floorHeight
        End If
        If Not IsNumeric(strDownHeight) Then
            strDownHeight = floorHeight
        End If
        Return (CInt(strUpHeight) + CInt(strDownHeight)) / 2
    End Function
    ''' <summary>
    ''' Top of a component at point pt. This method has no IsSingleCalc branch of its own, but
    ''' GetLay_cpt_property and GetInsProperParam follow the flag. The stored strings may hold
    ''' literal markers besides numbers, and these are handled after the branch below.
    ''' </summary>
    Public Shared Function GetCptUHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal pt As CadLib.PointDouble, ByVal floorheight As Integer) As Integer
        Dim block As CadLib.GraphicsBlock = Nothing
        Dim Rec As New CadLib.GraphyRec
        block = CadObj.GetObjValue(fno, fid, Rec)
        Dim p1 As New CadLib.PointDouble
        Dim p2 As New CadLib.PointDouble
        Dim Height_1 As String = ""
        Dim Height_2 As String = ""
        Dim strHeight As String = ""
        Dim _lay_cpt_property As lay_cpt_property = GetLay_cpt_property(CadObj, fno, fid)
        p1 = New CadLib.PointDouble(_lay_cpt_property.pt1x, _lay_cpt_property.pt1y)
        p2 = New CadLib.PointDouble(_lay_cpt_property.pt2x, _lay_cpt_property.pt2y)
        Height_1 = _lay_cpt_property.UpHeight1
        Height_2 = _lay_cpt_property.UpHeight2
        ' If IsProper is neither 1 nor 0, strHeight stays "". It then goes to the non-numeric
        ' branch further down, which ends in the top parameter or floorheight.
        If _lay_cpt_property.IsProper = 1 Then '按查表处理
            strHeight = GetInsProperParam(Rec.type, "楼层 顶标高(mm)")
        ElseIf _lay_cpt_property.IsProper = 0 Then
            ' When p1 counts as empty under ComponentMath.IsPtDblNothing, the single stored
            ' UpHeight1 is used as is. Otherwise the height comes from ComponentMath.CalHeight,
            ' fed with the two reference points, their heights and pt. CInt throws on a
            ' non-numeric string, so both stored heights must be numeric once p1 is set.
            If ComponentMath.IsPtDblNothing(p1) = True Then
                strHeight = Height_1
            Else
                If TypeOf block Is CadLib.PolyLineBlock Then
                    strHeight = CStr(ComponentMath.CalHeight(p1, CInt(Height_1), p2, CInt(Height_2), pt))
                Else '为了支持直接打断后输入的组件的高度线垂高线
                    ' For a block that is not a PolyLineBlock, the stored p1 and p2 are replaced
                    ' by the two points that GetBegEndPoint returns. The origin taken from the
                    ' block's DblMbr is passed as an extra argument to CalHeight.
                    Dim originPt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(block.DblMbr)
                    Dim ept As New CadLib.PointDouble
                    Dim bpt As New CadLib.PointDouble
                    block.GetBegEndPoint(ept, bpt)
                    strHeight = CStr(ComponentMath.CalHeight(ept, CInt(Height_1), bpt, CInt(Height_2), pt, originPt))
                End If
            End If
        End If
        ' The literal marker "取层高" turns into the floor height, so floorheight 3000 returns 3000.
        ' A numeric value returns at once. Any other text, including the marker "取柱高", tries the
        ' instance's top parameter and then floorheight.
        If strHeight = "取层高" Then
            strHeight = CStr(floorheight)
        Else
            If IsNumeric(strHeight) Then
                Return CInt(strHeight)
            End If
            If strHeight = "取柱高" Or Not IsNumeric(strHeight) Then
                strHeight = GetInsProperParam(Rec.type, "楼层 顶标高(mm)")
                If Not IsNumeric(strHeight) Then strHeight = CStr(floorheight)
            End If
        End If

        If Not IsNumeric(strHeight) Then '或者从数据库中取出高度不是数值，我们默认赋值为0
            Return 0
        Else
            Return CInt(strHeight)
        End If
    End Function

    ''' <summary>
    ''' Shared bottom lookup. A fid of 0 or a record status of 0 returns 0 before any table is read.
    ''' In table mode the value comes from the instance parameter "楼层 底标高(mm)", otherwise from
    ''' DownHeight. Anything non-numeric, including the "" for a missing parameter, becomes 0.
    ''' </summary>
    Public Shared Function GetCPTDowHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer) As Integer
        If IsSingleCalc = True Then
            Return UpDownHeightClass.GetCPTDowHeight(CadObj, fno, fid)
        End If
        If fid = 0 Then
            Return 0
        End If

        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        If Rec.status = 0 Then
            Return 0
        End If
        Dim _lay_cpt_items As Lay_cpt_item = GetLay_cpt_item(Rec.status)
        Dim _lay_cpt_property As lay_cpt_property = GetLay_cpt_property(_lay_cpt_items.id1)
        Dim strDownHeight As String = ""
        If _lay_cpt_property.IsProper = 1 Then '按查表处理
            strDownHeight = GetInsProperParam(Rec.type, "楼层 底标高(mm)")
        Else
            strDownHeight = _lay_cpt_property.DownHeight
        End If
        If Not IsNumeric(strDownHeight) Then
            strDownHeight = "0"
        End If

        Return CInt(strDownHeight)
    End Function

    ''' <summary>
    ''' Beam bottom is the averaged top minus the beam height of its type. For example, a top of
    ''' 3000 and a height of 600 give dowHeight 2400.
    ''' </summary>
    Public Shared Sub GetGirderUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        If IsSingleCalc = True Then
            UpDownHeightClass.GetGirderUDHeight(CadObj, fno, fid, floorHeight, upHeight, dowHeight)
            Return
        End If
        upHeight = GetCPTUpHeight(CadObj, fno, fid, floorHeight)
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        Dim Height As Integer
        ' GetGirderHeightBytype fills the height only for the graphytypes listed in
        ' GetGirderWHBytype. Any other type leaves it at 0, so the bottom equals the top.
        Height = GetGirderHeightBytype(Rec.type)
        dowHeight = upHeight - Height

    End Sub

    ''' <summary>
    ''' This overload and the next differ only in where pt and floorHeight sit in the argument list,
    ''' and the caller's order picks one. Both evaluate the top at the point through GetCptUHeight
    ''' and subtract the beam height.
    ''' </summary>
    Public Shared Sub GetGirderUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal pt As CadLib.PointDouble, ByVal floorHeight As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        If IsSingleCalc = True Then
            UpDownHeightClass.GetGirderUDHeight(CadObj, fno, fid, pt, floorHeight, upHeight, dowHeight)
            Return
        End If
        upHeight = GetCptUHeight(CadObj, fno, fid, pt, floorHeight)
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        Dim Height As Integer
        Height = GetGirderHeightBytype(Rec.type)
        dowHeight = upHeight - Height
    End Sub
    Public Shared Sub GetGirderUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer, ByVal curPt As CadLib.PointDouble, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        If IsSingleCalc = True Then
            UpDownHeightClass.GetGirderUDHeight(CadObj, fno, fid, floorHeight, curPt, upHeight, dowHeight)
            Return
        End If
        upHeight = GetCptUHeight(CadObj, fno, fid, curPt, floorHeight)
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        Dim Height As Integer
        Height = GetGirderHeightBytype(Rec.type)
        dowHeight = upHeight - Height

    End Sub
    ''' <summary>
    ''' A nonzero id3 on the Lay_cpt_item marks a tipboard. In that case the top is read from the
    ''' tipboard at the origin of the block's MBR. Otherwise the averaged component top is used. The
    ''' board ply is then subtracted, so a top of 3000 and a ply of 120 give a bottom of 2880.
    ''' </summary>
    Public Shared Sub GetBoardUDheight(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorheight As Integer, ByRef upheight As Integer, ByRef downHeight As Integer)
        If IsSingleCalc = True Then
            UpDownHeightClass.GetBoardUDheight(CadObj, fno, fid, floorheight, upheight, downHeight)
            Return
        End If
        Dim block As CadLib.GraphicsBlock = Nothing
        Dim Rec As New CadLib.GraphyRec
        block = CadObj.GetObjValue(fno, fid, Rec)
        Dim _lay_cpt_property As Lay_cpt_item = GetLay_cpt_item(Rec.status)
        If _lay_cpt_property.id3 <> 0 Then
            Dim originPt As CadLib.PointDouble
            originPt = ComponentMath.GetOriginPtByMbr(block.DblMbr)
            upheight = GetCPTBoardUpHeight(CadObj, fno, fid, originPt, floorheight)
        Else
            upheight = GetCPTUpHeight(CadObj, fno, fid, floorheight)
        End If
        Dim Height As Integer
        Height = GetBoardPly(Rec.type)
        downHeight = upheight - Height

    End Sub
    ''' <summary>
    ''' Same as the overload above, but the tipboard height is read at the caller's pt instead of
    ''' the MBR origin.
    ''' </summary>
    Public Shared Sub GetBoardUDheight(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal pt As PointDouble, ByVal floorheight As Integer, ByRef upheight As Integer, ByRef downHeight As Integer)
        If IsSingleCalc = True Then
            UpDownHeightClass.GetBoardUDheight(CadObj, fno, fid, pt, floorheight, upheight, downHeight)
            Return
        End If
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        Dim _lay_cpt_property As Lay_cpt_item = GetLay_cpt_item(Rec.status)
        If _lay_cpt_property.id3 <> 0 Then
            Dim _lay_tipBoard_param As lay_tipBoard_param = GetLay_tipBoard_param(_lay_cpt_property.id3)
            upheight = GetCPTBoardUpHeight(CadObj, fno, fid, pt, floorheight)
        Else
            upheight = GetCPTUpHeight(CadObj, fno, fid, floorheight)
        End If
        Dim Height As Integer
        Height = GetBoardPly(Rec.type)
        downHeight = upheight - Height
    End Sub
    ''' <summary>
    ''' Reads the tipboard's two points, angle and height and lets
    ''' ComponentMath.GetCPTHeightByTipboard evaluate them at pt. Without a tipboard (id3 0) it
    ''' returns the averaged top, and floorheight is used only as that method's fallback.
    ''' </summary>
    Public Shared Function GetCPTBoardUpHeight(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal pt As PointDouble, ByVal floorheight As Integer) As Integer
        Dim rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim _lay_cpt_property As Lay_cpt_item = GetLay_cpt_item(rec.status)
        If _lay_cpt_property.id3 <> 0 Then
            Dim _lay_tipBoard_param As lay_tipBoard_param = GetLay_tipBoard_param(_lay_cpt_property.id3)
            Dim p0 As CadLib.PointDouble = pt
            Dim p1 As New CadLib.PointDouble(_lay_tipBoard_param.x1, _lay_tipBoard_param.y1)
            Dim p2 As New CadLib.PointDouble(_lay_tipBoard_param.x2, _lay_tipBoard_param.y2)
            Return ComponentMath.GetCPTHeightByTipboard(p0, p1, p2, _lay_tipBoard_param.angle, _lay_tipBoard_param.height)
        Else
            Return GetCPTUpHeight(CadObj, fno, fid, floorheight)
        End If
    End Function
    ''' <summary>
    ''' Elevations for a component hosted by another one, given by wfno and wfid. Every missing or
    ''' non-numeric value falls back to the host's top or bottom. The component's own
    ''' Lay_cpt_property, read once, supplies the mode and the stored strings for both branches.
    ''' </summary>
    Public Shared Sub GetIntOutDecoUDheight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal wfno As Integer, ByVal wfid As Integer, ByVal floorHeight As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        If IsSingleCalc = True Then
            UpDownHeightClass.GetIntOutDecoUDheight(CadObj, fno, fid, wfno, wfid, floorHeight, upHeight, dowHeight)
            Return
        End If
        Dim _lay_cpt_property As lay_cpt_property = GetLay_cpt_property(CadObj, fno, fid)
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        ' A positive type is read as an instance id. Otherwise the instance id is found through
        ' DBOperationClass.GetId. That call gets the paper id of the host's layer and the absolute
        ' value of the type, so a type of -12 looks up 12 on the host's paper.
        If Rec.type > 0 Then
            If _lay_cpt_property.IsProper = 1 Then '按查表处理
                Dim strDownHeight As String = GetInsProperParam(Rec.type, "楼层 顶标高(mm)")
                If Not IsNumeric(strDownHeight) Then
                    upHeight = GetWallUpHeight(CadObj, wfno, wfid, floorHeight)
                Else
                    upHeight = GetInsProperParam(Rec.type, "楼层 顶标高(mm)")
                End If
                strDownHeight = GetInsProperParam(Rec.type, "楼层 底标高(mm)")
                If Not IsNumeric(strDownHeight) Then
                    dowHeight = GetWallDowHeight(CadObj, wfno, wfid)
                Else
                    dowHeight = GetInsProperParam(Rec.type, "楼层 底标高(mm)")
                End If
            Else
                If Not IsNumeric(_lay_cpt_property.UpHeight1) Then
                    upHeight = GetWallUpHeight(CadObj, wfno, wfid, floorHeight)
                Else
                    upHeight = CInt(_lay_cpt_property.UpHeight1)
                End If
                If Not IsNumeric(_lay_cpt_property.DownHeight) Then
                    dowHeight = GetWallDowHeight(CadObj, wfno, wfid)
                Else
                    dowHeight = CInt(_lay_cpt_property.DownHeight)
                End If
            End If
        Else

            If _lay_cpt_property.IsProper = 1 Then '按查表处理
                Dim pid As Integer = LayerObjectClass.GetPaperIdByFno(wfno)
                Dim pubid As Integer
                pubid = DBOperationClass.GetId(pid, Abs(Rec.type))
                ' A lookup that finds no instance (0) copies both heights from the host wall. It
                ' then returns, without reading any parameter.
                If pubid = 0 Then
                    GetWallUDHeight(CadObj, wfno, wfid, floorHeight, upHeight, dowHeight)
                    Return
                End If
                Dim strDownHeight As String = DBOperationClass.GetInsProperPapram(pubid, "楼层 顶标高(mm)")
                If Not IsNumeric(strDownHeight) Then
                    upHeight = GetWallUpHeight(CadObj, wfno, wfid, floorHeight)
                Else
                    upHeight = GetInsProperParam(pubid, "楼层 顶标高(mm)")
                End If
                strDownHeight = DBOperationClass.GetInsProperPapram(pubid, "楼层 底标高(mm)")
                If Not IsNumeric(strDownHeight) Then
                    dowHeight = GetWallDowHeight(CadObj, wfno, wfid)
                Else
                    dowHeight = strDownHeight
                End If
            Else
                If Not IsNumeric(_lay_cpt_property.UpHeight1) Then
                    upHeight = GetWallUpHeight(CadObj, wfno, wfid, floorHeight)
                Else
                    upHeight = CInt(_lay_cpt_property.UpHeight1)
                End If
                If Not IsNumeric(_lay_cpt_property.DownHeight) Then
                    dowHeight = GetWallDowHeight(CadObj, wfno, wfid)
                Else
                    dowHeight = CInt(_lay_cpt_property.DownHeight)
                End If
            End If


        End If
    End Sub
    ''' <summary>
    ''' Averaged top of a wall-like component. Status 0 returns 0 at once. For the classes "栏板" and
    ''' "栏杆", both branches build the top from the size parameters plus the wall's own bottom, so
    ''' IsProper makes no difference for them.
    ''' </summary>
    Public Shared Function GetWallUpHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer) As Integer
        If IsSingleCalc = True Then
            Return UpDownHeightClass.GetWallUpHeight(CadObj, fno, fid, floorHeight)
        End If
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        If Rec.status = 0 Then
            Return 0
        End If
        Dim Height1 As String = ""
        Dim Height2 As String = ""
        Dim _lay_cpt_items As Lay_cpt_item = GetLay_cpt_item(Rec.status)
        Dim _lay_cpt_property As lay_cpt_property = GetLay_cpt_property(_lay_cpt_items.id1)
        If _lay_cpt_property.IsProper = 1 Then '按查表处理
            Dim Name As String = GetClassNamebyType(Rec.type)
            If Name = "栏板" Then
                Dim _ins_cpt_item As ins_cpt_item = GetIns_cpt_Item(Rec.type)
                Dim _pub_cpt_item As pub_cpt_item
                Dim col As Collection = Nothing
                Dim sizes() As Integer = Nothing
                ' GetMapInfoSize leaves sizes as Nothing when the pub_id has no size collection.
                ' The index reads below need that collection to exist and to be long enough.
                GetMapInfoSize(_ins_cpt_item.pub_id, sizes)
                _pub_cpt_item = GetPub_cpt_Item(_ins_cpt_item.pub_id)
                Dim wheight As Integer
                wheight = GetWallDowHeight(CadObj, fno, fid)
                ' The index taken depends on the graphytype. Graphytype 85 uses sizes(1), ZDY
                ' graphytypes use ZDYAreaClass.GetZDYAreaHeight, and all others use sizes(3). For
                ' example, sizes(3) = 1100 on a bottom of 300 gives a top of 1400.
                If _pub_cpt_item.graphytype = 85 Then '圆弧栏板22，23都是从中心算，所以高度要加1宽度的一半
                    Height1 = sizes(1) + wheight
                ElseIf ZDYAreaClass.IsZDYArea(_pub_cpt_item.graphytype) = False Then
                    Height1 = sizes(3) + wheight
                Else
                    Dim nZDYHeight As Integer = ZDYAreaClass.GetZDYAreaHeight(_ins_cpt_item.pub_id)
                    Height1 = nZDYHeight + wheight
                End If
                Height2 = Height1
            ElseIf Name = "栏杆" Then
                Dim dowHeight As Integer = GetWallDowHeight(CadObj, fno, fid)
                Dim _ins_cpt_item As ins_cpt_item = GetIns_cpt_Item(Rec.type)
                Dim sizes() As Integer = Nothing
                GetMapInfoSize(_ins_cpt_item.pub_id, sizes)
                ' For "栏杆" the first size value is added to the bottom. For example, sizes(0) =
                ' 1050 on a bottom of 0 gives 1050.
                Height1 = sizes(0) + dowHeight
                Height2 = Height1
            Else
                Height1 = GetInsProperParam(Rec.type, "楼层 顶标高(mm)")
                Height2 = Height1
            End If
        Else

            Dim Name As String = GetClassNamebyType(Rec.type)
            If Name = "栏板" Then
                Dim _ins_cpt_item As ins_cpt_item = GetIns_cpt_Item(Rec.type)
                Dim _pub_cpt_item As pub_cpt_item
                Dim sizes() As Integer = Nothing
                GetMapInfoSize(_ins_cpt_item.pub_id, sizes)
                _pub_cpt_item = GetPub_cpt_Item(_ins_cpt_item.pub_id)
                Dim dowHeight As Integer
                dowHeight = GetWallDowHeight(CadObj, fno, fid)
                If _pub_cpt_item.graphytype = 85 Then '圆弧栏板22，23都是从中心算，所以高度要加1宽度的一半
                    Height1 = sizes(1) + dowHeight
                ElseIf ZDYAreaClass.IsZDYArea(_pub_cpt_item.graphytype) = False Then
                    Height1 = sizes(3) + dowHeight
                Else
                    Dim nZDYHeight As Integer = ZDYAreaClass.GetZDYAreaHeight(_ins_cpt_item.pub_id)
                    Height1 = nZDYHeight + dowHeight
                End If
                Height2 = Height1
            ElseIf Name = "栏杆" Then
                Dim dowHeight As Integer = GetWallDowHeight(CadObj, fno, fid)
                Dim _ins_cpt_item As ins_cpt_item = GetIns_cpt_Item(Rec.type)
                Dim sizes() As Integer = Nothing
                GetMapInfoSize(_ins_cpt_item.pub_id, sizes)
                Height1 = sizes(0) + dowHeight
                Height2 = Height1
            Else
                ' Only classes other than the two above use the stored pair in non-table mode.
                ' These are the strings that the averaging below combines.
                Height1 = _lay_cpt_property.UpHeight1
                Height2 = _lay_cpt_property.UpHeight2
            End If
        End If

        ' Non-numeric ends become floorHeight before the average. For example, Height1 "2800" with
        ' a blank Height2 and floorHeight 3000 gives 2900.
        If Not IsNumeric(Height1) Then
            Height1 = floorHeight
        End If
        If Not IsNumeric(Height2) Then
            Height2 = floorHeight
        End If
        If Height2 = "" Then Height2 = Height1
        If Not IsNumeric(Height1) Or Not IsNumeric(Height2) Then Return 0
        Return (CInt(Height1) + CInt(Height2)) / 2
    End Function
    ''' <summary>
    ''' Point version of the wall top, returning a single value rather than an average. Note that
    ''' the IsSingleCalc call passes pt before floorHeight.
    ''' </summary>
    Public Shared Function GetWallUpHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer, ByVal pt As CadLib.PointDouble) As Integer
        If IsSingleCalc = True Then
            Return UpDownHeightClass.GetWallUpHeight(CadObj, fno, fid, pt, floorHeight)
        End If
        Dim Rec As New CadLib.GraphyRec
        Dim block As CadLib.GraphicsBlock = Nothing
        ' GetObjValue both fills Rec and returns the block. The block is needed further down for
        ' its type test and its begin and end points.
        block = CadObj.GetObjValue(fno, fid, Rec)
        If Rec.status = 0 Then
            Return 0
        End If
        Dim strHeight As String = ""
        Dim _lay_cpt_items As Lay_cpt_item = GetLay_cpt_item(Rec.status)
        Dim _lay_cpt_property As lay_cpt_property = GetLay_cpt_property(_lay_cpt_items.id1)
        Dim p1 As New CadLib.PointDouble
        Dim p2 As New CadLib.PointDouble
        Dim Height1 As String = "" '对应标高线1标高
        Dim Height2 As String = "" '对应标高线2标高
        p1 = New CadLib.PointDouble(_lay_cpt_property.pt1x, _lay_cpt_property.pt1y)
        p2 = New CadLib.PointDouble(_lay_cpt_property.pt2x, _lay_cpt_property.pt2y)
        Height1 = _lay_cpt_property.UpHeight1
        Height2 = _lay_cpt_property.UpHeight2
        If _lay_cpt_property.IsProper = 1 Then '按查表处理
            Dim Name As String = GetClassNamebyType(Rec.type)
            If Name = "栏板" Then
                Dim _ins_cpt_item As ins_cpt_item = GetIns_cpt_Item(Rec.type)
                Dim _pub_cpt_item As pub_cpt_item
                Dim col As Collection = Nothing
                Dim sizes() As Integer = Nothing
                GetMapInfoSize(_ins_cpt_item.pub_id, sizes)
                _pub_cpt_item = GetPub_cpt_Item(_ins_cpt_item.pub_id)
                Dim wheight As Integer
                wheight = GetWallDowHeight(CadObj, fno, fid)
                If _pub_cpt_item.graphytype = 85 Then '圆弧栏板22，23都是从中心算，所以高度要加1宽度的一半
                    strHeight = sizes(1) + wheight
                ElseIf ZDYAreaClass.IsZDYArea(_pub_cpt_item.graphytype) = False Then
                    strHeight = sizes(3) + wheight
                Else
                    Dim nZDYHeight As Integer = ZDYAreaClass.GetZDYAreaHeight(_ins_cpt_item.pub_id)
                    strHeight = nZDYHeight + wheight
                End If
            ElseIf Name = "栏杆" Then
                Dim wheight As Integer
                wheight = GetWallDowHeight(CadObj, fno, fid)
                Dim _ins_cpt_item As ins_cpt_item = GetIns_cpt_Item(Rec.type)
                Dim sizes() As Integer = Nothing
                GetMapInfoSize(_ins_cpt_item.pub_id, sizes)
                strHeight = sizes(0) + wheight
            Else
                strHeight = GetInsProperParam(Rec.type, "楼层 顶标高(mm)")
            End If
        Else
            Dim Name As String = GetClassNamebyType(Rec.type)
            If Name = "栏板" Then
                Dim _ins_cpt_item As ins_cpt_item = GetIns_cpt_Item(Rec.type)
                Dim _pub_cpt_item As pub_cpt_item
                Dim sizes() As Integer = Nothing
                GetMapInfoSize(_ins_cpt_item.pub_id, sizes)
                _pub_cpt_item = GetPub_cpt_Item(_ins_cpt_item.pub_id)
                Dim dowheight As Integer
                dowheight = GetWallDowHeight(CadObj, fno, fid)
                If _pub_cpt_item.graphytype = 85 Then '圆弧栏板22，23都是从中心算，所以高度要加1宽度的一半
                    strHeight = sizes(1) + dowheight
                ElseIf ZDYAreaClass.IsZDYArea(_pub_cpt_item.graphytype) = False Then
                    strHeight = sizes(3) + dowheight
                Else
                    Dim nZDYHeight As Integer = ZDYAreaClass.GetZDYAreaHeight(_ins_cpt_item.pub_id)
                    strHeight = nZDYHeight + dowheight
                End If
            ElseIf Name = "栏杆" Then
                Dim wheight As Integer
                wheight = GetWallDowHeight(CadObj, fno, fid)
                Dim _ins_cpt_item As ins_cpt_item = GetIns_cpt_Item(Rec.type)
                Dim sizes() As Integer = Nothing
                GetMapInfoSize(_ins_cpt_item.pub_id, sizes)
                strHeight = sizes(0) + wheight
            ElseIf ComponentMath.IsPtDblNothing(p1) = True Then
                strHeight = Height1
            Else
                If TypeOf block Is CadLib.PolyLineBlock Then
                    strHeight = ComponentMath.CalHeight(p1, CInt(Height1), p2, CInt(Height2), pt)
                Else '为了支持直接打断后输入的组件的高度线垂高线
                    Dim originPt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(block.DblMbr)
                    Dim ept As New CadLib.PointDouble
                    Dim bpt As New CadLib.PointDouble
                    block.GetBegEndPoint(ept, bpt)
                    strHeight = ComponentMath.CalHeight(ept, CInt(Height1), bpt, CInt(Height2), pt, originPt)
                End If
            End If
        End If
        ' Any non-numeric result becomes floorHeight. That includes "" from a missing table
        ' parameter and a blank stored UpHeight1.
        If Not IsNumeric(strHeight) Then
            strHeight = floorHeight
        End If

        Return CInt(strHeight)
    End Function

    ''' <summary>
    ''' In memory mode this is the same lookup as GetCPTDowHeight. It is kept separate so that
    ''' single-calculation mode can use its own wall routine.
    ''' </summary>
    Public Shared Function GetWallDowHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer) As Integer
        If IsSingleCalc = True Then
            Return UpDownHeightClass.GetWallDowHeight(CadObj, fno, fid)
        End If
        Return GetCPTDowHeight(CadObj, fno, fid)
    End Function

    ''' <summary>
    ''' Only the class names "圈梁" and "反梁" are handled. For any other class, upHeight and dowHeight
    ''' keep whatever values the caller passed in.
    ''' </summary>
    Public Shared Sub GetQFUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorheight As Integer, ByVal wfno As Integer, ByVal wfid As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        If IsSingleCalc = True Then
            UpDownHeightClass.GetQFUDHeight(CadObj, fno, fid, floorheight, wfno, wfid, upHeight, dowHeight)
            Return
        End If
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        Dim Name As String = GetClassNamebyType(Rec.type)
        If Name = "圈梁" Then
            Dim _lay_cpt_property As lay_cpt_property = GetLay_cpt_property(CadObj, fno, fid)
            Dim strUpHeight As String = ""
            If _lay_cpt_property.IsProper = 1 Then '按查表处理
                strUpHeight = GetInsProperParam(Rec.type, "楼层 顶标高(mm)")
            Else
                strUpHeight = _lay_cpt_property.UpHeight1
            End If
            ' A missing top falls back to the host's top. The bottom is then the top minus
            ' GetQFGHeight, so a top of 3000 and a height of 240 give 2760.
            If Not IsNumeric(strUpHeight) Then
                strUpHeight = GetWallUpHeight(CadObj, wfno, wfid, floorheight)
            End If
            upHeight = CInt(strUpHeight)
            Dim Height As Integer
            Height = GetQFGHeight(Rec.type)
            dowHeight = upHeight - Height
        ElseIf Name = "反梁" Then
            Dim strDownHeight As String = ""
            Dim _lay_cpt_property As lay_cpt_property = GetLay_cpt_property(CadObj, fno, fid)
            If _lay_cpt_property.IsProper = 1 Then '按查表处理
                strDownHeight = GetInsProperParam(Rec.type, "楼层 底标高(mm)")
            Else
                strDownHeight = _lay_cpt_property.DownHeight
            End If
            ' For "反梁" the direction is reversed. The bottom is fixed, from the parameter or else
            ' the host's bottom, and the height is added on top, so a bottom of 0 and a height of
            ' 300 give a top of 300.
            If Not IsNumeric(strDownHeight) Then
                strDownHeight = GetWallDowHeight(CadObj, wfno, wfid)
            End If
            dowHeight = CInt(strDownHeight)
            Dim Height As Integer
            Height = GetQFGHeight(Rec.type)
            upHeight = dowHeight + Height
        End If
    End Sub

    '获取过梁或者窗户的高度信息
    Public Shared Sub GetGCUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorheight As Integer, ByVal mfno As Integer, ByVal mfid As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        If IsSingleCalc = True Then
            UpDownHeightClass.GetGCUDHeight(CadObj, fno, fid, floorheight, mfno, mfid, upHeight, dowHeight)
            Return
        End If
        ' The component's own class name picks the branch. mfno and mfid name the opening that
        ' supplies fallback heights, through GetMCDUDHeight.
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        Dim Name As String = GetClassNamebyType(Rec.type)
        ' For "窗台" a missing top takes the opening's bottom. For example, an opening bottom of 900
        ' and a thickness of 60 give upHeight 900 and dowHeight 840.
        If Name = "窗台" Then
            Dim strUpHeight As String = ""
            '窗台的信息不是我们需要获得的,窗台的上皮通过窗台的底皮高度+窗台的厚度,我们要获得的信息是墙体的底皮信息
            Dim _lay_cpt_property As lay_cpt_property = GetLay_cpt_property(CadObj, fno, fid)
            If _lay_cpt_property.IsProper = 1 Then '按查表处理
                strUpHeight = GetInsProperParam(Rec.type, "楼层 顶标高(mm)")
            Else
                strUpHeight = _lay_cpt_property.UpHeight1
            End If
            If Not IsNumeric(strUpHeight) Then
                Dim uheight As Integer = 0
                Dim dheight As Integer = 0
                GetMCDUDHeight(CadObj, mfno, mfid, floorheight, uheight, dheight)
                If Not IsNumeric(dheight) Then
                    strUpHeight = "0"
                Else
                    strUpHeight = dheight
                End If
            End If
            upHeight = CInt(strUpHeight)
            Dim Height As Integer
            Height = GetQFGHeight(Rec.type)
            dowHeight = upHeight - Height
        ElseIf Name = "过梁" Then
            Dim strDownHeight As String = ""
            '过梁的底皮有两种放置方式，一种是底皮放在墙体的顶面上面
            '另一种是放在墙体的底皮位置,所以我们得到的信息是墙体的底皮信息，窗台的厚度，从窗台的编号上面获得的信息
            '高度信息，可能需要从墙体的底皮及墙体的基础顶面分别获得
            Dim _lay_cpt_property As lay_cpt_property = GetLay_cpt_property(CadObj, fno, fid)
            If _lay_cpt_property.IsProper = 1 Then '按查表处理
                strDownHeight = GetInsProperParam(Rec.type, "楼层 底标高(mm)")
            Else
                strDownHeight = _lay_cpt_property.DownHeight
            End If
            ' For "过梁" a missing bottom takes the opening's top. For example, an opening top of
            ' 2400 and a height of 180 give dowHeight 2400 and upHeight 2580. Other class names
            ' leave the outputs unchanged.
            If Not IsNumeric(strDownHeight) Then
                strDownHeight = "0"
                Dim uheight As Integer = 0
                Dim dheight As Integer = 0
                GetMCDUDHeight(CadObj, mfno, mfid, floorheight, uheight, dheight)
                If Not IsNumeric(uheight) Then
                    strDownHeight = "0"
                Else
                    strDownHeight = uheight
                End If
            End If
            dowHeight = CInt(strDownHeight)
            Dim Height As Integer
            Height = GetQFGHeight(Rec.type)
            upHeight = dowHeight + Height
        End If
    End Sub

    '获得筏板的上皮信息
    Public Shared Function GetMTJUpHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef UpHeight As Double, ByRef DownHeight As Double) As Boolean
        ' Looks for the rafts on the layer Swalefno gives for fno and 807, within this block's
        ' MBR. UpHeight ends as the top of the last overlapping table-mode raft, and DownHeight as
        ' the lowest top minus ply among them. For example, tops 0 and 200 with plies 500 and 800
        ' give DownHeight -600 and UpHeight 200. A raft whose IsProper is not 1 takes its own
        ' UpHeight1 the same way, and is skipped when that is not numeric. The result is False
        ' when no raft contributes, and the outputs are then left untouched.
        Dim block As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If block Is Nothing Then Return False
        Dim mbr As New CadLib.MBRVar
        Dim ProFnos() As Integer = Nothing
        ' The rafts are sought on the layer number that LayerObjectClass.Swalefno derives from fno
        ' and 807. GetLayerObj then lists only the ids whose extents meet this block's MBR.
        Dim dkFno As Integer = LayerObjectClass.Swalefno(fno, 807)
        Dim nHeight As Integer
        Dim prorec As New CadLib.GraphyRec
        Dim probl As CadLib.GraphicsBlock
        LayerObjectClass.GetMbrValue(block, mbr)
        CadObj.GetLayerObj(dkFno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ProFnos, True)
        Dim fblock As Boolean = False
        Dim _lay_cpt_property As lay_cpt_property
        If ProFnos Is Nothing Then Return False
        For Each proFid As Integer In ProFnos
            CadObj.GetRecByfid(dkFno, proFid, prorec)
            ' The ply is read for every candidate before the overlap test, but it is used only for
            ' candidates that pass IsOverGraphy1.
            nHeight = GetMTJPly(prorec.type)
            _lay_cpt_property = GetLay_cpt_property(CadObj, dkFno, proFid)
            If _lay_cpt_property.IsProper = 1 Then
                probl = CadObj.GetObjValue(dkFno, proFid)
                If OverlayClass.IsOverGraphy1(block, probl) = True Then
                    ' CInt here runs on the parameter without an IsNumeric check. The table-mode
                    ' raft therefore needs a numeric "基础顶绝对标高(mm)", or the conversion throws.
                    UpHeight = CInt(GetInsProperParam(prorec.type, "基础顶绝对标高(mm)"))
                    If fblock = False Then
                        fblock = True
                        DownHeight = UpHeight - nHeight
                    Else
                        If UpHeight - nHeight < DownHeight Then DownHeight = UpHeight - nHeight
                    End If
                End If
            Else
                probl = CadObj.GetObjValue(dkFno, proFid)
                If IsNumeric(_lay_cpt_property.UpHeight1) AndAlso OverlayClass.IsOverGraphy1(block, probl) = True Then
                    UpHeight = CInt(_lay_cpt_property.UpHeight1)
                    If fblock = False OrElse UpHeight - nHeight < DownHeight Then DownHeight = UpHeight - nHeight
                    fblock = True
                End If
            End If
        Next
        If fblock = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Averaged top of a foundation component. In table mode it comes from the parameter
    ''' "基础顶绝对标高(mm)", otherwise from the two stored tops. A blank second top copies the first
    ''' before any marker is resolved.
    ''' </summary>
    Public Shared Function GetJCCPTUpHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer) As Integer
        If IsSingleCalc = True Then
            Return UpDownHeightClass.GetJCCPTUpHeight(CadObj, fno, fid)
        End If
        Dim Height1 As String = ""
        Dim Height2 As String = ""
        Dim _lay_cpt_property As lay_cpt_property = GetLay_cpt_property(CadObj, fno, fid)
        If _lay_cpt_property.IsProper = 1 Then
            Dim Rec As New CadLib.GraphyRec
            CadObj.GetRecByfid(fno, fid, Rec)
            Height1 = GetInsProperParam(Rec.type, "基础顶绝对标高(mm)")
            Height2 = Height1
        Else
            Height1 = _lay_cpt_property.UpHeight1
            Height2 = _lay_cpt_property.UpHeight2
        End If

        If Height2 = "" Then Height2 = Height1
        ' The marker "取满基顶标高" takes its value from the first object on the Swalefno(fno, 807)
        ' layer that overlaps this block. The value is that object's top, obtained from
        ' GetMTJUDHeight. If no object overlaps, Height1 keeps the marker text and the method
        ' returns 0.
        If Height1 = "取满基顶标高" Then
            Dim block As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
            Dim mbr As New CadLib.MBRVar
            LayerObjectClass.GetMbrValue(block, mbr)
            Dim oFno As Integer = LayerObjectClass.Swalefno(fno, 807)
            Dim oFids() As Integer = Nothing
            CadObj.GetLayerObj(oFno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, oFids, True)
            If oFids Is Nothing Then Return 0
            For i As Integer = 0 To oFids.Length - 1
                Dim pblock As CadLib.GraphicsBlock = CadObj.GetObjValue(oFno, oFids(i))
                Dim newPblock As CadLib.GraphicsBlock = pblock
                If OverlayClass.IsOverGraphy(block, newPblock) = True Then
                    Dim p As New CadLib.PointDouble((mbr.XMax + mbr.XMin) / 2, (mbr.YMax + mbr.YMin) / 2)
                    Dim nHeight As Integer = 0
                    ' GetMTJUDHeight itself calls GetJCCPTUpHeight on the found object. The top
                    ' that object reports is therefore resolved by these same rules.
                    GetMTJUDHeight(CadObj, oFno, oFids(i), nHeight, 0)
                    Height1 = nHeight
                    Height2 = Height1
                    Exit For
                End If
            Next
        End If
        ' Both ends must be numeric by now, or the result is 0. Two numeric values are averaged,
        ' with halves rounded to even.
        If Not IsNumeric(Height1) Or Not IsNumeric(Height2) Then Return 0
        Return (CInt(Height1) + CInt(Height2)) / 2
    End Function

    '获得独立承台的上下皮信息,fno，fid是独立承台的rec和fid
    Public Shared Sub GetDLCTUDHeight(ByVal CadObj As CadLib.CadCore, ByVal MFNO As Integer, ByVal fno As Integer, ByVal fid As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        '先获得独立承台的厚度信息
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        Dim Height As Integer
        ' The thickness comes from GetCTHeight on the pub id of the record's type. For example, an
        ' up height of -1500 and a thickness of 800 give a dowHeight of -2300.
        Height = GetCTHeight(GetPubId(Rec.type))
        upHeight = GetDLCTUpHeight(CadObj, MFNO, fno, fid)
        dowHeight = upHeight - Height '这可能需要局部升降板
    End Sub

    ''' <summary>
    ''' Works like GetJCCPTUpHeight, except that the layer searched for the marker is Swalefno(fno,
    ''' MFNO) and only Height1 is resolved. Height2 copies Height1 only after that step, and only if
    ''' it is blank.
    ''' </summary>
    Public Shared Function GetDLCTUpHeight(ByVal CadObj As CadLib.CadCore, ByVal MFNO As Integer, ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim Height1 As String = ""
        Dim Height2 As String = ""
        Dim _lay_cpt_property As lay_cpt_property = GetLay_cpt_property(CadObj, fno, fid)
        If _lay_cpt_property.IsProper = 1 Then
            Dim Rec As New CadLib.GraphyRec
            CadObj.GetRecByfid(fno, fid, Rec)
            Height1 = GetInsProperParam(Rec.type, "基础顶绝对标高(mm)")
            Height2 = Height1
        Else
            Height1 = _lay_cpt_property.UpHeight1
            Height2 = _lay_cpt_property.UpHeight2
        End If
        '先处理Height1
        If Height1 = "取满基顶标高" Then
            Dim block As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
            Dim mbr As New CadLib.MBRVar
            LayerObjectClass.GetMbrValue(block, mbr)
            Dim mfjfno As Integer = LayerObjectClass.Swalefno(fno, MFNO)
            Dim oFids() As Integer = Nothing
            CadObj.GetLayerObj(mfjfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, oFids, True)
            If oFids Is Nothing Then Return 0
            For i As Integer = 0 To oFids.Length - 1
                Dim pblock As CadLib.GraphicsBlock = CadObj.GetObjValue(mfjfno, oFids(i))
                Dim newPblock As CadLib.GraphicsBlock = pblock
                If OverlayClass.IsOverGraphy(block, newPblock) = True Then
                    Dim p As New CadLib.PointDouble((mbr.XMax + mbr.XMin) / 2, (mbr.YMax + mbr.YMin) / 2)
                    Dim nHeight As Integer = 0
                    GetMTJUDHeight(CadObj, mfjfno, oFids(i), nHeight, 0)
                    Height1 = nHeight
                    Exit For
                End If
            Next
        End If
        If Height2 = "" Then Height2 = Height1
        If Not IsNumeric(Height1) Or Not IsNumeric(Height2) Then Return 0
        Return (CInt(Height1) + CInt(Height2)) / 2
    End Function
    ''' <summary>
    ''' Raft elevations from the averaged foundation top minus GetMTJPly. For example, a top of
    ''' -1200 and a ply of 500 give -1700.
    ''' </summary>
    Public Shared Sub GetMTJUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        If IsSingleCalc = True Then
            UpDownHeightClass.GetMTJUDHeight(CadObj, Nothing, fno, fid, 0, upHeight, dowHeight)
            Return
        End If
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        Dim Height As Integer
        Height = GetMTJPly(Rec.type)
        upHeight = GetJCCPTUpHeight(CadObj, fno, fid)
        dowHeight = upHeight - Height
    End Sub
    ''' <summary>
    ''' The point version first checks for a tipboard (id3 nonzero). If there is none, it uses the
    ''' averaged foundation top. Note that the ply here comes from GetBoardPly, which reads the size
    ''' value by key "1", while GetMTJPly reads by position 1.
    ''' </summary>
    Public Shared Sub GetMTJUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal pt As PointDouble, ByVal floorNum As Integer, ByRef upheight As Integer, ByRef downHeight As Integer)
        If IsSingleCalc = True Then
            UpDownHeightClass.GetMTJUDHeight(CadObj, pt, fno, fid, floorNum, upheight, downHeight)
            Return
        End If
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        Dim _lay_cpt_property As Lay_cpt_item = GetLay_cpt_item(Rec.status)
        If _lay_cpt_property.id3 <> 0 Then
            Dim _lay_tipBoard_param As lay_tipBoard_param = GetLay_tipBoard_param(_lay_cpt_property.id3)
            ' An angle within 0.01 of zero counts as flat, and the tipboard height is used
            ' directly. A sloped board is evaluated at pt and raised by PaperClass.GetfloorLDMBG
            ' for floorNum times 1000, so 1.5 adds 1500.
            If Abs(_lay_tipBoard_param.angle - 0) < 0.01 Then '等于0
                upheight = _lay_tipBoard_param.height
            Else
                Dim p1 As New CadLib.PointDouble(_lay_tipBoard_param.x1, _lay_tipBoard_param.y1)
                Dim p2 As New CadLib.PointDouble(_lay_tipBoard_param.x2, _lay_tipBoard_param.y2)
                upheight = ComponentMath.GetCPTHeightByTipboard(pt, p1, p2, _lay_tipBoard_param.angle, _lay_tipBoard_param.height)
                Dim d1Num As Double = PaperClass.GetfloorLDMBG(g_db, floorNum)
                upheight = upheight + CInt(d1Num * 1000)
            End If

        Else
            upheight = GetJCCPTUpHeight(CadObj, fno, fid)
        End If
        Dim Height As Integer
        Height = GetBoardPly(Rec.type)
        downHeight = upheight - Height
    End Sub
    ''' <summary>
    ''' Same arithmetic as the five-argument GetMTJUDHeight: the averaged foundation top minus
    ''' GetMTJPly.
    ''' </summary>
    Public Shared Sub GetHJDUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        If IsSingleCalc = True Then
            UpDownHeightClass.GetHJDUDHeight(CadObj, fno, fid, upHeight, dowHeight)
            Return
        End If
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        Dim Height As Integer
        Height = GetMTJPly(Rec.type)
        upHeight = GetJCCPTUpHeight(CadObj, fno, fid)
        dowHeight = upHeight - Height
    End Sub

    ''' <summary>
    ''' Foundation beam elevations. GetJCLHeightBytype is nonzero only for graphytype 42, so for
    ''' other types the bottom equals the top.
    ''' </summary>
    Public Shared Sub GetJCLUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        If IsSingleCalc = True Then
            UpDownHeightClass.GetJCLUDHeight(CadObj, fno, fid, upHeight, dowHeight)
            Return
        End If
        upHeight = GetJCCPTUpHeight(CadObj, fno, fid)
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        Dim Height As Integer
        Height = GetJCLHeightBytype(Rec.type)
        dowHeight = upHeight - Height
    End Sub

    ''' <summary>
    ''' Returns a support-point bottom. In table mode this is the parameter "支撑点底标高(mm)", otherwise
    ''' the stored zcHeight. A non-numeric value gives 0.
    ''' </summary>
    Public Shared Function GetZCDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer) As Integer
        If IsSingleCalc = True Then
            Return UpDownHeightClass.GetZCDHeight(CadObj, fno, fid)
        End If
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        Dim Heightstr As String = "0"
        Dim _lay_cpt_items As Lay_cpt_item = GetLay_cpt_item(Rec.status)
        Dim _lay_cpt_property As lay_cpt_property = GetLay_cpt_property(_lay_cpt_items.id1)
        If _lay_cpt_property.IsProper = 1 Then '按查表处理
            Heightstr = GetInsProperParam(Rec.type, "支撑点底标高(mm)")
            If IsNumeric(Heightstr) Then
                Return CInt(Heightstr)
            Else
                Return 0
            End If
        Else
            Heightstr = _lay_cpt_property.zcHeight
            If IsNumeric(Heightstr) Then
                Return CInt(Heightstr)
            End If
            Return 0
        End If

    End Function

    '通过一个表的主键及子表的类型得到子表的如实例表的ID，（如果主表ID为0则查找所有类型相同的子表的ID）
    Public Shared Function GetId(ByVal pid As Integer, ByVal pub_id As Integer) As Integer
        Dim ds As DataSet = Nothing
        ' The two "?" placeholders are positional. They are filled in the order of the Add calls,
        ' pid first and then pub_id, so that order must match the SQL.
        Dim sql As String = "select id from ins_cpt_item where pid=? and pub_id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(pub_id, Nothing, Nothing, Nothing)
        ' Returns -1 when the query call reports failure, 0 when no row matches, and otherwise the
        ' id of the first row returned.
        If g_db.QueryInterfacePara(sql, ds, "查询构件实例出错！") = False Then
            Return -1
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Return 0
        Else
            Dim Id As Integer = ds.Tables(0).Rows(0).Item(0)
            Return Id
        End If
    End Function

    '得到图元图层的类名
    Public Shared Function GetClassNamebyType(ByVal type As Integer) As String
        ' Walks from the instance type to its ins_cpt_item, then to the pub_cpt_item, then to the
        ' pub_cpt_class, and returns the class's typename. Types 0 and -1 return "" without a
        ' lookup. Other methods compare this result with class-name literals.
        If IsSingleCalc = True Then
            Return DBOperationClass.GetClassName(type)
        End If
        If type = 0 Then Return ""
        If type = -1 Then Return "" '零散图层不需要处理
        Dim _ins_cpt_item As ins_cpt_item = GetIns_cpt_Item(type)
        Dim _pub_cpt_item As pub_cpt_item = GetPub_cpt_Item(_ins_cpt_item.pub_id)
        Dim _pub_cpt_class As pub_cpt_class = GetPub_cpt_class(_pub_cpt_item.pid)
        Return _pub_cpt_class.typename
    End Function

    '获得实例对象的名称，
    Public Shared Function GetClassName(ByVal type As Integer) As String
        ' Same walk and same results as GetClassNamebyType in memory mode. In single-calculation
        ' mode both call DBOperationClass.GetClassName.
        If IsSingleCalc = True Then
            Return DBOperationClass.GetClassName(type)
        End If
        If type = 0 Then Return ""
        If type = -1 Then Return ""
        Dim _ins_cpt_item As ins_cpt_item = GetIns_cpt_Item(type)
        Dim _pub_cpt_item As pub_cpt_item = GetPub_cpt_Item(_ins_cpt_item.pub_id)
        Dim _pub_cpt_class As pub_cpt_class = GetPub_cpt_class(_pub_cpt_item.pid)
        Return _pub_cpt_class.typename
    End Function
    ''' <summary>
    ''' The type name is read through GetPub_cpt_type, which climbs from the instance to the item,
    ''' the class and then the type. Types 0 and -1 return "".
    ''' </summary>
    Public Shared Function GetClassType(ByVal type As Integer) As String
        If IsSingleCalc = True Then
            Return DBOperationClass.GetClassType(type)
        End If
        If type = 0 Then Return ""
        If type = -1 Then Return ""
        Dim _pub_cpt_type As pub_cpt_type = GetPub_cpt_type(type)
        Return _pub_cpt_type.cpttype
    End Function

    ''' <summary>
    ''' Returns Nothing if either lookup yields Nothing. In memory mode, GetPub_cpt_Item and
    ''' GetPub_cpt_class return a new object when the key is absent.
    ''' </summary>
    Public Shared Function GetClassNamebyPubId(ByVal pubid As Integer) As String
        If IsSingleCalc = True Then
            Return DBOperationClass.GetClassNameByPubid(pubid)
        End If
        Dim _pub_cpt_item As pub_cpt_item = GetPub_cpt_Item(pubid)
        If _pub_cpt_item Is Nothing Then Return Nothing
        Dim _pub_cpt_class As pub_cpt_class = GetPub_cpt_class(_pub_cpt_item.pid)
        If _pub_cpt_class Is Nothing Then Return Nothing
        Return _pub_cpt_class.typename
    End Function
    Public Shared Function GetPenCodebyClassName(ByVal classname As String) As Integer
        If IsSingleCalc = True Then
            Return DBOperationClass.GetLayPenCode(classname)
        End If
        ' ProperData "13" is keyed by class name. The pen code of the matching prj_layer_sub is
        ' returned, or 0 when the name is absent. The result is assigned to the function name and
        ' not given in a Return.
        If ProperData(CStr(13)).Contains(classname) Then
            Dim _prj_layer_sub As prj_layer_sub
            _prj_layer_sub = ProperData(CStr(13)).Item(classname)
            GetPenCodebyClassName = _prj_layer_sub.pencode
        Else
            GetPenCodebyClassName = 0
        End If
    End Function

    '返回Pub_Id,根据ins_cpt_item中的id
    Public Shared Function GetPubId(ByVal type As Integer) As Integer
        If IsSingleCalc = True Then
            Return DBOperationClass.GetPubId(type)
        End If
        ' Reads ProperData "6" directly, keyed by the type as a string, and gives 0 when the type
        ' is absent.
        If ProperData(CStr(6)).Contains(CStr(type)) Then
            Dim _ins_cpt_item As ins_cpt_item
            _ins_cpt_item = ProperData(CStr(6)).Item(CStr(type))
            GetPubId = _ins_cpt_item.pub_id
        Else
            GetPubId = 0
        End If
    End Function

    ''' <summary>
    ''' Returns 0 when either the instance or the pub item is Nothing; otherwise it returns the pub
    ''' item's graphytype.
    ''' </summary>
    Public Shared Function GetGraphyType(ByVal type As Integer) As Integer
        If IsSingleCalc = True Then
            Return DBOperationClass.GetGraphytypeByType(type)
        End If
        Dim _ins_cpt_item As ins_cpt_item = GetIns_cpt_Item(type)
        If _ins_cpt_item Is Nothing Then Return 0
        Dim _pub_cpt_item As pub_cpt_item = GetPub_cpt_Item(_ins_cpt_item.pub_id)
        If _pub_cpt_item Is Nothing Then Return 0
        Return _pub_cpt_item.graphytype

    End Function
    ''' <summary>
    ''' Copies the pub_id's size collection into a zero-based array in collection order. For
    ''' example, the values 240, 3000 and 100 become sizes(0)=240, sizes(1)=3000 and sizes(2)=100.
    ''' sizes is reset to Nothing first, so a missing pub_id returns Nothing.
    ''' </summary>
    Public Shared Sub GetMapInfoSize(ByVal pid As Integer, ByRef sizes() As Integer)
        If IsSingleCalc = True Then
            DBOperationClass.GetMapInfoById(pid, sizes)
            Return
        End If
        sizes = Nothing
        Dim col As Collection = Nothing
        If ProperData(CStr(5)).Contains(CStr(pid)) Then
            col = ProperData(CStr(5)).Item(CStr(pid))
            If col Is Nothing Then Return
            ReDim sizes(col.Count - 1)
            For i As Integer = 1 To col.Count
                sizes(i - 1) = CInt(CType(col.Item(i), pub_cpt_item_param).value)
            Next
        End If
    End Sub
    '获取梁的高度信息，根据图元的类型确定，因为梁有这样一些属性，宽度，高度，台阶高度，台阶宽度，其中有的
    '高度类型的参数是台阶高度，但是没有梁的高度，但是梁的高度为所有高度类型参数中最大的高度
    Public Shared Function GetGirderHeightBytype(ByVal type As Integer) As Integer
        If IsSingleCalc = True Then
            Return GraphySizeClass.GetGirderHeightBytype(type)
        End If
        Dim height As Integer = 0
        Dim width As Integer = 0
        ' The width is fetched along with the height and then thrown away. GetGirderWidthBytype
        ' does the same in reverse.
        GetGirderWHBytype(type, width, height)
        Return height
    End Function


    '获取梁的宽度信息
    Public Shared Function GetGirderWidthBytype(ByVal type As Integer) As Integer
        If IsSingleCalc = True Then
            Return GraphySizeClass.GetGirderWidthBytype(type)
        End If
        Dim Height As Integer = 0
        Dim Width As Integer = 0
        GetGirderWHBytype(type, Width, Height)
        Return Width
    End Function
    '获取梁的高度信息，根据图元的类型确定，因为梁有这样一些属性，宽度，高度，台阶高度，台阶宽度，其中有的
    '高度类型的参数是台阶高度，但是没有梁的高度，但是梁的高度为所有高度类型参数中最大的高度
    Public Shared Sub GetGirderWHBytype(ByVal type As Integer, ByRef width As Integer, ByRef height As Integer)
        If IsSingleCalc = True Then
            width = GraphySizeClass.GetGirderWidthBytype(type)
            height = GraphySizeClass.GetGirderHeightBytype(type)
            Return
        End If
        Dim _ins_cpt_item As ins_cpt_item = GetIns_cpt_Item(type)
        Dim _pub_cpt_item As pub_cpt_item
        Dim col As Collection = Nothing
        ' Collection.Item with a string argument looks up by key. col.Item("1") and col.Item("2")
        ' are therefore the entries stored under the keys "1" and "2", not the first and second
        ' positions.
        If ProperData.Item("5").contains(CStr(_ins_cpt_item.pub_id)) Then
            col = ProperData.Item("5").Item(CStr(_ins_cpt_item.pub_id))
            _pub_cpt_item = GetPub_cpt_Item(_ins_cpt_item.pub_id)
            Select Case _pub_cpt_item.graphytype
                ' Only these graphytypes fill width and height. Any other graphytype, or a pub_id
                ' with no size collection, leaves both ByRef arguments as the caller passed them.
                Case 16, 17, 18, 19, 20, 55, 91
                    '@@预制圈梁
                    '@@带台阶组合型梁
                    '带烟井矩形梁
                    '带斜撑矩形梁
                    '弧形带斜撑梁
                    '椭圆梁
                    '弧形截面染
                    '工字钢6,7,8,10,12,14,16,18,20,22,25,28,32,36,40,蔷薇花，荷兰花
                    '矩形截面梁
                    width = CInt(col.Item("1").value)
                    height = CInt(col.Item("2").value)
                    Return
                Case Else

            End Select
        End If
    End Sub
    ''' <summary>
    ''' The ply is the size entry with key "1". The method returns 0 when the instance is Nothing or
    ''' has no size collection.
    ''' </summary>
    Public Shared Function GetBoardPly(ByVal type As Integer) As Integer
        If IsSingleCalc = True Then
            Return GraphySizeClass.GetBoardPly(type)
        End If
        Dim _ins_cpt_item As ins_cpt_item = GetIns_cpt_Item(type)
        If _ins_cpt_item Is Nothing Then Return 0
        Dim col As Collection = Nothing
        If ProperData.Item("5").contains(CStr(_ins_cpt_item.pub_id)) Then
            col = ProperData.Item("5").Item(CStr(_ins_cpt_item.pub_id))
        Else
            Return 0
        End If
        Return CInt(col.Item("1").value)
    End Function
    '获取承台或者承台梁的上皮高度,两者都是高度,而对于承台的厚度信息需要通过高度信息的到
    '承台厚度为高度类型的最后一个参数信息
    '注意承台梁的高度信息为高度类型参数中最大值，在取值的时候要注意这些
    Public Shared Function GetCTHeight(ByVal pubid As Integer) As Integer
        Dim sizes() As Integer = Nothing
        Dim _pub_cpt_item As pub_cpt_item
        GetMapInfoSize(pubid, sizes)
        If sizes Is Nothing Then Return 0
        _pub_cpt_item = GetPub_cpt_Item(pubid)
        Dim graphytype As Integer = _pub_cpt_item.graphytype
        ' Graphytype 45 sums sizes(4), sizes(5) and sizes(6); for example, 300, 200 and 100 give
        ' 600. Every other graphytype takes the last size value, so four values ending in 800 give
        ' 800.
        If graphytype = 45 Then
            Return sizes(4) + sizes(5) + sizes(6)
        End If
        Return sizes(sizes.Length - 1)
    End Function

    '获得矩形孔洞的宽度，长度，板厚，通过孔洞的类型
    Public Shared Sub GetKTBWidthLengthPLy(ByVal type As Integer, ByRef width As Integer, ByRef length As Integer, ByRef ply As Integer)
        If IsSingleCalc = True Then
            Dim Sizes() As Integer = Nothing
            DBOperationClass.GetMapInfoSize(type, Sizes)
            ' Uses the same positions as the memory branch below. The width is the first three
            ' values, the length the fourth and fifth, and the ply the eighth, so at least eight
            ' values are needed.
            width = Sizes(1) + Sizes(2) + Sizes(0)
            length = Sizes(4) + Sizes(3)
            ply = Sizes(7)
            Return
        End If
        width = 0
        length = 0
        ply = 0
        Dim _ins_cpt_item As ins_cpt_item = GetIns_cpt_Item(type)
        Dim col As Collection = Nothing
        If ProperData.Item("5").contains(CStr(_ins_cpt_item.pub_id)) Then
            col = ProperData.Item("5").Item(CStr(_ins_cpt_item.pub_id))
            If col Is Nothing Then Return
            ' Integer arguments to Collection.Item are one-based positions. For example, values
            ' 100, 200, 300, 400, 500, 0, 0 and 120 give width 600, length 900 and ply 120.
            width = CInt(col.Item(2).value) + CInt(col.Item(3).value) + CInt(col.Item(1).value)
            length = CInt(col.Item(5).value) + CInt(col.Item(4).value)
            ply = CInt(col.Item(8).value)
        End If
    End Sub


    ''' <summary>
    ''' Wraps GetMCDWH and keeps only the height. The height is 0 for a one-value collection and for
    ''' unlisted graphytypes.
    ''' </summary>
    Public Shared Function GetMCDHeight(ByVal type As Integer) As Integer
        Dim height As Integer = 0
        Dim width As Integer = 0
        Dim height1 As Integer = 0
        GetMCDWH(type, width, height, height1)
        Return height
    End Function

    Public Shared Function GetWallPlyByType(ByVal Type As Integer) As Integer
        If IsSingleCalc = True Then
            Return DBOperationClass.GetWallPlyByType(Type)
        End If
        If Type = 0 Then
            Return 0
        End If
        If Type = -1 Then
            Return 0 '零散图层不需要处理
        End If
        ' The class is checked first because "栏杆" always reports a ply of 0. For other classes the
        ' ply is the first size value by position.
        Dim classname As String = GetClassNamebyType(Type)
        '区分栏杆与栏板、护曹的区别。他们的上下皮处理不一样
        If classname = "栏杆" Then
            Return 0
        End If

        Dim _ins_cpt_item As ins_cpt_item
        _ins_cpt_item = GetIns_cpt_Item(Type)
        Dim col As Collection = Nothing
        If ProperData.Item("5").contains(CStr(_ins_cpt_item.pub_id)) Then
            col = ProperData.Item("5").Item(CStr(_ins_cpt_item.pub_id))
        Else
            Return 0
        End If
        If col Is Nothing Then Return 0
        Return CInt(col.Item(1).value)
    End Function
    '墙厚度信息，墙的宽度信息，墙的高度信息，墙的第二高度信息，例如基坑支护边，将墙体从模型空间插入到制图空间的时候需要除去河道
    '此时需要将河道进行打断，对2个个墙体从模型空间中获得其中的第二高度参数，便于将他们分开，这个是主要墙的信息，还有一种情况就是
    '栏板，其中有一个参数值是高度信息，一般是倒数第二高度，这个是栏板厚度信息
    Public Shared Sub GetMCDWH(ByVal type As Integer, ByRef width As Integer, ByRef height As Integer, Optional ByRef height1 As Integer = 0)
        If IsSingleCalc = True Then
            GraphySizeClass.GetMCDWH(type, width, height, height1)
            Return
        End If
        width = 0
        height = 0
        height1 = 0
        Dim _ins_cpt_item As ins_cpt_item
        _ins_cpt_item = GetIns_cpt_Item(type)
        Dim col As Collection = Nothing
        If ProperData.Item("5").contains(CStr(_ins_cpt_item.pub_id)) Then
            col = ProperData.Item("5").Item(CStr(_ins_cpt_item.pub_id))
        Else
            Return
        End If
        If col Is Nothing Then Return
        ' The number of size values chooses the layout. One value fills only width, two add
        ' height, and three add height1. Four or more depend on the graphytype, and an unlisted
        ' graphytype leaves all three at 0.
        If col.Count = 1 Then '栏杆只有宽度信息,这个信息为高度信息
            width = CInt(col.Item(1).value)
        ElseIf col.Count = 2 Then '2个参数一般指是墙体及墙体的底板信息 
            width = CInt(col.Item(1).value)
            height = CInt(col.Item(2).value)
        ElseIf col.Count = 3 Then '栏板需要得到宽度，高度，第二高度信息，栏板的第二高度信息特点为下皮偏移
            width = CInt(col.Item(1).value)
            height = CInt(col.Item(2).value)
            height1 = CInt(col.Item(3).value)
        Else
            Dim _pub_cpt_item As pub_cpt_item = GetPub_cpt_Item(_ins_cpt_item.pub_id)
            ' Positions are one-based. For example, graphytype 60 takes width from the second
            ' value and height from the sixth. Graphytypes 123 and 124 add several values together
            ' for each figure.
            Select Case _pub_cpt_item.graphytype
                Case 46
                    width = CInt(col.Item(1).value)
                    height = CInt(col.Item(7).value)
                Case 47
                    width = CInt(col.Item(1).value)
                    height = CInt(col.Item(7).value)
                Case 58
                    width = CInt(col.Item(1).value)
                    height = CInt(col.Item(7).value)
                Case 59
                    width = CInt(col.Item(1).value)
                    height = CInt(col.Item(7).value)
                Case 60
                    width = CInt(col.Item(2).value)
                    height = CInt(col.Item(6).value)
                Case 61
                    width = CInt(col.Item(2).value)
                    height = CInt(col.Item(7).value)
                Case 62
                    width = CInt(col.Item(2).value)
                    height = CInt(col.Item(7).value)
                Case 63
                    width = CInt(col.Item(2).value)
                    height = CInt(col.Item(8).value)
                Case 84
                    '通气孔
                    width = CInt(col.Item(1).value)
                    height = CInt(col.Item(2).value)
                    height1 = CInt(col.Item(4).value)
                Case 123 '异形柱0123
                    width = CInt(col.Item(1).value) + CInt(col.Item(2).value)
                    height = CInt(col.Item(3).value) + CInt(col.Item(4).value)
                Case 124 '异形柱014
                    width = CInt(col.Item(1).value) + CInt(col.Item(2).value) + CInt(col.Item(3).value)
                    height = CInt(col.Item(4).value) + CInt(col.Item(5).value)
                Case Else

            End Select
        End If
    End Sub

    Public Shared Function GetQFGHeight(ByVal type As Integer) As Integer
        If IsSingleCalc = True Then
            Return GraphySizeClass.GetQFGHeight(type)
        End If
        Dim _ins_cpt_item As ins_cpt_item
        _ins_cpt_item = GetIns_cpt_Item(type)
        Dim col As Collection = Nothing
        If ProperData.Item("5").contains(CStr(_ins_cpt_item.pub_id)) Then
            col = ProperData.Item("5").Item(CStr(_ins_cpt_item.pub_id))
        Else
            Return 0
        End If
        If col Is Nothing Then Return 0
        ' A single value is the height. Otherwise the second value by position is used, so the
        ' values 240 and 180 give 180.
        If col.Count = 1 Then
            Return CInt(col.Item(1).value)
        Else
            Return CInt(col.Item(2).value)
        End If
    End Function

    Public Shared Function GetMTJPly(ByVal type As Integer) As Integer
        If IsSingleCalc = True Then
            Return GraphySizeClass.GetMTJPly(type)
        End If
        Dim _ins_cpt_item As ins_cpt_item
        _ins_cpt_item = GetIns_cpt_Item(type)
        Dim col As Collection = Nothing
        If ProperData.Item("5").contains(CStr(_ins_cpt_item.pub_id)) Then
            col = ProperData.Item("5").Item(CStr(_ins_cpt_item.pub_id))
        Else
            Return 0
        End If
        If col Is Nothing Then Return 0
        ' The first size value by position is the ply. Missing data gives 0.
        Return CInt(col.Item(1).value)
    End Function
    Public Shared Function GetJCLHeightBytype(ByVal type As Integer) As Integer
        If IsSingleCalc = True Then
            Return GraphySizeClass.GetJCLHeightBytype(type)
        End If
        Dim _ins_cpt_item As ins_cpt_item
        _ins_cpt_item = GetIns_cpt_Item(type)
        Dim col As Collection = Nothing
        If ProperData.Item("5").contains(CStr(_ins_cpt_item.pub_id)) Then
            col = ProperData.Item("5").Item(CStr(_ins_cpt_item.pub_id))
        Else
            Return 0
        End If
        If col Is Nothing Then Return 0
        Dim _pub_cpt_item As pub_cpt_item
        ' The graphytype is looked up through GetPubId(type), not through the ins_cpt_item already
        ' fetched. Only graphytype 42 returns a value, its second size value; everything else
        ' returns 0.
        _pub_cpt_item = GetPub_cpt_Item(GetPubId(type))
        Dim graphytype As Integer = _pub_cpt_item.graphytype
        Select Case graphytype
            Case 42
                Return CInt(col.Item(2).value)
        End Select
        Return 0
    End Function

    Public Shared Function GetLayType(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim Rec As New CadLib.GraphyRec
        ' Only the record's type is kept. The block that GetObjValue returns is not used.
        CadObj.GetObjValue(fno, fid, Rec)
        Return Rec.type
    End Function


    '内存中取数据的函数
    '获取土建和修饰专业的构件属性，地址：表单-实例表-属性表
    Public Shared Function GetLay_cpt_item(ByVal pid As Integer) As Lay_cpt_item
        ' Single-calculation mode builds a fresh item from the four ids returned for pid. Memory
        ' mode returns the stored object itself, or a new empty one if pid is not a key in
        ' ProperData "9".
        If IsSingleCalc = True Then
            Dim Id1 As Integer
            Dim Id2 As Integer
            Dim Id3 As Integer
            Dim id4 As Integer
            Dim _lay_cpt_items As New Lay_cpt_item
            Id1 = 0 : Id2 = 0 : Id3 = 0 : id4 = 0
            LayParamClass.Getlay_cpt_itemIds(pid, Id1, Id2, Id3, id4)
            _lay_cpt_items.id1 = Id1
            _lay_cpt_items.id2 = Id2
            _lay_cpt_items.id3 = Id3
            _lay_cpt_items.id4 = id4
            _lay_cpt_items.pid = pid
            Return _lay_cpt_items
        End If

        If ProperData.Item("9").contains(CStr(pid)) Then
            Return ProperData.Item("9").Item(CStr(pid))
        Else
            Return New Lay_cpt_item
        End If
    End Function
    '获取土建和修饰专业的构件属性，地址：表单-实例表-属性表：唯一得到实例表最多返回4个实例，地址：表单-实例表ID1,ID2,ID3,ID4
    '以上信息实际为3个，另外为修饰构件的完整属性信息
    '地址：表单-实例表-属性表-基本属性（属性表子表）
    Public Shared Function GetLay_cpt_itemids(ByVal pid As Integer, ByRef id1 As Integer, ByRef id2 As Integer, ByRef id3 As Integer, ByRef id4 As Integer) As Boolean
        ' Copies the four ids out of the stored item. It returns False when pid is not a key or
        ' the stored item is Nothing, and in that case the ByRef ids are left unchanged.
        If IsSingleCalc = True Then
            Return LayParamClass.Getlay_cpt_itemIds(pid, id1, id2, id3, id4)
        End If

        Dim _lay_cpt_items As Lay_cpt_item
        If ProperData.Item("9").contains(CStr(pid)) Then
            _lay_cpt_items = ProperData.Item("9").Item(CStr(pid))
            If _lay_cpt_items Is Nothing Then
                Return False
            End If
            id1 = _lay_cpt_items.id1
            id2 = _lay_cpt_items.id2
            id3 = _lay_cpt_items.id3
            id4 = _lay_cpt_items.id4
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The record's status gives the Lay_cpt_item, and its id1 gives the property. This is the same
    ''' chain that the height methods above spell out inline.
    ''' </summary>
    Public Shared Function GetLay_cpt_property(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer) As lay_cpt_property


        If IsSingleCalc = True Then
            Dim singleRec As New CadLib.GraphyRec
            CadObj.GetRecByfid(fno, fid, singleRec)
            Dim pid As Integer = 0
            LayParamClass.Getlay_cpt_itemIds(singleRec.status, pid, 0, 0, 0)
            Dim _lay_cpt_property As New lay_cpt_property
            Dim p1 As New PointDouble, p2 As New PointDouble
            ' The two reference points come back as PointDouble values. Their coordinates are then
            ' copied into pt1x, pt1y, pt2x and pt2y, which the point-based height methods read.
            LayParamClass.Getlay_cpt_property(pid, p1, _lay_cpt_property.UpHeight1, p2, _lay_cpt_property.UpHeight2, _lay_cpt_property.DownHeight, _lay_cpt_property.zcHeight, _lay_cpt_property.IsProper)
            _lay_cpt_property.pid = pid
            _lay_cpt_property.pt1x = p1.x
            _lay_cpt_property.pt1y = p1.y
            _lay_cpt_property.pt2x = p2.x
            _lay_cpt_property.pt2y = p2.y
            Return _lay_cpt_property
        End If
        Dim _lay_cpt_items As Lay_cpt_item
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)

        _lay_cpt_items = GetLay_cpt_item(Rec.status)
        Return GetLay_cpt_property(_lay_cpt_items.id1)
    End Function
    '获取土建和修饰专业的构件属性，地址：表单-实例表-属性表-基本属性（属性表子表）
    '土建和修饰专业的构件每个属性值只有一组值，实例表属性表子表主要有描述。名称，属性值。乾坐标，坤坐标，震坐标，坎坐标，艮坐标，艮高度，巽高度，巽坐标
    Public Shared Function GetPorperParam(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef IsProper As Integer, ByRef uHeight1 As String, ByRef uHeight2 As String, ByRef downHeight As String, ByRef zcHeight As String) As Boolean

        ' Returns the stored strings and IsProper through ByRef arguments. It returns False only
        ' when a lookup yields Nothing, and the outputs are left unchanged in that case.
        If IsSingleCalc = True Then
            Dim singleRec As New CadLib.GraphyRec
            CadObj.GetRecByfid(fno, fid, singleRec)
            Dim pid As Integer = 0
            LayParamClass.Getlay_cpt_itemIds(singleRec.status, pid, 0, 0, 0)
            Dim p1 As New PointDouble, p2 As New PointDouble
            Return LayParamClass.Getlay_cpt_property(pid, p1, uHeight1, p2, uHeight2, downHeight, zcHeight, IsProper)
        End If

        Dim _lay_cpt_items As Lay_cpt_item
        Dim _lay_cpt_property As lay_cpt_property
        Dim Rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Rec)
        _lay_cpt_items = GetLay_cpt_item(Rec.status)
        If _lay_cpt_items Is Nothing Then
            Return False
        End If
        _lay_cpt_property = GetLay_cpt_property(_lay_cpt_items.id1)
        If _lay_cpt_property Is Nothing Then
            Return False
        End If
        uHeight1 = _lay_cpt_property.UpHeight1
        uHeight2 = _lay_cpt_property.UpHeight2
        downHeight = _lay_cpt_property.DownHeight
        zcHeight = _lay_cpt_property.zcHeight
        IsProper = _lay_cpt_property.IsProper
        Return True
    End Function
    ''' <summary>
    ''' Memory mode looks the id up in ProperData "11". A missing id returns a new lay_cpt_property
    ''' whose fields the callers then test with IsNumeric.
    ''' </summary>
    Public Shared Function GetLay_cpt_property(ByVal pid As Integer) As lay_cpt_property
        If IsSingleCalc = True Then
            Dim _lay_cpt_property As New lay_cpt_property
            Dim p1 As New PointDouble, p2 As New PointDouble
            LayParamClass.Getlay_cpt_property(pid, p1, _lay_cpt_property.UpHeight1, p2, _lay_cpt_property.UpHeight2, _lay_cpt_property.DownHeight, _lay_cpt_property.zcHeight, _lay_cpt_property.IsProper)
            _lay_cpt_property.pid = pid
            _lay_cpt_property.pt1x = p1.x
            _lay_cpt_property.pt1y = p1.y
            _lay_cpt_property.pt2x = p2.x
            _lay_cpt_property.pt2y = p2.y
            Return _lay_cpt_property
        End If
        If ProperData.Item("11").contains(CStr(pid)) Then
            Return ProperData.Item("11").Item(CStr(pid))
        Else
            Return New lay_cpt_property
        End If
    End Function
    '根据属性表的父表ID及子表名称，唯一获取子表的一种属性信息，地址：表单-属性表-属性子表（类型信息也只有一个属性值）
    Public Shared Function Getlay_Param(ByVal pid As Integer, ByVal name As String) As Lay_param
        If IsSingleCalc = True Then
            Dim IsProper As Integer = 0
            Dim _lay_param As New Lay_param
            Dim value As String = ""
            LayParamClass.Getlay_Param(pid, name, value, IsProper)
            _lay_param.pid = pid
            _lay_param.name = name
            _lay_param.value = value
            _lay_param.IsProper = IsProper
            Return _lay_param
        End If
        ' A two-level lookup, first by pid and then by name. Either miss returns a new, empty
        ' Lay_param.
        If ProperData.Item("14").contains(CStr(pid)) Then
            If ProperData.Item("14").Item(CStr(pid)).contains(name) Then
                Return ProperData.Item("14").Item(CStr(pid)).Item(name)
            Else
                Return New Lay_param
            End If
        Else
            Return New Lay_param
        End If
        Return New Lay_param
    End Function

    '根据图层属性表的子表，属性表的主键得到想应的提示版的参数信息，地址：表单-属性表-属性子表-引线，提示板（实例与属性表子表的关联表）
    Public Shared Function GetLay_tipBoard_param(ByVal pid As Integer) As lay_tipBoard_param
        If IsSingleCalc = True Then
            Dim _lay_tipBoard_param As New lay_tipBoard_param
            LayParamClass.GetLay_cpt_tipboard_param(pid, _lay_tipBoard_param.x1, _lay_tipBoard_param.y1, _lay_tipBoard_param.x2, _lay_tipBoard_param.y2, _lay_tipBoard_param.angle, _lay_tipBoard_param.height)
            _lay_tipBoard_param.pid = pid
            Return _lay_tipBoard_param
        End If
        ' Keyed by the id3 of a Lay_cpt_item. Board and raft heights read x1, y1, x2, y2, angle
        ' and height from the result.
        If ProperData.Item("12").contains(CStr(pid)) Then
            Return ProperData.Item("12").Item(CStr(pid))
        Else
            Return New lay_tipBoard_param
        End If
    End Function

    Public Shared Function GetLay_Pole_param(ByVal pid As Integer) As lay_pole_Param
        If IsSingleCalc = True Then
            Dim _lay_pole_param As New lay_pole_Param
            LayParamClass.GetLay_pole_param(pid, _lay_pole_param.ptX, _lay_pole_param.ptY, _lay_pole_param.rotate, _lay_pole_param.JxAng)
            _lay_pole_param.pid = pid
            Return _lay_pole_param
        End If
        ' Memory mode looks the id up in ProperData "10". A missing id gives a new, empty
        ' lay_pole_Param.
        If ProperData.Item("10").contains(CStr(pid)) Then
            Return ProperData.Item("10").Item(CStr(pid))
        Else
            Return New lay_pole_Param
        End If
    End Function

    '获取实例表子表信息，具体包括，类型编号，子表ID，实例的名称信息，（地址：表单-实例表-实例表的类型名称）
    Public Shared Function GetIns_cpt_Item(ByVal type As Integer) As ins_cpt_item
        If IsSingleCalc = True Then
            Dim _ins_cpt_item As New ins_cpt_item
            _ins_cpt_item.id = type
            DBOperationClass.GetIns_cpt_item(_ins_cpt_item.id, _ins_cpt_item.pub_id, _ins_cpt_item.pub_id)
            Return _ins_cpt_item
        End If
        ' The instance type is the key. A missing type gives a new ins_cpt_item, and its pub_id
        ' then drives the following lookups.
        If ProperData.Item("6").contains(CStr(type)) Then
            Return ProperData.Item("6").Item(CStr(type))
        Else
            Return New ins_cpt_item
        End If
    End Function

    '获取实例表的属性表子表信息，具体包括，属性表ID，类型名称，描述信息
    Public Shared Function GetPub_cpt_Item(ByVal id As Integer) As pub_cpt_item
        If IsSingleCalc = True Then
            Dim _pub_cpt_item As New pub_cpt_item
            _pub_cpt_item.id = id
            DBOperationClass.Getpub_cpt_item(_pub_cpt_item.id, _pub_cpt_item.pid, _pub_cpt_item.name, _pub_cpt_item.descript, _pub_cpt_item.graphytype)
            Return _pub_cpt_item
        End If
        ' Memory mode looks the id up in ProperData "3". A missing id gives a new pub_cpt_item.
        If ProperData.Item("3").contains(CStr(id)) Then
            Return ProperData.Item("3").Item(CStr(id))
        Else
            Return New pub_cpt_item
        End If
    End Function
    '获取路径 实例表构件名称-属性表中的子属性信息
    '实例表基于属性表
    '注意同一个属性表的属性子表个数是子表官方所成的，实例表为每个子类的一个具体实例。例如尺寸的100宽度的实例，属性表中是指某一个属性的值，这个时候只是泛指的，指的是一个总体
    Public Shared Function GetPub_cpt_item_property(ByVal pubid As Integer, ByVal name As String) As pub_cpt_item_property
        ' Returns Nothing when either the pub id or the name is missing. This method reads
        ' ProperData whatever IsSingleCalc is, so ProperData must be loaded before it is called.
        If ProperData.Item("7").contains(CStr(pubid)) = False Then
            Return Nothing
        End If
        If ProperData.Item("7").Item(CStr(pubid)).contains(name) Then
            Return ProperData.Item("7").Item(CStr(pubid)).Item(name)
        Else
            Return Nothing
        End If
    End Function
    '获取实例表的类的个数，包含4个类别，地址：表单-实例表-实例类型-类
    Public Shared Function GetPub_cpt_classId(ByVal classname As String) As Integer
        If IsSingleCalc = True Then
            Return DBOperationClass.Getpub_cpt_classId(classname)
        End If
        Dim _pub_cpt_class As pub_cpt_class
        ' A linear scan by one-based position over ProperData "2". It returns the id of the first
        ' class whose typename matches, or 0 if none matches.
        For i As Integer = 1 To ProperData.Item("2").Count
            _pub_cpt_class = ProperData.Item("2").Item(i)
            If _pub_cpt_class.typename = classname Then
                Return _pub_cpt_class.id
            End If
        Next
        Return 0
    End Function

    Public Shared Function GetPubProperParam(ByVal pubid As Integer, ByVal name As String) As String
        If IsSingleCalc = True Then
            Return DBOperationClass.GetPubProperParam(pubid, name)
        End If
        Dim _pub_cpt_item_property As pub_cpt_item_property
        _pub_cpt_item_property = GetPub_cpt_item_property(pubid, name)

        ' A missing property and an empty value both come back as "0". Callers therefore always
        ' get a numeric-looking string when the value is absent.
        If _pub_cpt_item_property Is Nothing Then
            Return "0"
        End If
        If _pub_cpt_item_property.value = "" Then
            Return "0"
        End If
        Return _pub_cpt_item_property.value
    End Function

    '获取实例参数的高度信息
    Public Shared Function GetIns_cpt_item_property(ByVal type As Integer, ByVal name As String) As ins_cpt_item_property
        ' A two-level lookup by type and then by name that returns Nothing on either miss. Like
        ' GetPub_cpt_item_property, it reads ProperData whatever IsSingleCalc is.
        If ProperData.Item("8").contains(CStr(type)) Then
            If ProperData.Item("8").Item(CStr(type)).contains(name) Then
                Return ProperData.Item("8").Item(CStr(type)).Item(name)
            End If
        Else
            Return Nothing
        End If
        Return Nothing
    End Function

    Public Shared Function GetInsProperParam(ByVal type As Integer, ByVal name As String) As String
        If IsSingleCalc = True Then
            Return DBOperationClass.GetInsProperPapram(type, name)
        End If
        Dim _ins_cpt_item_property As ins_cpt_item_property = GetIns_cpt_item_property(type, name)
        ' A missing parameter becomes "". The height methods rely on this, because IsNumeric("")
        ' is False and sends them to their fallbacks.
        If _ins_cpt_item_property Is Nothing Then
            Return ""
        Else
            Return _ins_cpt_item_property.value
        End If
    End Function


    '获取实例表的属性表主表信息，具体包括，属性表ID，构件类型，名称，子表ID
    Public Shared Function GetPub_cpt_class(ByVal id As Integer) As pub_cpt_class
        If IsSingleCalc = True Then
            Dim _pub_cpt_class As New pub_cpt_class
            _pub_cpt_class.id = id
            DBOperationClass.GetPub_cpt_class(id, _pub_cpt_class.pid, _pub_cpt_class.typename, _pub_cpt_class.prename)
            Return _pub_cpt_class
        End If
        ' Memory mode looks the id up in ProperData "2". A missing id gives a new pub_cpt_class,
        ' whose typename the name lookups return.
        If ProperData.Item("2").contains(CStr(id)) Then
            Return ProperData.Item("2").Item(CStr(id))
        Else
            Return New pub_cpt_class
        End If
    End Function
    Public Shared Function GetPub_cpt_type(ByVal insid As Integer) As pub_cpt_type
        ' The chain runs from the instance to its pub id, to the item's pid, and then to the
        ' class's pid. It runs before the mode check, and each step follows IsSingleCalc itself.
        Dim pubid As Integer = GetPubId(insid)
        Dim pubitem As Integer = GetPub_cpt_Item(pubid).pid
        Dim pubclass As Integer = GetPub_cpt_class(pubitem).pid
        If IsSingleCalc = True Then
            Dim _pub_cpt_type As New pub_cpt_type
            _pub_cpt_type.id = pubclass
            DBOperationClass.Getpub_cpt_type(_pub_cpt_type.id, _pub_cpt_type.cpttype, _pub_cpt_type.offerstuff)
            Return _pub_cpt_type
        End If
        If ProperData.Item("1").contains(CStr(pubclass)) Then
            Return ProperData.Item("1").Item(CStr(pubclass))
        Else
            Return New pub_cpt_type
        End If
    End Function

    Public Shared Function GetPub_cpt_graphy(ByVal id As Integer) As pub_cpt_graphy
        If IsSingleCalc = True Then
            Dim _pub_cpt_class As New pub_cpt_graphy
            _pub_cpt_class.id = id
            DBOperationClass.Getpub_cpt_graphy(_pub_cpt_class.id, _pub_cpt_class.pid, _pub_cpt_class.name)
            Return _pub_cpt_class
        End If
        ' Memory mode looks the id up in ProperData "4". A missing id gives a new pub_cpt_graphy.
        If ProperData.Item("4").contains(CStr(id)) Then
            Return ProperData.Item("4").Item(CStr(id))
        Else
            Return New pub_cpt_graphy
        End If
    End Function

End Class
