' Reads a drawing file into a new database and walks its current space, gathering text from plain
' text, dimensions, block references, multiline text and attribute definitions. GetText does the
' recursive gathering. Block references and multiline text are exploded and each piece is visited
' again. GetMBText turns each text into an MBText record holding its centre, width, height and
' converted angle. It strips some formatting sequences and groups the records in a dictionary
' keyed by layer name. GetTextsByEntity exposes the raw gathering for a single entity.
Imports MxDrawXLib
Imports RaldaZa.MxBase.MxGraphic

Public Class ReadDwg
    ''' <summary>
    ''' Record for one text. Angle comes from the text's Rotation through
    ''' GeometryMath.RadianToAngle. Width and the centre point come from GraphicParameter helpers.
    ''' </summary>
    Public Class MBText
        Public PointX As Double
        Public PointY As Double
        Public Angle As Double = 0
        Public [Text] As String = ""
        Public Width As Double = 0
        Public Height As Double = 0
        Public Layer As String
    End Class

    ''' <summary>
    ''' Created and opened on the first GetAllTextByStartService call, then kept for the life of the
    ''' process. Later calls reuse it and do not open their dwgPath in it.
    ''' </summary>
    Private Shared mxService As MxDrawService

    Public Shared Function GetAllTextByStartService(ByVal dwgPath As String) As Dictionary(Of String, List(Of MBText))
        Dim db As MxDrawDatabase
        If mxService Is Nothing Then
            mxService = New MxDrawService()
            mxService.Open(dwgPath)
            db = New MxDrawDatabase()
        Else
            db = New MxDrawDatabase()
        End If
        ' Both branches make a fresh database, so the file is read into a database separate from
        ' the one the service opened.
        db.ReadDwgFile(dwgPath, "")
        Dim iterator As MxDrawBlockTableRecordIterator = db.CurrentSpace.NewIterator()
        iterator.Start(True, True)
        Dim dicListText As New Dictionary(Of String, List(Of MBText))()
        Do While Not iterator.Done
            Dim ent As MxDrawEntity = iterator.GetEntity()
            Dim rbf As MxDrawResbuf = ent.GetAllAppName()
            GetMBText(ent, Nothing, dicListText)
            iterator.[Step](True, True)
        Loop
        Return dicListText
    End Function

    ''' <summary>
    ''' Same walk as GetAllTextByStartService, but no MxDrawService is created or opened.
    ''' </summary>
    Public Shared Function GetAllTextByPath(ByVal dwgPath As String) As Dictionary(Of String, List(Of MBText))
        Dim db As MxDrawDatabase = New MxDrawDatabase()
        db.ReadDwgFile(dwgPath, "")
        Dim iterator As MxDrawBlockTableRecordIterator = db.CurrentSpace.NewIterator()
        iterator.Start(True, True)
        Dim dicListText As New Dictionary(Of String, List(Of MBText))()
        Do While Not iterator.Done
            Dim ent As MxDrawEntity = iterator.GetEntity()
            GetMBText(ent, Nothing, dicListText)
            iterator.[Step](True, True)
        Loop
        Return dicListText
    End Function

    Private Shared Sub GetMBText(ByVal pEnt As MxDrawEntity, ByVal pLayer As String, ByVal dicListText As Dictionary(Of String, List(Of MBText)))
        Dim listText As New List(Of MxDrawText)()
        GetText(pEnt, Nothing, listText)
        For Each text As MxDrawText In listText
            Dim mbText As MBText = NewMBText(text)
            If mbText Is Nothing Then
                Continue For
            End If
            ' Order matters: "\W1" is removed before "\W". For example, "\W1abc" becomes "abc",
            ' while removing "\W" first would leave "1abc".
            mbText.Text = mbText.Text.Replace("\A1;", "")
            mbText.Text = mbText.Text.Replace("\A;", "")
            mbText.Text = mbText.Text.Replace("\W1", "")
            mbText.Text = mbText.Text.Replace("\W", "")
            ' Each text is filed under pLayer when one is given, otherwise under its own layer.
            Dim textLayer As String = pLayer
            If textLayer Is Nothing Then
                textLayer = text.Layer
            End If
            mbText.Layer = textLayer

            Dim listMBText As List(Of MBText) = Nothing
            ' The first text on a layer creates that layer's list. Later texts on the same layer
            ' are appended in the order they were visited.
            If dicListText.TryGetValue(textLayer, listMBText) Then
                listMBText.Add(mbText)
            Else
                listMBText = New List(Of MBText)()
                listMBText.Add(mbText)
                dicListText.Add(textLayer, listMBText)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing for null, empty or whitespace-only text, so the caller skips it. Trim is
    ''' used only for that test: the stored Text keeps the original spacing. Layer is left for the
    ''' caller to set.
    ''' </summary>
    Private Shared Function NewMBText(ByVal pText As MxDrawText) As MBText
        Dim str As String = pText.TextString
        If String.IsNullOrEmpty(str) Then Return Nothing
        str = str.Trim()
        If String.IsNullOrEmpty(str) Then Return Nothing
        Dim mbText As New MBText()
        mbText.Width = GraphicParameter.GetTextLength(pText)
        mbText.Height = pText.Height
        mbText.Angle = MxMath.GeometryMath.RadianToAngle(pText.Rotation)
        mbText.Text = pText.TextString
        Dim textCenter As MxDrawPoint = GraphicParameter.GetTextCenterPt(pText)
        mbText.PointX = textCenter.x
        mbText.PointY = textCenter.y
        Return mbText
    End Function

    Public Shared Function GetTextsByEntity(ByVal pEnt As MxDrawEntity) As List(Of MxDrawText)
        Dim listText As New List(Of MxDrawText)()
        GetText(pEnt, Nothing, listText)
        Return listText
    End Function

    ''' <summary>
    ''' Adds to the list at most one text per call, plus whatever the recursive calls add. Entity
    ''' types not handled here add nothing. When a layer is given, it overrides the layer of each
    ''' text found.
    ''' </summary>
    Private Shared Sub GetText(ByVal pEnt As MxDrawEntity, ByVal pLayer As String, ByVal dicListText As List(Of MxDrawText))
        Dim pText As MxDrawText = Nothing
        If TypeOf pEnt Is MxDrawDimension Then
            Dim pTextTemp As MxDrawText = GraphicParameter.GetDimensionMxDrawText(pEnt)
            If pTextTemp IsNot Nothing Then
                pText = pTextTemp
            End If
        Else
            Select Case pEnt.Dxf0
                Case "TEXT"
                    pText = pEnt
                    Exit Select
                Case "INSERT"
                    Dim pBlockReference As MxDrawBlockReference = pEnt
                    ' Each exploded piece is visited with no layer, so each keeps its own layer.
                    ' Nested block references recurse further.
                    Dim resbuf As MxDrawResbuf = pBlockReference.GetProp("ExplodeEx")
                    For i As Integer = 0 To resbuf.Count - 1
                        Dim ent As MxDrawEntity = resbuf.AtObject(i)
                        Call GetText(ent, Nothing, dicListText)
                    Next
                    Exit Select
                Case "MTEXT"
                    ' Pieces of a multiline text are visited with the MTEXT entity's layer, so
                    ' they all group under it.
                    Dim listEnt As MxDrawEntity() = GraphicParameter.ExplodeEntity(pEnt, False)
                    If Not (listEnt Is Nothing) Then
                        For Each ent As MxDrawEntity In listEnt
                            Call GetText(ent, pEnt.Layer, dicListText)
                        Next
                    End If
                    Exit Select


                Case "ATTDEF"
                    Dim pAttributeDefinition As MxDrawAttributeDefinition = pEnt
                    ' The clone's string is replaced by the definition's Tag, so the tag is
                    ' collected and not any default value.
                    Dim textInsert As MxDrawText = GraphicConstruct.CloneText(pAttributeDefinition)
                    If (Not (textInsert Is Nothing)) Then
                        textInsert.TextString = pAttributeDefinition.Tag
                        pText = textInsert
                    End If
                    Exit Select
            End Select
        End If

        ' Writes the chosen layer onto the text object itself. A TEXT entity reached with no layer
        ' override gets its own layer written back unchanged.
        If pText IsNot Nothing Then
            If pLayer Is Nothing Then
                pLayer = pEnt.Layer
            End If
            pText.Layer = pLayer
            dicListText.Add(pText)
        End If
    End Sub
End Class
