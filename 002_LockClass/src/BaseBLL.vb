' Builds a lock implementation of type T through FactoryDAL, passing the UrlTypeModel as its only
' constructor argument, and returns it as IBaseLockBLL.
Imports LockClass.BasicsDefClass

Public Class BaseBLL
    Public Sub New()
    End Sub

    Friend Shared Function Create(Of T As Class)(item As LockToolTypesEnum, mUrlType As UrlTypeModel) As IBaseLockBLL
        Dim bll As IBaseLockBLL = CType(FactoryDAL.CreateDAL(Of T)(GetType(T).ToString(), New Object() {mUrlType}), IBaseLockBLL)
        Return bll
    End Function
End Class
