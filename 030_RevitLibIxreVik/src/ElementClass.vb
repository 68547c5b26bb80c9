' Reports what kind of element a model object is, and creates a structural column with its levels,
' offsets and rotation set. IdentifyElement first checks the element's runtime type. For family
' instances it also checks the category, and it shows the result in a dialog. NewColumn is shared
' and needs no instance state: it finds the document through the command data and places the
' column. It then writes the base and top level parameters and rotates the column about a vertical
' axis. Because it changes the document, it must run inside an open transaction.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.Exceptions
Imports Autodesk.Revit.ApplicationServices.Application

Public Class ElementClass

    Public m_doc As Document

    Private m_app As Application = Nothing

    Public Sub New()

    End Sub
    Public Sub AddDoor(ByVal hostWall As Wall)

    End Sub

    Public Sub CreateWalls()

    End Sub


    ''' <summary>
    ''' The Wall, Floor and RoofBase checks run before the FamilyInstance check, and the first match
    ''' wins. Any element matching none of these keeps the initial value of elemType, and the dialog
    ''' shows that value.
    ''' </summary>
    Public Sub IdentifyElement(ByVal elem As Element)
        Dim elemType As String = ""
        If TypeOf elem Is Wall Then
            elemType = "Wall"
        ElseIf TypeOf elem Is Floor Then
            elemType = "Floor"
        ElseIf TypeOf elem Is RoofBase Then
            elemType = "Roof"
        ElseIf TypeOf elem Is FamilyInstance Then
            ' The category id's integer is compared with built-in category values, so a door
            ' family instance is labelled "Door" whatever its family is called.
            If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Doors Then
                elemType = "Door"
            ElseIf elem.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
                elemType = "Window"
            ElseIf elem.Category.Id.IntegerValue = BuiltInCategory.OST_Furniture Then
                elemType = "Furniture"
            Else
                elemType = "Component family instance"
            End If
        End If
        TaskDialog.Show("Identify Element", elemType)
    End Sub


    ''' <summary>
    ''' Returns Nothing if either level is missing, if the type is missing or if no instance is
    ''' created. Otherwise it returns the new column's id. The angle is in radians, as RotateElement
    ''' expects, and the offsets are in Revit's internal length units.
    ''' </summary>
    Public Shared Function NewColumn(ByVal commandData As ExternalCommandData,
    ByVal columnType As FamilySymbol, ByVal origin As XYZ, ByVal angle As Double,
    ByVal level1 As Level, ByVal level2 As Level,
    Optional ByVal offset1 As Double = 0, Optional ByVal offset2 As Double = 0) As ElementId

        If level1 Is Nothing OrElse level2 Is Nothing Then Return Nothing
        If columnType Is Nothing Then Return Nothing

        Dim oDoc As Document = commandData.Application.ActiveUIDocument.Document
        Dim create As Autodesk.Revit.Creation.Document = oDoc.Create
        Dim columnInstance As FamilyInstance = Nothing

        If columnType IsNot Nothing Then
            ' A family symbol has to be active before an instance of it can be placed.
            If Not columnType.IsActive Then columnType.Activate()
            columnInstance = create.NewFamilyInstance(origin, columnType,
            level1, StructuralType.Column)
        End If

        If columnInstance Is Nothing Then Return Nothing

        ' Some column families lack some of these parameters, so each Set below runs only when its
        ' parameter was found.
        Dim param1 As Parameter = columnInstance.get_Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
        Dim param2 As Parameter = columnInstance.get_Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM)
        Dim param3 As Parameter = columnInstance.get_Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM)
        Dim param4 As Parameter = columnInstance.get_Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM)

        If param1 IsNot Nothing Then param1.[Set](level1.Id)
        If param3 IsNot Nothing Then param3.[Set](offset1)
        If param2 IsNot Nothing Then param2.[Set](level2.Id)
        If param4 IsNot Nothing Then param4.[Set](offset2)

        ' Any nonzero angle rotates the column. The two axis points share origin's X and Y and
        ' differ only in Z, so the axis is always vertical through the insertion point whatever
        ' origin.Z is. For example, an angle of Math.PI / 2 turns the column a quarter turn
        ' counterclockwise in plan.
        If Not angle.Equals(0) Then
            Dim axisPoint1 As New XYZ(origin.X, origin.Y, 0)
            Dim axisPoint2 As New XYZ(origin.X, origin.Y, 10)
            Dim axis As Line = Line.CreateBound(axisPoint1, axisPoint2)
            ElementTransformUtils.RotateElement(oDoc, columnInstance.Id, axis, angle)
        End If

        Return columnInstance.Id
    End Function

End Class
