''' <summary>
''' CompentList holds one list of component category names for each drawing kind, such as beam,
''' stair, elevation and foundation drawings. ComViewName and newComViewName hold two sets of
''' view-name constants with the same member names. The same drawing kind can therefore be read from
''' either set. Each list is a public, mutable instance field, so every CompentList object gets its
''' own copies.
''' </summary>
Public Class CompentList

    ''' <summary>
    ''' Concrete columns, walls and beams, plus cast-in-place slab.
    ''' </summary>
    Public banlist As New List(Of String) From {
        "框架柱", "墙柱", "砼墙", "框架梁", "次梁", "连梁", "现浇板"
        }

    Public architecture As New List(Of String) From {
        "框架柱", "构造柱", "墙柱", "砌体柱", "楼梯", "砌体墙", "砼墙", "间壁墙", "栏板", "栏杆", "幕墙", "门", "窗", "洞", "飘窗", "空调板", "雨蓬", "坡道", "台阶", "散水", "腰线", "挑檐天沟"
        }
    Public elevation As New List(Of String) From {
        "框架柱", "墙柱", "梁测装饰", "次梁", "独立梁", "连梁", "楼梯", "砌体墙", "砼墙", "间壁墙", "栏板", "栏杆", "幕墙", "门", "窗", "飘窗", "过梁", "外墙面", "窗台", "空调板", "雨蓬", "坡道", "台阶", "散水", "腰线", "挑檐天沟"
        }

    Public beam As New List(Of String) From {
        "框架柱", "墙柱", "砼墙", "框架梁", "次梁", "连梁"
        }

    Public stairs As New List(Of String) From {
        "框架柱", "构造柱", "墙柱", "框架梁", "次梁", "连梁", "独立梁", "楼梯梁", "楼梯", "砼墙", "砌体墙", "栏板", "栏杆", "幕墙", "门", "窗", "洞", "飘窗", "空调板", "雨蓬", "台阶", "挑檐天沟"
        }

    ''' <summary>
    ''' ltpm holds only entries that also appear in pm. It drops, for example, masonry columns,
    ''' skirting and dado.
    ''' </summary>
    Public pm As New List(Of String) From {
        "框架柱", "构造柱", "墙柱", "砌体柱", "框架梁", "次梁", "连梁", "独立梁", "楼梯梁", "现浇板", "楼梯", "砌体墙", "砼墙", "栏板", "栏杆", "幕墙", "门", "窗", "洞", "踢脚线", "墙裙"
        }

    Public ltpm As New List(Of String) From {
        "框架柱", "框架梁", "次梁", "独立梁", "连梁", "楼梯梁", "现浇板", "楼梯", "砼墙", "砌体墙", "栏板", "栏杆", "门", "窗", "洞"
     }

    ''' <summary>
    ''' Every entry here also appears in beam, which adds frame beams and secondary beams.
    ''' </summary>
    Public colandwall As New List(Of String) From {
        "框架柱", "墙柱", "连梁", "砼墙"
        }

    ''' <summary>
    ''' This is the longest list, with 30 names, and it contains every entry of architecture. It
    ''' lacks two elevation entries: beam-side decoration and exterior wall face.
    ''' </summary>
    Public TreedView As New List(Of String) From {
        "框架柱", "构造柱", "墙柱", "砌体柱", "框架梁", "次梁", "连梁", "独立梁", "楼梯梁", "现浇板", "楼梯", "砌体墙", "砼墙", "栏板", "栏杆", "幕墙", "间壁墙", "门", "窗", "洞", "飘窗", "过梁", "窗台", "空调板", "雨蓬", "坡道", "台阶", "散水", "腰线", "挑檐天沟"
        }

    Public foundation As New List(Of String) From {
        "框架柱", "墙柱", "砼墙", "柱墩", "独立基础(桩承台)", "预制桩", "冲(钻)孔灌注桩", "沉管灌注桩", "人工挖孔灌注桩"
        }

    Public foundationBeam As New List(Of String) From {
        "框架柱", "墙柱", "柱墩", "独立基础(桩承台)", "条形基础(桩承台)", "筏板基础", "基础梁"
        }

    ''' <summary>
    ''' Contains every entry of foundation and foundationBeam. It adds slab post-cast strips, sumps
    ''' and trenches.
    ''' </summary>
    Public bottBan As New List(Of String) From {
        "框架柱", "墙柱", "砼墙", "柱墩", "独立基础(桩承台)", "条形基础(桩承台)", "筏板基础", "基础梁", "预制桩", "冲(钻)孔灌注桩", "沉管灌注桩","人工挖孔灌注桩", "底板后浇带", "集水井", "地沟"
        }
End Class

Public Class ComViewName
    Public Const Lpm As String = "结构梁平面"
    Public Const Bpm As String = "结构板平面"
    Public Const Qzpm As String = "墙柱平面"
    Public Const Jzpm As String = "建筑平面"
    Public Const Ltpm As String = "楼梯平面"
    Public Const Jc As String = "基础平面"
    Public Const JcL As String = "地基梁平面"
    Public Const Dban As String = "基础底板平面"

    Public Const Lm As String = "立面"
    Public Const Poum As String = "剖面图"
    Public Const LtPoum As String = "楼梯剖图"
    Public Const View3dm As String = "三维图"
End Class

''' <summary>
''' Only LtPoum and View3dm have the same values as in ComViewName. Every other constant differs.
''' </summary>
Public Class newComViewName
    Public Const Lpm As String = "梁图"
    Public Const Bpm As String = "板图"
    Public Const Qzpm As String = "柱墙图"
    Public Const Jzpm As String = "建筑平面图"
    Public Const Ltpm As String = "楼梯平面图"
    Public Const Jc As String = "独立基础图"
    Public Const JcL As String = "基础梁图"
    Public Const Dban As String = "底板图"

    Public Const Lm As String = "立面图"
    Public Const Poum As String = "建筑剖面"
    Public Const LtPoum As String = "楼梯剖图"
    Public Const View3dm As String = "三维图"
End Class
