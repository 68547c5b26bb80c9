' A column section's bars as the section drawings (055) read them, written from their callers: the corner, side and
' middle bars (CJinfo, keyed by their order on the section) and the hoops (HoopRebarInfo, grouped). They are the
' rows that 027's LoadFmRebarData saves into gj_ins_gjzs_cjinfo (info, isjj) and gj_ins_gjzs_gjinfo (info, ishxg),
' placed on the section. What lays them out (019's LimbGraphClass.GetPoleLimbGraphy) stands on the engine's limb rules
' and is not written here.
Imports CadLib

''' <summary>One longitudinal bar of a section.</summary>
Public Class CJinfo
    ''' <summary>The bar's stored row: where it sits on the section's lines (as the rebar tool's point bars), its kind
    ''' (isjj: 1 a corner bar, 2 a bar on the b side, 3 on the h side, any other value a middle bar) and its notation
    ''' (info, e.g. "1C25").</summary>
    Public cjCaption As New CxTool.CjCaption
    ''' <summary>Where the bar sits on the section (mm).</summary>
    Public oPt As New PointDouble
End Class

''' <summary>One hoop or tie of a section.</summary>
Public Class HoopRebarInfo
    ''' <summary>The hoop's notation, e.g. "C8@100/200".</summary>
    Public info As String = ""
    ''' <summary>0 a hoop of the section; any other value one of the core zone (核心区).</summary>
    Public ishxg As Integer = 0
    ''' <summary>The orders of the bars it goes round, comma-separated ("1,2,"); two entries make a tie.</summary>
    Public cjxh As String = ""
    ''' <summary>The hoop's outline on the section.</summary>
    Public obj As GraphicsBlock
End Class
