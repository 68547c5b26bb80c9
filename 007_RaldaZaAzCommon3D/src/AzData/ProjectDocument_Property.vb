' Keeps each component's user bill and quota choices up to date for immediate display: each
' updater sets one half of the shared _userComponentMatchs entry, keeps the other half, and
' removes the entry once both halves are empty.
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzBase3D.Document

Namespace AzData

    Partial Public Class ProjectDocument

        '电气工程各专业系统信息
        Private ReadOnly _electricSystemManager As AzSystemManager
        '暖通工程各专业系统信息
        Private ReadOnly _hvacSystemManager As AzSystemManager
        '给排水工程各专业系统信息
        Private ReadOnly _plumSystemManager As AzSystemManager

        ''' <summary>
        ''' 提供给视图中立即操作，达到即时显示的效果
        ''' </summary>
        ''' <param name="propertyId"></param>
        ''' <param name="billData"></param>
        ''' <remarks></remarks>
        Friend Sub UpdateUserBillMatch(propertyId As Integer, billData As BillItemData)
            Dim billId As Integer = 0
            ' Nothing clears the bill choice, and the entry is removed when its quota ids are also
            ' Nothing; a new entry is created only for a positive bill id.
            If billData IsNot Nothing Then billId = billData.ID

            If _userComponentMatchs.ContainsKey(propertyId) Then
                Dim kvr = _userComponentMatchs(propertyId)
                If billId = 0 AndAlso kvr.Value Is Nothing Then
                    _userComponentMatchs.Remove(propertyId)
                Else
                    _userComponentMatchs(propertyId) = New KeyValuePair(Of Integer, Integer())(billId, kvr.Value)
                End If
            Else
                If billId > 0 Then
                    _userComponentMatchs.Add(propertyId, New KeyValuePair(Of Integer, Integer())(billId, Nothing))
                End If
            End If
        End Sub

        ''' <summary>
        ''' 提供给视图中立即操作，达到即时显示的效果
        ''' </summary>
        ''' <param name="propertyId"></param>
        ''' <param name="quotaDatas"></param>
        ''' <remarks></remarks>
        Friend Sub UpdateUserQuotaMatch(propertyId As Integer, quotaDatas As IEnumerable(Of QuotaItemData))
            Dim quotaIds As Integer() = Nothing
            ' Nothing or an empty sequence clears the quota choice to Nothing, and the entry is
            ' removed when its bill id is also 0; an entry is created only when there are quota
            ' ids. Example: {4, 6} beside bill 5 gives (5, {4, 6}).
            If quotaDatas IsNot Nothing AndAlso quotaDatas.Count > 0 Then
                quotaIds = quotaDatas.Select(Function(quotaData) quotaData.ID).ToArray()
            End If

            If _userComponentMatchs.ContainsKey(propertyId) Then
                Dim kvr = _userComponentMatchs(propertyId)
                If quotaIds Is Nothing AndAlso kvr.Key = 0 Then
                    _userComponentMatchs.Remove(propertyId)
                Else
                    _userComponentMatchs(propertyId) = New KeyValuePair(Of Integer, Integer())(kvr.Key, quotaIds)
                End If
            Else
                If quotaIds IsNot Nothing Then
                    _userComponentMatchs.Add(propertyId, New KeyValuePair(Of Integer, Integer())(0, quotaIds))
                End If
            End If
        End Sub

    End Class
End Namespace
