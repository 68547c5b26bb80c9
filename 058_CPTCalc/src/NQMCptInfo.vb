' A line-based component that also reads the element's 砖砌工程构件定额材料类型 property into ddParam.
Imports BIMBaseCS.Data
Imports BimBaseLib

Public Class NQMCptInfo
    Inherits LineBaoWenDecorateCptInfo

    Public ddParam As String
    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        ddParam = BaseDBOClass.GetProperValue(elem, "砖砌工程构件定额材料类型")
    End Sub
End Class
