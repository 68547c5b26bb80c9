' Lets the user choose which floor ranges to use from a checklist, and builds candidate ranges
' from the model's floors. The caller passes ranges in through SetColFloorData. On load, InitFloor
' lists them as "from~to" text and pre-checks those whose start floor falls inside a range already
' held in the shared ChaKanForm.floorCol. OK then writes the checked ranges back into that
' collection. GetFloorData computes ranges on its own: ResolveFloor cuts the floors wherever the
' drawings from GetPaperId change, ResolveFloor1 cuts each of those groups again by element
' category, and the ShouG and union floors are appended as single-floor entries.
Imports System.Windows.Forms
Imports ReportCommonLib
Imports ReportCommonLib.PubJssClass
Imports SqlDbOperating.PaperClass
Imports RevitLib
Imports RevitLib.RevitFloorClass
Imports SqlDbOperating
Public Class FloorFilterFrm

    ''' <summary>
    ''' Holds the ranges that InitFloor shows; it is filled only by SetColFloorData, which keys each
    ''' range by its start floor.
    ''' </summary>
    Private colFloorData As New Collection     'colFloorData楼层集合对象
    ''' <summary>
    ''' Shared by every instance of the form. The first load in the process checks every item, then
    ''' the flag becomes 2, so later loads keep only the checks restored from ChaKanForm.floorCol.
    ''' </summary>
    Public Shared s_indexFlag As Integer = 1
    '设置楼层集合值
    Friend Sub SetColFloorData(ByVal floorDataColl As Collection)

        '   首先清除原有项
        colFloorData.Clear()
        Dim newFloorData As floorFromTo
        For Each col As floorFromTo In floorDataColl
            newFloorData = New floorFromTo
            newFloorData.layerfrom = col.layerfrom
            newFloorData.layerto = col.layerto

            ' The start floor is the key, so two incoming ranges with the same start make
            ' Collection.Add throw.
            colFloorData.Add(newFloorData, col.layerfrom)
        Next
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub BtnFloorAll_Click(sender As Object, e As EventArgs) Handles BtnFloorAll.Click
        SetCheckState(TreeviewFloor, True)
    End Sub

    Private Sub BtnFloorNotAll_Click(sender As Object, e As EventArgs) Handles BtnFloorNotAll.Click
        SetCheckState(TreeviewFloor, False)
    End Sub

    ''' <summary>
    ''' Backs both the select-all and select-none buttons; an empty list returns at once.
    ''' </summary>
    Private Sub SetCheckState(chkListBox As CheckedListBox, state As Boolean)
        If chkListBox.Items.Count = 0 Then Return
        For i As Integer = 0 To chkListBox.Items.Count - 1
            chkListBox.SetItemChecked(i, state)
        Next
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ' ChaKanForm.floorCol is replaced rather than merged: it is cleared, then refilled with
        ' only the checked ranges, so OK with nothing checked leaves it empty.
        ChaKanForm.floorCol.Clear()

        Dim aFloorData As floorFromTo
        Dim layerfrom As Integer     '楼层编号
        Dim layerto As Integer

        For i As Integer = 0 To Me.TreeviewFloor.Items.Count - 1
            If Me.TreeviewFloor.GetItemChecked(i) Then
                ' The ShouG and union items are stored as the single floors SgFloornum and
                ' unionFloorNum instead of being parsed.
                If Me.TreeviewFloor.GetItemText(Me.TreeviewFloor.Items.Item(i)) = ShouG Then
                    layerfrom = SgFloornum
                    layerto = SgFloornum
                ElseIf Me.TreeviewFloor.GetItemText(Me.TreeviewFloor.Items.Item(i)) = union Then
                    layerfrom = unionFloorNum
                    layerto = unionFloorNum
                Else
                    ' Every other item is "from~to" text, and its two ends are taken by
                    ' Getlayerfrom and Getlayerto.
                    layerfrom = Getlayerfrom(Me.TreeviewFloor.GetItemText(Me.TreeviewFloor.Items.Item(i)))
                    layerto = Getlayerto(Me.TreeviewFloor.GetItemText(Me.TreeviewFloor.Items.Item(i)))
                End If
                aFloorData = New floorFromTo
                aFloorData.layerfrom = layerfrom
                aFloorData.layerto = layerto
                ' Added without a key, so duplicate ranges are accepted here, unlike in
                ' colFloorData.
                ChaKanForm.floorCol.Add(aFloorData, )
            End If

        Next
        ' The form is not closed explicitly; setting DialogResult ends the dialog when it was
        ' opened with ShowDialog.
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
    End Sub

    Private Sub FloorFilterFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        InitFloor()
        ' Runs after InitFloor, so on the first load the select-all overrides whatever checks
        ' SetFloorCheck restored.
        If s_indexFlag = 1 Then
            SetCheckState(TreeviewFloor, True)
            s_indexFlag += 1
        End If
    End Sub
    ''' <summary>
    ''' 获取楼层数据
    ''' </summary>
    ''' <returns></returns>
    Public Function GetFloorData() As Collection
        ' Two passes produce "from~to" strings: ResolveFloor groups floors by drawing, and
        ' ResolveFloor1 refines each group. Each string is then parsed back into a floorFromTo.
        Dim colFloor As New Collection
        Dim floors As New ArrayList
        ResolveFloor(floors)
        Dim floors1 As New ArrayList
        ResolveFloor1(floors, floors1)
        Dim leayerfrom As Integer = 0
        Dim layerTo As Integer = 0
        Dim floor As floorFromTo
        floor = New floorFromTo
        For i As Integer = 0 To floors1.Count - 1
            leayerfrom = Getlayerfrom(CStr(floors1(i)))
            layerTo = Getlayerto(CStr(floors1(i)))
            floor = New floorFromTo
            floor.layerfrom = leayerfrom
            floor.layerto = layerTo
            colFloor.Add(floor)
        Next
        ' The ShouG and union floors are always appended last as one-floor ranges, matching how
        ' btnOK_Click maps those two item texts.
        floor = New floorFromTo
        floor.layerfrom = SgFloornum
        floor.layerto = SgFloornum
        colFloor.Add(floor)

        floor = New floorFromTo
        floor.layerfrom = unionFloorNum
        floor.layerto = unionFloorNum
        colFloor.Add(floor)
        Return colFloor
    End Function

    Private Sub InitFloor()
        Me.TreeviewFloor.Items.Clear()

        Dim aFloorD As floorFromTo

        For Each aFloorD In colFloorData
            ' Items are added unchecked. SetFloorCheck and btnOK_Click parse the "from~to"
            ' text back, so its format must stay in step with them.
            Me.TreeviewFloor.Items.Add(String.Format("{0}~{1}", aFloorD.layerfrom, aFloorD.layerto), False)
        Next

        ' Must run after the list is filled, because it checks items by index.
        SetFloorCheck()
    End Sub

    Private Sub SetFloorCheck()
        Dim layerFrom As Integer
        Dim aFloorData As floorFromTo
        Dim layerTo As Integer
        Dim floorNum As String()
        For i As Integer = 0 To Me.TreeviewFloor.Items.Count - 1
            ' Only the text before "~" is used; it is converted implicitly to Integer.
            floorNum = Me.TreeviewFloor.GetItemText(Me.TreeviewFloor.Items.Item(i)).Split({"~"c})
            layerFrom = floorNum(0)
            layerTo = floorNum(0)
            ' Example: an item "3~5" is checked when any stored range covers floor 3, such as 1~4.
            ' A stored range 4~6 alone does not check it.
            For index As Integer = 1 To ChaKanForm.floorCol.Count
                aFloorData = ChaKanForm.floorCol(index)
                '如果区域范围内包含原楼层数据，则默认为选中
                If layerFrom >= aFloorData.layerfrom And layerFrom <= aFloorData.layerto Then
                    Me.TreeviewFloor.SetItemChecked(i, True)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Splits layerform..layerto into runs of consecutive floors with equal GetFloorHeight and adds
    ''' each run as a list item. The code shows -100 as the "基础层" label.
    ''' </summary>
    Private Sub ResolveFloorByFloorHeight(ByVal layerform As Integer, ByVal layerto As Integer)
        ' A one-floor range is added as it is, with -100 shown as "基础层".
        If layerform = layerto Then
            If layerform = -100 Then
                Me.TreeviewFloor.Items.Add("基础层")
            Else
                Me.TreeviewFloor.Items.Add(layerform & "~" & layerto)
            End If
            Exit Sub
        End If
        Dim height As Integer = 0       '层高

        If layerform = -100 Then

            ' The 基础层 joins the run of the lowest model floor only when the two heights match;
            ' otherwise it is listed alone.
            Dim lay As Integer = RevitFloorClass.GetMinLay(m_doc)
            Dim height1 As Integer = GetFloorHeight(-100)
            Dim height2 As Integer = GetFloorHeight(lay)
            If height1 = height2 Then
                layerform = lay
                Dim k As Integer
                ' Extends the 基础层 run upward. The first floor whose height differs ends the run at
                ' k-1 and becomes the start of the next run. If every floor up to layerto matches,
                ' one "基础层~layerto" item covers them all.
                For k = layerform To layerto
                    If height1 = GetFloorHeight(k) Then
                        If k = layerto Then
                            Me.TreeviewFloor.Items.Add("基础层" & "~" & layerto)
                            Exit Sub
                        End If
                        Continue For
                    Else
                        Me.TreeviewFloor.Items.Add("基础层" & "~" & k - 1)
                        layerform = k
                        Exit For
                    End If
                Next

                ' For each start j, m scans upward while heights stay equal. At the first
                ' differing m, "j~m-1" is added and j is set to m-1, so the loop step moves to m.
                ' When m runs past layerto, the last run "j~layerto" is added. Example: heights
                ' 3,3,4,4,4 for floors 1..5 give "1~2" and "3~5".
                For j As Integer = layerform To layerto
                    height1 = GetFloorHeight(j)
                    Dim m As Integer = 0
                    For m = j + 1 To layerto
                        If height1 = GetFloorHeight(m) Then
                            Continue For
                        Else
                            Me.TreeviewFloor.Items.Add(j & "~" & m - 1)
                            j = m - 1
                            Exit For
                        End If
                    Next
                    If m > layerto Then
                        Me.TreeviewFloor.Items.Add(j & "~" & layerto)
                        Exit For
                    End If
                Next
            Else

                Me.TreeviewFloor.Items.Add("基础层")
                layerform = lay
                For k As Integer = layerform To layerto
                    ' Floor 0 is never used as a run start.
                    If k = 0 Then
                        Continue For
                    End If

                    height1 = GetFloorHeight(k)
                    Dim m As Integer = 0
                    For m = k + 1 To layerto
                        If height1 = GetFloorHeight(m) Then
                            Continue For
                        Else
                            Me.TreeviewFloor.Items.Add(k & "~" & m - 1)
                            k = m - 1
                            Exit For
                        End If
                    Next
                    If m > layerto Then
                        Me.TreeviewFloor.Items.Add(k & "~" & layerto)
                        Exit For
                    End If
                Next


            End If

        Else
            ' A range not starting at -100 is grouped the same way, with no 基础层 item.
            Dim height2 As Integer = 0
            For j As Integer = layerform To layerto
                If j = 0 Then
                    Continue For
                End If

                height2 = GetFloorHeight(j)
                Dim m As Integer = 0
                For m = j + 1 To layerto
                    If height2 = GetFloorHeight(m) Then
                        Continue For
                    Else
                        Me.TreeviewFloor.Items.Add(j & "~" & m - 1)
                        j = m - 1
                        Exit For
                    End If
                Next

                If m > layerto Then
                    Me.TreeviewFloor.Items.Add(j & "~" & layerto)
                    Exit For
                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Walks the model floors from lowest to highest, skipping 0. A group is cut whenever its start
    ''' floor, fromlay, lies outside the layerfrom..layerTo of the floor's type 1, 2 or 3 paper. The
    ''' checks run in that order, and the first one that fails closes the group at i-1 and starts a
    ''' new group at i.
    ''' </summary>
    Private Sub ResolveFloor(ByRef floors As ArrayList)
        floors.Clear()
        Dim minLay As Integer = RevitFloorClass.GetMinLay(m_doc)
        Dim maxlay As Integer = RevitFloorClass.GetMaxLay(m_doc)
        ' -100 marks a group that began at the 基础层; the first cut replaces it with a real floor
        ' number.
        Dim fromlay As Integer = -100
        Dim Paperid1 As Integer = 0
        Dim layerfrom As Integer = 0
        Dim layerTo As Integer = 0
        For i As Integer = minLay To maxlay
            If i = 0 Then
                Continue For
            End If
            Paperid1 = GetPaperId(1, i)
            layerfrom = Getlayerfrom(Paperid1)
            layerTo = Getlayerto(Paperid1)
            ' Example: for floors 1..4 whose papers cover 1~2 and 3~4, i=1 cuts against -100 and
            ' adds "基础层". At i=3, fromlay 1 is outside 3~4, so "1~2" is added. At i=4, the
            ' top-floor branch adds "3~4".
            If layerfrom > fromlay Or layerTo < fromlay Then
                If fromlay = -100 Then
                    If i = minLay Then
                        floors.Add("基础层")
                    Else
                        floors.Add("基础层" & "~" & i - 1)
                    End If
                Else
                    If i - 1 > fromlay Then
                        ' Floor 0 is skipped, so a group that would end at 0 ends at -1 instead
                        ' (i-2). If the group started at -1, it is written as that single floor.
                        If i - 1 = 0 Then
                            If fromlay < -1 Then floors.Add(fromlay & "~" & i - 2) Else floors.Add(CStr(fromlay))
                        Else
                            floors.Add(fromlay & "~" & i - 1)
                        End If
                    Else
                        floors.Add(CStr(fromlay))
                    End If
                End If
                fromlay = i
                ' A cut on the top floor leaves a one-floor group that the end-of-range branch
                ' below never reaches, so it is added here.
                If i = maxlay Then
                    floors.Add(CStr(fromlay))
                End If

                Continue For
            End If
            Paperid1 = GetPaperId(2, i)
            layerfrom = Getlayerfrom(Paperid1)
            layerTo = Getlayerto(Paperid1)
            If layerfrom > fromlay Or layerTo < fromlay Then
                If fromlay = -100 Then
                    If i = minLay Then
                        floors.Add("基础层")
                    Else
                        floors.Add("基础层" & "~" & i - 1)
                    End If
                Else
                    If i - 1 > fromlay Then
                        floors.Add(fromlay & "~" & i - 1)
                    Else
                        floors.Add(CStr(fromlay))
                    End If
                End If
                fromlay = i
                If i = maxlay Then
                    floors.Add(CStr(fromlay))
                End If
                Continue For
            End If
            Paperid1 = GetPaperId(3, i)
            layerfrom = Getlayerfrom(Paperid1)
            layerTo = Getlayerto(Paperid1)
            If layerfrom > fromlay Or layerTo < fromlay Then
                If fromlay = -100 Then
                    If i = minLay Then
                        floors.Add("基础层")
                    Else
                        floors.Add("基础层" & "~" & i - 1)
                    End If
                Else
                    If i - 1 > fromlay Then
                        floors.Add(fromlay & "~" & i - 1)
                    Else
                        floors.Add(CStr(fromlay))
                    End If
                End If
                fromlay = i
                If i = maxlay Then
                    floors.Add(CStr(fromlay))
                End If
                Continue For
            End If

            ' No cut happened on the top floor, so the open group is closed at maxlay.
            If i = maxlay Then
                If fromlay = -100 Then
                    floors.Add("基础层" & "~" & i)
                Else
                    floors.Add(fromlay & "~" & i)
                End If
                Continue For
            End If

        Next
    End Sub

    ''' <summary>
    ''' Refines each group from ResolveFloor by walking its floors. It cuts again wherever the group
    ''' start falls outside the range that GetTQDByFloorNum reports for 框架柱, 砼墙 and 梁板, checked in
    ''' that order. Cuts and output strings follow the same rules as ResolveFloor.
    ''' </summary>
    Private Sub ResolveFloor1(ByVal oldfloors As ArrayList, ByRef floors As ArrayList)
        floors.Clear()
        Dim layerfrom1 As Integer = 0
        Dim layerTo1 As Integer = 0

        Dim fromlay As Integer = -100
        Dim layerfrom As Integer = 0
        Dim layerTo As Integer = 0

        Dim layerfrom2 As Integer = 0
        Dim layerTo2 As Integer = 0
        For z = 0 To oldfloors.Count - 1
            layerfrom1 = Getlayerfrom(CStr(oldfloors(z)))
            layerTo1 = Getlayerto(CStr(oldfloors(z)))

            ' The start comes from the group itself, so a floor begins a new group only when a
            ' category range leaves that start out.
            fromlay = layerfrom1

            If layerfrom1 = -100 Then
                ' A group starting at -100 is walked from the lowest model floor.
                layerfrom1 = RevitFloorClass.GetMinLay(m_doc)
            End If

            ' An inverted range yields a single "基础层" item and is not walked.
            If layerfrom1 > layerTo1 Then
                floors.Add("基础层")
                Continue For
            End If

            ' Floor 0 is never walked, so a group ending at 0 ends at -1.
            If layerTo1 = 0 Then
                layerTo1 = -1
            End If

            '遍历所有的楼层
            For i = layerfrom1 To layerTo1
                If i = 0 Then
                    Continue For
                End If
                GetTQDByFloorNum("框架柱", i, layerfrom, layerTo)
                ' A start of 0 from GetTQDByFloorNum is read as no range for that category. Using
                ' the whole group in its place keeps that category from cutting.
                If layerfrom = 0 Then
                    layerfrom = layerfrom1
                    layerTo = layerTo1
                End If
                If layerfrom > fromlay Or layerTo < fromlay Then
                    If fromlay = -100 Then
                        If i = layerfrom1 Then
                            floors.Add("基础层")
                        Else
                            floors.Add("基础层" & "~" & i - 1)
                        End If
                    Else
                        If i - 1 > fromlay Then
                            floors.Add(fromlay & "~" & i - 1)
                        Else
                            floors.Add(CStr(fromlay))
                        End If
                    End If
                    fromlay = i

                    ' A cut on the group's last floor is written out here, because the end branch
                    ' below is skipped.
                    If i = layerTo1 Then
                        floors.Add(CStr(fromlay))
                    End If

                    Continue For
                End If

                GetTQDByFloorNum("砼墙", i, layerfrom, layerTo)
                If layerfrom = 0 Then
                    layerfrom = layerfrom1
                    layerTo = layerTo1
                End If
                If layerfrom > fromlay Or layerTo < fromlay Then
                    If fromlay = -100 Then
                        If i = layerfrom1 Then
                            floors.Add("基础层")
                        Else
                            floors.Add("基础层" & "~" & i - 1)
                        End If
                    Else
                        If i - 1 > fromlay Then
                            floors.Add(fromlay & "~" & i - 1)
                        Else
                            floors.Add(CStr(fromlay))
                        End If
                    End If
                    fromlay = i
                    If i = layerTo1 Then
                        floors.Add(CStr(fromlay))
                    End If

                    Continue For
                End If


                GetTQDByFloorNum("梁板", i, layerfrom, layerTo)
                If layerfrom = 0 Then
                    layerfrom = layerfrom1
                    layerTo = layerTo1
                End If
                If layerfrom > fromlay Or layerTo < fromlay Then
                    If fromlay = -100 Then
                        If i = layerfrom1 Then
                            floors.Add("基础层")
                        Else
                            floors.Add("基础层" & "~" & i - 1)
                        End If
                    Else
                        If i - 1 > fromlay Then
                            floors.Add(fromlay & "~" & i - 1)
                        Else
                            floors.Add(CStr(fromlay))
                        End If
                    End If
                    fromlay = i
                    If i = layerTo1 Then
                        floors.Add(CStr(fromlay))
                    End If

                    Continue For
                End If


                ' No cut on the last floor, so the open group is closed at layerTo1.
                If i = layerTo1 Then
                    If fromlay = -100 Then
                        floors.Add("基础层" & "~" & i)
                    Else
                        floors.Add(fromlay & "~" & i)
                    End If
                    Continue For
                End If
            Next
        Next
    End Sub

End Class
