' DevControlEx.TreeListEx: the program's tree list, written from its caller (the library is absent from the
' first commit). Its one caller (055 DrawFloorsStteingFrm) declares a field of this type and uses nothing beyond
' what a DevExpress TreeList has, so it is that tree list under the program's name.
Public Class TreeListEx
    Inherits DevExpress.XtraTreeList.TreeList
End Class
