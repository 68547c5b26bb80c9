' Loads deduction formulas, count items and saved face selections from the databases. It then
' fills the item grid for a chosen element or set of elements with how many of its faces match
' each item's stored face list, and can draw faces into the embedded drawing control. InitForm
' gives the single shared form. Init must run before binding, since it rebuilds the external event
' and calls DataPreparation, which fills the keyed collections BindData reads. Both BindData
' overloads go through CalcFaceCount, which matches Revit face references against a stored string
' of face keys; DrawFace does the same matching and also paints each face through ColorFace.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLib
Imports SqlDbOperating

Partial Public Class FaceSelectionFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the one shared instance. The drawing control and font are set up only on the first
    ''' call; later calls return the same form with whatever state it already holds.
    ''' </summary>
    Public Shared Function InitForm() As FaceSelectionFrm
        If s_frm Is Nothing Then
            s_frm = New FaceSelectionFrm()

            s_frm.AxEWdraw1.SetRegister("MxDrawXCtrl.MxDrawX")
            s_frm.AxEWdraw1.DisableRightMenu(True)

            s_frm.Font = New System.Drawing.Font("楷体", 12.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CByte(134))
        End If
        Return s_frm
    End Function

    Public Sub Init()
        ' Any event from an earlier Init is disposed before a fresh handler and event replace it,
        ' so the fields hold only the latest pair.
        If m_event IsNot Nothing Then m_event.Dispose()
        m_handler = New ViewControlHandler()
        m_event = ExternalEvent.Create(m_handler)

        ' Reloads every lookup collection, so names kept in the temporary add and delete lists are
        ' emptied as well.
        DataPreparation()
    End Sub

    ''' <summary>
    ''' Fills the lookup collections from three tables in order. Any query that fails or returns no
    ''' rows ends the method early, so the collections filled after that point stay empty.
    ''' </summary>
    Private Sub DataPreparation()
        ' Cleared first so that rebuilding does not meet existing keys, which Collection.Add would
        ' reject.
        m_colCountItem.Clear()
        m_colCalcFace.Clear()
        m_colDedFormula.Clear()
        m_colTempAdd.Clear()
        m_colTempDel.Clear()
        m_colTempCalcFace.Clear()

        Dim uds As DataSet = Nothing
        Dim strSql As String = ""

        strSql = "select * from t_interface"

        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(strSql, uds, "t_interface") Then
            Return
        End If

        If uds Is Nothing OrElse uds.Tables(0).Rows.Count = 0 Then
            uds.Dispose()
            uds = Nothing
            Return
        End If

        ' The first column of the first interface row names the per-user database file; a value
        ' "V2" opens SysPath\CPTUser\V2.db.
        Dim strUserVer As String = CStr(uds.Tables(0).Rows(0)(0))
        If strUserVer Is Nothing OrElse strUserVer.Length = 0 Then
            uds.Dispose()
            uds = Nothing
            Return
        End If

        strSql = ""
        Dim userDb As New SqlDB.DbClass
        Dim connStr As String = SysPath & "\CPTUser\" & strUserVer & ".db"
        Dim pwd As String = "<DB_PASSWORD>"
        userDb.DbLogin(connStr, pwd)
        uds = Nothing
        strSql = "select * from t_lnCalcDeductFormula"
        If Not userDb.QueryInterfacePara(strSql, uds, "t_interface") Then
            Return
        End If

        If uds Is Nothing OrElse uds.Tables(0).Rows.Count = 0 Then
            uds.Dispose()
            uds = Nothing
            Return
        End If

        ' Formulas are keyed by typename; when several rows share a typename, only the first is
        ' kept.
        For Each rowitem As DataRow In uds.Tables(0).Rows
            If Not m_colDedFormula.Contains(CStr(rowitem("typename"))) Then
                Dim calcFormula As New CptLib.ModelCalcRule
                calcFormula.id = CInt(rowitem("id"))
                calcFormula.typename = CStr(rowitem("typename"))
                If rowitem("formula") IsNot Nothing AndAlso Not IsDBNull(rowitem("formula")) Then
                    calcFormula.formula = CStr(rowitem("formula"))
                End If

                If rowitem("description") IsNot Nothing AndAlso Not IsDBNull(rowitem("description")) Then
                    calcFormula.description = CStr(rowitem("description"))
                End If

                If rowitem("method") IsNot Nothing AndAlso Not IsDBNull(rowitem("method")) Then
                    calcFormula.method = CStr(rowitem("method"))
                End If

                m_colDedFormula.Add(calcFormula, CStr(rowitem("typename")))
            End If
        Next

        strSql = "select * from t_lnCalcDeduct"
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(strSql, uds, "t_interface") Then
            Return
        End If

        If uds Is Nothing OrElse uds.Tables(0).Rows.Count = 0 Then
            uds.Dispose()
            uds = Nothing
            Return
        End If

        ' Builds a two-level lookup: typename maps to a Collection of CalcItem keyed by countitem.
        ' A repeated countitem under the same typename is skipped, so the first row wins.
        Dim itemCollection As Collection
        For Each rowitem As DataRow In uds.Tables(0).Rows
            If m_colCountItem.Contains(CStr(rowitem("typename"))) Then
                itemCollection = CType(m_colCountItem(CStr(rowitem("typename"))), Collection)
            Else
                itemCollection = New Collection()
                m_colCountItem.Add(itemCollection, CStr(rowitem("typename")))
            End If
            If itemCollection.Contains(CStr(rowitem("countitem"))) Then
                Continue For
            End If

            Dim countItem As New CalcItem
            countItem.id = CInt(rowitem("id"))
            countItem.pid = CInt(rowitem("pid"))
            If rowitem("typename") IsNot Nothing AndAlso Not IsDBNull(rowitem("typename")) Then countItem.classname = CStr(rowitem("typename"))
            If rowitem("countitem") IsNot Nothing AndAlso Not IsDBNull(rowitem("countitem")) Then countItem.countitem = CStr(rowitem("countitem"))
            itemCollection.Add(countItem, CStr(rowitem("countitem")))
        Next

        strSql = "select * from t_lnCalcInstance"
        uds = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(strSql, uds, "t_interface") Then
            Return
        End If

        If uds Is Nothing OrElse uds.Tables(0).Rows.Count = 0 Then
            uds.Dispose()
            uds = Nothing
            Return
        End If

        For Each rowItem As DataRow In uds.Tables(0).Rows
            ' The key is typename followed directly by countItem, so "Wall" and "Side" give
            ' "WallSide". BindData builds the same key with classname & countitem or type & name.
            Dim strKey As String = CStr(rowItem("typename") + rowItem("countItem"))
            If Not m_colCalcFace.Contains(strKey) Then
                ' Rows without a face string are not stored, so BindData finds no entry for them
                ' and reports a count of zero.
                If rowItem("face") IsNot Nothing AndAlso Not IsDBNull(rowItem("face")) Then
                    Dim cmptFaceInfo As New ComputeFaceInfo
                    If rowItem("id") IsNot Nothing AndAlso Not IsDBNull(rowItem("id")) Then cmptFaceInfo.id = CInt(rowItem("id"))
                    If rowItem("typename") IsNot Nothing AndAlso Not IsDBNull(rowItem("typename")) Then cmptFaceInfo.typename = CStr(rowItem("typename"))
                    If rowItem("countItem") IsNot Nothing AndAlso Not IsDBNull(rowItem("countItem")) Then cmptFaceInfo.countitem = CStr(rowItem("countItem"))
                    If rowItem("face") IsNot Nothing AndAlso Not IsDBNull(rowItem("face")) Then cmptFaceInfo.face = CStr(rowItem("face"))
                    m_colCalcFace.Add(cmptFaceInfo, CStr(rowItem("typename") + rowItem("countItem")))

                    ' BindData reads this temporary collection rather than m_colCalcFace, so it
                    ' starts out holding the same entries.
                    If Not m_colTempCalcFace.Contains(CStr(rowItem("typename") + rowItem("countItem"))) Then
                        m_colTempCalcFace.Add(cmptFaceInfo, CStr(rowItem("typename") + rowItem("countItem")))
                    End If
                End If
            End If
        Next
        uds.Dispose()
        uds = Nothing
    End Sub

    ''' <summary>
    ''' Lists the count items for one element's category, read from its JCFL parameter. An empty
    ''' value returns with the grid cleared and the drawing left as it was.
    ''' </summary>
    Private Sub BindData(ByVal doc As Document, ByVal elem As Element)
        If elem IsNot Nothing Then
            dgvInfo.Rows.Clear()
            Dim [type] As String = RevitDBOClass.GetProperValue(elem, doc, "JCFL")
            If [type] = "" Then
                Return
            End If

            AxEWdraw1.DeleteAll()

            If m_colCountItem.Contains([type]) Then
                Dim itemCollection As Collection = CType(m_colCountItem([type]), Collection)
                If itemCollection IsNot Nothing AndAlso itemCollection.Count > 0 Then
                    For Each countitem As CalcItem In itemCollection
                        ' Only items with a negative id are listed here; the other rows loaded
                        ' from the table are not shown.
                        If countitem.id < 0 Then
                            Dim faceCount As Integer = 0
                            If m_colTempCalcFace.Contains(countitem.classname & countitem.countitem) Then
                                Dim face As String = CType(m_colTempCalcFace(countitem.classname & countitem.countitem), ComputeFaceInfo).face
                                Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
                                If face <> "" Then
                                    ' faceCount is passed ByRef, so CalcFaceCount adds to it;
                                    ' starting at zero for each item gives that item's own total.
                                    CalcFaceCount(doc, solids, face, elem, faceCount)
                                End If
                            End If
                            BindDataGridView(dgvInfo, countitem.classname, countitem.countitem, faceCount)
                        End If
                    Next
                End If

                ' Names held in m_colTempAdd are listed after the table items under the current
                ' type, unless they also appear in m_colTempDel.
                If m_colTempAdd.Count > 0 Then
                    For Each countItem As String In m_colTempAdd
                        If m_colTempDel.Contains(countItem) Then
                            Continue For
                        End If

                        Dim faceCount As Integer = 0
                        If m_colTempCalcFace.Contains([type] & countItem) Then
                            Dim face As String = CType(m_colTempCalcFace([type] & countItem), ComputeFaceInfo).face
                            Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
                            If face <> "" Then
                                CalcFaceCount(doc, solids, face, elem, faceCount)
                            End If

                        End If

                        BindDataGridView(dgvInfo, [type], countItem, faceCount)
                    Next
                End If
            End If
        End If

        ' Selects the first row if there is one and re-applies the view chosen in the combo box,
        ' whether or not an element was given.
        If dgvInfo.Rows.Count > 0 Then
            dgvInfo.Rows(0).Cells(0).Selected = True
        End If
        SetViewDirection(cBoxView.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Same listing for several elements at once. The type comes from the selected row of dgvType,
    ''' and each item's count is summed over all elements, so 2 matching faces on one and 3 on
    ''' another give 5.
    ''' </summary>
    Private Sub BindData(ByVal doc As Document, listElemId As List(Of ElementId))
        If listElemId IsNot Nothing AndAlso listElemId.Count > 0 Then
            dgvInfo.Rows.Clear()
            Dim [type] As String = CStr(dgvType.CurrentRow.Cells(0).Value)

            ' Unlike the single-element overload, the drawing is cleared before the empty-type
            ' check, so an empty type leaves an empty drawing.
            AxEWdraw1.DeleteAll()

            If [type] = "" Then
                Return
            End If

            If m_colCountItem.Contains([type]) Then
                Dim itemCollection As Collection = CType(m_colCountItem([type]), Collection)
                If itemCollection IsNot Nothing AndAlso itemCollection.Count > 0 Then
                    For Each countitem As CalcItem In itemCollection
                        If countitem.id < 0 Then
                            Dim faceCount As Integer = 0
                            If m_colTempCalcFace.Contains(countitem.classname & countitem.countitem) Then
                                Dim face As String = CType(m_colTempCalcFace(countitem.classname & countitem.countitem), ComputeFaceInfo).face
                                For Each id As ElementId In listElemId
                                    Dim elem As Element = doc.GetElement(id)
                                    ' Ids that no longer resolve to an element are skipped without
                                    ' changing the sum.
                                    If elem Is Nothing Then
                                        Continue For
                                    End If

                                    Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
                                    If face <> "" Then
                                        CalcFaceCount(doc, solids, face, elem, faceCount)
                                    End If
                                Next
                            End If
                            BindDataGridView(dgvInfo, countitem.classname, countitem.countitem, faceCount)
                        End If
                    Next
                End If

                If m_colTempAdd.Count > 0 Then
                    For Each countItem As String In m_colTempAdd
                        If m_colTempDel.Contains(countItem) Then
                            Continue For
                        End If

                        Dim faceCount As Integer = 0
                        If m_colTempCalcFace.Contains([type] & countItem) Then
                            Dim face As String = CType(m_colTempCalcFace([type] & countItem), ComputeFaceInfo).face

                            For Each id As ElementId In listElemId
                                Dim elem As Element = doc.GetElement(id)
                                If elem Is Nothing Then
                                    Continue For
                                End If

                                Dim subsolids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)

                                If face <> "" Then
                                    CalcFaceCount(doc, subsolids, face, elem, faceCount)
                                End If
                            Next
                        End If

                        BindDataGridView(dgvInfo, [type], countItem, faceCount)
                    Next
                End If
            End If
        End If

        If dgvInfo.Rows.Count > 0 Then
            dgvInfo.Rows(0).Cells(0).Selected = True
        End If
        SetViewDirection(cBoxView.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Uses the same matching as CalcFaceCount, but every face that has a reference is also drawn.
    ''' Matched faces get color index 230, the rest get 170, and faceCount grows by the number
    ''' matched.
    ''' </summary>
    Private Sub DrawFace(ByVal doc As Document, ByVal solids() As Solid, ByVal faceStr As String, ByVal elem As Element, ByRef faceCount As Integer)
        If solids Is Nothing OrElse solids.Length = 0 Then
            Return
        End If

        Dim colFaces As New Collection
        If faceStr IsNot Nothing AndAlso faceStr.Length > 0 Then
            ' The stored string holds keys as pairs of semicolon-separated parts: "a;b;c;d"
            ' becomes "a;b" and "c;d", and a lone trailing part, as in "a;b;c", is dropped. Each
            ' pair must be unique, since Collection.Add rejects a repeated key.
            Dim faceArr() As String = faceStr.Split(";"c)
            If faceArr IsNot Nothing AndAlso faceArr.Length > 0 Then
                For i As Integer = 0 To faceArr.Length - 2 Step 2
                    Dim face As String = faceArr(i) & ";" & faceArr(i + 1)
                    colFaces.Add(face, face)
                Next
            End If
        End If

        For Each solid As Solid In solids
            For Each face As Autodesk.Revit.DB.Face In solid.Faces
                ' Faces without a reference cannot be turned into a key, so they are neither drawn
                ' nor counted.
                If face.Reference Is Nothing Then
                    Continue For
                End If

                Dim refStrArr() As String = face.Reference.ConvertToStableRepresentation(doc).Split(":"c)
                ' The key is the element id, a dash, then the last two colon-separated parts of
                ' the stable reference. For element 501 and a reference ending ":X:Y" it is
                ' "501-X;Y", which must equal one of the stored pairs.
                Dim faceStr2 As String = elem.Id.IntegerValue.ToString & "-" & refStrArr(refStrArr.Length - 2) & ";" & refStrArr(refStrArr.Length - 1)
                If colFaces.Contains(faceStr2) Then
                    ColorFace(AxEWdraw1, face, 230)
                    faceCount = faceCount + 1
                Else
                    ColorFace(AxEWdraw1, face, 170)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Counts the faces of the given solids whose keys appear in faceStr and adds them to faceCount
    ''' without drawing. An empty or null faceStr leaves colFaces empty and adds nothing.
    ''' </summary>
    Private Sub CalcFaceCount(ByVal doc As Document, ByVal solids() As Solid, ByVal faceStr As String, ByVal elem As Element, ByRef faceCount As Integer)
        If solids Is Nothing OrElse solids.Length = 0 Then
            Return
        End If

        Dim colFaces As New Collection
        If faceStr IsNot Nothing AndAlso faceStr.Length > 0 Then
            Dim faceArr() As String = faceStr.Split(";"c)
            If faceArr IsNot Nothing AndAlso faceArr.Length > 0 Then
                For i As Integer = 0 To faceArr.Length - 2 Step 2
                    Dim face As String = faceArr(i) & ";" & faceArr(i + 1)
                    colFaces.Add(face, face)
                Next
            End If
        End If

        For Each solid As Solid In solids
            For Each face As Autodesk.Revit.DB.Face In solid.Faces
                If face.Reference Is Nothing Then
                    Continue For
                End If

                Dim refStrArr() As String = face.Reference.ConvertToStableRepresentation(doc).Split(":"c)
                ' Because the element id is part of each key, a face string saved for one element
                ' matches only that element's faces.
                Dim faceStr2 As String = elem.Id.IntegerValue.ToString & "-" & refStrArr(refStrArr.Length - 2) & ";" & refStrArr(refStrArr.Length - 1)
                If colFaces.Contains(faceStr2) Then
                    faceCount = faceCount + 1
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Tessellates the face, sends the triangles to the drawing control as a single mesh entity,
    ''' then colors that entity by index.
    ''' </summary>
    Private Sub ColorFace(ByVal axEWDraw1 As AxEWDRAWLib.AxEWdraw, ByVal f As Autodesk.Revit.DB.Face, ByVal colorIndex As Integer)
        ' 0.4 is the level of detail on Revit's zero-to-one triangulation scale; higher values
        ' give more triangles.
        Dim mesh As Autodesk.Revit.DB.Mesh = f.Triangulate(0.4)
        axEWDraw1.BeginMesh()

        For i As Integer = 0 To mesh.NumTriangles - 1 Step 1
            Dim triangle As MeshTriangle = mesh.Triangle(i)
            Dim pt1 As XYZ = triangle.Vertex(0)
            Dim pt2 As XYZ = triangle.Vertex(1)
            Dim pt3 As XYZ = triangle.Vertex(2)
            ' Each corner is added through the control, and the vertex ids it returns, not the
            ' coordinates, are what define the triangle.
            Dim id1 As Integer = axEWDraw1.MeshAddOnlyNewVertex(pt1.X, pt1.Y, pt1.Z, -1, -1, -1, -1, -1)
            Dim id2 As Integer = axEWDraw1.MeshAddOnlyNewVertex(pt2.X, pt2.Y, pt2.Z, -1, -1, -1, -1, -1)
            Dim id3 As Integer = axEWDraw1.MeshAddOnlyNewVertex(pt3.X, pt3.Y, pt3.Z, -1, -1, -1, -1, -1)
            axEWDraw1.MeshAddIndexTriangle(id1, id2, id3, 0, 0, 0)
        Next

        axEWDraw1.MeshColorMode(True)
        ' The id returned by MakeMesh is kept so the color can still be set after EndMesh closes
        ' the mesh.
        Dim meshid As Integer = axEWDraw1.MakeMesh()
        axEWDraw1.EndMesh()
        axEWDraw1.SetEntColor(meshid, CShort(colorIndex))
    End Sub
End Class
