' Models one pipe system row for list or property-grid display. The constructor takes a
' classification and a category text. It uses a Select on the classification, plus substring
' matching of the category against enum names, to set the speciality type, the system type and a
' default joint type. It then derives the speciality category from the speciality type. Assigning
' SectionMaterial later normalises the material text and replaces the joint type through
' SelectConnection, whose fallback reads that derived category. The matching helpers write the
' shared _specialityType and _systemType fields instead of returning a pair.
Imports System.ComponentModel
Imports Autodesk.Revit.DB
Imports RaldaZa.AzBase3D

Public Class PipeSystemModel
    ''' <summary>
    ''' DisplayName supplies the label shown for a property, and Browsable(False) hides it from
    ''' property grids. SystemId starts at -1 until a caller assigns it.
    ''' </summary>
    <DisplayName("安装系统ID"), Browsable(False)>
    Public Property SystemId() As Integer = -1
    <DisplayName("选择")>
    Public Property IsSelect() As Boolean = False

    <DisplayName("系统类别")>
    Public ReadOnly Property SystemCategory() As String
        Get
            Return _systemCategory
        End Get
    End Property
    <DisplayName("系统分类")>
    Public ReadOnly Property SystemClassification() As String
        Get
            Return _systemClassification
        End Get
    End Property
    <DisplayName("管道类型")>
    Public Property ClassifyName As String = String.Empty
    Private _systemCategory As String = String.Empty
    Private _systemClassification As String = String.Empty

    ''' <summary>
    ''' The category is stored before the Select because MatchingSystem and MatchingVagueSystem read
    ''' _systemCategory. The 排水 and 消防 cases assign fields directly and skip substring matching. The
    ''' first three cases also preset the joint type, which any later SectionMaterial assignment
    ''' overwrites.
    ''' </summary>
    Public Sub New(systemClassif As String, systemCate As String)
        _systemCategory = systemCate
        _systemClassification = systemClassif
        Select Case _systemClassification
            Case "给水"
                MatchingSystem(AzSpecialityType.给排水, AzSystemType.给水)
                _junctionType = "螺纹连接"
            Case "排水"
                _specialityType = AzSpecialityType.给排水
                _systemType = AzSystemType.污水
                _junctionType = "螺纹连接"
            Case "消防"
                _specialityType = AzSpecialityType.弱电
                _systemType = AzSystemType.消防
                _junctionType = "螺纹连接"

            Case "消火栓系统"
                MatchingSystem(AzSpecialityType.消防, AzSystemType.消防)
            Case "自动喷水系统"
                MatchingSystem(AzSpecialityType.消防, AzSystemType.喷淋)
            Case Else
                MatchingVagueSystem(_systemCategory)
        End Select
        ' Runs after every branch, so the category follows the final speciality type; until this
        ' line it still holds the MEP initializer.
        _specialityCategory = ComponentMethod.GetSpecialityCategoryByType(_specialityType)
    End Sub

#Region "基本属性"
    <DisplayName("系统名称")>
    Public Property Name() As String = String.Empty
    <DisplayName("元素ID集合"), Browsable(False)>
    Public Property ElemIds() As List(Of ElementId) = New List(Of ElementId)
    <DisplayName("安装专业类别")>
    Public ReadOnly Property SpecialityCategory() As AzSpecialityCategory
        Get
            Return _specialityCategory
        End Get
    End Property
    ''' <summary>
    ''' These Txt properties carry no DisplayName and return the enum member name through ToString.
    ''' </summary>
    Public ReadOnly Property SpecialityCategoryTxt As String
        Get
            Return SpecialityCategory.ToString()
        End Get
    End Property
    Private _specialityCategory As AzSpecialityCategory = AzSpecialityCategory.MEP
    <DisplayName("安装专业名称")>
    Public ReadOnly Property SpecialityType() As AzSpecialityType
        Get
            Return _specialityType
        End Get
    End Property
    Public ReadOnly Property SpecialityTypeTxt As String
        Get
            Return SpecialityType.ToString()
        End Get
    End Property
    Private _specialityType As AzSpecialityType = AzSpecialityType.未定义
    <DisplayName("安装系统类型")>
    Public ReadOnly Property SystemType() As AzSystemType
        Get
            Return _systemType
        End Get
    End Property
    Public ReadOnly Property SystemTypeTxt As String
        Get
            Return SystemType.ToString()
        End Get
    End Property
    Private _systemType As AzSystemType = AzSystemType.未定义
    <DisplayName("管段材质")>
    Public Property SectionMaterial() As String
        Get
            Return _sectionMaterial
        End Get
        Set
            ' The text is cut at the first "-" and trimmed only when "@" appears after the first
            ' character, so "不锈钢管 - DN50@1" becomes "不锈钢管". A value with "@" but no "-" is only
            ' trimmed, and other values are stored unchanged.
            If Not String.IsNullOrEmpty(Value) AndAlso Value.IndexOf("@") > 0 Then
                Dim splitName As String() = Value.Split("-")
                _sectionMaterial = splitName(0).Trim()
            Else
                _sectionMaterial = Value
            End If
            ' The joint type is recomputed on every assignment, replacing any value set earlier
            ' through JunctionType or by the constructor.
            _junctionType = SelectConnection(_sectionMaterial)
        End Set
    End Property
    Private _sectionMaterial As String = String.Empty

    <DisplayName("连接方式")>
    Public Property JunctionType() As String
        Get
            Return _junctionType
        End Get
        Set
            _junctionType = Value
        End Set
    End Property
    Private _junctionType As String = String.Empty
#End Region

    ''' <summary>
    ''' Sets the speciality, then scans the system types ComponentMethod returns for it. The first
    ''' type whose enum name occurs in the category text wins, so the array order sets priority. If
    ''' no name occurs, the given default stays; for example, MatchingSystem(消防, 喷淋) on a category
    ''' naming none of the listed types leaves 喷淋.
    ''' </summary>
    Private Sub MatchingSystem(spectype As AzSpecialityType, defaultSystemType As AzSystemType)
        _specialityType = spectype
        Dim sysTypes As AzSystemType() = ComponentMethod.GetSystemTypes(_specialityType)
        _systemType = defaultSystemType
        For Each sysType As AzSystemType In sysTypes
            If _systemCategory.Contains(sysType.ToString()) Then
                _systemType = sysType
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns 未定义 on no match so callers can try the next speciality. The speciality type is
    ''' overwritten even when nothing matches.
    ''' </summary>
    Private Function MatchingSystem(spectype As AzSpecialityType) As AzSystemType
        _specialityType = spectype
        Dim sysTypes As AzSystemType() = ComponentMethod.GetSystemTypes(_specialityType)
        _systemType = AzSystemType.未定义
        For Each sysType As AzSystemType In sysTypes
            If _systemCategory.Contains(sysType.ToString()) Then
                _systemType = sysType
                Exit For
            End If
        Next
        Return _systemType
    End Function
    Private Sub MatchingVagueSystem(name As String)
        ' A category containing "WetPSP" is set straight to 消防 for both fields, with no scan.
        If name.Contains("WetPSP") Then
            _specialityType = AzSpecialityType.消防
            _systemType = AzSystemType.消防
        Else
            ' The order sets priority. If nothing matches, the speciality is left at
            ' 给排水, the last entry, with system type 未定义.
            Dim systemArray As AzSpecialityType() = {AzSpecialityType.消防, AzSpecialityType.弱电, AzSpecialityType.给排水}
            For Each systemType As AzSpecialityType In systemArray
                If MatchingSystem(systemType) <> AzSystemType.未定义 Then
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the value of the first key that occurs as a substring of the material, so a material
    ''' containing two keys gets whichever the loop reaches first. Some values are full sentences
    ''' rather than bare joint names.
    ''' </summary>
    Private Function SelectConnection(material As String) As String
        Dim connType As String = String.Empty
        Dim connDic As Dictionary(Of String, String) = New Dictionary(Of String, String)
        connDic.Add("焊接钢管", "管道材质为焊接钢管，连接方式为焊接连接")
        connDic.Add("不锈钢管", "管道材质为不锈钢管，连接方式为卡压连接")
        connDic.Add("铸铁排水管", "螺纹连接")
        connDic.Add("塑料排水管", "螺纹连接")
        connDic.Add("铜管", "管道材质为铜管，连接方式为螺纹连接")
        connDic.Add("PE给水管", "管道材质为PE给水管，连接方式为热熔连接")
        connDic.Add("PP给水管", "管道材质为PP给水管，连接方式为热熔连接")
        For Each connPair As KeyValuePair(Of String, String) In connDic
            If material.Contains(connPair.Key) Then
                connType = connPair.Value
                Exit For
            End If
        Next
        ' When no key matches and the category is MEP, 螺纹连接 is the fallback; for any other
        ' category the result is an empty string.
        If SpecialityCategory = AzSpecialityCategory.MEP AndAlso String.IsNullOrEmpty(connType) Then
            connType = "螺纹连接"
        End If
        Return connType
    End Function

End Class
