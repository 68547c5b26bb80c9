' RebarEngine's property pages: how a page that edits a setting of the engine is handed what it edits. Absent from
' the tree, written from its callers (026 CalcSetView, NodeSetViewForm, UserCalcSet, UserNodeSet; 027's pages; 019),
' with only the members they call.

''' <summary>
''' Whose settings a page reads and writes: the project's (Project; the node pages' JDprotype and 跨中筋), a member
''' type's (BASETPYE, typeprotype), a member's (INSTANCE, publicprotype, 实例属性), or the named settings of the lap
''' joints (LapJoint), the hole reinforcement (DJproperty) and the model database (ModelDB). The calculation-settings
''' page (026 CalcSetView) offers "restore all" for the project's settings as the value 3.
''' </summary>
Public Enum EPropertyType
    BASETPYE = 1
    INSTANCE = 2
    Project = 3
    JDprotype
    typeprotype
    publicprotype
    跨中筋
    实例属性
    DJproperty
    LapJoint
    ModelDB
End Enum

''' <summary>What a page is handed: the calculation object whose settings it edits and the property it was opened on.</summary>
Public Class ExcuteProInfo
    Public CBase As Calculate.CalBase
    Public Pro As DataStructureLib.PropertyItemData
End Class

''' <summary>A page that opens on its own (a dialog) for the object it is handed; True when it was shown.</summary>
Public Interface IBExcutePro
    Function Excute(ExProInfo As ExcuteProInfo) As Boolean
End Interface

''' <summary>A page that edits one property in place (the control that edits it) and that also opens on its own.</summary>
Public Interface IFExcutePro
    Inherits IBExcutePro
    Function GetControl(ExProInfo As ExcuteProInfo) As Windows.Forms.Control
End Interface
