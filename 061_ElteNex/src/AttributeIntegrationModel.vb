' Builds a component filter from string key/value pairs and collects the hash ids of the
' components that match it. The constructor maps each key to the inherited property of the same
' name. Enum values are parsed, and a loop id is resolved to its system name through the
' document's electrical, plumbing or HVAC system manager. HashIDList then grows and shrinks
' through AddHashId and RemoveHashId, and never holds a duplicate.
Imports RaldaZa.Az3D.Base.AzData
Imports RaldaZa.AzBase3D

''' <summary>
''' 构件属性一体化模型,主要用于封装传入的属性信息,找到符合高亮条件的构件的id列表
''' </summary>
''' <remarks></remarks>
Public Class AttributeIntegrationModel
    Inherits CptBaseModel
    ''' <summary>
    ''' 符合高亮条件的构件hashId列表
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property HashIDList As List(Of Integer)
    ''' <summary>
    ''' Kept so that GetSystemLoopName can reach the system managers while the constructor runs.
    ''' </summary>
    Private _document3D As ProjectDocument3D

    Public Sub New(document3D As ProjectDocument3D, dicAttr As IDictionary(Of String, String))
        _hashIDList = New List(Of Integer)
        _document3D = document3D
        ' Keys that match none of the six property names are skipped. Enumeration order matters:
        ' SystemLoopName is resolved against whatever SpecialtyType holds at that moment, and a
        ' later SystemType key overwrites SpecialtyType. Enum.Parse throws on an unknown name.
        For Each item In dicAttr
            Select Case item.Key
                Case NameOf(CptBaseModel.SpecialtyType)
                    SpecialtyType = CType([Enum].Parse(GetType(AzSpecialityType), item.Value), AzSpecialityType)
                Case NameOf(CptBaseModel.SystemType)
                    SystemType = CType([Enum].Parse(GetType(AzSystemType), item.Value), AzSystemType)
                Case NameOf(CptBaseModel.LevelNumber)
                    LevelNumber = item.Value
                Case NameOf(CptBaseModel.CptType)
                    CptType = item.Value
                Case NameOf(CptBaseModel.CptName)
                    CptName = item.Value
                Case NameOf(CptBaseModel.SystemLoopName)
                    SystemLoopName = GetSystemLoopName(item.Value)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Specialties outside the three groups, including 未定义, return "无" without reading loopId. For
    ''' the others, loopId must convert with CInt, e.g. "12" looks up id 12.
    ''' </summary>
    Private Function GetSystemLoopName(loopId As String) As String
        Dim loopName = "无"
        Select Case SpecialtyType
            Case AzSpecialityType.ElecLight, AzSpecialityType.ElecPower
                loopName = _document3D.ElecSystemManager.GetDataByID(CInt(loopId)).Name
            Case AzSpecialityType.WaterCold, AzSpecialityType.WaterHot, AzSpecialityType.WaterDrainage, AzSpecialityType.WaterReuse
                loopName = _document3D.PlumSystemManager.GetDataByID(CInt(loopId)).Name
            Case AzSpecialityType.HvacAC, AzSpecialityType.HvacDuct
                loopName = _document3D.HvacSystemManager.GetDataByID(CInt(loopId)).Name
        End Select
        Return loopName
    End Function

    ''' <summary>
    ''' Keeps ids unique, so adding 5 twice leaves a single entry.
    ''' </summary>
    Public Sub AddHashId(id As Integer)
        If HashIDList.Contains(id) = False Then
            HashIDList.Add(id)
        End If
    End Sub
    Public Sub RemoveHashId(id As Integer)
        If HashIDList.Contains(id) Then
            HashIDList.Remove(id)
        End If
    End Sub
End Class
