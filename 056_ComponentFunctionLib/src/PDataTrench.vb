' Combines the parameter values of several selected elements into one record, keeping each value
' only when every element agrees. GetKeyAndProperValue supplies each value. The first element
' seeds the fields, and each later element blanks a field to "" on its first mismatch and stops
' further lookups for that key. The "盖板材质" value is tracked in GBCZ. A strength mismatch calls
' SetPropertyReadOnly on TQDGrade, and visibility is reset at the end to a fixed list.
Imports Autodesk.Revit.DB

Public Class PDataTrench
    Inherits PDataBase
    ''' <summary>
    ''' 电缆沟盖板 项目
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elems"></param>
    Public Sub New(doc As Document, elems As List(Of Element)) 'select more than one elem.
        Me.doc = doc
        ' elems(0) is read directly, so an empty list throws before any parameter is read.
        m_OneElem = elems(0)
        Dim bTopHeightDiff As Boolean = False
        Dim bBotHeightDiff As Boolean = False

        Dim bTopLevelDiff As Boolean = False
        Dim bGBCZDiff As Boolean = False
        Dim bTQDGradeDiff As Boolean = False
        Dim bBeiZhuDiff As Boolean = False
        Dim bSSLCDiff As Boolean = False
        Dim bKSLevelDiff As Boolean = False

        Dim index As Integer = 0
        For Each elem As Element In elems
            If index = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(elem, "族类型", doc)
                ' TopHeight and TopLevel are filled from the "底高度mm" and "底标高m" keys. They are
                ' compared against those same keys below, so the mapping stays consistent.
                _TopHeight = GetKeyAndProperValue(elem, "底高度mm", doc)
                _TopLevel = GetKeyAndProperValue(elem, "底标高m", doc)
                _GBCZ = GetKeyAndProperValue(elem, "盖板材质", doc)
                _TQDGrade = GetKeyAndProperValue(elem, "强度", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _KSLevel = GetKeyAndProperValue(elem, "抗渗等级", doc)
                index += 1
            Else
                ' Example: values "0", "200" blank TopHeight at the second element; a third
                ' element is not read for this key.
                If bTopHeightDiff = False Then
                    Dim height1 As String = GetKeyAndProperValue(elem, "底高度mm", doc)
                    If _TopHeight <> height1 Then
                        bTopHeightDiff = True
                        _TopHeight = ""
                    End If
                End If

                If bTopLevelDiff = False Then
                    Dim toplevel As String = GetKeyAndProperValue(elem, "底标高m", doc)
                    If _TopLevel <> toplevel Then
                        bTopLevelDiff = True
                        _TopLevel = ""
                    End If
                End If

                ' GBCZ follows the same rule as the others: it keeps the first element's "盖板材质"
                ' value until one element differs.
                If bGBCZDiff = False Then
                    Dim _prop As String = GetKeyAndProperValue(elem, "盖板材质", doc)
                    If Me._GBCZ <> _prop Then
                        bGBCZDiff = True
                        Me._GBCZ = ""
                    End If
                End If

                If bTQDGradeDiff = False Then
                    Dim lc_prop As String = GetKeyAndProperValue(elem, "强度", doc)
                    If Me._TQDGrade <> lc_prop Then
                        bTQDGradeDiff = True
                        Me._TQDGrade = ""
                        ' Only this strength branch changes read-only state; the other mismatches
                        ' just blank their field.
                        SetPropertyReadOnly(Me, "TQDGrade", True)
                    End If
                End If

                If bBeiZhuDiff = False Then
                    Dim _prop As String = GetKeyAndProperValue(elem, "备注", doc)
                    If Me._BeiZhu <> _prop Then
                        bBeiZhuDiff = True
                        Me._BeiZhu = ""
                    End If
                End If

                If bSSLCDiff = False Then
                    Dim _prop As String = GetKeyAndProperValue(elem, "所属楼层", doc)
                    If Me._SSLC <> _prop Then
                        bSSLCDiff = True
                        Me._SSLC = ""
                    End If
                End If

                If bKSLevelDiff = False Then
                    Dim _prop As String = GetKeyAndProperValue(elem, "抗渗等级", doc)
                    If Me._KSLevel <> _prop Then
                        bKSLevelDiff = True
                        Me._KSLevel = ""
                    End If
                End If

                index += 1
            End If
        Next
        '默认是参数不可见
        For Each pName As String In m_AllPNames
            ' All names start hidden, so any field missing from the list below stays hidden
            ' whatever its value.
            SetPropertyVisibility(Me, pName, False)
        Next
        ' TopHeight and TopLevel are shown here, and they carry the values read from the "底…" keys
        ' above.
        Dim propNames As String() = {"ClassName", "FamilyName", "FamilyType", "TopHeight",
              "TopLevel", "GBCZ", "TQDGrade", "BeiZhu", "SSLC", "KSLevel"}
        For Each pName As String In propNames
            SetPropertyVisibility(Me, pName, True)
        Next
    End Sub
End Class
