' Line family that, when built from a Revit element with or without a property dictionary, hands
' it to the base class and then registers the single accessory type 过渡件 via InitAccessTypeConne;
' the constructor taking an element id and length only forwards them.
Imports AZPropertyOperation
Friend Class MXLineFamily
    Inherits LineBaseFamily
    Public Sub New(elem As Autodesk.Revit.DB.Element, prop As AZPropertyOperation.BaseProperty)
        MyBase.New(elem, prop)
        Dim accessType As New List(Of AccessoriesType) From {
                       AccessoriesType.过渡件
                   }
        InitAccessTypeConne(accessType)
    End Sub
    Public Sub New(elem As Autodesk.Revit.DB.Element, prop As AZPropertyOperation.BaseProperty, propertyDic As Dictionary(Of String, String))
        MyBase.New(elem, prop, propertyDic)
        Dim accessType As New List(Of AccessoriesType) From {
                AccessoriesType.过渡件
            }
        InitAccessTypeConne(accessType)
    End Sub
    Friend Sub New(elemId As String, prop As AZPropertyOperation.BaseProperty, propertyDic As Dictionary(Of String, String), ByVal currLength As Double)
        MyBase.New(elemId, prop, propertyDic, currLength)
    End Sub
End Class
