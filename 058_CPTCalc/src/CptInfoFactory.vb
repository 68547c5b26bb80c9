' Builds and caches one BaseCptInfo object per BIM element, keyed by an integer id that the
' database derives from the element's objectId and classId. GetCptInfo(elem) is the entry point:
' it creates the shared cache on first use, resolves the id, and on a miss asks the database for
' the class name before handing off to GetCptInfo(elem, type). That overload chooses a concrete
' subclass by comparing the class name against string constants, sorts union-block segments,
' stores the result and runs any extra initialization. The other lookups only read the shared
' dicCptInfo, so GetCptInfo(elem) must have run once before they are called.
Imports CPTCalc.CptInfo
Imports BIMBaseCS.Data
Imports BIMBaseCS
Imports CadLib
Imports SqlDbOperating

''' <summary>
''' 工程构件工厂类
''' </summary>
Public Class CptInfoFactory
    '存储当前计算楼层所有构件
    Public Shared StoryOflv As New Dictionary(Of Integer, List(Of BaseCptInfo))


    ''' <summary>
    ''' Stays Nothing until GetCptInfo(elem) first creates it. GetCptInfo(id), GetCptInfo(elem,
    ''' type) and GetTypeName(id) call ContainsKey on it directly and throw NullReferenceException
    ''' if they run before that. Values can be Nothing when an element's class name matched no
    ''' factory case.
    ''' </summary>
    Public Shared dicCptInfo As Dictionary(Of Integer, BaseCptInfo)
    Public Shared dicInfo As Dictionary(Of String, ElementInfo)
    ''' <summary>
    ''' Plain holder for four values that the constructor copies unchanged into public fields, with
    ''' no validation.
    ''' </summary>
    Public Class ElementInfo
        Public id As Integer
        Public classId As Integer
        Public objectId As Integer
        Public className As String
        Public Sub New(id As Integer, classId As Integer, objectId As Integer, className As String)
            Me.id = id
            Me.classId = classId
            Me.objectId = objectId
            Me.className = className
        End Sub
    End Class
    Public Shared MaxId As Integer = 1
    ''' <summary>
    ''' 从字典从获取构件信息
    ''' </summary>
    ''' <param name="id"></param>
    ''' <returns></returns>
    Public Shared Function GetCptInfo(id As Integer) As BaseCptInfo
        ' Only reads the cache and never builds anything. It returns Nothing both for an unknown
        ' id and for an id cached with a Nothing value.
        If dicCptInfo.ContainsKey(id) Then Return dicCptInfo.Item(id)
        Return Nothing
    End Function
    ''' <summary>
    ''' 从字典中获取构件信息
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Shared Function GetCptInfo(elem As BPObject, type As String) As BaseCptInfo
        Dim CptInfo As BaseCptInfo = Nothing
        ' The cache key is this database-derived id, not the element key itself, so any two
        ' elements that map to the same id share one cached object.
        Dim Id As Integer = GetId(elem.dataKey)
        ' On a hit, the cached object is returned without checking that its type matches the type
        ' argument passed in.
        If dicCptInfo.ContainsKey(Id) Then
            CptInfo = dicCptInfo.Item(Id)
        Else
            ' Every constructor runs inside this Try. If one throws, the assignment never happens,
            ' CptInfo stays Nothing, nothing is cached, and the caller receives Nothing after the
            ' error is logged.
            Try

                ' Several class names share one subclass; for example, six names produce
                ' PoleCptInfo, and YZQCptInfo is reached from YZQCommon as well as from Cloisonne,
                ' WQMQJ and WQQJ. If type matches no case, CptInfo stays Nothing.
                Select Case type
                    Case GCBOperator.QDTZBIMClass.GCZJ,
                GCBOperator.QDTZBIMClass.Palisade,
                GCBOperator.QDTZBIMClass.Door,
                GCBOperator.QDTZBIMClass.JMQ,
                GCBOperator.QDTZBIMClass.Doorhole,
                GCBOperator.QDTZBIMClass.Window
                        CptInfo = New PoleCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.GCZJ_1,
                GCBOperator.QDTZBIMClass.LBGCZJ,
                GCBOperator.QDTZBIMClass.WindowHole,
                GCBOperator.QDTZBIMClass.EBD,
                GCBOperator.QDTZBIMClass.ARHOLING,
                GCBOperator.QDTZBIMClass.zhujing3
                        CptInfo = New GirderCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.THinSlab,
                GCBOperator.QDTZBIMClass.FloorSlab,
                GCBOperator.QDTZBIMClass.SlabEdge,
                GCBOperator.QDTZBIMClass.HashSlab,
                GCBOperator.QDTZBIMClass.SLIPFORMBOARD
                        CptInfo = New BoardCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.twallparent,
                GCBOperator.QDTZBIMClass.Rsiding
                        CptInfo = New TWallCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.qwallparent,
                GCBOperator.QDTZBIMClass.ParapetWall
                        CptInfo = New QWallCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.catchidong
                        CptInfo = New DXLXCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.Cantilever
                        CptInfo = New JBQCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.Beam
                        CptInfo = New LBCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.Lintel
                        CptInfo = New LGCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.DoorOrWindow,
                GCBOperator.QDTZBIMClass.Door_New,
                GCBOperator.QDTZBIMClass.Window_New,
                GCBOperator.QDTZBIMClass.DoorAndWindowEdge
                        CptInfo = New DoorWindowCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.Pad
                        CptInfo = New MLCCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.mqeiji
                        CptInfo = New MQCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.YZQCommon
                        CptInfo = New YZQCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.zhengjiancao
                        CptInfo = New ZJCCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.zhujin,
                GCBOperator.QDTZBIMClass.zhujing2
                        CptInfo = New ZJCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.doublegzugujia,
                GCBOperator.QDTZBIMClass.PHDZ
                        CptInfo = New CKZCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.QFGGirder,
                GCBOperator.QDTZBIMClass.PHDZ_New,
                GCBOperator.QDTZBIMClass.Rashfence,
                GCBOperator.QDTZBIMClass.FNGY,
                GCBOperator.QDTZBIMClass.RLT,
                GCBOperator.QDTZBIMClass.StoneSlabFloor
                        CptInfo = New QFGGirderCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.mtj
                        CptInfo = New MTJCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.JWJmtj
                        CptInfo = New MTJJYCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.jsj
                        CptInfo = New JSJCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.Insert
                        CptInfo = New DLJCCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.ZDDJ
                        CptInfo = New ZDCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.transblock
                        CptInfo = New TXJCCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.Weir
                        CptInfo = New DCCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.bw
                        CptInfo = New BrickDieCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.Pavingbrick
                        CptInfo = New JCLCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.Dado
                        CptInfo = New SBJCCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.StairsCommon,
                GCBOperator.QDTZBIMClass.PadSlabFloor
                        CptInfo = New StairsCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.Parapet
                        CptInfo = New LDMCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.OverMskLine
                        CptInfo = New LDMQJCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.MskLine
                        CptInfo = New NQMCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.TP
                        CptInfo = New TPCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.wqmCommon
                        CptInfo = New WQMCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.LCQMCommon
                        CptInfo = New WMCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.WMQJ
                        CptInfo = New WMQJCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.wcm
                        CptInfo = New DLZMCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.TOP
                        CptInfo = New LCCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.Columns
                        CptInfo = New TJXCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.RCAP
                        CptInfo = New QQCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.vault
                        CptInfo = New DTJBCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.Cloisonne,
                GCBOperator.QDTZBIMClass.WQMQJ,
                GCBOperator.QDTZBIMClass.WQQJ
                        CptInfo = New YZQCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.conjoinedbeam
                        CptInfo = New KTBCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.SteelLadder
                        CptInfo = New SSCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.YXSIGN
                        CptInfo = New YXCptInfo(elem, type)

                    Case GCBOperator.QDTZBIMClass.Ceiling,
                 GCBOperator.QDTZBIMClass.InnerBoard
                        CptInfo = New TFCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.Lottery
                        CptInfo = New StepCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.PASL
                        CptInfo = New RampwayCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.FLASHING
                        CptInfo = New FlashingCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.DGSQ
                        CptInfo = New DGCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.TYTG
                        CptInfo = New TYTGCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.YP
                        CptInfo = New YPCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.SteelPlate
                        CptInfo = New SteelPlateCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.WQJS
                        CptInfo = New WQJSJCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.JZM
                        CptInfo = New JZMJCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.PZCD
                        CptInfo = New PZCDCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.XG
                        CptInfo = New XGCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.BAOWEN1,
                     GCBOperator.QDTZBIMClass.BAOWEN2,
                     GCBOperator.QDTZBIMClass.BAOWEN3,
                     GCBOperator.QDTZBIMClass.BAOWEN4,
                     GCBOperator.QDTZBIMClass.BAOWEN5,
                     GCBOperator.QDTZBIMClass.BAOWENY,
                     GCBOperator.QDTZBIMClass.SPJF
                        CptInfo = New BaoWenCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.FaceComponent
                        CptInfo = New FaceCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.LineComponent
                        CptInfo = New LineCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.SolidComponent
                        CptInfo = New SolidCptInfo(elem, type)
                    Case GCBOperator.QDTZBIMClass.PointComponent
                        CptInfo = New PointCptInfo(elem, type)

                End Select
                ' The nested single-line Ifs act as short-circuit guards: CptInfo is checked for
                ' Nothing, then AreaGraphics, then its type, before the cast. SortSegment
                ' therefore runs only for union-block graphics, and before the object is cached,
                ' so later readers of the cache see sorted segments.
                If CptInfo IsNot Nothing Then If CptInfo.AreaGraphics IsNot Nothing Then If TypeOf (CptInfo.AreaGraphics) Is UnionBlock Then CType(CptInfo.AreaGraphics, UnionBlock).SortSegment()
                ' Dictionary.Add throws on a duplicate key, so the key is checked again here. If
                ' an entry for Id appeared while the object was being constructed, the newly built
                ' object is discarded and Nothing is returned, not the entry already in the cache.
                If dicCptInfo.ContainsKey(Id) = True Then
                    Return Nothing
                Else
                    ' A Nothing result is stored too. Later calls for the same id then hit the
                    ' cache at the top and return Nothing without trying to build the object
                    ' again.
                    dicCptInfo.Add(Id, CptInfo)

                End If

                ' InitTQD runs only after the object is in the cache, so a lookup of the same id
                ' made during InitTQD finds this object. TypeOf on Nothing is False, so unmatched
                ' types skip this step. If InitTQD throws, the object stays cached and is still
                ' returned after logging.
                If TypeOf (CptInfo) Is ITQDCptInfo Then CType(CptInfo, ITQDCptInfo).InitTQD()

            Catch ex As Exception
                ' The error is logged against the element with the full exception text and is not
                ' rethrown. The method then returns whatever CptInfo holds at this point.
                CalcLogClass.ErrorLog(elem, ex.ToString)
            End Try
        End If
        Return CptInfo
    End Function

    ''' <summary>
    '''  根据构件获取构件信息
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Shared Function GetCptInfo(elem As BPObject) As BaseCptInfo
        Dim CptInfo As BaseCptInfo = Nothing
        Dim ID As Integer = GetId(elem.dataKey)
        ' This is the only place in the class that creates the cache, so this overload must run
        ' before the others that read it.
        If dicCptInfo Is Nothing Then dicCptInfo = New Dictionary(Of Integer, BaseCptInfo)
        If dicCptInfo.ContainsKey(ID) Then
            CptInfo = dicCptInfo.Item(ID)
        Else
            ' The class name is fetched from the database only on a cache miss, which saves that
            ' lookup on every hit.
            Dim type As String = GetTypeName(elem.dataKey)
            CptInfo = GetCptInfo(elem, type)
        End If

        Return CptInfo
    End Function

    ''' <summary>
    ''' 获取ID
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    Public Shared Function GetId(key As BPDataKey) As Integer
        ' Both key parts are passed as strings; a key with objectId 5 and classId 3 is looked up
        ' as "5" and "3". Each call goes to the database, and callers reach it on every
        ' GetCptInfo(elem) call, even on cache hits.
        Return DBOperationClass.Getpub_cpt_item_Id(CStr(key.objectId), CStr(key.classId))
    End Function
    ''' <summary>
    ''' 获取构件类型
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    Public Shared Function GetTypeName(key As BPDataKey) As String
        ' Uses the same string-converted objectId and classId pair as GetId. The returned name is
        ' what the factory's Select Case compares against.
        Return DBOperationClass.GetClassName(CStr(key.objectId), CStr(key.classId))
    End Function

    ''' <summary>
    ''' 获取构件类型
    ''' </summary>
    ''' <param name="id"></param>
    ''' <returns></returns>
    Public Shared Function GetTypeName(id As Integer) As String
        ' Returns String.Empty both for an id that is not cached and for one cached as Nothing, so
        ' callers cannot tell the two cases apart. Like the other read-only lookups, it requires
        ' the cache to exist already.
        If dicCptInfo.ContainsKey(id) AndAlso dicCptInfo.Item(id) IsNot Nothing Then
            Return dicCptInfo.Item(id).Type
        Else
            Return String.Empty
        End If
    End Function
End Class
