' Supplies the data model and descriptor plumbing that lets a Windows Forms property grid show a
' family type's parameters as separate rows. PropertyData is one name, value and group entry,
' PropertyHub wraps a list of entries, and PropertyFile exposes a hub through
' ICustomTypeDescriptor. When asked for properties with an attribute filter, PropertyFile turns
' every entry in the hub's list into one PropertyText descriptor. Every other descriptor query
' falls through to the standard TypeDescriptor answer for PropertyFile itself. DataHub must be
' assigned before the filtered property query is made.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports FENLALIO2GJ.HttpRequest
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports Newtonsoft.Json
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
'定制的数据类,用于传递族类型数据
<Serializable()> Public Class PropertyData
    Public Property AttributeName As String
    Public Property AttributeValue As String
    Public Property AttributeGroup As String
    ''' <summary>
    ''' The parameters are untyped, so they arrive as Object and are converted to String when
    ''' assigned.
    ''' </summary>
    Sub New(name, value, group)
        AttributeName = name
        AttributeValue = value
        AttributeGroup = group
    End Sub
End Class
'定制的类名，用于传递PropertyGrid显示内容
<Serializable()> Public Class PropertyHub
    ''' <summary>
    ''' GetProperties(attributes) reflects over every public property of this class and casts each
    ''' value to List(Of PropertyData), so any property added here must have that type and must not
    ''' be Nothing.
    ''' </summary>
    Public Property propertyList As List(Of PropertyData)
    Sub New(propertyList As List(Of PropertyData))
        Me.propertyList = propertyList
    End Sub
End Class
''' <summary>
''' 建立一个类用于ProptyGride的数据绑定
''' </summary>
Public Class PropertyFile
    Implements System.ComponentModel.ICustomTypeDescriptor
    Private _myDataHub As PropertyHub
    Public Property DataHub() As PropertyHub
        Get
            Return _myDataHub
        End Get
        Set(ByVal value As PropertyHub)
            _myDataHub = value
        End Set
    End Property

    ''' <summary>
    ''' Passing True tells TypeDescriptor to ignore this class's own ICustomTypeDescriptor
    ''' implementation, which stops these calls from looping back into themselves.
    ''' </summary>
    Public Function GetAttributes() As System.ComponentModel.AttributeCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
        Return System.ComponentModel.TypeDescriptor.GetAttributes(Me, True)
    End Function

    Public Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
        Return System.ComponentModel.TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Function GetComponentName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName
        Return System.ComponentModel.TypeDescriptor.GetComponentName(Me, True)
    End Function

    Public Function GetConverter() As System.ComponentModel.TypeConverter Implements System.ComponentModel.ICustomTypeDescriptor.GetConverter
        Return System.ComponentModel.TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
        Return System.ComponentModel.TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
        Return System.ComponentModel.TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Public Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
        Return System.ComponentModel.TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, True)
    End Function

    Public Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    ''' <summary>
    ''' This overload is not flattened: it reports PropertyFile's real properties, so DataHub
    ''' appears rather than the individual entries.
    ''' </summary>
    Public Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Return System.ComponentModel.TypeDescriptor.GetProperties(Me, True)
    End Function

    ''' <summary>
    ''' Builds the descriptors from each PropertyInfo of the hub and each entry of its list, in list
    ''' order. A hub whose list holds three entries therefore yields three descriptors, each
    ''' constructed with the same attribute filter.
    ''' </summary>
    Public Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Dim al As New ArrayList
        Dim PRTpList() As System.Reflection.PropertyInfo = _myDataHub.GetType().GetProperties

        Dim Child_pd() As System.ComponentModel.PropertyDescriptor

        For Each PP As System.Reflection.PropertyInfo In PRTpList
            Dim tempData = DirectCast(PP.GetValue(_myDataHub, Nothing), List(Of PropertyData))
            For Each item In tempData
                Dim it = New PropertyText(item, attributes)
                al.Add(it)
            Next
        Next

        ' ToArray with a type produces a typed PropertyDescriptor array, which requires each
        ' collected PropertyText to be a PropertyDescriptor.
        Child_pd = DirectCast(al.ToArray(GetType(System.ComponentModel.PropertyDescriptor)), System.ComponentModel.PropertyDescriptor())

        Dim RESTROCT As New System.ComponentModel.PropertyDescriptorCollection(Child_pd)
        Return RESTROCT
    End Function

    ''' <summary>
    ''' Every descriptor gets this PropertyFile as its owner, whichever descriptor is passed in.
    ''' </summary>
    Public Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function
End Class
