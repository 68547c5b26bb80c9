' Keeps per-key records of elements whose rebar has already been generated. ProcessedCPTManager
' maps a string key to an EffectiveCPT and keeps the first record stored under a key. Each
' EffectiveCPT collects calculated elements with their host element ids, a list of locked ids and
' unclassified elements, and formats those ids as comma-separated text.
Imports Autodesk.Revit.DB
Namespace RevitCalcManager
Public Class ProcessedCPTManager

    ''' <summary>
    ''' Lookup is by exact key; AddProcessedCPT ignores a key already present, so a stored record is
    ''' never replaced.
    ''' </summary>
    Private _ProcessedCPTeDic As Dictionary(Of String, EffectiveCPT) '已经生成钢筋的构件集
    Sub New()
        _ProcessedCPTeDic = New Dictionary(Of String, EffectiveCPT)()
    End Sub

    ''' <summary>
    ''' Returns True and sets cptData when the key exists; otherwise returns False and leaves
    ''' cptData as passed in.
    ''' </summary>
    Public Function GetProcessedCPT(procKey As String, ByRef cptData As EffectiveCPT) As Boolean
        If _ProcessedCPTeDic.ContainsKey(procKey) Then
            cptData = _ProcessedCPTeDic(procKey)
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub AddProcessedCPT(procKey As String, cptData As EffectiveCPT)
        If Not _ProcessedCPTeDic.ContainsKey(procKey) Then
            _ProcessedCPTeDic.Add(procKey, cptData)
        End If
    End Sub



End Class

Public Class EffectiveCPT
    ''' <summary>
    ''' Maps each calculated element's integer id to its host ids.
    ''' </summary>
    Private AllCalHost As Dictionary(Of Integer, List(Of Integer)) = New Dictionary(Of Integer, List(Of Integer))

    ''' <summary>
    ''' 计算构件集合
    ''' </summary>
    Public Property CalElems As List(Of Element) = New List(Of Element)

    Private AllLockId As List(Of Integer) = New List(Of Integer)


    ''' <summary>
    ''' 未分类的构件集合
    ''' </summary>
    Private _UnClassifyList As List(Of Element) = New List(Of Element)

    ''' <summary>
    ''' Dictionary.Add throws on an element id already present, and by then the element has already
    ''' been appended to CalElems.
    ''' </summary>
    Public Sub Add(pEle As Element, list As List(Of Integer))
        CalElems.Add(pEle)
        AllCalHost.Add(pEle.Id.IntegerValue, list)
    End Sub
    ''' <summary>
    ''' True when no element has been added through Add; lock ids and unclassified elements don't
    ''' count.
    ''' </summary>
    Public Function IsNothing() As Boolean
        If AllCalHost.Count = 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Joins one element's host ids with ", ", so [12, 34] gives "12, 34"; an unknown id or an
    ''' empty host list yields Nothing, not an empty string.
    ''' </summary>
    Public Function GetHostStr(id As Integer) As String
        Dim list As List(Of Integer) = Nothing
        Dim result As String = Nothing
        If AllCalHost.TryGetValue(id, list) Then
            For Each pid As Integer In list
                Dim tempStr As String = pid.ToString
                If String.IsNullOrWhiteSpace(result) Then
                    result = tempStr
                Else
                    result = result & ", " & tempStr
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Flattens the host lists of all elements into ElementIds; a host shared by several elements
    ''' appears once per element.
    ''' </summary>
    Public Function GetAllHostId() As List(Of ElementId)
        Dim result As List(Of ElementId) = New List(Of ElementId)
        For Each calHost As KeyValuePair(Of Integer, List(Of Integer)) In AllCalHost
            For Each pId As Integer In calHost.Value
                result.Add(New ElementId(pId))
            Next
        Next
        Return result
    End Function


    Public Sub AddLockIds(list As List(Of Integer))
        Me.AllLockId.AddRange(list)
    End Sub

    ''' <summary>
    ''' Uses the same formatting as GetHostStr over all lock ids, but returns an empty string when
    ''' there are none.
    ''' </summary>
    Public Function GetAllLockStr() As String
        Dim result As String = ""
        For Each pId As Integer In Me.AllLockId
            Dim tempStr As String = pId.ToString
            If result = "" Then
                result = tempStr
            Else
                result = result & ", " & tempStr
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' 未分类的构件集合
    ''' </summary>
    Public ReadOnly Property UnClassifyList As List(Of Element)
        Get
            Return _UnClassifyList
        End Get
    End Property

    Public Sub AddUnClassifyEle(ele As Element)
        UnClassifyList.Add(ele)
    End Sub
End Class
End Namespace
