' Defines CSymble subclasses for several element kinds, each registering its property parameters
' through an InitBoundingsParams override. Every override that does anything calls the base
' version first, then adds named groups under a category with EPropertyParamType.AllProperty, so
' base parameters come before the subclass's own. Several classes also expose a public
' AddBoundingsParams that their override calls last. CSymbleQTWall and CSymbleWallTQ derive from
' CSymbleWall, not directly from CSymble. A few properties compute values from element data: TCGJC
' through ProItemArray, PolingBhc from calculation settings, and FJGJ from SqlRebarData.
Imports GraphicsMathLib
Imports BaseControlLib
Imports Graphics2DLib
Imports RevitCXConversionLib
Imports DataStructureLib
Imports ElevationLib
Imports RebarEngine
Imports CxGeometryLib

Namespace DB
    Public Class CSymblePoling
        Inherits CSymble

        Public Sub New()
            MyBase.New()
        End Sub


        ''' <summary>
        ''' Base parameters are added first, then 是否提取截面钢筋 and 尺寸, the optional beam and pile
        ''' groups, the 基础简图 and 只有截面 entries, and finally the AddBoundingsParams group.
        ''' </summary>
        Protected Overrides Sub InitBoundingsParams(ByRef bouds As BoundingsParams)
            MyBase.InitBoundingsParams(bouds)
            bouds.add(CommonDbDictionary.是否提取截面钢筋, CommonDbDictionary.是否提取截面钢筋, EPropertyParamType.AllProperty)
            bouds.add(CommonDbDictionary.尺寸, CommonDbDictionary.其他, EPropertyParamType.AllProperty)
            ' The comparison is an exact match on ClassName, so any other class name skips both
            ' the beam and pile groups.
            If ClassName = "基础梁" Then
                bouds.add({"梁上部筋", "梁下部筋", "梁侧部筋上", "梁侧部筋下", "梁箍筋大类", "梁箍筋小类", "梁箍筋间距", "梁箍筋肢数"}, CommonDbDictionary.其他, EPropertyParamType.AllProperty)
                bouds.add({"桩上部筋", "桩下部筋", "桩侧部筋", "桩侧部筋上", "桩侧部筋下", "桩箍筋大类", "桩箍筋小类", "桩箍筋间距", "桩箍筋肢数", "提取桩上筋", "提取桩下筋", "提取桩拉筋"}, CommonDbDictionary.其他, EPropertyParamType.AllProperty)
            End If
            bouds.add("", "基础简图", EPropertyParamType.AllProperty)
            bouds.add({"", ""}, "基础简图", EPropertyParamType.AllProperty)
            bouds.add("", "只有截面", EPropertyParamType.AllProperty)
            AddBoundingsParams(bouds)
        End Sub

        ''' <summary>
        ''' Being public, this lets the 与承台筋关系 / 露出长度a1 / 锚入长度a2 / 筏板筋简化 group be added to a
        ''' parameter set outside InitBoundingsParams.
        ''' </summary>
        Public Sub AddBoundingsParams(ByRef bouds As BoundingsParams)
            bouds.add({"与承台筋关系", "露出长度a1", "锚入长度a2", CommonDbDictionary.筏板筋简化}, CommonDbDictionary.其他, EPropertyParamType.AllProperty)
        End Sub

        ''' <summary>
        ''' The getter reads the stored value of the 是否提取截面钢筋 item. The setter never assigns
        ''' directly and instead hands the item and the new value to CElementMethod.JudgeTCGJC.
        ''' </summary>
        Public Property TCGJC As String
            Get
                Return Me.get_Parameter(Me.ProItemArray.Item(CommonDbDictionary.是否提取截面钢筋))
            End Get
            Set(value As String)
                Dim ele As New CElementMethod(Me)
                ele.JudgeTCGJC(Me.ProItemArray.Item(CommonDbDictionary.是否提取截面钢筋), value)
            End Set
        End Property

        ''' <summary>
        ''' Returns the 标准直径 setting unchanged, unlike PolingBhc, which subtracts a parsed diameter.
        ''' </summary>
        Public ReadOnly Property PolingZjBhc As String
            Get
                Dim valueDb As String = Me.GetCalcSetPro.GetValue(CommonDbDictionary.标准直径)
                Return valueDb
            End Get
        End Property

        Public ReadOnly Property PolingBhc As String
            Get
                ' Assigning to Double relies on implicit conversion of whatever GetValue returns,
                ' and the Double result is implicitly converted back to String on return.
                Dim valueDb As Double = Me.GetCalcSetPro.GetValue(CommonDbDictionary.标准直径)

                Dim legendFind As String = GetProItemValueByName(CommonDbDictionary.筏板筋简化)
                ' A blank or whitespace 筏板筋简化 value skips parsing, so the plain 标准直径 is returned.
                If String.IsNullOrWhiteSpace(legendFind) Then
                    Return valueDb
                End If
                Dim rebarInfoAnaly = ReinInfoAnalyClass.AnalyBaseRebarInfo(legendFind)
                ' Only the zj field of the parsed legend is used. For example, a 标准直径 of 800 with
                ' a legend whose zj is 25 yields "775".
                Dim value01 As Double = valueDb - rebarInfoAnaly.zj

                Return value01
            End Get
        End Property

    End Class

    Public Class CSymblePostPouringBelt
        Inherits CSymble

        Public Sub New()
            MyBase.New()
        End Sub


        Protected Overrides Sub InitBoundingsParams(ByRef bouds As BoundingsParams)
            MyBase.InitBoundingsParams(bouds)
            ' Adds the group after the base parameters, keeping the same ordering as the other
            ' subclasses.
            AddBoundingsParams(bouds)
        End Sub

        Public Sub AddBoundingsParams(ByRef bouds As BoundingsParams)
            ' The groups go in this order under 其他, and the position of each entry in the
            ' parameter set follows this sequence.
            bouds.add({"基础简图"}, CommonDbDictionary.其他, EPropertyParamType.AllProperty)
            bouds.add({CommonDbDictionary.上部, CommonDbDictionary.下部, CommonDbDictionary.侧面原位标注上, CommonDbDictionary.侧面原位标注下}, CommonDbDictionary.其他, EPropertyParamType.AllProperty)
            bouds.add({CommonDbDictionary.左部, CommonDbDictionary.右部, CommonDbDictionary.侧面原位标注左}, CommonDbDictionary.其他, EPropertyParamType.AllProperty)
            bouds.add({"后浇带上部筋", "后浇带下部筋", "后浇带侧部筋上"}, CommonDbDictionary.其他, EPropertyParamType.AllProperty)
            bouds.add({"后浇带左部筋", "后浇带右部筋", "后浇带侧部筋左", "后浇带侧部筋右"}, CommonDbDictionary.其他, EPropertyParamType.AllProperty)
            bouds.add({"左右中部筋", "左右中侧部筋", "", ""}, CommonDbDictionary.其他, EPropertyParamType.AllProperty)
            bouds.add({"间距筋间距", "角部筋间距", ""}, CommonDbDictionary.其他, EPropertyParamType.AllProperty)
            bouds.add({"", "", ""}, CommonDbDictionary.其他, EPropertyParamType.AllProperty)
            bouds.add({"", "", "", ""}, CommonDbDictionary.其他, EPropertyParamType.AllProperty)
            bouds.add({"", ""}, CommonDbDictionary.其他, EPropertyParamType.AllProperty)
        End Sub

    End Class


    Public Class CSymbleStair
        Inherits CSymble

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The override only defers to the base, so this class carries exactly CSymble's parameter
        ''' set.
        ''' </summary>
        Protected Overrides Sub InitBoundingsParams(ByRef bouds As BoundingsParams)
            MyBase.InitBoundingsParams(bouds)
        End Sub

    End Class

    Public Class CSymbleAirDefenseWall
        Inherits CSymble

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Like CSymbleStair, this adds nothing beyond the base parameters.
        ''' </summary>
        Protected Overrides Sub InitBoundingsParams(ByRef bouds As BoundingsParams)
            MyBase.InitBoundingsParams(bouds)
        End Sub

    End Class

    Public Class CSymbleDiaphragmWall

        Inherits CSymble

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' This also contributes no parameters of its own.
        ''' </summary>
        Protected Overrides Sub InitBoundingsParams(ByRef bouds As BoundingsParams)
            MyBase.InitBoundingsParams(bouds)
        End Sub

    End Class

    ''' <summary>
    ''' Inherits through CSymbleWall, so the base call below goes through that class before reaching
    ''' CSymble.
    ''' </summary>
    Public Class CSymbleQTWall
        Inherits CSymbleWall

        Public Sub New()
            MyBase.New()
        End Sub

        Protected Overrides Sub InitBoundingsParams(ByRef bouds As BoundingsParams)

            MyBase.InitBoundingsParams(bouds)
            AddBoundingsParams(bouds)
        End Sub

        Public Sub AddBoundingsParams(ByRef bouds As BoundingsParams)
            ' 平法类型 is filed under the 标注类型 category, not under 其他.
            bouds.add({"内壁钢筋方式", "构件顶标高"}, CommonDbDictionary.其他, EPropertyParamType.AllProperty)
            bouds.add(CommonDbDictionary.平法类型, CommonDbDictionary.标注类型, EPropertyParamType.AllProperty)
        End Sub


    End Class

    ''' <summary>
    ''' This is the shared parent of CSymbleQTWall and CSymbleWallTQ, and it declares only a
    ''' constructor here.
    ''' </summary>
    Public Class CSymbleWall
        Inherits CSymble

        Public Sub New()
            MyBase.New()
        End Sub

    End Class

    Public Class CSymbleWallTQ
        Inherits CSymbleWall

        Public Sub New()
            MyBase.New()
        End Sub

        Protected Overrides Sub InitBoundingsParams(ByRef bouds As BoundingsParams)

            MyBase.InitBoundingsParams(bouds)
            ' 起始编号 and 结束编号 are added between the base parameters and the AddBoundingsParams
            ' groups, so they come before those groups.
            bouds.add({"起始编号", "结束编号"}, CommonDbDictionary.其他, EPropertyParamType.AllProperty)
            AddBoundingsParams(bouds)
        End Sub

        Public Sub AddBoundingsParams(ByRef bouds As BoundingsParams)
            ' Each group here goes to a different category: EFilter, 其他, 锚固, 标注类型, and a category
            ' named 内墙与暗柱交点 itself.
            bouds.add("双面墙砼信息", CommonDbDictionary.EFilter, EPropertyParamType.AllProperty)
            bouds.add({"暗柱钢筋构造", "暗柱遇暗梁构造", "配筋率体现方式"}, CommonDbDictionary.其他, EPropertyParamType.AllProperty)
            bouds.add({"墙转角侧筋构造方式", "暗柱纵筋锚固方式", "暗梁非端支座上部钢筋深入中间跨的方式"}, CommonDbDictionary.锚固, EPropertyParamType.AllProperty)
            bouds.add({"", "", ""}, CommonDbDictionary.标注类型, EPropertyParamType.AllProperty)
            bouds.add("内墙与暗柱交点", "内墙与暗柱交点", EPropertyParamType.AllProperty)


        End Sub
        ''' <summary>
        ''' Each read queries SqlRebarData with Pubid, with no caching. The setter body is empty, so
        ''' assigning FJGJ has no effect.
        ''' </summary>
        Public Property FJGJ As Integer
            Get
                Return SqlRebarData.GetWallAdditionalRebarCount(Me.Pubid)
            End Get
            Set(value As Integer)

            End Set
        End Property

    End Class

End Namespace
