' Builds the rows of the girder rebar grid from Revit girder elements and pushes edits made in the
' grid back to the model. GetGridDataSource turns a collection of girder info into one header row
' plus one row per segment model. Single cell edits, the batch fill menu and UpdataPFSR find the
' rebar elements to change, mostly through GetPfsrEle by node number and the "GJ" property, and
' pass them to Revit as an UpdatePFSR external event. IsBatchUpdate is shared state: while
' MenuItem_Click fills a column, updateColumnValue returns at once, and a Finally block clears the
' flag.
Imports System.Collections.ObjectModel
Imports System.Windows.Controls.Primitives
Imports Autodesk.Revit.DB

Imports Autodesk.Revit.UI
Imports DevExpress.Utils

Imports DevExpress.Xpf.Grid
Imports System.Windows.Media.Animation

Imports Autodesk.Revit
Imports System.Windows.Controls
Imports System.Windows
Imports CadLib
Imports DataStructureLib

Imports RevitLib

Imports Graphics2DLib
Imports GraphicsMathLib
Imports RegexLib


Imports RebarFunc

Imports CreateRebar

Partial Public Class GirderBandedGridViewWpf
    Inherits UserControl
    Implements IDockablePaneProvider


    Public Function GetGridDataSource(doc As Document, ByVal reobj As Collection) As List(Of NewPFBGCalss)

        ' An empty collection gives an empty list, so the grid gets no header row; everything
        ' below reads item 1 and needs at least one entry.
        If reobj.Count = 0 Then
            Return New List(Of NewPFBGCalss)
        End If


        ' The Collection is 1-based, so item 1 is the first girder; its instance provides the
        ' header row and the "BeamEdited" property.
        Dim cEle As RebarFunc.DB.CInstance = RebarFunc.DB.CElementCreate.CreateCInstance(doc, CType(reobj.Item(1), NewGriderInfo).Obj.element, Nothing)

        Dim BeamEditedValue As String = cEle.GetProItemValueByName("BeamEdited") '是否被编辑


        Dim Poly As GraphicsBlock = Graphics2D.GetGirderSectionAreaGraphy(doc, CType(reobj.Item(1), NewGriderInfo).Obj.element)
        Dim GirderType As String = GraphicsMathLib.SameGraphyClass.GetJMType(Poly)
        ' The BeamEdited checkbox can only be changed by the user for this one section type; for
        ' any other section it is disabled but still synced from the stored property below.
        If GirderType = "混凝土现浇Ⅳ型截面_2" Then
            BeamEditedCheck.IsEnabled = True
        Else
            BeamEditedCheck.IsEnabled = False
        End If



        If Not String.IsNullOrWhiteSpace(BeamEditedValue) Then

            ' IsCheckEnable is false while the checkbox is set from code, so the change can be
            ' told apart from a user click, and it is set back to true afterwards.
            IsCheckEnable = False
            ' "是" checks the box and clears CheckEdit1, so the two boxes are never both checked
            ' after this sync; "否" only unchecks it.
            If BeamEditedValue = "是" AndAlso Not BeamEditedCheck.IsChecked Then

                BeamEditedCheck.IsChecked = True
                If CheckEdit1.IsChecked Then
                    CheckEdit1.IsChecked = False
                End If

            ElseIf BeamEditedValue = "否" AndAlso BeamEditedCheck.IsChecked Then

                BeamEditedCheck.IsChecked = False

            End If
            IsCheckEnable = True
        End If


        Dim allfalg As Integer = 0

        If BeamEditedCheck.IsChecked Then
            allfalg = 1
        End If

        ' The checkbox state is passed as the flag 1 or 0 when the segment models are fetched.
        Dim FKlist As ArrayList = RebarGriderClass.GetGirderFKModels(reobj, RfeleIdList, allfalg)
        Dim list As New List(Of NewPFBGCalss)

        Dim GTOrCT As String = GetPropertyValue(CType(reobj.Item(1), NewGriderInfo).Obj.element, "GTOrCT", doc)
        ' Row 0 is a header row built from the first girder only; ExternalEventRaise later reads
        ' it back as jzData.
        Dim jzdata As NewPFBGCalss = New NewPFBGCalss(cEle, CType(reobj.Item(1), NewGriderInfo).Obj.element)
        list.Add(jzdata)
        Dim n As Integer = 0
        For j = 0 To FKlist.Count - 1
            Dim info As NewGriderInfo = CType(reobj.Item(j + 1), NewGriderInfo)

            ' When this property of the first girder is CNONE, rows keep the collection's order.
            ' Otherwise the info is taken in reverse while the element still comes from item j+1,
            ' e.g. with 3 items and j = 0 the info is item 3 with index 2.
            If GetPropertyValue(CType(reobj.Item(1), NewGriderInfo).Obj.element, Commons.JM_Prosys7EFjtz5H, doc) = Commons.CNONE Then
                jzdata = New NewPFBGCalss(cEle, CType(FKlist.Item(j), GirderFKModel), info, j, CType(reobj.Item(j + 1), NewGriderInfo).Obj.element, n)
            Else
                info = CType(reobj.Item(reobj.Count - j), NewGriderInfo)
                jzdata = New NewPFBGCalss(cEle, CType(FKlist.Item(j), GirderFKModel), info, reobj.Count() - j - 1, CType(reobj.Item(j + 1), NewGriderInfo).Obj.element, n)
            End If


            list.Add(jzdata)

        Next

        Return list
    End Function

    Public Sub updateColumnValue(ByVal rows As Integer, ByVal key As String)
        ' MenuItem_Click sets IsBatchUpdate while it fills a column, and during that time
        ' single-cell updates do nothing.
        If IsBatchUpdate Then
            Return
        End If

        Dim list As New List(Of Element)
        Dim list1 As New List(Of Element)
        Dim hoopList As New List(Of Element)
        list1.AddRange(GetRevitElementClass.GetElementByClassName(m_doc, CATEGORY_STRUCT_GIRH))
        ' Only the first list is sent to the handler; the handler also receives the current
        ' collection and, through ExternalEventRaise, the header row.
        GetPfsrEle(list1, rows, key, list, hoopList)
        m_Handler.m_Event = EnumGirderEvent.UpdatePFSR
        m_Handler.col = reObj
        m_Handler.UpdataPFSRList = list
        ExternalEventRaise(m_ExEvent)
    End Sub

    Private Sub ExternalEventRaise(m_ExEvent As ExternalEvent)

        ' The handler's settings are copied from the UI before Raise, because Revit runs the
        ' handler later, outside this UI call.
        m_Handler.IsShow = CheckEdit1.IsChecked.Value

        If grid.ItemsSource IsNot Nothing Then
            ' Requires ItemsSource to be the list that GetGridDataSource built; item 0 is its
            ' header row.
            Dim list As List(Of NewPFBGCalss) = grid.ItemsSource

            m_Handler.jzData = list.Item(0)

        End If
        m_ExEvent.Raise()

    End Sub

    Private Sub GetRowHandle(ByVal Caption As String, ByRef key As String)

        Select Case Caption
            Case "顶下出筋"
                ' Several keys end in spaces, and GetPfsrEle compares keys with "GJ" values
                ' exactly, so these captions only match values that have the same trailing spaces.
                key = "BottomSteelCl "
            Case "腰筋类型"
                key = "MinorRill"
            Case "底上出筋"
                key = "BottomSteelRu "
            Case "腰筋形状", "钢筋", "位置"
                key = "MinorRill  "
            Case "规格"
                key = "RsSpec  "
            Case "总根数"
                key = "PFSR"
            Case "总数"
                key = "PFSR"
            Case "根数"
                key = "PFSR"
            Case "箍筋"
                ' Reads the grid's selected item; with no selection the key is "箍筋".
                Dim selItem As NewPFBGCalss = TryCast(TableView1.DataControl.SelectedItem, NewPFBGCalss)
                If selItem IsNot Nothing AndAlso selItem.Ks = "PFSR" Then
                    key = "PFSR"
                Else
                    key = "箍筋"
                End If
            Case Else
                key = ""
        End Select

    End Sub

    ''' <summary>
    ''' Returns jzData.Limbnum only when both steel arguments are empty, e.g. "", "" and Limbnum "4"
    ''' give "4"; any other input gives "".
    ''' </summary>
    Public Function GetGirderGjzs(Limbnum As String, ByVal Centersteel As String, ByVal Bottomsteel As String, ByVal jzData As NewPFBGCalss) As String

        Dim Totalnum As String = Limbnum
        Dim Bottomnum As String = ""
        Bottomnum = Centersteel

        Dim Centernum As String = ""
        Centernum = Bottomsteel
        If Centernum = "" AndAlso Bottomnum = "" Then
            If Not jzData.Limbnum Is Nothing AndAlso Not jzData.Limbnum = "" Then

                Totalnum = jzData.Limbnum
            Else
                Totalnum = ""
            End If


        Else
            Totalnum = ""
        End If
        Return Totalnum
    End Function

    Public Sub GetPfsrEle(ByVal eleIdList As List(Of Element), ByVal rows As Integer, ByVal key As String, ByRef list As List(Of Element), ByRef hoopList As List(Of Element))

        For i = 0 To eleIdList.Count - 1
            Dim ce As Element = eleIdList.Item(i)
            ' Elements without a numeric NodeNumber are skipped entirely, hoop collection
            ' included.
            Dim NodeValue As String = GetPropertyValue(ce, "NodeNumber", m_doc)
            If String.IsNullOrWhiteSpace(NodeValue) OrElse Not IsNumeric(NodeValue) Then

                Continue For
            End If
            Dim gj As String = GetPropertyValue(ce, "GJ", m_doc)

            ' Every element whose GJ is "箍筋" goes into hoopList once, whatever the key or row.
            If gj = "箍筋" AndAlso Not hoopList.Contains(ce) Then
                hoopList.Add(ce)
            End If

            Dim Tag As Integer = NodeValue

            ' For "PFSR" the row is ignored, so every PFSR element is collected once; other keys
            ' need the node number to equal the row, and duplicates there are not checked.
            If key = "PFSR" AndAlso gj = key Then
                If Not list.Contains(ce) Then list.Add(ce)
                Continue For
            End If

            If Tag = rows AndAlso gj = key Then
                list.Add(ce)
            End If
        Next

    End Sub


    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' A grid with no visible rows has no current column to fill.
        If Me.TableView1.DataControl.VisibleRowCount = 0 Then
            Return
        End If


        Dim addfrom As New AddValueFrom
        addfrom.index = Me.TableView1.DataControl.CurrentColumn.VisibleIndex
        addfrom.Label1.Text = "请输入" + Me.TableView1.DataControl.CurrentColumn.Header.ToString + "："

        addfrom.ShowDialog()

        ' The text is upper-cased, and a single hyphen becomes "~", e.g. "3-5" gives "3~5". Text
        ' with more hyphens, or in the "规格" column, is left as it is.
        Dim value = UCase(addfrom.txtValue.Text.ToString())
        Dim valueList As List(Of String) = value.Split("-").ToList()

        If valueList.Count = 2 AndAlso CStr(Me.TableView1.DataControl.CurrentColumn.Header) <> "规格" Then
            value = valueList(0).ToString + "~" + valueList(1).ToString
        End If


        Dim patternValue As String = Nothing

        Dim verify As Boolean = True


        Select Case Me.TableView1.DataControl.CurrentColumn.Header
            Case "顶下出筋", "底上出筋", "腰筋形状"
                ' Accepts an optional "n=" prefix, then one or more "+"-joined counts, each with
                ' an optional "#" and "@spacing", e.g. "2=3#@150+2"; an empty value is always
                ' allowed.
                If Not (RegexClass.Verify("^(\d+=)?(\d+#?(@\d+#?)?)(\s*\+\d+#?(@\d+#?)?)*$", value, patternValue) Or value = "") Then
                    verify = False
                End If
            Case "腰筋类型"
                If Not (RegexClass.Verify("^(\d+=)?(\d+#?(@\d+#?)?)(\s*\+\d+#?(@\d+#?)?)*$", value, patternValue) Or value = "") Then
                    verify = False
                End If
            Case "规格"
                ' A value without a hyphen gets one after its first character, e.g. "820" becomes
                ' "8-20", and then must be digits, a hyphen and digits.
                If Not value.Contains("-") And value IsNot "" Then
                    value = value.Substring(0, 1) + "-" + value.Substring(1, Len(value) - 1)
                End If
                If Not (value = "" Or RegexClass.Verify("^\d+-\d+$", value, patternValue)) Then
                    verify = False
                End If
            Case "总根数"
                If Not (RegexClass.Verify("^\d+$", value, patternValue) Or value = "") Then
                    verify = False
                End If
            Case "箍筋"
                If Not (RegexClass.Verify("^\d+$", value, patternValue) Or value = "") Then
                    verify = False
                End If
            ' Columns "1" to "3" accept any text.
            Case "1", "2", "3"
            Case "4", "5"
                If Not (RegexClass.Verify("^\d+$", value, patternValue) Or value = "") Then
                    verify = False
                End If
            Case "A"
                If Not (RegexClass.Verify("^\d+$", value, patternValue) Or value = "") Then
                    verify = False
                End If
            Case "B"
                If Not (RegexClass.Verify("^\d+$", value, patternValue) Or value = "") Then
                    verify = False
                End If
            Case "C"
                If Not (RegexClass.Verify("^\d+$", value, patternValue) Or value = "") Then
                    verify = False
                End If
            Case "D"
                If Not (RegexClass.Verify("^\d+$", value, patternValue) Or value = "") Then
                    verify = False
                End If
            Case "E"
                If Not (RegexClass.Verify("^\d+$", value, patternValue) Or value = "") Then
                    verify = False
                End If
            Case "F"
                If Not (RegexClass.Verify("^\d+$", value, patternValue) Or value = "") Then
                    verify = False
                End If
            Case "腰筋"
                If Not (RegexClass.Verify("^\d+=?(\d+#?(@\d+#?)?)(\s*\+\d+#?(@\d+#?)?)*$", value, patternValue) Or value = "") Then
                    verify = False
                End If
        End Select


        ' Validation runs before the dialog result is checked, so a bad value shows the pattern
        ' message even when the dialog was not confirmed.
        If Not verify Then
            If patternValue IsNot Nothing Then
                MsgBox(patternValue, MsgBoxStyle.OkOnly, "提示")
            End If
            Return
        End If

        Dim list1 As New List(Of Element)
        If addfrom.DialogResult = Forms.DialogResult.OK Then
            Dim hoopList As New List(Of Element)
            Try


                Dim list2 As New List(Of Element)
                list2.AddRange(GetRevitElementClass.GetElementByClassName(m_doc, CATEGORY_STRUCT_GIRH))
                IsBatchUpdate = True
                Dim i As Integer
                ' Starts at 1 so the header row keeps its value; IsBatchUpdate is turned off just
                ' before the last row is written, so only that write runs with the flag cleared.
                For i = 1 To Me.TableView1.DataControl.VisibleRowCount - 1

                    If i = Me.TableView1.DataControl.VisibleRowCount - 1 Then
                        IsBatchUpdate = False
                    End If
                    Me.grid.SetCellValue(i, Me.TableView1.DataControl.CurrentColumn, value)

                    Dim key As String = ""
                    GetRowHandle(CStr(Me.TableView1.DataControl.CurrentColumn.Header), key)
                    If CStr(Me.TableView1.DataControl.CurrentColumn.Header) = "箍筋" Then
                        ' For the "箍筋" column each row picks its own key from its Ks value, not
                        ' from the selected row as GetRowHandle does.
                        key = If(CType(Me.grid.GetRow(i), NewPFBGCalss).Ks = "PFSR", "PFSR", "箍筋")
                    End If
                    If key Is Nothing OrElse key = "" Then
                        Continue For
                    End If
                    ' The arguments are swapped compared with the parameter names: elements
                    ' matching the row and key collect in hoopList, and every "箍筋" element
                    ' collects in list1.
                    GetPfsrEle(list2, i, key, hoopList, list1)
                Next

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "提示")
            Finally
                ' Cleared in Finally so that an exception partway through the loop cannot leave
                ' single-cell updates turned off.
                IsBatchUpdate = False
            End Try


            ' One external event carries the changes of all rows, after the loop, and it is raised
            ' only for a confirmed dialog.
            ExecuteExternalEvent(New List(Of ElementId), reObj, EnumGirderEvent.UpdatePFSR, hoopList, list1)
        End If
    End Sub

    ''' <summary>
    ''' Sends one element as the first list, with an empty id list and an empty second list, through
    ''' the same UpdatePFSR event.
    ''' </summary>
    Public Sub UpdataPFSR(ele As Element)
        Dim list As New List(Of Element)
        list.Add(ele)
        ExecuteExternalEvent(New List(Of ElementId), reObj, EnumGirderEvent.UpdatePFSR, list, New List(Of Element))
    End Sub


End Class
