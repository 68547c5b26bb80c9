' Line family whose element-based constructors pass the element and property data to the base
' class and then register one accessory type, 大小头, through InitAccessTypeConne; the id-based
' constructor forwards a known length and registers no accessory type.
Imports AZPropertyOperation
''' <summary>
''' 变径Y-X
''' </summary>
Friend Class BLYXXLineFamily
    Inherits LineBaseFamily
    Public Sub New(elem As Autodesk.Revit.DB.Element, prop As AZPropertyOperation.BaseProperty)
        MyBase.New(elem, prop)
        Dim accessType As New List(Of AccessoriesType) From {
                       AccessoriesType.大小头
                   }
        InitAccessTypeConne(accessType)
    End Sub
    Public Sub New(elem As Autodesk.Revit.DB.Element, prop As AZPropertyOperation.BaseProperty, propertyDic As Dictionary(Of String, String))
        MyBase.New(elem, prop, propertyDic)
        Dim accessType As New List(Of AccessoriesType) From {
                AccessoriesType.大小头
            }
        InitAccessTypeConne(accessType)
    End Sub
    ''' <summary>
    ''' Used when only the element id text is available; the supplied length goes straight to the
    ''' base constructor.
    ''' </summary>
    Friend Sub New(elemId As String, prop As AZPropertyOperation.BaseProperty, propertyDic As Dictionary(Of String, String), ByVal currLength As Double)
        MyBase.New(elemId, prop, propertyDic, currLength)
    End Sub
End Class
