' Holds the text behind one component's rows in a property grid and turns each edit into a request
' for Revit to change the model. Each row is a property whose attributes set its label, category,
' converter, starting visibility and editability. SetPropertyVisibility and SetPropertyReadOnly
' flip the Browsable and ReadOnly flags at runtime by writing the private field inside the
' attribute object that TypeDescriptor reports for the named property. Setters store the typed
' text, hand a parameter name and value to the handler reached through PropertyClass, and raise
' its external event, so the model changes later on Revit's side. GetKeyAndProperValue works in
' the other direction, reading a value straight from an element by its grid label.
Imports Autodesk.Revit.DB
Imports System.ComponentModel
Imports RevitLibIxreVik
''' <summary>
''' Grid-facing property set shared by component types. Row names and categories come from the
''' attributes, and most rows start hidden until SetPropertyVisibility turns them on. Editable
''' setters push each change to PropertyClass's external event instead of changing the model
''' directly.
''' </summary>
Public Class PDataBase

    ''' <summary>
    ''' Both stay Nothing until a derived class or caller assigns them. Only the "随工程设置" branches of
    ''' TQDGrade and KSLevel read them here.
    ''' </summary>
    Protected doc As Document = Nothing
    Protected m_OneElem As Element = Nothing
    ''' <summary>
    ''' Created at declaration so derived classes can add names to it at once without first checking
    ''' for Nothing.
    ''' </summary>
    Public m_DftPNames As New List(Of String) ' 需要实例化为空链表，因为相关续承类要使用它
    ''' <summary>
    ''' Entries are property names, not display names, so a new property that should be ordered must
    ''' be added here under its exact name. MCDReduce, QTZCZ and the IsOut flags are not in the
    ''' list.
    ''' </summary>
    Protected m_AllPNames As String() = { 'For Sort 必须早于属性定义
                                       "ClassName", "FamilyName", "FamilyType", "Height", "TopHeight", "BotHeight", "MBZCBotHeight", "TopLevel", "BotLevel", "TQDGrade", "PMPosition", "LCPosition", "BeiZhu",
                                        "ZH", "QDDGD", "ZDDGD", "QDDBG", "ZDDBG", "DDGD", "ZQGD", "ZTJGD", "FloorHD", "PDDingBGD", "PDDiBGD", "GBCZ", "DBGZLength", "JQHeight", "ZFDescrib", "SSRoom", "YFQTMaterial", "MHeight", "TPDDHeight", "DCHD", "HTTHeight", "ZCDBotHeight", "ZSXS", "MJZJ",
                                        "SCWidth", "JCGZMK", "TFFPXS", "FPQD", "WTTopLevel", "WTBotLevel", "HTTopLevel", "MQmaterial", "BWCMaterial", "BWJC", "FSCMaterial", "SSLC", "SSGJ", "TFLB", "BYXWall", "JYType",
                                        "JMType", "KH", "WallHD", "LDMBotHeight", "YFElem", "KSLevel", "Maker", "ModelNumber", "ParaRequir", "ExpData", "UsingZones", "GSLC", "XXBH", "ElemName",
                                        "UserLocation", "XGZG", "Norms", "ZFMX", "HoleSize", "CLCZ", "LocalNumber", "LocalName", "SizeNorms", "Notes", "GYCZ", "NormsPara", "ZLHSXS","ExtendH","ExtendB",
                                        "ZZXS","GdExtendB","Ccdgd","Jggd","BDDFS","BDLColumn"
                                        }
    ''' <summary>
    ''' ClassName, FamilyName and FamilyType only store the field and never raise the event, so
    ''' filling them from code queues no model update.
    ''' </summary>
    Protected _ClassName As String = ""
    ''' <summary>
    ''' ReadOnly(True) with Browsable(True) makes this a locked row that shows from the start,
    ''' unlike most rows below. FamilyName and FamilyType use the same pair.
    ''' </summary>
    <DisplayName("构件类型"), Category("属性"), [ReadOnly](True), Browsable(True)>
    Public Property ClassName As String
        Get
            Return _ClassName
        End Get
        Set(value As String)
            ' The row is read-only, so the grid never reaches this setter and values arrive only
            ' from code.
            _ClassName = value
        End Set
    End Property
    Protected _FamilyName As String = ""
    ''' <summary>
    ''' The label "构件名称" is also ElemName's label. It is the key under which GetKeyAndProperValue
    ''' returns the type element's Name.
    ''' </summary>
    <DisplayName("构件名称"), Category("属性"), [ReadOnly](True), Browsable(True)>
    Public Property FamilyName As String
        Get
            Return _FamilyName
        End Get
        Set(value As String)
            _FamilyName = value
        End Set
    End Property
    Protected _FamilyType As String = ""
    ''' <summary>
    ''' Its label "族类型" is the key under which GetKeyAndProperValue reads this value back from the
    ''' element's type.
    ''' </summary>
    <DisplayName("族类型"), Category("属性"), [ReadOnly](True), Browsable(True)>
    Public Property FamilyType As String
        Get
            Return _FamilyType
        End Get
        Set(value As String)
            _FamilyType = value
        End Set
    End Property
    Protected _ExtendB As String = ""
    ''' <summary>
    ''' Browsable(False) hides the row at first, and SetPropertyVisibility can switch it on at
    ''' runtime. ReadOnly(False) lets the grid call this setter.
    ''' </summary>
    <DisplayName("窗帘辅料延伸宽度"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property ExtendB As String
        Get
            Return _ExtendB
        End Get
        Set(value As String)
            ' Setter pattern used by every editable property below: store the text first so the
            ' grid reads it back, then fill the handler's name and value, then Raise. m_Handler
            ' and m_ExEvent are reached through the PropertyClass type, so there is one name/value
            ' pair for all objects. Raise only queues the request and Revit runs the handler
            ' later. A second edit before that run overwrites both members, and only the last pair
            ' is seen. Any assignment through the property, including code that fills the object,
            ' queues an update. To load values without touching the model, write the backing field
            ' instead.
            _ExtendB = value
            ' The name sent is the row's DisplayName. In rows whose label ends in a unit the unit
            ' is dropped, e.g. "高度mm" sends "高度".
            PropertyClass.m_Handler.m_ParamName = "窗帘辅料延伸宽度"
            ' The handler gets the text exactly as typed. Only the metre-based level rows convert
            ' the value before sending it.
            PropertyClass.m_Handler.m_valueAfter = value
            ' The request status that Raise returns is not read, so the setter ends the same way
            ' whether Revit accepts the request or one is already pending.
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _GdExtendB As String = ""
    <DisplayName("轨道延伸宽度"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property GdExtendB As String
        Get
            Return _GdExtendB
        End Get
        Set(value As String)
            _GdExtendB = value
            ' Only this text and the value are handed over, so the name is the sole link between
            ' this row and the parameter it changes.
            PropertyClass.m_Handler.m_ParamName = "轨道延伸宽度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _Jggd As String = ""
    <DisplayName("加灌高度"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property Jggd As String
        Get
            Return _Jggd
        End Get
        Set(value As String)
            _Jggd = value
            ' Jggd sends "加灌高度" as plain text. No unit conversion happens here, unlike the metre
            ' level rows.
            PropertyClass.m_Handler.m_ParamName = "加灌高度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _ExtendH As String = ""
    <DisplayName("延伸高度"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property ExtendH As String
        Get
            Return _ExtendH
        End Get
        Set(value As String)
            _ExtendH = value
            ' ExtendH sends "延伸高度" and ExtendB sends a different name, so the two rows target
            ' different parameters.
            PropertyClass.m_Handler.m_ParamName = "延伸高度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _ZLHSXS As String = ""
    <DisplayName("每延米重量系数"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property ZLHSXS As String
        Get
            Return _ZLHSXS
        End Get
        Set(value As String)
            _ZLHSXS = value
            ' Sends "每延米重量系数". GetKeyAndProperValue reads the same label from the element's type
            ' rather than from the instance.
            PropertyClass.m_Handler.m_ParamName = "每延米重量系数"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _NormsPara As String = ""
    <DisplayName("规格参数"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property NormsPara As String
        Get
            Return _NormsPara
        End Get
        Set(value As String)
            _NormsPara = value
            ' NormsPara, Norms and SizeNorms send three distinct names ("规格参数", "规格", "尺寸规格"), so
            ' each drives its own parameter.
            PropertyClass.m_Handler.m_ParamName = "规格参数"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _GYCZ As String = ""
    <DisplayName("工艺材质"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property GYCZ As String
        Get
            Return _GYCZ
        End Get
        Set(value As String)
            _GYCZ = value
            ' Sends "工艺材质", which is separate from the "材质" name shared by CLCZ and QTZCZ.
            PropertyClass.m_Handler.m_ParamName = "工艺材质"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _Notes As String = ""
    <DisplayName("注释"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property Notes As String
        Get
            Return _Notes
        End Get
        Set(value As String)
            _Notes = value
            ' Notes sends "注释" while BeiZhu sends "备注", so they are two different parameters.
            PropertyClass.m_Handler.m_ParamName = "注释"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _SizeNorms As String = ""
    <DisplayName("尺寸规格"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property SizeNorms As String
        Get
            Return _SizeNorms
        End Get
        Set(value As String)
            _SizeNorms = value
            PropertyClass.m_Handler.m_ParamName = "尺寸规格"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _LocalName As String = ""
    <DisplayName("品名"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property LocalName As String
        Get
            Return _LocalName
        End Get
        Set(value As String)
            _LocalName = value
            ' LocalName and LocalNumber send "品名" and "编号" as entered, with no trimming or checks.
            PropertyClass.m_Handler.m_ParamName = "品名"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _LocalNumber As String = ""
    <DisplayName("编号"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property LocalNumber As String
        Get
            Return _LocalNumber
        End Get
        Set(value As String)
            _LocalNumber = value
            PropertyClass.m_Handler.m_ParamName = "编号"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _CLCZ As String = ""
    <DisplayName("窗帘材质"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property CLCZ As String
        Get
            Return _CLCZ
        End Get
        Set(value As String)
            _CLCZ = value
            ' CLCZ sends "材质", the same parameter name as QTZCZ, even though its grid label
            ' differs. Both rows drive one parameter but keep separate fields.
            PropertyClass.m_Handler.m_ParamName = "材质"
            ' CLCZ and QTZCZ write different fields. After one is edited, the other row still
            ' shows its old text even though both target the same parameter.
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _ZZXS As String = ""
    <DisplayName("褶皱系数"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property ZZXS As String
        Get
            Return _ZZXS
        End Get
        Set(value As String)
            _ZZXS = value
            ' Sends "褶皱系数" as text. Any numeric reading of it is left to whatever receives the
            ' request.
            PropertyClass.m_Handler.m_ParamName = "褶皱系数"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _HoleSize As String = ""
    <DisplayName("窗洞尺寸"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property HoleSize As String
        Get
            Return _HoleSize
        End Get
        Set(value As String)
            _HoleSize = value
            ' Sends "窗洞尺寸", with the size as one free-form string.
            PropertyClass.m_Handler.m_ParamName = "窗洞尺寸"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _ZFMX As String = ""
    <DisplayName("做法明细"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property ZFMX As String
        Get
            Return _ZFMX
        End Get
        Set(value As String)
            _ZFMX = value
            ' ZFMX sends "做法明细", which is distinct from ZFDescrib's "做法描述".
            PropertyClass.m_Handler.m_ParamName = "做法明细"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _Norms As String = ""
    <DisplayName("规格"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property Norms As String
        Get
            Return _Norms
        End Get
        Set(value As String)
            _Norms = value
            PropertyClass.m_Handler.m_ParamName = "规格"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _XGZG As String = ""
    <DisplayName("效果质感"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property XGZG As String
        Get
            Return _XGZG
        End Get
        Set(value As String)
            _XGZG = value
            PropertyClass.m_Handler.m_ParamName = "效果质感"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _UserLocation As String = ""
    <DisplayName("使用位置"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property UserLocation As String
        Get
            Return _UserLocation
        End Get
        Set(value As String)
            _UserLocation = value
            ' UserLocation sends "使用位置", not the "使用区域" that UsingZones sends below.
            PropertyClass.m_Handler.m_ParamName = "使用位置"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _XXBH As String = ""
    <DisplayName("选型编号"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property XXBH As String
        Get
            Return _XXBH
        End Get
        Set(value As String)
            _XXBH = value
            PropertyClass.m_Handler.m_ParamName = "选型编号"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _UsingZones As String = ""
    <DisplayName("使用区域"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property UsingZones As String
        Get
            Return _UsingZones
        End Get
        Set(value As String)
            _UsingZones = value
            PropertyClass.m_Handler.m_ParamName = "使用区域"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _ExpData As String = ""
    <DisplayName("质保期"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property ExpData As String
        Get
            Return _ExpData
        End Get
        Set(value As String)
            _ExpData = value
            ' ExpData's row label and parameter name are both "质保期", and the value stays text.
            PropertyClass.m_Handler.m_ParamName = "质保期"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _ParaRequir As String = ""
    <DisplayName("参数要求"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property ParaRequir As String
        Get
            Return _ParaRequir
        End Get
        Set(value As String)
            _ParaRequir = value
            PropertyClass.m_Handler.m_ParamName = "参数要求"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _ModelNumber As String = ""
    <DisplayName("型号"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property ModelNumber As String
        Get
            Return _ModelNumber
        End Get
        Set(value As String)
            _ModelNumber = value
            PropertyClass.m_Handler.m_ParamName = "型号"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _Maker As String = ""
    <DisplayName("品牌"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property Maker As String
        Get
            Return _Maker
        End Get
        Set(value As String)
            _Maker = value
            ' Maker sends "品牌" and ModelNumber sends "型号", each exactly as typed.
            PropertyClass.m_Handler.m_ParamName = "品牌"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _ElemName As String = ""
    ''' <summary>
    ''' ElemName shows the same label "构件名称" as FamilyName. Like the first three properties, it
    ''' never raises the event.
    ''' </summary>
    <DisplayName("构件名称"), Category("属性"), [ReadOnly](True), Browsable(False)>
    Public Property ElemName As String
        Get
            Return _ElemName
        End Get
        Set(value As String)
            ' ElemName is hidden and read-only, so only code reaches this plain store. It does not
            ' change FamilyName, even though both rows share a label.
            _ElemName = value
        End Set
    End Property
    Protected _GSLC As String = ""
    ''' <summary>
    ''' ReadOnly(True) only stops editing in the grid. Assigning GSLC from code still runs this
    ''' setter and queues a model update. The same holds for every read-only row below that raises
    ''' the event.
    ''' </summary>
    <DisplayName("楼层归属"), Category("属性"), [ReadOnly](True), Browsable(False)>
    Public Property GSLC As String
        Get
            Return _GSLC
        End Get
        Set(value As String)
            _GSLC = value
            ' GSLC sends "楼层归属". SSLC below sends the different name "所属楼层".
            PropertyClass.m_Handler.m_ParamName = "楼层归属"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property

    Protected _JMType As String = ""
    ''' <summary>
    ''' JMType is visible by default yet read-only. Its setter still raises the event when called
    ''' from code.
    ''' </summary>
    <DisplayName("截面类型"), Category("属性"), [ReadOnly](True), Browsable(True)>
    Public Property JMType As String
        Get
            Return _JMType
        End Get
        Set(value As String)
            _JMType = value
            ' The row starts visible and locked, so a value reaches this setter only from code.
            ' Each such assignment queues an update for "截面类型".
            PropertyClass.m_Handler.m_ParamName = "截面类型"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _TFLB As String = ""
    <DisplayName("土方类别"), Category("属性"), [ReadOnly](True), Browsable(False)>
    Public Property TFLB As String
        Get
            Return _TFLB
        End Get
        Set(value As String)
            _TFLB = value
            ' TFLB is read-only and hidden. Code that fills it still queues "土方类别".
            PropertyClass.m_Handler.m_ParamName = "土方类别"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' Height and the other numeric text fields start at "0" rather than "", so the grid shows a
    ''' number before any element data is loaded.
    ''' </summary>
    Protected _Height As String = "0"
    ''' <summary>
    ''' The label "高度mm" is also the GetKeyAndProperValue key, which derives height as top minus
    ''' bottom instead of reading a stored height.
    ''' </summary>
    <DisplayName("高度mm"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property Height As String
        Get
            Return _Height
        End Get
        Set(value As String)
            _Height = value
            ' The unit suffix is dropped here: the row says "高度mm" but the handler gets "高度".
            PropertyClass.m_Handler.m_ParamName = "高度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _TopHeight As String = "0"
    ''' <summary>
    ''' This field is shared with QDDGD and PDDingBGD, so the text in this row can change when
    ''' either of them is edited.
    ''' </summary>
    <DisplayName("顶高度mm"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property TopHeight As String
        Get
            Return _TopHeight
        End Get
        Set(value As String)
            _TopHeight = value
            ' Sends "顶高度" even when the stored text came from QDDGD or PDDingBGD, which send their
            ' own names.
            PropertyClass.m_Handler.m_ParamName = "顶高度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _LDMBotHeight As String = "0"
    ''' <summary>
    ''' ValueConverter_LDMDGD handles this row's text conversion in the grid. The value still
    ''' arrives here as a String.
    ''' </summary>
    <DisplayName("楼地面底高度mm"), Category("属性"), TypeConverter(GetType(ValueConverter_LDMDGD)), [ReadOnly](False), Browsable(False)>
    Public Property LDMBotHeight As String
        Get
            Return _LDMBotHeight
        End Get
        Set(value As String)
            ' LDMBotHeight keeps its own field, so edits to BotHeight, ZDDGD and PDDiBGD do not
            ' change what this row shows.
            _LDMBotHeight = value
            ' LDMBotHeight sends "底高度" like BotHeight but has its own field. The two rows can show
            ' different values while writing the same parameter.
            PropertyClass.m_Handler.m_ParamName = "底高度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _BotHeight As String = "0"
    ''' <summary>
    ''' The label "底高度mm" is the GetKeyAndProperValue key that reads GetBotHeight. LDMBotHeight's
    ''' label is different and falls to that function's generic lookup.
    ''' </summary>
    <DisplayName("底高度mm"), Category("属性"), TypeConverter(GetType(ValueConverter_DGD)), [ReadOnly](False), Browsable(False)>
    Public Property BotHeight As String
        Get
            Return _BotHeight
        End Get
        Set(value As String)
            _BotHeight = value
            PropertyClass.m_Handler.m_ParamName = "底高度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _QTZCZ As String = ""
    <DisplayName("材质"), Category("属性"), TypeConverter(GetType(ValueConverter_QTZCZ)), [ReadOnly](False), Browsable(False)>
    Public Property QTZCZ As String
        Get
            Return _QTZCZ
        End Get
        Set(value As String)
            _QTZCZ = value
            PropertyClass.m_Handler.m_ParamName = "材质"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _YFElem As String = ""
    ''' <summary>
    ''' YFElem holds the attached component as text, and the handler receives that string, not an
    ''' Element or an id.
    ''' </summary>
    <DisplayName("依附构件"), Category("属性"), TypeConverter(GetType(ValueConverter_YFElem)), [ReadOnly](False), Browsable(False)>
    Public Property YFElem As String
        Get
            Return _YFElem
        End Get
        Set(value As String)
            _YFElem = value
            PropertyClass.m_Handler.m_ParamName = "依附构件"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' Ccdgd starts as "" although it is a height, so it shows empty until loaded, unlike Height
    ''' and TopHeight, which show "0".
    ''' </summary>
    Protected _Ccdgd As String = ""
    <DisplayName("成槽顶高度"), Category("属性"), TypeConverter(GetType(ValueConverter_CCDGD)), [ReadOnly](False), Browsable(False)>
    Public Property Ccdgd As String
        Get
            Return _Ccdgd
        End Get
        Set(value As String)
            _Ccdgd = value
            ' The label has no unit here, and the name sent equals the label.
            PropertyClass.m_Handler.m_ParamName = "成槽顶高度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' MBZCBotHeight also starts as "" rather than "0".
    ''' </summary>
    Protected _MBZCBotHeight As String = ""
    <DisplayName("模板支撑底高度mm"), Category("属性"), TypeConverter(GetType(ValueConverter_MBZCDGD)), [ReadOnly](False), Browsable(False)>
    Public Property MBZCBotHeight As String
        Get
            Return _MBZCBotHeight
        End Get
        Set(value As String)
            _MBZCBotHeight = value
            ' Sends "模板支撑底高度", without the "mm" of the label.
            PropertyClass.m_Handler.m_ParamName = "模板支撑底高度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' Holds metres as typed, e.g. "3.6". The starting "0" means zero metres.
    ''' </summary>
    Protected _TopLevel As String = "0"
    ''' <summary>
    ''' The label "顶标高m" is also the GetKeyAndProperValue key, which returns metres by dividing the
    ''' model value by 1000.
    ''' </summary>
    <DisplayName("顶标高m"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property TopLevel As String
        Get
            Return _TopLevel
        End Get
        Set(value As String)
            _TopLevel = value
            PropertyClass.m_Handler.m_ParamName = "顶标高"
            ' The grid shows metres but the handler gets millimetres. "3.6" gives 3600. Val reads
            ' only the leading numeric part and uses a period as decimal point, so "3.6m" also
            ' gives 3600, and "" or "abc" gives 0. The field keeps the raw text.
            PropertyClass.m_Handler.m_valueAfter = Val(value) * 1000
            ' For "3.6" the handler is sent 3600 while the field still shows "3.6". Reading the
            ' model back through GetKeyAndProperValue divides by 1000 again.
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _BotLevel As String = "0"
    <DisplayName("底标高m"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property BotLevel As String
        Get
            Return _BotLevel
        End Get
        Set(value As String)
            _BotLevel = value
            ' Sends "底标高". The converted number, not the typed text, goes to the handler.
            PropertyClass.m_Handler.m_ParamName = "底标高"
            ' Same metre-to-millimetre step as TopLevel: "-1.2" gives -1200.
            PropertyClass.m_Handler.m_valueAfter = Val(value) * 1000
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _ZH As String = ""
    ''' <summary>
    ''' ZH is read-only. Its label "砖厚mm" is the key that GetKeyAndProperValue answers with
    ''' GetWallWidth.
    ''' </summary>
    <DisplayName("砖厚mm"), Category("属性"), [ReadOnly](True), Browsable(False)>
    Public Property ZH As String
        Get
            Return _ZH
        End Get
        Set(value As String)
            _ZH = value
            ' Assignments from code send "砖厚" with the text unchanged.
            PropertyClass.m_Handler.m_ParamName = "砖厚"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' QDDGD has no field of its own. It reads and writes _TopHeight, the same field as TopHeight
    ''' and PDDingBGD, so setting any one of the three changes what the other two return. Each still
    ''' sends its own parameter name to the handler.
    ''' </summary>
    <DisplayName("起点顶高度mm"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property QDDGD As String
        Get
            Return _TopHeight
        End Get
        Set(value As String)
            _TopHeight = value
            ' Sends "起点顶高度", not "顶高度", even though TopHeight shares the field.
            PropertyClass.m_Handler.m_ParamName = "起点顶高度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' ZDDGD reads and writes _BotHeight, the field shared with BotHeight and PDDiBGD. An end-point
    ''' top height entered here is what BotHeight returns afterwards.
    ''' </summary>
    <DisplayName("终点顶高度mm"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property ZDDGD As String
        Get
            Return _BotHeight
        End Get
        Set(value As String)
            _BotHeight = value
            ' Sends "终点顶高度". BotHeight would send "底高度" for the same field.
            PropertyClass.m_Handler.m_ParamName = "终点顶高度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' QDDBG shares _TopLevel with TopLevel. The field keeps the text as typed in metres, while the
    ''' handler gets the value times 1000.
    ''' </summary>
    <DisplayName("起点顶标高m"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property QDDBG As String
        Get
            Return _TopLevel
        End Get
        Set(value As String)
            _TopLevel = value
            PropertyClass.m_Handler.m_ParamName = "起点顶标高"
            ' Example: "4.2" stores "4.2" in _TopLevel and sends 4200 under "起点顶标高".
            PropertyClass.m_Handler.m_valueAfter = Val(value) * 1000
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' ZDDBG shares _BotLevel with BotLevel. The field stays in metres and the handler gets
    ''' millimetres, as in BotLevel.
    ''' </summary>
    <DisplayName("终点顶标高m"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property ZDDBG As String
        Get
            Return _BotLevel
        End Get
        Set(value As String)
            _BotLevel = value
            PropertyClass.m_Handler.m_ParamName = "终点顶标高"
            ' Example: "3" stores "3" in _BotLevel and sends 3000 under "终点顶标高".
            PropertyClass.m_Handler.m_valueAfter = Val(value) * 1000
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _DDGD As String = "0"
    ''' <summary>
    ''' DDGD starts at "0" and uses ValueConverter_DDGD for its grid text.
    ''' </summary>
    <DisplayName("吊顶高度mm"), Category("属性"), TypeConverter(GetType(ValueConverter_DDGD)), [ReadOnly](False), Browsable(False)>
    Public Property DDGD As String
        Get
            Return _DDGD
        End Get
        Set(value As String)
            _DDGD = value
            ' Sends "吊顶高度". TPDDHeight sends the different name "天棚吊顶高度".
            PropertyClass.m_Handler.m_ParamName = "吊顶高度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' ZQGD is an Integer, so the grid converts the input before the setter runs. Text that is not
    ''' a whole number is rejected there, and the handler receives an Integer.
    ''' </summary>
    Protected _ZQGD As Integer = 0
    ''' <summary>
    ''' The backing value 0 is the Integer default, so the row shows 0 before anything is loaded.
    ''' </summary>
    <DisplayName("柱裙高度mm"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property ZQGD As Integer
        Get
            Return _ZQGD
        End Get
        Set(value As Integer)
            _ZQGD = value
            PropertyClass.m_Handler.m_ParamName = "柱裙高度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _ZTJGD As Integer = 0
    ''' <summary>
    ''' ZTJGD works like ZQGD: an Integer field, conversion on the grid side, and an Integer sent to
    ''' the handler.
    ''' </summary>
    <DisplayName("柱踢脚高度mm"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property ZTJGD As Integer
        Get
            Return _ZTJGD
        End Get
        Set(value As Integer)
            _ZTJGD = value
            PropertyClass.m_Handler.m_ParamName = "柱踢脚高度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _FloorHD As String = "0"
    ''' <summary>
    ''' FloorHD is read-only. Its label "厚度mm" is the GetKeyAndProperValue key that reads GetFloorH.
    ''' </summary>
    <DisplayName("厚度mm"), Category("属性"), [ReadOnly](True), Browsable(False)>
    Public Property FloorHD As String
        Get
            Return _FloorHD
        End Get
        Set(value As String)
            _FloorHD = value
            ' Sends "厚度". WallHD sends the same name from its own field.
            PropertyClass.m_Handler.m_ParamName = "厚度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _WallHD As String = "0"
    ''' <summary>
    ''' WallHD's label "保温厚度mm" has no case in GetKeyAndProperValue, so reading it back goes through
    ''' the generic Case Else lookup with the unit still in the key.
    ''' </summary>
    <DisplayName("保温厚度mm"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property WallHD As String
        Get
            Return _WallHD
        End Get
        Set(value As String)
            _WallHD = value
            ' WallHD sends "厚度", the same name as FloorHD, while each keeps its own field.
            PropertyClass.m_Handler.m_ParamName = "厚度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' PDDingBGD is a third view of _TopHeight, alongside TopHeight and QDDGD.
    ''' </summary>
    <DisplayName("坡道顶边高度mm"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property PDDingBGD As String
        Get
            Return _TopHeight
        End Get
        Set(value As String)
            _TopHeight = value
            ' Sends "坡道顶边高度" while writing the field that TopHeight returns.
            PropertyClass.m_Handler.m_ParamName = "坡道顶边高度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' PDDiBGD is a third view of _BotHeight, alongside BotHeight and ZDDGD.
    ''' </summary>
    <DisplayName("坡道底边高度mm"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property PDDiBGD As String
        Get
            Return _BotHeight
        End Get
        Set(value As String)
            _BotHeight = value
            ' Sends "坡道底边高度" while writing the field that BotHeight returns.
            PropertyClass.m_Handler.m_ParamName = "坡道底边高度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _GBCZ As String = ""
    ''' <summary>
    ''' GBCZ sends "盖板材质", which is separate from the shared "材质" name.
    ''' </summary>
    <DisplayName("盖板材质"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property GBCZ As String
        Get
            Return _GBCZ
        End Get
        Set(value As String)
            _GBCZ = value
            PropertyClass.m_Handler.m_ParamName = "盖板材质"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _DBGZLength As String = ""
    ''' <summary>
    ''' DBGZLength starts as "" even though its label gives a length in mm.
    ''' </summary>
    <DisplayName("单边搁置长度mm"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property DBGZLength As String
        Get
            Return _DBGZLength
        End Get
        Set(value As String)
            _DBGZLength = value
            ' Sends "单边搁置长度" without the unit.
            PropertyClass.m_Handler.m_ParamName = "单边搁置长度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _YFQTMaterial As String = ""
    ''' <summary>
    ''' Read-only and hidden. Code that sets it still queues "依附墙体材质".
    ''' </summary>
    <DisplayName("依附墙体材质"), Category("属性"), [ReadOnly](True), Browsable(False)>
    Public Property YFQTMaterial As String
        Get
            Return _YFQTMaterial
        End Get
        Set(value As String)
            _YFQTMaterial = value
            PropertyClass.m_Handler.m_ParamName = "依附墙体材质"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _BWJC As String = ""
    <DisplayName("保温基层"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property BWJC As String
        Get
            Return _BWJC
        End Get
        Set(value As String)
            _BWJC = value
            ' Sends "保温基层". BWCMaterial below sends the different name "保温层材料".
            PropertyClass.m_Handler.m_ParamName = "保温基层"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _MHeight As String = "0"
    ''' <summary>
    ''' The label "面高度mm" is the GetKeyAndProperValue key that reads GetDecorateFloorMHeight.
    ''' </summary>
    <DisplayName("面高度mm"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property MHeight As String
        Get
            Return _MHeight
        End Get
        Set(value As String)
            _MHeight = value
            PropertyClass.m_Handler.m_ParamName = "面高度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _DCHD As String = "0"
    ''' <summary>
    ''' DCHD's label "垫层厚度mm" is longer than the name it sends.
    ''' </summary>
    <DisplayName("垫层厚度mm"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property DCHD As String
        Get
            Return _DCHD
        End Get
        Set(value As String)
            _DCHD = value
            ' The name sent is "垫层", not "垫层厚度". More than the unit is dropped, so the label alone
            ' does not give this name.
            PropertyClass.m_Handler.m_ParamName = "垫层"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _HTTHeight As String = "0"
    <DisplayName("回填土厚度mm"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property HTTHeight As String
        Get
            Return _HTTHeight
        End Get
        Set(value As String)
            _HTTHeight = value
            ' In the same way, "回填土厚度mm" sends only "回填土".
            PropertyClass.m_Handler.m_ParamName = "回填土"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _JQHeight As String = "0"
    ''' <summary>
    ''' The label "卷起高度mm" is the GetKeyAndProperValue key, which computes top minus bottom instead
    ''' of reading a stored roll-up height.
    ''' </summary>
    <DisplayName("卷起高度mm"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property JQHeight As String
        Get
            Return _JQHeight
        End Get
        Set(value As String)
            _JQHeight = value
            ' Sends "卷起高度". Reading it back through GetKeyAndProperValue gives top minus bottom,
            ' which need not equal the typed text.
            PropertyClass.m_Handler.m_ParamName = "卷起高度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _TPDDHeight As String = "0"
    <DisplayName("天棚吊顶高度mm"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property TPDDHeight As String
        Get
            Return _TPDDHeight
        End Get
        Set(value As String)
            _TPDDHeight = value
            PropertyClass.m_Handler.m_ParamName = "天棚吊顶高度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' Integer like ZQGD: non-integer input never reaches this setter.
    ''' </summary>
    Protected _ZCDBotHeight As Integer = 0
    ''' <summary>
    ''' An Integer row like ZQGD, showing 0 until it is loaded.
    ''' </summary>
    <DisplayName("支撑点底高度mm"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property ZCDBotHeight As Integer
        Get
            Return _ZCDBotHeight
        End Get
        Set(value As Integer)
            _ZCDBotHeight = value
            PropertyClass.m_Handler.m_ParamName = "支撑点底高度"
            ' Sends an Integer under "支撑点底高度".
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _ZSXS As String = ""
    ''' <summary>
    ''' ZSXS starts as "" and uses ValueConverter_ZSXS. The factor is sent as text.
    ''' </summary>
    <DisplayName("折算系数"), Category("属性"), TypeConverter(GetType(ValueConverter_ZSXS)), [ReadOnly](False), Browsable(False)>
    Public Property ZSXS As String
        Get
            Return _ZSXS
        End Get
        Set(value As String)
            _ZSXS = value
            PropertyClass.m_Handler.m_ParamName = "折算系数"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _MJZJ As String = ""
    ''' <summary>
    ''' MJZJ sends "面积增减" as text from a row converted by ValueConverter_MJZJ.
    ''' </summary>
    <DisplayName("面积增减"), Category("属性"), TypeConverter(GetType(ValueConverter_MJZJ)), [ReadOnly](False), Browsable(False)>
    Public Property MJZJ As String
        Get
            Return _MJZJ
        End Get
        Set(value As String)
            _MJZJ = value
            PropertyClass.m_Handler.m_ParamName = "面积增减"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' SCWidth, JCGZMK and FPQD are Integers and read-only in the grid. Values come from code,
    ''' which still queues an update on each assignment.
    ''' </summary>
    Protected _SCWidth As Integer = 0
    <DisplayName("伸出宽度mm"), Category("属性"), [ReadOnly](True), Browsable(False)>
    Public Property SCWidth As Integer
        Get
            Return _SCWidth
        End Get
        Set(value As Integer)
            _SCWidth = value
            ' Sends an Integer under "伸出宽度".
            PropertyClass.m_Handler.m_ParamName = "伸出宽度"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _JCGZMK As Integer = 0
    <DisplayName("基础工作面宽mm"), Category("属性"), [ReadOnly](True), Browsable(False)>
    Public Property JCGZMK As Integer
        Get
            Return _JCGZMK
        End Get
        Set(value As Integer)
            _JCGZMK = value
            PropertyClass.m_Handler.m_ParamName = "基础工作面宽"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' TFFPXS is a String while SCWidth, JCGZMK and FPQD around it are Integers, so its text is
    ''' sent as typed.
    ''' </summary>
    Protected _TFFPXS As String = ""
    <DisplayName("土方放坡系数"), Category("属性"), [ReadOnly](True), Browsable(False)>
    Public Property TFFPXS As String
        Get
            Return _TFFPXS
        End Get
        Set(value As String)
            _TFFPXS = value
            PropertyClass.m_Handler.m_ParamName = "土方放坡系数"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _FPQD As Integer = 0
    <DisplayName("放坡起点mm"), Category("属性"), [ReadOnly](True), Browsable(False)>
    Public Property FPQD As Integer
        Get
            Return _FPQD
        End Get
        Set(value As Integer)
            _FPQD = value
            ' Sends an Integer under "放坡起点".
            PropertyClass.m_Handler.m_ParamName = "放坡起点"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' A level in metres like TopLevel, starting at "0".
    ''' </summary>
    Protected _WTTopLevel As String = "0"
    <DisplayName("挖土顶标高m"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property WTTopLevel As String
        Get
            Return _WTTopLevel
        End Get
        Set(value As String)
            _WTTopLevel = value
            ' Sends "挖土顶标高" together with a converted number.
            PropertyClass.m_Handler.m_ParamName = "挖土顶标高"
            ' Metres in the field, millimetres to the handler: "-2.5" gives -2500.
            PropertyClass.m_Handler.m_valueAfter = Val(value) * 1000
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _WTBotLevel As String = "0"
    <DisplayName("挖土底标高m"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property WTBotLevel As String
        Get
            Return _WTBotLevel
        End Get
        Set(value As String)
            _WTBotLevel = value
            PropertyClass.m_Handler.m_ParamName = "挖土底标高"
            ' Same conversion as WTTopLevel. Non-numeric text reaches the handler as 0.
            PropertyClass.m_Handler.m_valueAfter = Val(value) * 1000
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' The field holds metres and starts at "0".
    ''' </summary>
    Protected _HTTopLevel As String = "0"
    <DisplayName("回填顶标高m"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property HTTopLevel As String
        Get
            Return _HTTopLevel
        End Get
        Set(value As String)
            ' Unlike the other level setters, the field stores Val(value) turned back into text.
            ' So "12.5abc" reads back as "12.5" and empty input as "0". The handler gets the same
            ' number times 1000, e.g. "-0.45" gives -450.
            _HTTopLevel = Val(value)
            PropertyClass.m_Handler.m_ParamName = "回填顶标高"
            ' Val runs twice on the same text, so the stored number and the sent number agree:
            ' "1.5" stores "1.5" and sends 1500.
            PropertyClass.m_Handler.m_valueAfter = Val(value) * 1000
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _MQmaterial As String = ""
    ''' <summary>
    ''' MQmaterial sends "幕墙材质" from a row converted by ValueConverter_MQCZ.
    ''' </summary>
    <DisplayName("幕墙材质"), Category("属性"), TypeConverter(GetType(ValueConverter_MQCZ)), [ReadOnly](False), Browsable(False)>
    Public Property MQmaterial As String
        Get
            Return _MQmaterial
        End Get
        Set(value As String)
            _MQmaterial = value
            PropertyClass.m_Handler.m_ParamName = "幕墙材质"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _BWCMaterial As String = ""
    ''' <summary>
    ''' BWCMaterial is read-only yet has a converter. Its values come from code, and each one still
    ''' queues "保温层材料".
    ''' </summary>
    <DisplayName("保温层材料"), Category("属性"), TypeConverter(GetType(ValueConverter_BWCCL)), [ReadOnly](True), Browsable(False)>
    Public Property BWCMaterial As String
        Get
            Return _BWCMaterial
        End Get
        Set(value As String)
            _BWCMaterial = value
            PropertyClass.m_Handler.m_ParamName = "保温层材料"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _FSCMaterial As String = ""
    ''' <summary>
    ''' FSCMaterial is editable, unlike BWCMaterial above, and sends "防水层材料".
    ''' </summary>
    <DisplayName("防水层材料"), Category("属性"), TypeConverter(GetType(ValueConverter_FSCCL)), [ReadOnly](False), Browsable(False)>
    Public Property FSCMaterial As String
        Get
            Return _FSCMaterial
        End Get
        Set(value As String)
            _FSCMaterial = value
            PropertyClass.m_Handler.m_ParamName = "防水层材料"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' The strength text starts as "" until it is loaded or chosen.
    ''' </summary>
    Protected _TQDGrade As String = ""
    ''' <summary>
    ''' The label "强度" is the GetKeyAndProperValue key that reads GetElemTQD. SetPropertyReadOnly
    ''' never locks this row.
    ''' </summary>
    <DisplayName("强度"), Category("属性"), TypeConverter(GetType(ValueConverter_TQDDJ)), [ReadOnly](False), Browsable(False)>
    Public Property TQDGrade As String
        Get
            Return _TQDGrade
        End Get
        Set(value As String)
            ' When "随工程设置" is chosen, the shown value becomes the project's wall strength from
            ' GetPrjProperQDValue, and the other two outputs are discarded. This needs doc and
            ' m_OneElem to be assigned first. The handler receives the option text itself, not the
            ' resolved grade.
            Dim bEqualToDft As Boolean = False
            ' Only this exact text takes the project branch. Any other input, including "", is
            ' stored as given.
            If value = "随工程设置" Then
                bEqualToDft = True
                Dim WallMaterial As String = ""
                Dim StructureMaterial As String = ""
                Dim StructureZjMaterial As String = ""
                ' If this call throws, for example because doc or m_OneElem was never set, the
                ' setter stops here and no request is queued.
                RevitElemParamClass.GetPrjProperQDValue(doc, m_OneElem, WallMaterial, StructureMaterial, StructureZjMaterial)
                ' If the helper leaves WallMaterial empty, the row shows "" after the option is
                ' chosen.
                _TQDGrade = WallMaterial
            Else
                _TQDGrade = value
            End If
            PropertyClass.m_Handler.m_ParamName = "强度"
            ' In the project branch the row can show a grade while the handler gets the option
            ' text, so the two values differ.
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _KSLevel As String = ""
    <DisplayName("抗渗等级"), Category("属性"), TypeConverter(GetType(ValueConverter_KSDJ)), [ReadOnly](False), Browsable(False)>
    Public Property KSLevel As String
        Get
            Return _KSLevel
        End Get
        Set(value As String)
            ' Same rule as TQDGrade. "随工程设置" shows the project's impermeability level from
            ' GetPrjProperKSValue, while the handler still receives the option text. doc and
            ' m_OneElem must be set before this edit.
            Dim bEqualToDft As Boolean = False
            ' Exact match only, as in TQDGrade.
            If value = "随工程设置" Then
                bEqualToDft = True
                Dim PrjKSLevel As String = ""
                ' A throw here likewise ends the setter before any request is queued.
                RevitElemParamClass.GetPrjProperKSValue(doc, m_OneElem, PrjKSLevel)
                ' An empty PrjKSLevel leaves the row blank.
                _KSLevel = PrjKSLevel
            Else
                _KSLevel = value
            End If
            PropertyClass.m_Handler.m_ParamName = "抗渗等级"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' SSRoom starts at "0" like the numeric fields, even though its label is a room assignment.
    ''' </summary>
    Protected _SSRoom As String = "0"
    <DisplayName("所属房间"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property SSRoom As String
        Get
            Return _SSRoom
        End Get
        Set(value As String)
            _SSRoom = value
            PropertyClass.m_Handler.m_ParamName = "所属房间"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _PMPosition As String = ""
    ''' <summary>
    ''' PMPosition sends "平面位置" from a row converted by ValueConverter_PMWZ.
    ''' </summary>
    <DisplayName("平面位置"), Category("属性"), TypeConverter(GetType(ValueConverter_PMWZ)), [ReadOnly](False), Browsable(False)>
    Public Property PMPosition As String
        Get
            Return _PMPosition
        End Get
        Set(value As String)
            _PMPosition = value
            PropertyClass.m_Handler.m_ParamName = "平面位置"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _LCPosition As String = ""
    ''' <summary>
    ''' The label "楼层位置" is the GetKeyAndProperValue key that reads GetFloorLocation.
    ''' </summary>
    <DisplayName("楼层位置"), Category("属性"), TypeConverter(GetType(ValueConverter_LCWZ)), [ReadOnly](False), Browsable(False)>
    Public Property LCPosition As String
        Get
            Return _LCPosition
        End Get
        Set(value As String)
            _LCPosition = value
            PropertyClass.m_Handler.m_ParamName = "楼层位置"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _JYType As String = ""
    <DisplayName("加腋类型"), Category("属性"), TypeConverter(GetType(ValueConverter_JYType)), [ReadOnly](False), Browsable(False)>
    Public Property JYType As String
        Get
            Return _JYType
        End Get
        Set(value As String)
            _JYType = value
            PropertyClass.m_Handler.m_ParamName = "加腋类型"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _ZFDescrib As String = ""
    <DisplayName("做法描述"), Category("属性"), TypeConverter(GetType(ValueConverter_ZFMS)), [ReadOnly](False), Browsable(False)>
    Public Property ZFDescrib As String
        Get
            Return _ZFDescrib
        End Get
        Set(value As String)
            _ZFDescrib = value
            PropertyClass.m_Handler.m_ParamName = "做法描述"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _BeiZhu As String = ""
    ''' <summary>
    ''' BeiZhu is read-only. Its label "备注" is the GetKeyAndProperValue key that reads
    ''' GetRemarksValue.
    ''' </summary>
    <DisplayName("备注"), Category("属性"), [ReadOnly](True), Browsable(False)>
    Public Property BeiZhu As String
        Get
            Return _BeiZhu
        End Get
        Set(value As String)
            _BeiZhu = value
            PropertyClass.m_Handler.m_ParamName = "备注"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _SSLC As String = ""
    ''' <summary>
    ''' The label "所属楼层" is the GetKeyAndProperValue key that reads GetElemSSLC_Str.
    ''' </summary>
    <DisplayName("所属楼层"), Category("属性"), [ReadOnly](True), Browsable(False)>
    Public Property SSLC As String
        Get
            Return _SSLC
        End Get
        Set(value As String)
            _SSLC = value
            PropertyClass.m_Handler.m_ParamName = "所属楼层"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _SSGJ As String = ""
    ''' <summary>
    ''' SSGJ is read-only. Assignments from code queue "所属构件".
    ''' </summary>
    <DisplayName("所属构件"), Category("属性"), [ReadOnly](True), Browsable(False)>
    Public Property SSGJ As String
        Get
            Return _SSGJ
        End Get
        Set(value As String)
            _SSGJ = value
            PropertyClass.m_Handler.m_ParamName = "所属构件"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' This flag is the text "是" or "否", not a Boolean, with "否" as default. MCDReduce, BDDFS and
    ''' BDLColumn use the same converter and the same two values.
    ''' </summary>
    Protected _BYXWall As String = "否"
    <DisplayName("是否为轮廓编辑"), Category("属性"), TypeConverter(GetType(ValueConverter_BYXWALL)), [ReadOnly](False), Browsable(False)>
    Public Property BYXWall As String
        Get
            Return _BYXWall
        End Get
        Set(value As String)
            ' The setter does not check the text, so any string that arrives is stored and sent.
            _BYXWall = value
            PropertyClass.m_Handler.m_ParamName = "是否为轮廓编辑"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _MCDReduce As String = "否"
    ''' <summary>
    ''' MCDReduce has the same shape as BYXWall but sends "是否扣门窗洞".
    ''' </summary>
    <DisplayName("是否扣门窗洞"), Category("属性"), TypeConverter(GetType(ValueConverter_BYXWALL)), [ReadOnly](False), Browsable(False)>
    Public Property MCDReduce As String
        Get
            Return _MCDReduce
        End Get
        Set(value As String)
            _MCDReduce = value
            PropertyClass.m_Handler.m_ParamName = "是否扣门窗洞"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _BDDFS As String = "否"
    ''' <summary>
    ''' BDDFS sends "是否单独粉刷", with "否" until it is changed.
    ''' </summary>
    <DisplayName("是否单独粉刷"), Category("属性"), TypeConverter(GetType(ValueConverter_BYXWALL)), [ReadOnly](False), Browsable(False)>
    Public Property BDDFS As String
        Get
            Return _BDDFS
        End Get
        Set(value As String)
            _BDDFS = value
            PropertyClass.m_Handler.m_ParamName = "是否单独粉刷"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _BDLColumn As String = "否"
    ''' <summary>
    ''' BDLColumn sends "是否独立柱", with "否" until it is changed.
    ''' </summary>
    <DisplayName("是否独立柱"), Category("属性"), TypeConverter(GetType(ValueConverter_BYXWALL)), [ReadOnly](False), Browsable(False)>
    Public Property BDLColumn As String
        Get
            Return _BDLColumn
        End Get
        Set(value As String)
            _BDLColumn = value
            PropertyClass.m_Handler.m_ParamName = "是否独立柱"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' KH starts as "", unlike most other rows measured in mm.
    ''' </summary>
    Protected _KH As String = ""
    ''' <summary>
    ''' The label writes the unit as "(mm)" rather than as a plain suffix. The name sent is still
    ''' just "框厚".
    ''' </summary>
    <DisplayName("框厚(mm)"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property KH As String
        Get
            Return _KH
        End Get
        Set(value As String)
            _KH = value
            PropertyClass.m_Handler.m_ParamName = "框厚"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ''' <summary>
    ''' The output flags are text "是"/"否" and default to "是", so each part is output unless switched
    ''' off.
    ''' </summary>
    Protected _IsOutLDM As String = "是"
    <DisplayName("是否输出楼地面"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property IsOutLDM As String
        Get
            Return _IsOutLDM
        End Get
        Set(value As String)
            _IsOutLDM = value
            ' Each output flag sends a name equal to its label, with "是" or "否" as the value.
            PropertyClass.m_Handler.m_ParamName = "是否输出楼地面"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _IsOutTP As String = "是"
    <DisplayName("是否输出天棚"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property IsOutTP As String
        Get
            Return _IsOutTP
        End Get
        Set(value As String)
            _IsOutTP = value
            ' Sends "是否输出天棚" under the same rule.
            PropertyClass.m_Handler.m_ParamName = "是否输出天棚"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _IsOutTJX As String = "是"
    <DisplayName("是否输出踢脚线"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property IsOutTJX As String
        Get
            Return _IsOutTJX
        End Get
        Set(value As String)
            _IsOutTJX = value
            ' Sends "是否输出踢脚线" under the same rule.
            PropertyClass.m_Handler.m_ParamName = "是否输出踢脚线"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _IsOutQQ As String = "是"
    <DisplayName("是否输出墙裙"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property IsOutQQ As String
        Get
            Return _IsOutQQ
        End Get
        Set(value As String)
            _IsOutQQ = value
            ' Sends "是否输出墙裙" under the same rule.
            PropertyClass.m_Handler.m_ParamName = "是否输出墙裙"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _IsOutNQM As String = "是"
    <DisplayName("是否输出内墙面"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property IsOutNQM As String
        Get
            Return _IsOutNQM
        End Get
        Set(value As String)
            _IsOutNQM = value
            ' Sends "是否输出内墙面" under the same rule.
            PropertyClass.m_Handler.m_ParamName = "是否输出内墙面"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    Protected _IsOutFS As String = "是"
    <DisplayName("是否输出防水"), Category("属性"), [ReadOnly](False), Browsable(False)>
    Public Property IsOutFS As String
        Get
            Return _IsOutFS
        End Get
        Set(value As String)
            _IsOutFS = value
            ' Sends "是否输出防水" under the same rule.
            PropertyClass.m_Handler.m_ParamName = "是否输出防水"
            PropertyClass.m_Handler.m_valueAfter = value
            PropertyClass.m_ExEvent.Raise()
        End Set
    End Property
    ' 将相关属性设为不可见
    Public Sub SetPropertyVisibility(obj As Object, propertyName As String, bVisible As Boolean)
        ' 获取BrowsableAttribute的类型
        Dim myTypeOfBrowsableAttribute As Type = GetType(System.ComponentModel.BrowsableAttribute)
        ' 获取obj的所有属性
        Dim myPropertyDescriptorCollection As PropertyDescriptorCollection = TypeDescriptor.GetProperties(obj)
        ' 获取指定属性
        Dim myAttributes As AttributeCollection = myPropertyDescriptorCollection.Item(propertyName).Attributes
        ' 获取Browsable字段
        Dim myFieldInfo As Reflection.FieldInfo = myTypeOfBrowsableAttribute.GetField("browsable", _
            Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' 设置可见性
        myFieldInfo.SetValue(myAttributes(myTypeOfBrowsableAttribute), bVisible)

    End Sub
    ' 将相关属性设为只读
    Public Sub SetPropertyReadOnly(obj As Object, propertyName As String, bReadOnly As Boolean)
        ' The override runs before the reflection step, so a caller asking to lock TQDGrade still
        ' gets an editable row.
        If propertyName = "TQDGrade" Then bReadOnly = False ' 强度栏具有特殊性，需要始终可读写，实际属于数值时才锁定具体数值
        ' 获取ReadOnlyAttribute的类型
        Dim myTypeOfReadOnlyAttribute As Type = GetType(System.ComponentModel.ReadOnlyAttribute)
        ' 获取obj的所有属性
        Dim myPropertyDescriptorCollection As PropertyDescriptorCollection = TypeDescriptor.GetProperties(obj)
        ' 获取指定属性
        Dim myAttributes As AttributeCollection = myPropertyDescriptorCollection.Item(propertyName).Attributes
        ' 获取isReadOnly字段
        Dim myFieldInfo As Reflection.FieldInfo = myTypeOfReadOnlyAttribute.GetField("isReadOnly", _
            Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.CreateInstance)
        ' 设置只读状态
        myFieldInfo.SetValue(myAttributes(myTypeOfReadOnlyAttribute), bReadOnly)

    End Sub
    ''' <summary>
    ''' Reads one value straight from the model by grid label, without a PDataBase instance. The
    ''' result is always returned as text.
    ''' </summary>
    Public Shared Function GetKeyAndProperValue(elem As Element, key As String, doc As Document) As String
        ' Cases match DisplayName texts such as "高度mm", not property names. Changing a DisplayName
        ' without changing its case here sends that key to the generic lookup in Case Else.
        Select Case key
            ' The first three cases use the element's type from GetTypeId, so elem must have a
            ' type element.
            Case "构件类型"
                ' The type's "显示类型" value is what the grid shows as "构件类型".
                Return RevitDBOClass.GetProperValue(doc.GetElement(elem.GetTypeId), doc, "显示类型")
            Case "构件名称"
                ' Two instances of the same type return the same Name.
                Return doc.GetElement(elem.GetTypeId).Name
            Case "族类型"
                ' Returns "" when the type has no such parameter, instead of passing Nothing on.
                Dim PName As Parameter = doc.GetElement(elem.GetTypeId).Parameter(CType(-1002002, BuiltInParameter))
                If Not IsNothing(PName) Then
                    Return PName.AsString
                Else
                    Return ""
                End If
            Case "高度mm"
                ' Height is derived as top minus bottom from the same helpers as the next two
                ' cases, e.g. 3600 − 100 gives "3500".
                Return (RevitElemParamClass.GetTopHeight(doc, elem) - RevitElemParamClass.GetBotHeight(doc, elem)).ToString
            Case "顶高度mm"
                ' The helper's number is turned straight into text, with no unit conversion.
                Return RevitElemParamClass.GetTopHeight(doc, elem).ToString
            Case "底高度mm"
                Return RevitElemParamClass.GetBotHeight(doc, elem).ToString
            Case "顶标高m"
                ' Divides by 1000 to match the metre display, e.g. 3600 gives "3.6". The Double
                ' becomes the String return value implicitly. The level setters multiply by 1000
                ' again on the way back.
                Return RevitElemParamClass.GetTopLevel(doc, elem) / 1000
            Case "底标高m"
                ' Example: -1200 gives "-1.2".
                Return RevitElemParamClass.GetBotLevel(doc, elem) / 1000
            Case "强度"
                ' Returns the element's strength from the model, not the "随工程设置" option text that
                ' TQDGrade's setter sends.
                Return RevitElemParamClass.GetElemTQD(doc, elem)
            ' "密实性" and "砼类型" both read GetElemTMSX, so they always return the same text.
            Case "密实性"
                Return RevitElemParamClass.GetElemTMSX(doc, elem)
            Case "砼类型"
                Return RevitElemParamClass.GetElemTMSX(doc, elem)
            Case "楼层位置"
                Return RevitElemParamClass.GetFloorLocation(doc, elem)
            Case "备注"
                Return RevitElemParamClass.GetRemarksValue(elem, doc)
            Case "所属楼层"
                Return RevitElemParamClass.GetElemSSLC_Str(doc, elem)
            Case "抗渗等级"
                ' Like "强度", this reads the model value, not the option text.
                Return RevitElemParamClass.GetElemKSLevel(doc, elem)
            Case "砖厚mm"
                ' Calls GetWallWidth with True as its third argument and turns the number into
                ' text.
                Return RevitElemParamClass.GetWallWidth(doc, elem, True).ToString
            Case "厚度mm"
                Return RevitElemParamClass.GetFloorH(doc, elem).ToString
            ' Uses the same top-minus-bottom formula as "高度mm".
            Case "卷起高度mm"
                Return (RevitElemParamClass.GetTopHeight(doc, elem) - RevitElemParamClass.GetBotHeight(doc, elem)).ToString
            Case "面高度mm"
                Return RevitElemParamClass.GetDecorateFloorMHeight(doc, elem).ToString
            Case "每延米重量系数"
                ' Reads from the type element like "构件类型", so every instance of one type gives the
                ' same factor.
                Return RevitDBOClass.GetProperValue(doc.GetElement(elem.GetTypeId), doc, "每延米重量系数")
            ' Any other label goes to GetPropertyValue unchanged, so the key must be the name that
            ' lookup expects.
            Case Else
                ' Labels with unit suffixes, such as "保温厚度mm", arrive here unchanged.
                Return RevitDBOClass.GetPropertyValue(elem, key, doc)
        End Select
    End Function


End Class
