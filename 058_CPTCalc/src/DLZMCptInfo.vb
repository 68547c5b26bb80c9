' A line-based component that also takes TJXHeight and ZQHeight from the povale table when an
' entry exists, and leaves them at 0 otherwise.
Imports BIMBaseCS.Data
Imports BimBaseLib
Public Class DLZMCptInfo
    Inherits LineBaoWenDecorateCptInfo
    Public TJXHeight As Double '踢脚线高度
    Public ZQHeight As Double '铮边高度


    Public Sub New(ByVal elem As BimBaseCS.Data.BPObject, type As String)
        MyBase.New(elem, type)
        ' The lookup key is the pubitem value stored under the class id text joined with the
        ' object id text, followed by the property name, for example 踢脚线.
        If PubModule.povale.ContainsKey(PubModule.pubitem.Item(elem.dataKey.classId.ToString + elem.dataKey.objectId.ToString) & "踢脚线") = True Then
            TJXHeight = PubModule.povale.Item(PubModule.pubitem.Item(elem.dataKey.classId.ToString + elem.dataKey.objectId.ToString) & "踢脚线")
        End If
        If PubModule.povale.ContainsKey(PubModule.pubitem.Item(elem.dataKey.classId.ToString + elem.dataKey.objectId.ToString) & "铮边高度") = True Then
            ZQHeight = PubModule.povale.Item(PubModule.pubitem.Item(elem.dataKey.classId.ToString + elem.dataKey.objectId.ToString) & "铮边高度")
        End If

    End Sub
End Class
