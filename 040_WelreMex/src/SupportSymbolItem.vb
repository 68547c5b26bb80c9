' Describes one support symbol that can be offered for selection: a display name shown beside a
' name and type name, a preview image, and the path of a family file. No property has a default or
' any validation, so every member starts as Nothing until it is set.
Imports System.Drawing

Public Class SupportSymbolItem
    Dim _displayName As String
    Property DisplayName As String
        Get
            Return _displayName
        End Get
        Set(value As String)
            _displayName = value
        End Set
    End Property
    Dim _name As String
    Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property
    Dim _typeName As String
    Property TypeName As String
        Get
            Return _typeName
        End Get
        Set(value As String)
            _typeName = value
        End Set
    End Property
    ''' <summary>
    ''' The class stores the Image reference it is given and never disposes it.
    ''' </summary>
    Dim _imageData As Image
    Property ImageData As Image
        Get
            Return _imageData
        End Get
        Set(value As Image)
            _imageData = value
        End Set
    End Property
    Dim _familyPath As String
    Property FamilyPath As String
        Get
            Return _familyPath
        End Get
        Set(value As String)
            _familyPath = value
        End Set
    End Property
End Class
