' Lets the user remove project systems from a specialty tree, either the children of the selected
' node or those under every base-type node of the specialty named by the active tab. The caller
' sets TabPageName, CurrentTreeNode and the matching system manager before the buttons are used.
' Both click handlers ask for confirmation and then call ClearNode. ClearNode groups child system
' IDs by specialty type and drops every ID that a configured classification item reports. It then
' deletes the child systems whose IDs remain, picking the system class from TabPageName.
Imports Autodesk.Revit.DB
Imports AZCommInit
Imports RaldaZa.Az3D.Base
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData

Public Class SpecialtySystemNodeClearFrm

    Private mDoc As Document
    Private _elecSystemManager As AzSystemManager
    Private _hvacSystemManager As AzSystemManager
    Private _plumbingSystemManager As AzSystemManager
    Public Property ElecSystemManager As AzSystemManager
        Get
            Return _elecSystemManager
        End Get
        Set(value As AzSystemManager)
            _elecSystemManager = value
        End Set
    End Property
    Public Property PlumbingSystemManager As AzSystemManager
        Get
            Return _plumbingSystemManager
        End Get
        Set(value As AzSystemManager)
            _plumbingSystemManager = value
        End Set
    End Property
    Public Property HvacSystemManager As AzSystemManager
        Get
            Return _hvacSystemManager
        End Get
        Set(value As AzSystemManager)
            _hvacSystemManager = value
        End Set
    End Property
    ''' <summary>
    ''' Must equal one of the three tab captions tested below; any other value makes the specialty
    ''' button iterate nothing and ClearNode delete nothing, though the completion message still
    ''' appears.
    ''' </summary>
    Public Property TabPageName As String
    Public Property CurrentTreeNode As AzSystemBase

    Public Sub New(doc As Document)

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        mDoc = doc
    End Sub

    Private Sub sbtnClerNode_Click(sender As Object, e As EventArgs) Handles sbtnClerNode.Click
        If MsgBox("您确定要执行此操作吗？", vbOKCancel, "提示") = vbOK Then
            ' A missing node or one without children ends the handler after the confirmation, with
            ' no completion message.
            If CurrentTreeNode Is Nothing OrElse CurrentTreeNode.ChildDatas.Count = 0 Then Return
            ClearNode(CurrentTreeNode)
            MsgBox("操作执行完毕", vbOKOnly, "提示")
        End If
    End Sub

    ''' <summary>
    ''' Clears every base-type node returned by the manager that matches the active tab; the three
    ''' branches differ only in which manager they read.
    ''' </summary>
    Private Sub sbtnClearSpercialty_Click(sender As Object, e As EventArgs) Handles sbtnClearSpercialty.Click
        If MsgBox("您确定要执行此操作吗？", vbOKCancel, "提示") = vbOK Then
            Select Case TabPageName
                Case "电气"
                    For Each dataNode In ElecSystemManager.GetAllDatas(False)
                        If dataNode.IsBaseType Then
                            ClearNode(dataNode)
                        End If
                    Next

                Case "给排水"
                    For Each dataNode In PlumbingSystemManager.GetAllDatas(False)
                        If dataNode.IsBaseType Then
                            ClearNode(dataNode)
                        End If
                    Next

                Case "暖通"
                    For Each dataNode In HvacSystemManager.GetAllDatas(False)
                        If dataNode.IsBaseType Then
                            ClearNode(dataNode)
                        End If
                    Next

            End Select

            MsgBox("操作执行完毕", vbOKOnly, "提示")
        End If
    End Sub

    ''' <summary>
    ''' Candidate IDs are gathered per specialty type and then narrowed by each classification item,
    ''' so only systems that no query reports are deleted. Example: a group holds A, B and C and its
    ''' item lists X and Y; if X reports A and Y reports B, only C reaches allSystIDWhere and is
    ''' deleted.
    ''' </summary>
    Private Sub ClearNode(treeNode As AzSystemBase)
        Dim dic As New Dictionary(Of String, List(Of String))
        Dim systList As List(Of String)

        '按照专业类型将数据行分组
        For Each dataNode As AzSystemBase In treeNode.ChildDatas
            ' Children whose specialty type is 0 are never candidates, so they are always kept.
            If dataNode.SpecialityType = 0 Then
                Continue For
            End If

            ' Keys are the specialty type as text because they are matched against
            ' SpecialtyItem.Name below; an ID repeated within a group is stored once.
            If dic.ContainsKey(dataNode.SpecialityType.ToString()) Then
                systList = dic(dataNode.SpecialityType.ToString())
            Else
                systList = New List(Of String)
                dic.Add(dataNode.SpecialityType.ToString(), systList)
            End If

            If Not systList.Contains(dataNode.ID) Then
                systList.Add(dataNode.ID)
            End If
        Next

        '找出每个类型下面不满足所有分类项目的系统
        Dim allSystIDWhere As New List(Of String)
        For Each item In dic

            Dim spItem As SpecialtyItem = CommInit.AzXmlConfig3D.SpecialtysByCptTypeList.FirstOrDefault(Function(x) x.Name = item.Key)
            Dim cpts As List(Of String) = spItem.ClassificationItemList.Select(Function(x) x.Name).ToList()
            Dim removeItems As List(Of String) = item.Value

            ' Each query receives only the IDs still left, and the loop stops early once every
            ' candidate has been reported.
            For Each cptName In cpts
                Dim systIDList As IList(Of String) = CommInit.PropertyOperate.ExistSystIdWhereByTypeName(item.Key, cptName, removeItems)
                removeItems = removeItems.Except(systIDList).ToList()
                If removeItems.Count = 0 Then
                    Exit For
                End If
            Next

            ' IDs that survived every query of this group are marked for deletion.
            allSystIDWhere.AddRange(removeItems)
        Next

        '根据系统ID删除系统
        Dim deleteSysts As List(Of Object) = New List(Of Object)()
        ' Only children of the class tied to the active tab are checked, so IDs in allSystIDWhere
        ' that belong to other classes are ignored.
        Select Case TabPageName
            Case "电气"
                Dim cpts = treeNode.GetChildDatas(GetType(ElectricProjectSystem))
                For Each dataNode As AzSystemBase In cpts
                    If allSystIDWhere.Contains(dataNode.ID.ToString()) Then
                        deleteSysts.Add(dataNode)
                    End If
                Next
                ' Matches are collected first, so the scan over cpts finishes before any Delete or
                ' Remove call runs; each system is deleted and then removed.
                For Each dataNode As ElectricProjectSystem In deleteSysts
                    dataNode.Delete()
                    dataNode.Remove(False)
                Next
            Case "给排水"
                Dim cpts = treeNode.GetChildDatas(GetType(PlumbingProjectSystem))
                For Each dataNode As AzSystemBase In cpts
                    If allSystIDWhere.Contains(dataNode.ID.ToString()) Then
                        deleteSysts.Add(dataNode)
                    End If

                Next
                For Each dataNode As PlumbingProjectSystem In deleteSysts
                    dataNode.Delete()
                    dataNode.Remove(False)
                Next
            Case "暖通"

                Dim cpts = treeNode.GetChildDatas(GetType(HvacProjectSystem))
                For Each dataNode As AzSystemBase In cpts
                    If allSystIDWhere.Contains(dataNode.ID.ToString()) Then
                        deleteSysts.Add(dataNode)
                    End If
                Next
                For Each dataNode As HvacProjectSystem In deleteSysts
                    dataNode.Delete()
                    dataNode.Remove(False)
                Next

            Case Else

        End Select

    End Sub

    Private Sub RemoveNode(dataType As Type)
    End Sub

End Class
