' FloorValue, floorFromTo and CptType stand in SharedClasses.vb (the same members); these copies stay out.
#If False Then
''' <summary>
''' FloorValue pairs type and value text with an integer floor range running from layerfrom to
''' layerto.
''' </summary>
Public Structure FloorValue
    Public type As String
    Public layerfrom As Integer
    Public layerto As Integer

    Public value As String
End Structure
''' <summary>
''' floorFromTo keeps only the integer floor bounds, without FloorValue's type and value text.
''' </summary>
Structure floorFromTo
    Public layerfrom As Integer
    Public layerto As Integer
End Structure
Public Structure CptType
    Public countitem As String
    Public cptclass As String
    Public type As String
End Structure
#End If
''' <summary>
''' One calculated quantity row held as a value type, so assigning or passing it copies every field,
''' and edits to a copy never reach the source.
''' </summary>
Public Structure DataResluts
    ''' <summary>
    ''' fbid, itemid, Gj_id and the order id fields are Integers that default to 0, so an id left
    ''' unset looks the same as an id of 0.
    ''' </summary>
    Public fbid As Integer
    Public fb_name As String
    Public itemid As Integer
    Public Gj_id As Integer
    Public qd_no As String
    Public qd_na As String
    Public dw As String
    Public parent_no As String
    Public parent_id As String
    Public Parent_name As String
    ''' <summary>
    ''' Floor bounds are held as text here, unlike the integer layerfrom and layerto of the floor
    ''' range structures.
    ''' </summary>
    Public floorfrom As String
    Public floorto As String
    Public papername As String
    Public Gj_name As String
    Public position As String
    Public formula As String
    ''' <summary>
    ''' This is the only Double field, and it starts at 0 when the structure is made without the
    ''' full constructor.
    ''' </summary>
    Public result As Double
    Public countitem As String
    Public cptclass As String
    Public pro As String
    Public fb_orderid As Integer
    Public qd_orderid As Integer
    Public qdde_orderid As Integer
    Public de_orderid As Integer
    Public ps_orderid As Integer
    Public value As String
    Public value_orderid As String
    Public is_cs As Integer
    Public fno As Integer
    Public fid As Integer
    Public pfid As Integer
    Public remark As String
    Public TQD As String
    Public calcRule As String
    Public matched As Boolean
    ''' <summary>
    ''' calcMode, jjMode, guid, singleName, proName and isRevitLineDoc are not constructor
    ''' parameters, so a row built through New(...) leaves them Nothing.
    ''' </summary>
    Public calcMode As String

    Public jjMode As String ''经计类型 = "属性什么比什么"
    Public guid As String

    Public singleName As String
    Public proName As String
    Public dynamicProperty As String
    Public isRevitLineDoc As String '添加反注参标识

    ' The rest is what the civil (TJ) reports of this library read and write on a result: written
    ' from those callers (GetDataClass, TJ.AutoQDDEDataPreparation, TJ.AutoQDDEApplication).
    Public addstr As String
    Public caption As String
    Public userSort As String
    Public gj_guid As String
    Public projectName As String
    Public individualName As String

    ''' <summary>
    ''' Field-by-field copy, in the order TJ.AutoQDDEApplication.CopyDataResluts passes them; the
    ''' fields it does not pass keep their defaults.
    ''' </summary>
    Public Sub New(ByVal addstr As String, ByVal fbid As Integer, ByVal fb_name As String, ByVal itemid As Integer, ByVal Gj_id As Integer,
                   ByVal qd_no As String, ByVal qd_na As String, ByVal dw As String, ByVal parent_no As String, ByVal parent_id As String,
                   ByVal Parent_name As String, ByVal floorfrom As String, ByVal floorto As String, ByVal papername As String,
                   ByVal Gj_name As String, ByVal position As String, ByVal formula As String, ByVal result As Double,
                   ByVal countitem As String, ByVal cptclass As String, ByVal pro As String, ByVal fb_orderid As Integer,
                   ByVal qd_orderid As Integer, ByVal qdde_orderid As Integer, ByVal de_orderid As Integer, ByVal ps_orderid As Integer,
                   ByVal value As String, ByVal value_orderid As String, ByVal is_cs As Integer, ByVal fno As Integer,
                   ByVal fid As Integer, ByVal pfid As Integer, ByVal remark As String, ByVal TQD As String,
                   ByVal calcRule As String, ByVal matched As Boolean, ByVal caption As String, ByVal userSort As String,
                   ByVal dynamicProperty As String, ByVal gj_guid As String, ByVal projectName As String, ByVal individualName As String)
        ' Me. is needed because every parameter has the same name as its field; without it each
        ' assignment would write the parameter to itself, and the field would keep its default.
        Me.addstr = addstr : Me.fbid = fbid : Me.fb_name = fb_name : Me.itemid = itemid : Me.Gj_id = Gj_id
        Me.qd_no = qd_no : Me.qd_na = qd_na : Me.dw = dw : Me.parent_no = parent_no : Me.parent_id = parent_id
        Me.Parent_name = Parent_name : Me.floorfrom = floorfrom : Me.floorto = floorto : Me.papername = papername
        Me.Gj_name = Gj_name : Me.position = position : Me.formula = formula : Me.result = result
        Me.countitem = countitem : Me.cptclass = cptclass : Me.pro = pro : Me.fb_orderid = fb_orderid
        Me.qd_orderid = qd_orderid : Me.qdde_orderid = qdde_orderid : Me.de_orderid = de_orderid : Me.ps_orderid = ps_orderid
        Me.value = value : Me.value_orderid = value_orderid : Me.is_cs = is_cs : Me.fno = fno
        Me.fid = fid : Me.pfid = pfid : Me.remark = remark : Me.TQD = TQD
        Me.calcRule = calcRule : Me.matched = matched : Me.caption = caption : Me.userSort = userSort
        ' Forty-two fields are set here, one for each parameter; because arguments match by
        ' position, swapping two of the many adjacent String parameters still compiles and fills
        ' the wrong fields.
        Me.dynamicProperty = dynamicProperty : Me.gj_guid = gj_guid : Me.projectName = projectName : Me.individualName = individualName
    End Sub
End Structure
