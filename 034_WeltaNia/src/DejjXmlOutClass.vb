' Builds XML quota elements under a given parent from a list of ReportCommonLib.DataResluts rows.
' AddNodes sorts the rows, then calls GetdeFZ repeatedly with a shared index to cut them into
' groups, lets DEOrderArraylist re-sort each group, and joins the groups in order. It then walks
' the joined rows once. Each change of fb_name opens an fxgc element, each change of qd_no, value
' or remark opens a de element, and matching neighbours add their amount to the open de.
' ChangeValue applies the unit scaling when isdwhs is set.
Partial Public Class DejjXmlOutClass
    Inherits XmlOutBaseClass

    ''' <summary>
    ''' Returns False, leaving relist Nothing, when list is Nothing or sIndex is past the end.
    ''' Otherwise it fills relist and advances sIndex by the rows taken. The first row always joins
    ''' its own group, so each True call moves sIndex forward by at least one.
    ''' </summary>
    Public Function GetdeFZ(ByVal list As ArrayList, ByRef sIndex As Integer, ByRef relist As ArrayList) As Boolean

        relist = Nothing

        If list Is Nothing Then Return False

        If list.Count - 1 < sIndex Then Return False

        Dim e As ReportCommonLib.DataResluts = list(sIndex)


        relist = New ArrayList

        ' For pro 定额, 措施 or 措施定额, the group is the run of consecutive rows with the first row's
        ' qd_no, and a volume row must also match its TQD. The run stops at the first failing row,
        ' which is left for the next call. For example, qd_no A, A, A, B gives rows 0 to 2 and
        ' sIndex 3.
        If e.pro = "定额" OrElse e.pro = "措施" OrElse e.pro = "措施定额" Then

            For i = sIndex To list.Count - 1
                Dim a As ReportCommonLib.DataResluts = list(i)

                If a.qd_no = e.qd_no Then

                    If a.countitem.Contains("体积") Then
                        If a.TQD = e.TQD Then

                            relist.Add(list(i))
                        Else
                            Exit For
                        End If
                    Else
                        relist.Add(list(i))
                    End If

                Else
                    Exit For
                End If

                sIndex += 1
            Next

            Return True
        End If

        ' Any other pro takes every remaining row as one group and moves sIndex to list.Count, so
        ' the next call returns False.
        For i = sIndex To list.Count - 1
            Dim a As ReportCommonLib.DataResluts = list(i)

            relist.Add(list(i))
            sIndex += 1
        Next

        Return True

    End Function

    ''' <summary>
    ''' Sorts the group in place with LocalCompareDe only when its first row counts volume; other
    ''' groups keep the order GetdeFZ gave them.
    ''' </summary>
    Public Sub DEOrderArraylist(ByRef list As ArrayList)

        If list.Count = 0 Then Exit Sub

        Dim e As ReportCommonLib.DataResluts = list(0)

        If e.countitem.Contains("体积") Then

            list.Sort(New LocalCompareDe)

        Else

        End If


    End Sub

    Public Overrides Sub AddNodes(ByVal grouplist As ArrayList, ByVal classtype As String, ByRef xmlelem As System.Xml.XmlElement, ByVal isbmcp As Boolean, ByVal isdwhs As Boolean)

        Dim doc As Xml.XmlDocument = xmlelem.OwnerDocument

        If grouplist Is Nothing Then Exit Sub
        If grouplist.Count = 0 Then Exit Sub

        ' The sort must come first, because GetdeFZ groups only adjacent rows and the merge loop
        ' below merges only adjacent rows.
        Dim reverser As New GJQddeReverserClass
        grouplist.Sort(reverser)

        Dim i = 0

        Dim getarray As New ArrayList

        Dim relist As ArrayList = Nothing

        ' i is passed by reference, so GetdeFZ moves it past each group, and the loop ends once i
        ' reaches the end of grouplist.
        While GetdeFZ(grouplist, i, relist) = True
            If relist Is Nothing OrElse relist.Count = 0 Then Continue While
            DEOrderArraylist(relist)

            For n = 0 To relist.Count - 1
                getarray.Add(relist(n))
            Next

        End While

        If getarray.Count = 0 Then Exit Sub


        Dim kkk = ""
        Dim a As ReportCommonLib.DataResluts = getarray(0)

        ' Each fxgc gets two dexm containers: the first takes rows with is_cs = 0 and the one
        ' under fxcs takes the rest. Both are created even if one stays empty.
        Dim fxmoudle As Xml.XmlElement = doc.CreateElement("", "fxgc", "")
        fxmoudle.SetAttribute("mc", "", a.fb_name)
        xmlelem.AppendChild(fxmoudle)

        Dim fxnode As Xml.XmlElement = doc.CreateElement("", "dexm", "")
        fxmoudle.AppendChild(fxnode)


        Dim fxcsnode As Xml.XmlElement = doc.CreateElement("", "fxcs", "")
        fxcsnode.SetAttribute("mc", "", a.fb_name)
        fxmoudle.AppendChild(fxcsnode)
        Dim fxcsnode1 As Xml.XmlElement = doc.CreateElement("", "dexm", "")
        fxcsnode.AppendChild(fxcsnode1)

        Dim dorletor = 0.0
        Dim m1 As Xml.XmlElement
        If a.is_cs = 0 Then

            m1 = doc.CreateElement("", "de", "")
            Dim cityname As String = a.qd_na
            ReportCommonLib.PubJssClass.GetDeNameDemode(cityname, a)

            ' dorletor is written as 0 here. The real total is set later through Attributes(3), which
            ' relies on the attribute order in Add_xmlemel.
            Add_xmlemel(m1, a.qd_no, cityname, a.dw, dorletor, isdwhs)
            fxnode.AppendChild(m1)


        Else

            m1 = doc.CreateElement("", "de", "")

            Dim cityname As String = a.qd_na
            ReportCommonLib.PubJssClass.GetDeNameDemode(cityname, a)

            Add_xmlemel(m1, a.qd_no, cityname, a.dw, dorletor, isdwhs)
            fxcsnode1.AppendChild(m1)

        End If

        ' The open de's amount is the GetFloors result for floorfrom and floorto times the result
        ' after ChangeValue. It stays in dorletor until the de is closed.
        Dim s = GetFloors(CInt(a.floorfrom), CInt(a.floorto))
        Dim vl = a.result
        ChangeValue(a, isdwhs, vl)
        dorletor = s * vl

        ' With a single row the loop below never runs, so the amount is written here.
        If getarray.Count = 1 Then
            m1.Attributes(3).InnerXml = ReportCommonLib.PubJssClass.CTDbl(dorletor)

        End If

        For i = 1 To getarray.Count - 1
            Dim b As ReportCommonLib.DataResluts = getarray(i)
            ' A new fb_name writes the open de's amount, then opens a new fxgc and de for b, even
            ' when qd_no is unchanged.
            If a.fb_name <> b.fb_name Then
                m1.Attributes(3).InnerXml = ReportCommonLib.PubJssClass.CTDbl(dorletor)

                a = b

                fxmoudle = doc.CreateElement("", "fxgc", "")
                fxmoudle.SetAttribute("mc", "", a.fb_name)
                xmlelem.AppendChild(fxmoudle)

                fxnode = doc.CreateElement("", "dexm", "")
                fxmoudle.AppendChild(fxnode)


                fxcsnode = doc.CreateElement("", "fxcs", "")
                fxcsnode.SetAttribute("mc", "", a.fb_name)
                fxmoudle.AppendChild(fxcsnode)
                fxcsnode1 = doc.CreateElement("", "dexm", "")
                fxcsnode.AppendChild(fxcsnode1)

                If a.is_cs = 0 Then
                    m1 = doc.CreateElement("", "de", "")
                    Dim cityname As String = a.qd_na
                    ReportCommonLib.PubJssClass.GetDeNameDemode(cityname, a)

                    Add_xmlemel(m1, a.qd_no, cityname, a.dw, 0.0, isdwhs)
                    fxnode.AppendChild(m1)
                Else
                    m1 = doc.CreateElement("", "de", "")
                    Dim cityname As String = a.qd_na
                    ReportCommonLib.PubJssClass.GetDeNameDemode(cityname, a)

                    Add_xmlemel(m1, a.qd_no, cityname, a.dw, 0.0, isdwhs)
                    fxcsnode1.AppendChild(m1)
                End If


                s = GetFloors(CInt(a.floorfrom), CInt(a.floorto))
                vl = a.result
                ChangeValue(a, isdwhs, vl)
                dorletor = s * vl


            Else
                ' A row merges into the current de only when qd_no, value and remark equal the
                ' previous row's. For example, floor counts 2 and 1 with results 10 and 4 give dorletor
                ' = 2*10 + 1*4 = 24.
                If a.qd_no <> b.qd_no OrElse a.value <> b.value OrElse a.remark <> b.remark Then
                    m1.Attributes(3).InnerXml = ReportCommonLib.PubJssClass.CTDbl(dorletor)

                    a = b

                    If a.is_cs = 0 Then
                        m1 = doc.CreateElement("", "de", "")

                        Dim cityname As String = a.qd_na
                        ReportCommonLib.PubJssClass.GetDeNameDemode(cityname, a)

                        Add_xmlemel(m1, a.qd_no, cityname, a.dw, 0.0, isdwhs)
                        fxnode.AppendChild(m1)


                    Else
                        m1 = doc.CreateElement("", "de", "")
                        Dim cityname As String = a.qd_na
                        ReportCommonLib.PubJssClass.GetDeNameDemode(cityname, a)

                        Add_xmlemel(m1, a.qd_no, cityname, a.dw, 0.0, isdwhs)
                        fxcsnode1.AppendChild(m1)
                    End If

                    s = GetFloors(CInt(a.floorfrom), CInt(a.floorto))
                    vl = a.result
                    ChangeValue(a, isdwhs, vl)
                    dorletor = s * vl


                Else
                    ' This is a merged row: a moves to b so the next comparison uses the latest
                    ' row, and its amount adds to the open de.
                    a = b
                    s = GetFloors(CInt(a.floorfrom), CInt(a.floorto))
                    vl = a.result
                    ChangeValue(a, isdwhs, vl)
                    dorletor = dorletor + s * vl

                End If

            End If

            ' The last row has no successor to close its de, so the amount is written here.
            If i = getarray.Count - 1 Then
                m1.Attributes(3).InnerXml = ReportCommonLib.PubJssClass.CTDbl(dorletor)

            End If

        Next

    End Sub

    ''' <summary>
    ''' When isdwhs is set, divides value by the number before the first "m" in dw; for example, dw
    ''' "100m3" and value 250 give 2.5. The value stays unchanged when dw is Nothing or has no "m",
    ''' or when the prefix is not a nonzero number, as with "m3".
    ''' </summary>
    Private Sub ChangeValue(ByVal dataRlt As ReportCommonLib.DataResluts, ByVal isdwhs As Boolean, ByRef value As Double)
        If isdwhs = False Then

            Exit Sub
        End If
        Dim s = dataRlt.dw
        If s Is Nothing Then Exit Sub

        If s.Contains("m") Then
            Dim ds = s.Substring(0, s.IndexOf("m"))

            If IsNumeric(ds) = False Then

                Exit Sub
            End If

            If CDbl(ds) <> 0 Then
                value = value / CDbl(ds)
            Else

                Exit Sub
            End If
        End If

    End Sub

    Private Sub Add_xmlemel(ByRef xmlemel As System.Xml.XmlElement, ByVal qdno As String, ByVal qdname As String, ByVal dw As String, ByVal dorletor As Double, ByVal isdwhs As Boolean)
        ' Setting bh, mc, dw, then dorletor puts dorletor at index 3, which AddNodes writes by position.
        xmlemel.SetAttribute("bh", "", qdno)
        xmlemel.SetAttribute("mc", "", qdname)
        xmlemel.SetAttribute("dw", "", dw)
        If isdwhs = True Then
            If dw IsNot Nothing AndAlso dw.Contains("m") Then
                Dim ds = dw.Substring(0, dw.IndexOf("m"))

                ' This applies the same scaling to the dorletor passed in, but AddNodes always
                ' passes 0, so the attribute starts as "0" and is overwritten later.
                If IsNumeric(ds) AndAlso CDbl(ds) <> 0 Then
                    dorletor = (dorletor / CDbl(ds))
                    xmlemel.SetAttribute("dorletor", "", dorletor.ToString)
                Else

                    xmlemel.SetAttribute("dorletor", "", dorletor.ToString)
                End If
            Else
                xmlemel.SetAttribute("dorletor", "", dorletor.ToString)
            End If
        Else
            xmlemel.SetAttribute("dorletor", "", dorletor.ToString)
        End If
        xmlemel.SetAttribute("lb", "", "合价")
        xmlemel.SetAttribute("tzf", "", "")
    End Sub


End Class
