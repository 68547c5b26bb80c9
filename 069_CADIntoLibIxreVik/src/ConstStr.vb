''' <summary>
''' Static lookup tables for recognising the header columns of structural element tables in CAD
''' drawings, plus one data holder class. Each class covers one element kind: columns, beams, shear
''' walls, pile caps, isolated footings, or door, window and opening schedules. Each
''' RegularColumnValues-style entry is one comma-separated string of alternative header spellings.
''' Each such array has exactly as many entries as the ColumnHeaders-style array it sits beside, so
''' position i in one lines up with position i in the other. ClassTypes and ClassTypeKeys pair
''' display type names with abbreviations in the same index-aligned way.
''' </summary>
Public Class PoleHeadColumn
    ''' <summary>
    ''' Two synonym lists, in this order: name spellings first, then section-size spellings. The
    ''' size list includes circular-diameter forms, so a header such as "bxh或直径" falls into the size
    ''' group.
    ''' </summary>
    Public Shared RegularColumnValues As String() = {
"柱名称,柱编号,柱号,编号,柱",
"截面尺寸,截面尺寸bxh,截面尺寸b*h,截面bxh,bxh,b×h,b*h,(bxh),(b*h),宽x高,宽*高,圆柱直径d,(圆柱直径d)bxh,bxh(bixhi)(圆柱直径d),b×h(圆柱直径d),bxh或直径,bxh(圆柱直径d)"}
    ''' <summary>
    ''' Two labels aligned with the two synonym lists above: index 0 is the name and index 1 is the
    ''' size.
    ''' </summary>
    Public Shared ColumnHeaders As String() = {"名称", "尺寸"}

    ' 类型列表（用于Combox绑定）
    Public Shared ClassTypes As String() = {
        "框架柱",
        "构造柱",
        "墙柱"}

    ' 缩写列表（用于自动识别）
    Public Shared ClassTypeKeys As String() = {
        "KZ",
        "GZ",
        "GBZ"}

End Class

''' <summary>
''' Same layout as PoleHeadColumn, but for beams. ClassTypes and ClassTypeKeys each have four
''' entries paired by index, for example "框架梁" with "KL". The key "L" is also a substring of "KL",
''' "LL" and "DL".
''' </summary>
Public Class GirderHeadColumn
    ''' <summary>
    ''' The size list enumerates every prefix (截面, 截面尺寸, 梁截面, 基础梁截面) combined with each bxh or b*h
    ''' suffix form, because the entries are literal spellings rather than patterns.
    ''' </summary>
    Public Shared RegularColumnValues As String() = {
"梁名称,编号,墙梁号,梁号,名称,连梁编号,基础梁编号,悬挑梁编号",
"截面,截面bxh,截面b*h,截面(bxh),截面(b*h),截面尺寸,截面尺寸bxh,截面尺寸b*h,截面尺寸(bxh),截面尺寸(b*h),梁截面,梁截面bxh,梁截面b*h,梁截面(bxh),梁截面(b*h),梁截面bxh(mm),梁截面尺寸,梁截面尺寸bxh,梁截面尺寸b*h,梁截面尺寸(bxh),梁截面尺寸(b*h),基础梁截面,基础梁截面bxh,基础梁截面b*h,基础梁截面(bxh),基础梁截面(b*h),基础梁截面尺寸,基础梁截面尺寸bxh,基础梁截面尺寸b*h,基础梁截面尺寸(bxh),基础梁截面尺寸(b*h),bxh,b*h,(bxh),(b*h),宽x高,宽*高"}
    Public Shared ColumnHeaders As String() = {"名称", "尺寸"}
    ' 类型列表（用于Combox绑定）
    Public Shared ClassTypes As String() = {
        "框架梁",
        "连梁",
        "独立梁",
        "次梁"}

    ' 缩写列表（用于自动识别）
    Public Shared ClassTypeKeys As String() = {
        "KL",
        "LL",
        "DL",
        "L"}

End Class

''' <summary>
''' Seven synonym lists for shear-wall schedules: name, floor, thickness, horizontal bars, vertical
''' bars, tie bars and layer count. They align one-to-one with the seven ColumnHeaders entries
''' below.
''' </summary>
Public Class WallHeadColumn
    ''' <summary>
    ''' 筛选剪力墙字段到列的字典
    ''' </summary>
    Public Shared RegularColumnValues As String() = {
"名称,编号,墙体名称,墙身编号,墙编号,墙号",
"楼层,层号,标高范围,标高,墙体标高，所在楼层,所在楼层标高,楼面标高,所在楼层号,所在层号,位置",
"墙厚,厚度,墙厚bw,h,墙体厚度(mm),墙厚(mm),墙厚(排数)",
"水平钢筋,水平分布筋(双排),水平分布钢筋(两排),水平分布钢筋,水平分布筋,水平筋",
"竖向钢筋,竖向筋,竖筋,竖向分布筋,竖向分布筋(双排),垂直分布钢筋(两排),垂直分布钢筋,竖直分布筋,垂直分布筋,垂直筋",
"拉结筋,拉筋(梅花形布置),拉筋(梅花型布置),拉筋(水平间距x竖向间距),拉筋(矩形布置),拉筋(矩形),拉筋(双向),拉筋",
"排数,钢筋排数,配筋形式"}

    ''' <summary>
    ''' 剪力墙需要表头名称列
    ''' </summary>
    Public Shared ColumnHeaders As String() = {
"名称",
"层号",
"厚度",
"水平分布筋",
"垂直分布筋",
"拉筋",
"排数"}
End Class

''' <summary>
''' Two independent index-aligned sets for beam reinforcement tables. RegularColumnValues pairs with
''' ColumnHeaders (eight entries each). RegularColumnValues_ pairs with ColumnHeaders_ and
''' ColumnHeaderFieldNames (nine entries each).
''' </summary>
Public Class GJGiderHeadColumn
    ''' <summary>
    ''' 筛选梁字段到列的字典
    ''' </summary>
    Public Shared RegularColumnValues As String() = {
"梁名称,编号,墙梁号,梁号,名称,连梁编号,基础梁编号,悬挑梁编号",
"楼层,楼层号,层号,标高,所在楼层,梁顶标高,所在楼层标高,楼面标高,所在楼层号,所在层号,位置",
"截面,截面bxh,截面b*h,截面(bxh),截面(b*h),截面尺寸,截面尺寸bxh,截面尺寸b*h,截面尺寸(bxh),截面尺寸(b*h),梁截面,梁截面bxh,梁截面b*h,梁截面(bxh),梁截面(b*h),梁截面bxh(mm),梁截面尺寸,梁截面尺寸bxh,梁截面尺寸b*h,梁截面尺寸(bxh),梁截面尺寸(b*h),基础梁截面,基础梁截面bxh,基础梁截面b*h,基础梁截面(bxh),基础梁截面(b*h),基础梁截面尺寸,基础梁截面尺寸bxh,基础梁截面尺寸b*h,基础梁截面尺寸(bxh),基础梁截面尺寸(b*h),bxh,b*h,(bxh),(b*h),宽x高,宽*高",
"上部纵筋,上部纵筋1,面筋,顶筋,上部通长纵筋,上部,上部通筋,上部筋,梁顶纵筋,梁顶钢筋",
"下部纵筋,下部纵筋2,底筋,下部,下部筋,梁底纵筋,梁底钢筋",
"箍筋",
"腰筋,侧向纵筋,梁每侧构造纵筋,构造腰筋,侧面纵筋",
"交叉斜筋"}

    ''' <summary>
    ''' 梁需要表头名称列
    ''' </summary>
    Public Shared ColumnHeaders As String() = {
"名称",
"层号",
"尺寸",
"上部纵筋",
"下部纵筋",
"箍筋",
"拉筋",
"对角斜筋"}


    ''' <summary>
    ''' Unlike RegularColumnValues, this set puts the floor list first and the name list second, and
    ''' it adds a stirrup-type list at index 6. An index from one set therefore cannot be used in
    ''' the other.
    ''' </summary>
    Public Shared RegularColumnValues_ As String() = {
"楼层,楼层号,层号,标高,所在楼层,梁顶标高,所在楼层标高,楼面标高,所在楼层号,所在层号,位置",
"梁名称,编号,墙梁号,梁号,名称,连梁编号,基础梁编号,悬挑梁编号",
"截面,截面bxh,截面b*h,截面(bxh),截面(b*h),截面尺寸,截面尺寸bxh,截面尺寸b*h,截面尺寸(bxh),截面尺寸(b*h),梁截面,梁截面bxh,梁截面b*h,梁截面(bxh),梁截面(b*h),梁截面bxh(mm),梁截面尺寸,梁截面尺寸bxh,梁截面尺寸b*h,梁截面尺寸(bxh),梁截面尺寸(b*h),基础梁截面,基础梁截面bxh,基础梁截面b*h,基础梁截面(bxh),基础梁截面(b*h),基础梁截面尺寸,基础梁截面尺寸bxh,基础梁截面尺寸b*h,基础梁截面尺寸(bxh),基础梁截面尺寸(b*h),bxh,b*h,(bxh),(b*h),宽x高,宽*高",
"上部纵筋,面筋,顶筋,上部通长纵筋,上部,上部通筋,上部筋,梁顶纵筋,梁顶钢筋",
"下部纵筋,底筋,下部通长纵筋,下部,下部通筋,下部筋,梁底纵筋,梁底钢筋",
"箍筋,箍筋配筋",
"箍筋类型,类型,箍筋型式,箍筋形式,箍筋类型号,箍筋类型(mxn),箍筋类型(bxh),箍筋类型号(mxn)",
"腰筋,侧向纵筋,梁每侧构造纵筋,构造腰筋,侧面筋,侧面筋(总配筋值)",
"拉筋"}
    ''' <summary>
    ''' Nine labels matching RegularColumnValues_ by position; for example, index 0 "楼层号/标高"
    ''' corresponds to the floor synonym list.
    ''' </summary>
    Public Shared ColumnHeaders_ As String() = {
"楼层号/标高",
"编号",
"BxH梁截面",
"上部通长筋",
"下部通长筋",
"箍筋",
"箍筋类型",
"侧面筋(总配筋值)",
"拉筋"}

    ''' <summary>
    ''' Nine property-name strings aligned with ColumnHeaders_. For example, index 2 "BxH梁截面" pairs
    ''' with "RSize" and index 6 "箍筋类型" pairs with "TypeSteel". The length must stay nine to keep
    ''' all three arrays aligned.
    ''' </summary>
    Public Shared ColumnHeaderFieldNames As String() = {
"LevelStr",
"Number",
"RSize",
"UpperSteel",
"LowerSteel",
"Hooping",
"TypeSteel",
"LateralSteel",
"StretchingSteel"}

End Class

''' <summary>
''' Column reinforcement counterpart of GJGiderHeadColumn. RegularColumnValues and ColumnHeaders
''' have nine entries each. The underscore set has ten entries in each of its three arrays.
''' </summary>
Public Class GJPoleHeadColumn
    ''' <summary>
    ''' 筛选柱字段到列的字典
    ''' </summary>
    Public Shared RegularColumnValues As String() = {
"柱名称,柱编号,柱号,编号,柱",
"楼层号,楼层编号,层号,标高,楼层,",
"截面尺寸,截面尺寸bxh,截面尺寸b*h,截面bxh,bxh,b×h,b*h,(bxh),(b*h),宽x高,宽*高,圆柱直径d,(圆柱直径d)bxh,bxh(bixhi)(圆柱直径d),b×h(圆柱直径d),bxh或直径,bxh(圆柱直径d)",
"角筋,角筋(圆柱全部纵筋),角筋(全部纵筋)",
"b边纵筋,b边一侧中部筋,b边一侧中部钢筋,b边一侧,中部筋(b侧),b边每侧中部筋,b边中部筋,b边一侧中部筋as1,b每侧中部筋,b边",
"h边纵筋,h边一侧中部筋,h边一侧中部钢筋,中部筋(h侧),h边一侧,h边每侧中部筋,h边中部筋,h边一侧中部筋as2,h每侧中部筋,h边",
"箍筋类型,类型,箍筋型式,箍筋形式,箍筋类型号,箍筋类型(mxn),箍筋类型(bxh),箍筋类型号(mxn)",
"箍筋,箍筋外箍(内箍)@间距",
"节点核心区配筋,核心区配筋,配筋"}
    ''' <summary>
    ''' Nine labels aligned with RegularColumnValues. Index 6 "钢筋类型" matches the stirrup-type
    ''' synonym list.
    ''' </summary>
    Public Shared ColumnHeaders As String() = {
"名称",
"层号",
"尺寸",
"角筋",
"B边中部筋",
"H边中部筋",
"钢筋类型",
"箍筋",
"核心区配筋"}

    ''' <summary>
    ''' Floor comes first and name second here, reversing the other set. A total-longitudinal-bar
    ''' list is inserted at index 3, which shifts every later index by one relative to
    ''' RegularColumnValues.
    ''' </summary>
    Public Shared RegularColumnValues_ As String() = {
"楼层号,楼层编号,层号,标高,楼层,",
"柱名称,柱编号,柱号,编号,柱",
"截面尺寸,截面尺寸bxh,截面尺寸b*h,截面bxh,bxh,b×h,b*h,(bxh),(b*h),宽x高,宽*高,圆柱直径d,(圆柱直径d)bxh,bxh(bixhi)(圆柱直径d),b×h(圆柱直径d),bxh或直径,bxh(圆柱直径d)",
"全部纵筋,全部纵向钢筋",
"角筋,角筋(圆柱全部纵筋),角筋(全部纵筋)",
"b边纵筋,b边一侧中部筋,b边一侧中部钢筋,b边一侧,中部筋(b侧),b边每侧中部筋,b边中部筋,b边一侧中部筋as1,b每侧中部筋,b边",
"h边纵筋,h边一侧中部筋,h边一侧中部钢筋,中部筋(h侧),h边一侧,h边每侧中部筋,h边中部筋,h边一侧中部筋as2,h每侧中部筋,h边",
"箍筋类型,类型,箍筋型式,箍筋形式,箍筋类型号,箍筋类型(mxn),箍筋类型(bxh),箍筋类型号(mxn)",
"箍筋,箍筋外箍(内箍)@间距,箍筋配筋",
"节点核心区配筋,核心区配筋,配筋,加密区,核心区箍筋"}
    ''' <summary>
    ''' Ten labels aligned with RegularColumnValues_. For example, index 3 "全部纵向钢筋" is the total
    ''' longitudinal bars column.
    ''' </summary>
    Public Shared ColumnHeaders_ As String() = {
"标高",
"编号",
"BxH(圆柱直径)",
"全部纵向钢筋",
"角筋",
"B边一侧中部筋",
"H边一侧中部筋",
"箍筋类型",
"箍筋配筋",
"核心区配筋"}

    ''' <summary>
    ''' Ten property names aligned with ColumnHeaders_. For example, index 3 pairs with "ZXSteel"
    ''' and index 8 "箍筋配筋" pairs with "Hooping". The last entry pairs with the core-zone
    ''' reinforcement column.
    ''' </summary>
    Public Shared ColumnHeaderFieldNames As String() = {
"LevelStr",
"Number",
"RSize",
"ZXSteel",
"AngleSteel",
"BCentralTendon",
"HCentralTendon",
"TypeSteel",
"Hooping",
"KernelStrrl"}
End Class
''' <summary>
''' Five synonym lists for pile-cap tables, with five ColumnHeaders. Here ColumnHeaders entries
''' after the first are themselves comma-separated spelling lists rather than single labels.
''' </summary>
Public Class GJDLCTHeadColumn
    ''' <summary>
    ''' 筛选独立承台字段到列的字典
    ''' </summary>
    Public Shared RegularColumnValues As String() = {
"编号,基础编号,承台号,独基编号,独立基础编号,承台编号,柱基编号",
"纵向底筋",
"横向底筋",
"纵向面筋",
"横向面筋"}
    ''' <summary>
    ''' 独立承台需要表头名称列
    ''' </summary>
    Public Shared ColumnHeaders As String() = {"名称",
"纵向底筋,②,横向受力筋as(y),as2,asy,钢筋②",
"横向底筋,承台底筋,①,横向受力筋as(x),as1,asx,钢筋①",
"纵向面筋",
"横向面筋"}
End Class
''' <summary>
''' Three tiers for isolated footings with one, two or three steps. The tiers have 5, 9 and 13
''' synonym lists. Each tier repeats the previous one and appends four lists (size, width, height,
''' thickness) for the next step. ColumnHeaders1/2/3 grow the same way, so tier n of both arrays has
''' 1 + 4n entries.
''' </summary>
Public Class DLCTHeadColumn
    ''' <summary>
    ''' 筛选独基字段到列的字典
    ''' </summary>
    Public Shared RegularColumnValues1 As String() = {
"编号,基础编号,承台号,独基编号,独立基础编号,承台编号,柱基编号",
"截面尺寸,bxl(mmxmm)截面尺寸s,bxl(mmxmm),截面尺寸s,截面尺寸s1,s,s1",
"截面宽,截面宽a,截面宽a1,a,a1,a(mm),a1(mm),基础宽度a(mm),基础宽度a1(mm),l(mm)",
"截面高,截面高b,截面高b1,b,b1,b(mm),b1(mm),基础高度b(mm),基础高度b1(mm)",
"厚度,厚度h,厚度h1,h,h1,h(mm),h1(mm),厚度h(mm),承台高度h(mm),承台高h(mm),厚度h1(mm)"}
    ''' <summary>
    ''' 筛选独基字段到列的字典
    ''' </summary>
    Public Shared RegularColumnValues2 As String() = {
 "编号,基础编号,承台号,独基编号,独立基础编号,承台编号,柱基编号",
"截面尺寸,bxl(mmxmm)截面尺寸s,bxl(mmxmm),截面尺寸s,截面尺寸s1,s,s1",
"截面宽,截面宽a,截面宽a1,a,a1,a(mm),a1(mm),基础宽度a(mm),基础宽度a1(mm),l(mm)",
"截面高,截面高b,截面高b1,b,b1,b(mm),b1(mm),基础高度b(mm),基础高度b1(mm)",
"厚度,厚度h,厚度h1,h,h1,h(mm),h1(mm),厚度h(mm),承台高度h(mm),承台高h(mm),厚度h1(mm)",
"截面尺寸s2,a2xb2,a2*b2,s2",
"截面宽a2,a2,a2(mm),基础宽度a2(mm)",
"截面高b2,b2,b2(mm),基础高度b2(mm)",
"厚度h2,h2,h2(mm),厚度h2(mm)"}
    ''' <summary>
    ''' 筛选独基字段到列的字典
    ''' </summary>
    Public Shared RegularColumnValues3 As String() = {
"编号,基础编号,承台号,独基编号,独立基础编号,承台编号,柱基编号",
"截面尺寸,bxl(mmxmm)截面尺寸s,bxl(mmxmm),截面尺寸s,截面尺寸s1,s,s1",
"截面宽,截面宽a,截面宽a1,a,a1,a(mm),a1(mm),基础宽度a(mm),基础宽度a1(mm),l(mm)",
"截面高,截面高b,截面高b1,b,b1,b(mm),b1(mm),基础高度b(mm),基础高度b1(mm)",
"厚度,厚度h,厚度h1,h,h1,h(mm),h1(mm),厚度h(mm),承台高度h(mm),承台高h(mm),厚度h1(mm)",
"截面尺寸s2,a2xb2,a2*b2,s2",
"截面宽a2,a2,a2(mm),基础宽度a2(mm)",
"截面高b2,b2,b2(mm),基础高度b2(mm)",
"厚度h2,h2,h2(mm),厚度h2(mm)",
"截面尺寸s3,a3xb3,a3*b3,s3",
"截面宽a3,a3,a3(mm),基础宽度a3(mm)",
"截面高b3,b3,b3(mm),基础高度b3(mm)",
"厚度h3,h3,h3(mm),厚度h3(mm)"}
    ''' <summary>
    ''' 独基需要表头名称列
    ''' </summary>
    Public Shared ColumnHeaders1 As String() = {"基础编号",
"截面尺寸S1",
"截面宽A1",
"截面高B1",
"截面厚H1"}
    ''' <summary>
    ''' Two-step headers: the five entries of ColumnHeaders1 plus S2, A2, B2 and H2, matching the
    ''' nine lists in RegularColumnValues2.
    ''' </summary>
    Public Shared ColumnHeaders2 As String() = {"基础编号",
"截面尺寸S1",
"截面宽A1",
"截面高B1",
"截面厚H1",
"截面尺寸S2",
"截面宽A2",
"截面高B2",
"截面厚H2"}
    ''' <summary>
    ''' Three-step headers, thirteen in total, matching RegularColumnValues3.
    ''' </summary>
    Public Shared ColumnHeaders3 As String() = {"基础编号",
"截面尺寸S1",
"截面宽A1",
"截面高B1",
"截面厚H1",
"截面尺寸S2",
"截面宽A2",
"截面高B2",
"截面厚H2",
"截面尺寸S3",
"截面宽A3",
"截面高B3",
"截面厚H3"}
End Class

''' <summary>
''' Five synonym lists for door, window and opening schedules: number, combined size, width, height
''' and sill height. They align with the five ColumnHeaders.
''' </summary>
Public Class MCDHeadColumn
    ''' <summary>
    ''' 筛选门窗洞字段到列的字典
    ''' </summary>
    Public Shared RegularColumnValues As String() = {
"编号,门窗编号,门窗设计编号,型号,门编号,设计编号,图纸编号,图纸门窗编号,门窗名称，名称",
"截面,截面尺寸,洞口尺寸,截面尺寸bxh,洞口尺寸bxh,截面尺寸b*h,洞口尺寸b*h,bxh,b*h,截面(mm),截面尺寸(mm),洞口尺寸(mm),截面尺寸bxh(mm),洞口尺寸bxh(mm),截面尺寸b*h(mm),洞口尺寸b*h(mm),bxh(mm),b*h(mm),规格,规格(洞口尺寸),宽x高（mm）,(宽*高),宽*高,宽x高,外窗尺寸(mmxmm),洞口尺寸宽x高,门窗洞口尺寸宽x高(mm),洞口尺寸(mm)(宽*高),门窗洞口尺寸(mm),洞口尺寸(bxh),(宽x高),洞口尺寸(mm)(宽x高),宽(mm)x高(mm),洞口尺寸(宽x高)",
"截面宽,截面宽b,洞口宽,洞口宽b,宽,宽度,宽b,b,截面宽(mm),截面宽b(mm),洞口宽(mm),洞口宽b(mm),宽(mm),宽b(mm),b(mm),宽度(mm)",
"截面高,截面高h,洞口高,洞口高h,高,高度,长,高h,h,截面高(mm),截面高h(mm),洞口高(mm),洞口高h(mm),高(mm),高h(mm),h(mm),高度(mm)",
"窗台高度,立樘(mm)"}
    ''' <summary>
    ''' 门窗洞需要表头名称列
    ''' </summary>
    Public Shared ColumnHeaders As String() = {"名称",
"尺寸",
"宽",
"高",
"门窗洞底高"}
    ''' <summary>
    ''' Three display types, paired by index with ClassTypeKeys: 门 with "M", 窗 with "C", 洞 with "D".
    ''' </summary>
    Public Shared ClassTypes As String() = {
"门",
"窗",
"洞"}
    Public Shared ClassTypeKeys As String() = {
"M",
"C",
"D"}
End Class
''' <summary>
''' 包含模型实例化的所有属性
''' </summary>
Public Class ModelInstanceClass
    ''' <summary>
    ''' Single identifier; IdList below holds several identifiers for the same instance.
    ''' </summary>
    Private _id As Integer
    ''' <summary>
    ''' Created at construction, so IdList returns an empty list rather than Nothing until the
    ''' setter replaces it.
    ''' </summary>
    Private _idList As New List(Of Integer)
    Private _name As String
    Private _width As Double
    Private _height As Double
    Private _insGraphy As CadLib.GraphicsBlock
    Private _centerLine As CadLib.GraphicsBlock
    Private _cloudEle As Autodesk.Revit.DB.Element
    ''' <summary>
    ''' Kept as a String, unlike the Double Width and Height, so the thickness text is not converted
    ''' to a number here.
    ''' </summary>
    Private _Thick As String
    Public Property Id() As Integer
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property
    ''' <summary>
    ''' The setter stores the caller's list reference itself, so later changes through either
    ''' reference are seen by both.
    ''' </summary>
    Public Property IdList() As List(Of Integer)
        Get
            Return _idList
        End Get
        Set(ByVal value As List(Of Integer))
            _idList = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property
    Public Property Width() As Double
        Get
            Return _width
        End Get
        Set(ByVal value As Double)
            _width = value
        End Set
    End Property
    Public Property Height() As Double
        Get
            Return _height
        End Get
        Set(ByVal value As Double)
            _height = value
        End Set
    End Property
    ''' <summary>
    ''' Holds a Revit API element associated with this instance; it is Nothing until assigned.
    ''' </summary>
    Public Property CloudEle() As Autodesk.Revit.DB.Element
        Get
            Return _cloudEle
        End Get
        Set(ByVal value As Autodesk.Revit.DB.Element)
            _cloudEle = value
        End Set
    End Property
    Public Property InsGraphy() As CadLib.GraphicsBlock
        Get
            Return _insGraphy
        End Get
        Set(ByVal value As CadLib.GraphicsBlock)
            _insGraphy = value
        End Set
    End Property
    '门窗中心线
    Public Property CenterLine() As CadLib.GraphicsBlock
        Get
            Return _centerLine
        End Get
        Set(ByVal value As CadLib.GraphicsBlock)
            _centerLine = value
        End Set
    End Property

    '房间排水层厚度
    Public Property Thick() As String
        Get
            Return _Thick
        End Get
        Set(ByVal value As String)
            _Thick = value
        End Set
    End Property
End Class
