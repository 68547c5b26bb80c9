' Groups settings collections into one plain container: string sets of type names and names to
' ignore, name-to-number maps for rooms and regions, a number-to-number color map, keyword rule
' pairs, color entries and clear height data rows. Each backing field starts as an empty
' collection, so a new instance never returns Nothing until a setter assigns it. Every getter
' hands back the same instance it holds, so callers edit settings in place. Setters replace that
' instance without copying or null checks.
Imports System.Collections.Generic

Public Class ClearHightSetting
    ''' <summary>
    ''' The HashSet uses the default string comparer, so membership checks are case-sensitive.
    ''' </summary>
    Private _clearHightTypeSetting As HashSet(Of String) = New HashSet(Of String)()
    Public Property ClearHightTypeSetting As HashSet(Of String)
        Get
            Return _clearHightTypeSetting
        End Get
        Set(value As HashSet(Of String))
            _clearHightTypeSetting = value
        End Set
    End Property

    ''' <summary>
    ''' Keys are compared case-sensitively, and reading a missing key through the indexer throws, so
    ''' callers need ContainsKey or TryGetValue.
    ''' </summary>
    Private _clearHightRoomSetting As Dictionary(Of String, Double) = New Dictionary(Of String, Double)()
    Public Property ClearHightRoomSetting As Dictionary(Of String, Double)
        Get
            Return _clearHightRoomSetting
        End Get
        Set(value As Dictionary(Of String, Double))
            _clearHightRoomSetting = value
        End Set
    End Property

    Private _clearHightRegionSetting As Dictionary(Of String, Double) = New Dictionary(Of String, Double)()
    ''' <summary> 防火分区的名称房间的名称 </summary>
    Public Property ClearHeightRegionSetting As Dictionary(Of String, Double)
        Get
            Return _clearHightRegionSetting
        End Get
        Set(value As Dictionary(Of String, Double))
            _clearHightRegionSetting = value
        End Set
    End Property

    Private _ignoreClearHightName As HashSet(Of String) = New HashSet(Of String)()
    Public Property IgnoreClearHightName As HashSet(Of String)
        Get
            Return _ignoreClearHightName
        End Get
        Set(value As HashSet(Of String))
            _ignoreClearHightName = value
        End Set
    End Property

    ''' <summary> 净高配色 </summary>
    Private _userHightColor As Dictionary(Of Double, Double) = New Dictionary(Of Double, Double)()
    ''' <summary>
    ''' Keys are Doubles matched by exact equality, so a computed value that differs only in its
    ''' last bits will not find its entry.
    ''' </summary>
    Public Property UserHightColor As Dictionary(Of Double, Double)
        Get
            Return _userHightColor
        End Get
        Set(value As Dictionary(Of Double, Double))
            _userHightColor = value
        End Set
    End Property

''' <summary> 防火分区的名称 </summary>
Private _lisRegionKeyWordRule As List(Of KeyValuePair(Of String, String)) = New List(Of KeyValuePair(Of String, String))
''' <summary>
''' Reads and writes _lisRoomKeyWordRule, which is declared further down; the field just above backs
''' lisRegionKeyWordRule instead.
''' </summary>
Public Property lisRoomKeyWordRule As List(Of KeyValuePair(Of String, String))
Get
Return _lisRoomKeyWordRule
End Get
Set(ByVal value As List(Of KeyValuePair(Of String, String)))
_lisRoomKeyWordRule = value
End Set
End Property

Private _lisRoomKeyWordRule As List(Of KeyValuePair(Of String, String)) = New List(Of KeyValuePair(Of String, String))
''' <summary>
''' Unlike the dictionaries, these pair lists allow repeated keys and keep their insertion order.
''' </summary>
Public Property lisRegionKeyWordRule As List(Of KeyValuePair(Of String, String))
Get
Return _lisRegionKeyWordRule
End Get
Set(ByVal value As List(Of KeyValuePair(Of String, String)))
_lisRegionKeyWordRule = value
End Set
End Property


    Private _ColorSetting As List(Of DataClass) = New List(Of DataClass)()
    Public Property ColorSetting As List(Of DataClass)
        Get
            Return _ColorSetting
        End Get
        Set(value As List(Of DataClass))
            _ColorSetting = value
        End Set
    End Property

    Private _ClearHeightData As List(Of EntityHeightSettingForm.ClearHeightData) = New List(Of EntityHeightSettingForm.ClearHeightData)()
    Public Property ClearHeightDatas As List(Of EntityHeightSettingForm.ClearHeightData)
        Get
            Return _ClearHeightData
        End Get
        Set(value As List(Of EntityHeightSettingForm.ClearHeightData))
            _ClearHeightData = value
        End Set
    End Property
End Class
