' The program's named string tables that 058 CPTCalc reads (KeyStrings, ResourceStrCptModel, ResourceStrCalcRule,
' ResourceStrVariableName, GlobeResource, GTO.CommonStr.GTOStr) and its key-based look-ups (Lang, GetLibStr,
' GetRevitStringByKey). Neither the tables nor their texts are in the tree: like the decoders in HiddenStrings.vb,
' every entry here gives back no text of its own (an empty string), whatever its name or key. Nothing is decoded and
' no plain text stands in for an entry. The members are the ones that 058's files name.

''' <summary>The key-based look-ups: no text for any key.</summary>
Public Module CPTCalcStringLookups
    Public Function Lang(ByVal key As Integer) As String
        Return String.Empty
    End Function
    Public Function GetRevitStringByKey(ByVal key As String) As String
        Return String.Empty
    End Function
    Public Function GetLibStr() As LibStringTable
        Return New LibStringTable
    End Function
End Module

''' <summary>The table that GetLibStr gives, read by key (GetLibStr()(key)): no text for any key.</summary>
Public NotInheritable Class LibStringTable
    Default Public ReadOnly Property Item(ByVal key As Integer) As String
        Get
            Return String.Empty
        End Get
    End Property
End Class

Public NotInheritable Class KeyStrings
    Public Const 上翻出头 As String = ""
    Public Const 乘_ As String = ""
    Public Const 体积 As String = ""
    Public Const 后浇带模板面积 As String = ""
    Public Const 后浇带钢结构 As String = ""
    Public Const 圈梁as As String = ""
    Public Const 宽 As String = ""
    Public Const 宽度 As String = ""
    Public Const 小三角凹槽 As String = ""
    Public Const 工程量 As String = ""
    Public Const 弧形梁工程量 As String = ""
    Public Const 弧形梁模板工程量 As String = ""
    Public Const 悬挂模板面积 As String = ""
    Public Const 悬谷高度 As String = ""
    Public Const 撬棍工程量 As String = ""
    Public Const 机打模板工程量 As String = ""
    Public Const 梁分类 As String = ""
    Public Const 梁类型 As String = ""
    Public Const 梁高 As String = ""
    Public Const 模板as As String = ""
    Public Const 模板工程量 As String = ""
    Public Const 模板超规工程量 As String = ""
    Public Const 模板面积 As String = ""
    Public Const 混凝土as As String = ""
    Public Const 混凝土外露部分体积 As String = ""
    Public Const 混凝土工程量 As String = ""
    Public Const 硬算 As String = ""
    Public Const 空格空格 As String = ""
    Public Const 类别 As String = ""
    Public Const 肢数 As String = ""
    Public Const 草稿区 As String = ""
    Public Const 超规as As String = ""
    Public Const 超规面积 As String = ""
    Public Const 超规高度 As String = ""
    Public Const 退台坡度 As String = ""
    Public Const 通用体系退台面积 As String = ""
    Public Const 钢丝网隔断工程量 As String = ""
    Public Const 铝合金小三角槽工程量 As String = ""
    Public Const 隔断面积 As String = ""
    Public Const 面积 As String = ""
    Public Const 高 As String = ""
    Public Const 高圆规 As String = ""
    Public Const 高度 As String = ""
    Public Const 高规损耗体积 As String = ""
End Class

Public NotInheritable Class ResourceStrCptModel
    Public Const LeftSide As String = ""
    Public Const PublicBriefCodeA As String = ""
    Public Const PublicBriefCodeC As String = ""
    Public Const PublicBriefCodeDc As String = ""
    Public Const PublicBriefCodeDh As String = ""
    Public Const PublicBriefCodeDlc As String = ""
    Public Const PublicBriefCodeF As String = ""
    Public Const PublicBriefCodeH As String = ""
    Public Const PublicBriefCodeJ As String = ""
    Public Const PublicBriefCodeJCL As String = ""
    Public Const PublicBriefCodeJSJ As String = ""
    Public Const PublicBriefCodeKJ As String = ""
    Public Const PublicBriefCodeKL As String = ""
    Public Const PublicBriefCodeKjbb As String = ""
    Public Const PublicBriefCodeKjbbTK As String = ""
    Public Const PublicBriefCodeKwqb As String = ""
    Public Const PublicBriefCodeKwtf As String = ""
    Public Const PublicBriefCodeL As String = ""
    Public Const PublicBriefCodeLL As String = ""
    Public Const PublicBriefCodeQZ As String = ""
    Public Const PublicBriefCodeTQ As String = ""
    Public Const PublicBriefCodeTQ1 As String = ""
    Public Const PublicBriefCodeTXJC As String = ""
    Public Const PublicBriefCodeWKL As String = ""
    Public Const PublicBriefCodeXJB As String = ""
    Public Const PublicBriefCodeZ As String = ""
    Public Const PublicBriefCodeZ1 As String = ""
    Public Const PublicBriefCodeZR As String = ""
    Public Const SEMICOLON As String = ""
End Class

Public NotInheritable Class ResourceStrCalcRule
    Public Const RuleDCWJJKD As String = ""
    Public Const RuleDCZJKD As String = ""
    Public Const RuleDLJC As String = ""
    Public Const RuleDSDCHCJ As String = ""
    Public Const RuleGirderSHQT As String = ""
    Public Const RuleJCLKD As String = ""
    Public Const RuleJSJKD As String = ""
    Public Const RuleKJZSHQT As String = ""
    Public Const RuleLLSHQT As String = ""
    Public Const RuleMTWJJC As String = ""
    Public Const RuleQZSHQT As String = ""
    Public Const RuleTQSHQT As String = ""
    Public Const RuleTXJCKD As String = ""
    Public Const RuleTYDLJC As String = ""
    Public Const RuleTYTXJC As String = ""
    Public Const RuleTYZMWJJ As String = ""
    Public Const RuleXJBSHQT As String = ""
    Public Const RuleZDWJJSJ As String = ""
    Public Const RuleZJKD As String = ""
    Public Const RuleZMWJJKD As String = ""
End Class

Public NotInheritable Class ResourceStrVariableName
    Public Const CountItemBGTJ As String = ""
    Public Const CountItemBKDDGJTJ As String = ""
    Public Const CountItemDBSZMJ As String = ""
    Public Const CountItemDBSZMJJKZTJ As String = ""
    Public Const CountItemDCMJ As String = ""
    Public Const CountItemDCTJ As String = ""
    Public Const CountItemFSXS As String = ""
    Public Const CountItemLLXJXS As String = ""
    Public Const CountItemMBMJ As String = ""
    Public Const CountItemQSMJ As String = ""
    Public Const CountItemQSQMJ As String = ""
    Public Const CountItemSDJM As String = ""
    Public Const CountItemXCD As String = ""
    Public Const CountItemZFTF As String = ""
    Public Const CountItemZMQSMJ As String = ""
    Public Const CountItemZMQSQMJ As String = ""
    Public Const CountItemZZTF As String = ""
    Public Const CountItemZZTJJKZTJ As String = ""
    Public Const CountKWXS As String = ""
    Public Const PropertyClass As String = ""
    Public Const PropertyDE As String = ""
    Public Const PropertyDYCM As String = ""
    Public Const PropertyLLHD As String = ""
    Public Const PropertySDJM As String = ""
End Class

Public NotInheritable Class GlobeResource
    Public Const JCLHeightText As String = ""
    Public Const JCLText As String = ""
    Public Const JCLThickText As String = ""
    Public Const JCLWidthText As String = ""
    Public Const RevitMinusText As String = ""
    Public Const RevitMultiptyText As String = ""
    Public Const mergerText As String = ""
End Class

Public NotInheritable Class GTO
    Public NotInheritable Class CommonStr
        Public NotInheritable Class GTOStr
            Public Const CALC_SUMMARY As String = ""
            Public Const DC As String = ""
            Public Const DLJC1 As String = ""
            Public Const DLJC2 As String = ""
            Public Const INTER_DC_VOLUME As String = ""
            Public Const INTER_DLJC_VOL As String = ""
            Public Const INTER_GIRDER As String = ""
            Public Const INTER_JSJ_VOLUME As String = ""
            Public Const INTER_KJZ_VOLUME As String = ""
            Public Const INTER_MTJLJ_VOLUME As String = ""
            Public Const INTER_QZ_VOLUME As String = ""
            Public Const INTER_TXJC_VOL As String = ""
            Public Const INTER_XJB As String = ""
            Public Const INTER_XJB_VOLUME As String = ""
            Public Const INTER_YZKJTQ_VOLUME As String = ""
            Public Const INTER_ZD_VOLUME As String = ""
            Public Const INTER_ZJLJ_VOLUME As String = ""
            Public Const INTER_ZM_VOLUME As String = ""
            Public Const JCL As String = ""
            Public Const JCLB_TYPE_GIRDER As String = ""
            Public Const JCLB_TYPE_LINTEL As String = ""
            Public Const JSJ As String = ""
            Public Const KJZ As String = ""
            Public Const LL As String = ""
            Public Const MTJ As String = ""
            Public Const MULTIPLY As String = ""
            Public Const QZ As String = ""
            Public Const SUBTRACT_SOLID As String = ""
            Public Const SUBTRACT_SOLID_JCL As String = ""
            Public Const TXJC_JCBT As String = ""
            Public Const TXJC_JCLX As String = ""
            Public Const YZKJTQ As String = ""
            Public Const ZD As String = ""
            Public Const ZJ As String = ""
            Public Const ZM As String = ""
        End Class
    End Class
End Class
