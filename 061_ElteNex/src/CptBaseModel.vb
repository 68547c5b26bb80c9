' Holds the classification of a component: specialty, its category, system type, loop name,
' component type, level and name. The string fields default to "无", or "0" for the level, and both
' enums default to 未定义. The specialty and system setters keep the classification fields
' consistent. SystemType derives both the category and the specialty type, while SpecialtyType is
' checked against the category already held. Setting SystemType and then a SpecialtyType outside
' that category therefore throws.
Imports RaldaZa.AzBase3D

Public Class CptBaseModel
    Private _specialtyType As AzSpecialityType = AzSpecialityType.未定义
    Private _specialtyCategory As AzSpecialityCategory
    Private _systemType As AzSystemType = AzSystemType.未定义
    Private _systemLoopName As String = "无"
    Private _cptType As String = "无"
    Private _levelNumber As String = CStr(0)
    Private _cptName As String = "无"
    ''' <summary>
    ''' No setter; it changes only as a side effect of the SpecialtyType and SystemType setters.
    ''' </summary>
    Public ReadOnly Property SpecialtyCategory As AzSpecialityCategory
        Get
            Return _specialtyCategory
        End Get
    End Property

    Public Property SpecialtyType As AzSpecialityType
        Get
            Return _specialtyType
        End Get
        Set(value As AzSpecialityType)
            If SpecialtyCategory <> AzSpecialityCategory.未定义 Then
                ' Once a category is held, a value missing from that category's list throws before
                ' any field is written, so the old type and category stay in place.
                If Not ComponentMethod.GetSpecialitiesByCategory(_specialtyCategory).Contains(value) Then
                    Throw New Exception("赋值错误！")
                End If

            End If

            ' 未定义 keeps the current category, so clearing the type does not lift the category
            ' check.
            If value <> AzSpecialityType.未定义 Then
                _specialtyCategory = ComponentMethod.GetSpecialityCategoryByType(value)
            End If
            _specialtyType = value
        End Set
    End Property
    Public Property SystemType As AzSystemType
        Get
            Return _systemType
        End Get
        Set(value As AzSystemType)
            ' Skips the category check and overwrites both category and specialty type. 未定义
            ' leaves them unchanged.
            If value <> AzSystemType.未定义 Then
                _specialtyCategory = ComponentMethod.GetSpecialityCategoryBySystem(value)
                _specialtyType = ComponentMethod.GetSpecialityTypeBySystem(value)
            End If
            _systemType = value
        End Set
    End Property
    '系统名称
    Public Property SystemLoopName As String
        Get
            Return _systemLoopName
        End Get
        Set(value As String)
            _systemLoopName = value
        End Set
    End Property
    '构件类型
    Public Property CptType As String
        Get
            Return _cptType
        End Get
        Set(value As String)
            _cptType = value
        End Set
    End Property
    '楼层序号
    Public Property LevelNumber As String
        Get
            Return _levelNumber
        End Get
        Set(value As String)
            _levelNumber = value
        End Set
    End Property

    '构件名称
    Public Property CptName As String
        Get
            Return _cptName
        End Get
        Set(value As String)
            _cptName = value
        End Set
    End Property
End Class
