' Reads a DXF drawing, made of alternating group-code and value lines, into record objects held in
' Shared collections: layers, line types, dimension and text styles, blocks with their entities,
' model-space entities and an index of TCH_WALL objects. ReadDXF opens the file, empties the
' collections through delete and hands each section or table to its parser. All parsers share the
' reader sr and the current pair codes. Each one reads through ReadCodes until the next group code
' 0 and leaves that pair for its caller to dispatch. Entity colours and widths fall back to
' LayCol, so TABLES must be read before BLOCKS and ENTITIES.
Imports Func
Imports System.Drawing
Imports CADIntoLib.DxfTextConvertLibrary
Imports CadLib


''' <summary>
''' The parsing state (reader, current pair and attribute flag) belongs to the instance. Everything
''' parsed is written to Shared members, so every instance and every caller sees the results of the
''' most recent ReadDXF.
''' </summary>
Public Class DxfInto

    ''' <summary>
    ''' ReadDXF opens this reader and ReadLine reads from it. Every parser goes through it, and most
    ''' of them close it before returning False, so it is only usable during one ReadDXF call.
    ''' </summary>
    Dim sr As System.IO.StreamReader

    ''' <summary>
    ''' Holds the current pair: codes(0) is the group code and codes(1) the value, both as strings.
    ''' ReadCodes replaces the array on each call. Each parser leaves here the pair that ended its
    ''' loop, so the caller can see which record comes next.
    ''' </summary>
    Dim codes As String() = Nothing

    ''' <summary>
    ''' Drawing extents from the header variables $EXTMIN and $EXTMAX. Only groups 10 and 20 are
    ''' read, so Z is never stored. They are Shared and delete does not reset them, so a file
    ''' without those variables leaves the previous file's values in place.
    ''' </summary>
    Public Shared Minx, miny, Maxx, maxy As Double
    ''' <summary>
    ''' GetInsert sets this when an INSERT carries group 66 with value 1, and SEQEND clears it.
    ''' While it is True, each ATTDEF or ATTRIB read is marked True through its isbolok field.
    ''' </summary>
    Dim shuXingBN As Boolean = False

    'POINT TEXT ATTDEF ATTRIB
    Public Shared LayCol As New Collection
    ''' <summary>
    ''' LTypeCol, like LayCol above and BlocksCol, DimstyleCol and StyleCol below, is a
    ''' Microsoft.VisualBasic.Collection keyed by the record name from group 2. Such keys compare
    ''' without regard to case, so "Wall" and "WALL" count as one name.
    ''' </summary>
    Public Shared LTypeCol As New Collection
    Public Shared BlocksCol As New Collection
    Public Shared DimstyleCol As New Collection
    Public Shared StyleCol As New Collection

    ''' <summary>
    ''' Model-space entities in file order, added without a key. Each entry has its R, G, B and
    ''' objWidth filled in by GetColor and GetWidth before it is added.
    ''' </summary>
    Public Shared Entitys As New Collection

    ''' <summary>
    ''' TCH_WALL entities keyed by the string from their group 5, with "" used when that group was
    ''' absent. Only the first wall seen under a key is kept. Walls also go into Entitys or a
    ''' block's entityCol like any other entity.
    ''' </summary>
    Public Shared tchWallCol As New Collection

    ''' <summary>
    ''' Reads the next pair: a group-code line followed by a value line. When either line is missing
    ''' it shows a message box and returns False. That is how every parser learns the stream ended
    ''' early; callers then close the stream and unwind. ReadLine reads from the field sr, not from
    ''' the sr argument.
    ''' </summary>
    Private Function ReadCodes(ByVal sr As System.IO.StreamReader, ByRef Codes() As String) As Boolean
        ' A fresh two-element array is made on every call, so a reference a caller kept to the
        ' previous array still holds the old pair.
        ReDim Codes(1)
        Codes(0) = ReadLine()
        Codes(1) = ReadLine()
        If Codes(0) Is Nothing OrElse Codes(1) Is Nothing Then
            MsgBox("加载数据出错")
            Return False
        End If
        ' Trim removes spaces at both ends. DXF writers often right-align group codes with leading
        ' spaces, so "  8" becomes "8" and the string comparisons in every Select Case match.
        Codes(0) = Trim(Codes(0))
        Codes(1) = Trim(Codes(1))

        ' Every value passes through DxfTextConvert.ConvertIt with both flags False before any
        ' parser sees it, so every stored name and text is in its converted form.
        Codes(1) = DxfTextConvert.ConvertIt(Codes(1), False, False)

        ' Strips any leading spaces left after conversion, but only for values longer than one
        ' character. For "  ab" the loop stops at i = 2 and the result is "ab". For a value made
        ' only of spaces the loop runs out with i equal to the length, and Substring returns "".
        If Codes(1).Length > 1 Then
            If (Codes(1).Substring(0, 1)) = " " Then
                Dim i As Integer = 0
                For i = 0 To Codes(1).Length - 1
                    If Codes(1).Substring(i, 1) <> " " Then
                        Exit For
                    End If
                Next
                Codes(1) = Codes(1).Substring(i, Codes(1).Length - i)
            End If
        End If
        Return True

    End Function
    ''' <summary>
    ''' Reads one line character by character, so a bare CR, a bare LF or a CR LF pair each end a
    ''' line. At end of stream it returns the partial text if any was collected. It returns Nothing
    ''' only when no character was read, which ReadCodes treats as end of data. An empty line comes
    ''' back as "".
    ''' </summary>
    Private Function ReadLine() As String

        'Handles ASCII 13, 10 and 13+10 as possible line ends.

        Dim crap As Integer
        Dim sb As New System.Text.StringBuilder
        Do
            ' Read returns -1 at end of stream; otherwise it returns the next decoded character as
            ' an integer, which ChrW turns back into a character.
            crap = sr.Read()
            Select Case crap
                Case -1
                    If sb.Length > 0 Then
                        Return sb.ToString
                    Else
                        Return Nothing
                    End If
                Case 10, 13
                    ' A LF after a CR is consumed here, so CR LF counts as one line end. Otherwise
                    ' it would produce an extra empty line and shift every later code/value pair
                    ' by one.
                    If crap = 13 AndAlso sr.Peek() = 10 Then
                        sr.Read()
                    End If
                    Return sb.ToString
                Case Else
                    sb.Append(ChrW(crap))
            End Select
        Loop


    End Function


    ''' <summary>
    ''' Entry point. Opens DXFFile with the system default encoding, clears all Shared collections,
    ''' then scans pairs until a value of "EOF". On each "0 SECTION" it dispatches on the section
    ''' name that follows. HEADER, TABLES, BLOCKS and ENTITIES are parsed. Other sections are read
    ''' past pair by pair, because only "0 SECTION" starts any work. prg is used only when the file
    ''' cannot be opened. Any parser returning False ends the whole read.
    ''' </summary>
    Public Sub ReadDXF(ByVal prg As MarqueeProgressClass)
        If Not IO.File.Exists(DXFFile) Then
            Exit Sub
        End If
        Try
            ' An IOException here, such as the file being held open by another program, stops the
            ' progress display and shows an information box instead of parsing.
            sr = New System.IO.StreamReader(DXFFile, System.Text.Encoding.Default)


        Catch ex As System.IO.IOException
            prg.StopProgress()
            MsgBox("文件已打开", MsgBoxStyle.Information, "打开CAD文件")
            Exit Sub
        End Try

        ' The collections are cleared only after the file has opened, so a failed open leaves the
        ' previous drawing's data in place.
        Call delete()

        Dim cout As Integer = 0

        ' The first pair must exist; an empty file ends here after ReadCodes has shown its
        ' message.
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Exit Sub

        End If

        ' Each section parser returns with the section's closing pair in codes. The ReadCodes at
        ' the bottom of this loop moves past that pair before the next test. While no section is
        ' open, the same read steps through pairs looking for "0 SECTION".
        Do While codes(1) <> "EOF"

            'Find the start of a Section
            If codes(0) = "0" And codes(1) = "SECTION" Then

                If Not ReadCodes(sr, codes) Then
                    sr.Close()
                    Exit Sub
                End If

                ' After "0 SECTION" comes a group 2 pair holding the section name, so codes(1)
                ' names the section here.
                Select Case codes(1)
                    Case "HEADER"
                        If Not GetHeader() Then
                            Exit Sub
                        End If
                    Case "TABLES"

                        If Not ReadCodes(sr, codes) Then
                            sr.Close()
                            Exit Sub
                        End If

                        ' TABLES is walked inline. Every "0 TABLE" is followed by a group 2 pair
                        ' naming the table, which picks the parser. Each table parser stops on "0
                        ' ENDTAB", and the read at the bottom of this loop moves past it.
                        Do While codes(1) <> "ENDSEC"
                            'Find the start of a Table
                            If codes(0) = "0" And codes(1) = "TABLE" Then
                                If Not ReadCodes(sr, codes) Then
                                    sr.Close()
                                    Exit Sub
                                End If
                                Select Case codes(1)
                                    ' VPORT, and any table not listed, produce no records. Their
                                    ' pairs are read past one by one until the next "0 TABLE" or
                                    ' the section's ENDSEC.
                                    Case "VPORT"

                                    Case "LTYPE"
                                        If Not GetLtype() Then
                                            Exit Sub
                                        End If

                                    Case "LAYER"
                                        If Not GetLayer() Then
                                            Exit Sub
                                        End If

                                    Case "DIMSTYLE"
                                        If Not GetDimstyle() Then
                                            Exit Sub
                                        End If

                                    Case "STYLE"
                                        If Not GetTextstyle() Then
                                            Exit Sub
                                        End If

                                End Select

                            End If

                            If Not ReadCodes(sr, codes) Then
                                sr.Close()
                                Exit Sub
                            End If
                        Loop

                        'TABLES

                    Case "BLOCKS"
                        If Not GetBlocks() Then
                            Exit Sub
                        End If
                    Case "ENTITIES"
                        If Not GetEntitys() Then
                            Exit Sub
                        End If
                End Select
            End If

            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Exit Sub
            End If

        Loop
        sr.Close()
    End Sub
    ''' <summary>
    ''' Reads header variables until ENDSEC. Each variable starts with a group 9 pair holding its
    ''' name. GetCadPro is called again while the current pair is still group 9, because for $EXTMIN
    ''' and $EXTMAX it reads on until the next variable's 9 pair and leaves that pair in codes. The
    ''' value pairs of other variables fall through to the ReadCodes below.
    ''' </summary>
    Private Function GetHeader() As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If

        Do While codes(1) <> "ENDSEC"
            ' CInt turns the code text into a number, so unlike the string tests elsewhere, this
            ' comparison needs a numeric group code.
            If CInt(codes(0)) = 9 Then
                Do While CInt(codes(0)) = 9
                    Call GetCadPro()
                Loop
            End If

            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If

        Loop
        Return True
    End Function
    ''' <summary>
    ''' Called with codes holding a group 9 pair. For $EXTMAX and $EXTMIN it reads the coordinate
    ''' pairs into the Shared extents and stops on the next group 9. For any other name it reads
    ''' just one pair, the variable's first value, and returns so GetHeader's loop can continue.
    ''' </summary>
    Private Function GetCadPro() As Boolean
        Select Case codes(1)
            Case "$EXTMAX"
                If Not ReadCodes(sr, codes) Then
                    sr.Close()
                    Return False

                End If

                ' The coordinates run until the next variable name. Take a header written as 9
                ' $EXTMAX, 10 100, 20 50, 30 0, 9 $EXTMIN. The loop sets Maxx = 100 and maxy = 50,
                ' passes over the 30 pair, and stops on the 9 $EXTMIN pair.
                Do While (CInt(codes(0))) <> 9

                    Select Case codes(0)
                        Case "10"
                            Maxx = CDbl(codes(1))
                        Case "20"
                            maxy = CDbl(codes(1))
                    End Select

                    If Not ReadCodes(sr, codes) Then
                        sr.Close()
                        Return False

                    End If

                Loop
                Return True

            Case "$EXTMIN"
                ' This test repeats what the Case has already established, so it is True whenever
                ' this branch runs.
                If CInt(codes(0)) = 9 And codes(1) = "$EXTMIN" Then
                    If Not ReadCodes(sr, codes) Then
                        sr.Close()
                        Return False
                    End If


                    Do While (CInt(codes(0))) <> 9
                        Select Case codes(0)
                            Case "10"
                                Minx = CDbl(codes(1))
                            Case "20"
                                miny = CDbl(codes(1))
                        End Select
                        If Not ReadCodes(sr, codes) Then
                            sr.Close()
                            Return False
                        End If

                    Loop
                End If
                Return True


            ' Reading one pair here moves off the name. If that pair is not group 9, GetHeader's
            ' inner loop ends and its own ReadCodes continues through any further values of this
            ' variable.
            Case Else
                If Not ReadCodes(sr, codes) Then
                    sr.Close()
                    Return False
                End If
        End Select
    End Function
    ''' <summary>
    ''' Reads LAYER records until "0 ENDTAB". A record is collected field by field and stored only
    ''' when the next "0 LAYER" or the end of the table arrives, since only then are all its groups
    ''' known. Before storing, GetRGB turns its colour number into R, G, B and GetWidth turns its
    ''' pen width into objWidth. Records whose colour is exactly "-1", and names already in LayCol,
    ''' are not stored.
    ''' </summary>
    Private Function GetLayer() As Boolean
        Dim curLayerRec As LayerClass = Nothing

        If Not ReadCodes(sr, codes) Then
            Return False

        End If

        Do While codes(1) <> "ENDTAB"
            Select Case codes(0)
                Case "0"
                    If codes(1) = "LAYER" Then
                        ' curLayerRec is Nothing until the first "0 LAYER". Because of that, the
                        ' table's own header pairs, including its "2 LAYER" name pair and entry
                        ' count, are ignored instead of being written into a record.
                        If curLayerRec IsNot Nothing Then
                            If Not LayCol.Contains(curLayerRec.layerName) Then
                                ' A layer whose group 62 is exactly "-1" is dropped. Other
                                ' negative values, such as "-7" for a layer switched off, are kept
                                ' and come out white from GetRGB, because their number is below 1.
                                If curLayerRec.color <> "-1" Then
                                    GetRGB(curLayerRec.color, curLayerRec.R, curLayerRec.G, curLayerRec.B)
                                    ' With ColorPenWidth and layer both Nothing, GetWidth maps the
                                    ' layer's group 370 string. "" gives 1, "-1", "-2" and "-3"
                                    ' give 1, and any other value, such as "25", gives 3.
                                    curLayerRec.objWidth = GetWidth(curLayerRec.penWidth, Nothing, Nothing)
                                    LayCol.Add(curLayerRec, curLayerRec.layerName)
                                End If
                            End If
                        End If
                        curLayerRec = New LayerClass
                    End If
                Case "2"
                    If curLayerRec IsNot Nothing Then
                        curLayerRec.layerName = codes(1)
                    End If
                Case "62"
                    If curLayerRec IsNot Nothing Then
                        curLayerRec.color = codes(1)
                    End If
                Case "70"
                    If curLayerRec IsNot Nothing Then
                        curLayerRec.flag = CInt(codes(1))
                    End If
                Case "6"
                    If curLayerRec IsNot Nothing Then
                        curLayerRec.ltypeName = codes(1)
                    End If

                Case "370"
                    If curLayerRec IsNot Nothing Then
                        curLayerRec.penWidth = codes(1)
                    End If

            End Select
            If Not ReadCodes(sr, codes) Then
                Return False
            End If
        Loop
        ' Stores the last record, which no later "0 LAYER" would flush. The same colour and
        ' duplicate rules apply.
        If curLayerRec IsNot Nothing Then
            If Not LayCol.Contains(curLayerRec.layerName) Then
                If curLayerRec.color = "-1" Then
                    Return True
                Else
                    GetRGB(curLayerRec.color, curLayerRec.R, curLayerRec.G, curLayerRec.B)
                    curLayerRec.objWidth = GetWidth(curLayerRec.penWidth, Nothing, Nothing)
                    LayCol.Add(curLayerRec, curLayerRec.layerName)
                End If

            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Reads LTYPE records the same way GetLayer reads layers. The record built so far is added to
    ''' LTypeCol on the next "0 LTYPE" and after "0 ENDTAB". Only the name (2), the element count
    ''' (73) and the total pattern length (40) are taken; the dash elements are read past.
    ''' </summary>
    Private Function GetLtype() As Boolean
        Dim curLtypeRec As LtypeClase = Nothing

        If Not ReadCodes(sr, codes) Then
            Return False

        End If

        Do While codes(1) <> "ENDTAB"
            Select Case codes(0)
                Case "0"
                    If codes(1) = "LTYPE" Then
                        If curLtypeRec IsNot Nothing Then
                            ' Add is called here without a Contains test, so each line type name
                            ' has to be new to LTypeCol.
                            LTypeCol.Add(curLtypeRec, curLtypeRec.ltypeName)

                        End If
                        curLtypeRec = New LtypeClase
                    End If
                Case "2"
                    If curLtypeRec IsNot Nothing Then
                        curLtypeRec.ltypeName = codes(1)
                    End If

                Case "73"
                    If curLtypeRec IsNot Nothing Then
                        curLtypeRec.itemCount = CInt(codes(1))
                    End If


                Case "40"
                    If curLtypeRec IsNot Nothing Then
                        ' CInt rounds the length to a whole number using banker's rounding, so
                        ' "0.75" becomes 1 and "12.5" becomes 12.
                        curLtypeRec.length = CInt(codes(1))
                    End If

            End Select
            If Not ReadCodes(sr, codes) Then
                Return False
            End If
        Loop
        If curLtypeRec IsNot Nothing Then
            LTypeCol.Add(curLtypeRec, curLtypeRec.ltypeName)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Reads DIMSTYLE records into DimstyleCol, storing a record on each following "0 DIMSTYLE" and
    ''' after "0 ENDTAB". Values are kept as strings: 42 as DIMEXO, 43 as DIMDLI, 73 as DIMTIH, 140
    ''' as DIMTXT and 147 as DIMGAP. Other dimension variables are read past. As with line types,
    ''' Add is called without a Contains test.
    ''' </summary>
    Private Function GetDimstyle() As Boolean
        Dim curDimstyleRec As DimstyleClass = Nothing
        If Not ReadCodes(sr, codes) Then
            Return False
        End If

        Do While codes(1) <> "ENDTAB"
            Select Case codes(0)
                Case "0"
                    If codes(1) = "DIMSTYLE" Then
                        If curDimstyleRec IsNot Nothing Then

                            DimstyleCol.Add(curDimstyleRec, curDimstyleRec.DimstyleName)

                        End If
                        curDimstyleRec = New DimstyleClass
                    End If
                Case "2"
                    If curDimstyleRec IsNot Nothing Then
                        curDimstyleRec.DimstyleName = codes(1)
                    End If
                Case "42"
                    If curDimstyleRec IsNot Nothing Then
                        curDimstyleRec.DIMEXO = codes(1)
                    End If
                Case "43"
                    If curDimstyleRec IsNot Nothing Then
                        curDimstyleRec.DIMDLI = codes(1)
                    End If
                Case "73"
                    If curDimstyleRec IsNot Nothing Then
                        curDimstyleRec.DIMTIH = codes(1)
                    End If
                Case "140"
                    If curDimstyleRec IsNot Nothing Then
                        curDimstyleRec.DIMTXT = codes(1)
                    End If
                Case "147"
                    If curDimstyleRec IsNot Nothing Then
                        curDimstyleRec.DIMGAP = codes(1)
                    End If
            End Select
            If Not ReadCodes(sr, codes) Then
                Return False
            End If
        Loop
        If curDimstyleRec IsNot Nothing Then

            DimstyleCol.Add(curDimstyleRec, curDimstyleRec.DimstyleName)

        End If

        Return True
    End Function
    ''' <summary>
    ''' Reads STYLE records into StyleCol using the same store-on-next-record pattern, and skips
    ''' names already present. Groups 40 (fixed height), 41 (width factor) and 50 are stored as
    ''' strings, so a height of 0 in the file stays "0" here.
    ''' </summary>
    Private Function GetTextstyle() As Boolean
        Dim curTextstyleRec As StyleClass = Nothing
        If Not ReadCodes(sr, codes) Then
            Return False

        End If
        Do While codes(1) <> "ENDTAB"
            Select Case codes(0)
                Case "0"
                    If codes(1) = "STYLE" Then
                        If curTextstyleRec IsNot Nothing Then
                            If Not StyleCol.Contains(curTextstyleRec.StyleName) Then
                                StyleCol.Add(curTextstyleRec, curTextstyleRec.StyleName)
                            End If
                        End If
                        curTextstyleRec = New StyleClass
                    End If
                Case "2"
                    If curTextstyleRec IsNot Nothing Then
                        curTextstyleRec.StyleName = codes(1)
                    End If

                Case "40"
                    If curTextstyleRec IsNot Nothing Then
                        curTextstyleRec.TextHight = codes(1)
                    End If

                Case "41"
                    If curTextstyleRec IsNot Nothing Then
                        curTextstyleRec.TextWight = codes(1)
                    End If

                Case "50"
                    If curTextstyleRec IsNot Nothing Then
                        curTextstyleRec.Angle = codes(1)
                    End If
            End Select
            If Not ReadCodes(sr, codes) Then
                Return False
            End If
        Loop
        If curTextstyleRec IsNot Nothing Then
            If Not StyleCol.Contains(curTextstyleRec.StyleName) Then
                StyleCol.Add(curTextstyleRec, curTextstyleRec.StyleName)
            End If

        End If

        Return True

    End Function
    ''' <summary>
    ''' Overload without parameters. After reading the next pair, it loops while the group code is
    ''' not "0" and dispatches on the value with the same cases as the ENTITIES loop, plus POINT
    ''' read as a circle. Each result is added to Entitys with its colour and width. ENTITIES calls
    ''' the other overload, GetHATCH(DXFHATCH).
    ''' </summary>
    Private Function GetHATCH() As Boolean
        Dim CurEntityRec As DXFEntity
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If
        CurEntityRec = Nothing
        Do While codes(0) <> "0"
            Select Case codes(1)
                Case "LINE"
                    CurEntityRec = New DXFLine
                    If Not GetLine(CurEntityRec) Then
                        Return False
                    End If
                Case "ARC"
                    CurEntityRec = New DXFArc
                    If Not GetARC(CurEntityRec) Then
                        Return False
                    End If
                Case "CIRCLE"
                    CurEntityRec = New DXFCirle
                    If Not GetCirle(CurEntityRec) Then
                        Return False
                    End If
                Case "POINT"
                    CurEntityRec = New DXFCirle
                    If Not GetCirle(CurEntityRec) Then
                        Return False
                    End If
                Case "INSERT"
                    CurEntityRec = New DXFInsert
                    If Not GetInsert(CurEntityRec) Then
                        Return False
                    End If
                Case "SEQEND"
                    shuXingBN = False
                    CurEntityRec = Nothing
                    If Not ReadCodes(sr, codes) Then
                        sr.Close()
                        Return False

                    End If
                Case "LWPOLYLINE"
                    CurEntityRec = New DXFLWPolyLine
                    If Not GetLwPolyLine(CurEntityRec) Then
                        Return False
                    End If
                Case "DIMENSION"

                    CurEntityRec = New DXFDimension
                    If Not GetDimension(CurEntityRec) Then
                        Return False
                    End If
                Case "MTEXT"
                    CurEntityRec = New DXFMText
                    If Not GetMText(CurEntityRec) Then
                        Return False
                    End If

                Case "TEXT"
                    CurEntityRec = New DXFText()

                    If Not GetText(CurEntityRec) Then
                        Return False
                    End If
                Case "ATTDEF"
                    CurEntityRec = New DXFAttdef
                    If Not GetAttdef(CurEntityRec) Then
                        Return False
                    Else
                        CType(CurEntityRec, DXFAttdef).isbolok = shuXingBN
                    End If
                Case "ATTRIB"
                    CurEntityRec = New DXFAttrib
                    If Not GetAttrib(CurEntityRec) Then
                        Return False
                    Else
                        CType(CurEntityRec, DXFAttrib).isbolok = shuXingBN
                    End If
                Case "SOLID"
                    CurEntityRec = New DxfSolid
                    If Not GetSolid(CurEntityRec) Then
                        Return False
                    End If

                Case "3DFACE"
                    CurEntityRec = New Dxf3dface
                    If Not Get3dface(CurEntityRec) Then
                        Return False
                    End If

                Case "TCH_WALL"
                    CurEntityRec = New TCH_WALL
                    If Not Get_Tch_Wall(CurEntityRec) Then
                        Return False
                    Else
                        Dim wallname As String = CType(CurEntityRec, TCH_WALL).name
                        If wallname Is Nothing Then wallname = ""
                        If Not tchWallCol.Contains(wallname) Then
                            tchWallCol.Add(CurEntityRec, wallname)
                        End If
                    End If
                Case "TCH_OPENING"
                    CurEntityRec = New TCH_OPENING
                    If Not Get_Tch_Opening(CurEntityRec) Then
                        Return False
                    End If
                Case "TCH_TEXT"
                    CurEntityRec = New TCH_TEXT
                    If Not Get_Tch_Text(CurEntityRec) Then
                        Return False
                    End If
                Case Else

                    If Not ReadCodes(sr, codes) Then
                        sr.Close()
                        Return False

                    End If
                    Continue Do
            End Select
            If CurEntityRec IsNot Nothing Then
                GetColor(CurEntityRec.colorDXF, CurEntityRec.layerName, False, CurEntityRec.R, CurEntityRec.G, CurEntityRec.B)
                CurEntityRec.objWidth = GetWidth(CurEntityRec.width, Nothing, CurEntityRec.layerName)
                Entitys.Add(CurEntityRec)
            End If

        Loop
        Return True
    End Function
    ''' <summary>
    ''' Reads the ENTITIES section until a value of "ENDSEC". Each known type gets a new object
    ''' filled by its parser, which returns with the next entity's "0" pair already in codes. So
    ''' this loop does not read again after a parsed entity; only the Case Else and SEQEND branches
    ''' read a pair themselves. Every object kept gets its colour from GetColor and its width from
    ''' GetWidth before it goes into Entitys.
    ''' </summary>
    Private Function GetEntitys() As Boolean
        Dim CurEntityRec As DXFEntity
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If
        CurEntityRec = Nothing
        Do While codes(1) <> "ENDSEC"
            ' The Select looks only at the value. After a parsed entity, the pair here is the next
            ' "0" pair, and its value is the entity type name.
            Select Case codes(1)
                Case "LINE"
                    Dim line As New DXFLine
                    If Not GetLine(line) Then

                        Return False
                    End If

                    CurEntityRec = line
                Case "ARC"

                    Dim arc As New DXFArc
                    If Not GetARC(arc) Then

                        Return False
                    End If
                    CurEntityRec = arc
                Case "CIRCLE"
                    Dim circle As New DXFCirle
                    If Not GetCirle(circle) Then

                        Return False
                    End If
                    CurEntityRec = circle

                Case "INSERT"
                    Dim insert As New DXFInsert
                    If Not GetInsert(insert) Then
                        Return False

                    End If
                    CurEntityRec = insert

                ' SEQEND ends the attribute list of an INSERT that had group 66 set. The attribute
                ' flag is cleared and nothing is added for this record.
                Case "SEQEND"
                    shuXingBN = False
                    CurEntityRec = Nothing
                    If Not ReadCodes(sr, codes) Then
                        sr.Close()
                        Return False

                    End If
                Case "LWPOLYLINE"
                    Dim LwPolyLine As New DXFLWPolyLine
                    If Not GetLwPolyLine(LwPolyLine) Then

                        Return False
                    End If

                    CurEntityRec = LwPolyLine
                Case "DIMENSION"

                    CurEntityRec = New DXFDimension
                    If Not GetDimension(CurEntityRec) Then
                        Return False
                    End If
                Case "MTEXT"

                    CurEntityRec = New DXFMText
                    If Not GetMText(CurEntityRec) Then

                        Return False
                    End If

                Case "TEXT"
                    CurEntityRec = New DXFText
                    If Not GetText(CurEntityRec) Then
                        Return False
                    End If

                Case "ATTDEF"

                    CurEntityRec = New DXFAttdef
                    If Not GetAttdef(CurEntityRec) Then
                        Return False
                    Else
                        ' Records whether this attribute definition was read while an INSERT had
                        ' announced attributes. shuXingBN is reset only by SEQEND or by a later
                        ' INSERT's group 66.
                        CType(CurEntityRec, DXFAttdef).isbolok = shuXingBN
                    End If
                Case "ATTRIB"
                    CurEntityRec = New DXFAttrib
                    If Not GetAttrib(CurEntityRec) Then
                        Return False
                    Else
                        CType(CurEntityRec, DXFAttrib).isbolok = shuXingBN
                    End If
                Case "SOLID"
                    CurEntityRec = New DxfSolid
                    If Not GetSolid(CurEntityRec) Then
                        Return False
                    End If

                Case "3DFACE"
                    CurEntityRec = New Dxf3dface
                    If Not Get3dface(CurEntityRec) Then
                        Return False
                    End If

                Case "TCH_WALL"
                    CurEntityRec = New TCH_WALL
                    If Not Get_Tch_Wall(CurEntityRec) Then
                        Return False
                    Else
                        ' Walls are indexed by their group 5 string. A second wall with the same
                        ' key is still added to Entitys, but not to tchWallCol.
                        Dim wallname As String = CType(CurEntityRec, TCH_WALL).name
                        If wallname Is Nothing Then wallname = ""
                        If Not tchWallCol.Contains(wallname) Then
                            tchWallCol.Add(CurEntityRec, wallname)
                        End If
                    End If
                Case "TCH_OPENING"
                    CurEntityRec = New TCH_OPENING
                    If Not Get_Tch_Opening(CurEntityRec) Then
                        Return False
                    End If
                Case "TCH_TEXT"
                    CurEntityRec = New TCH_TEXT
                    If Not Get_Tch_Text(CurEntityRec) Then
                        Return False
                    End If

                ' Hatches go through GetHATCH(DXFHATCH), which builds the boundary shapes into
                ' e.dataCol.
                Case "HATCH"
                    CurEntityRec = New DXFHATCH

                    If Not GetHATCH(CurEntityRec) Then

                        Return False
                    End If

                ' Unknown entity types, and every pair inside them, are stepped over one pair at a
                ' time here. Continue Do goes back to the Select without adding anything.
                Case Else

                    If Not ReadCodes(sr, codes) Then
                        sr.Close()
                        Return False

                    End If
                    Continue Do
            End Select

            If CurEntityRec IsNot Nothing Then

                GetColor(CurEntityRec.colorDXF, CurEntityRec.layerName, False, CurEntityRec.R, CurEntityRec.G, CurEntityRec.B)
                ' Here the entity's group 43 value, qjWidth, takes precedence. For qjWidth "1.2",
                ' GetWidth returns 2 whatever the 370 value is. When qjWidth is empty, the 370
                ' value or the layer's pen width decides.
                CurEntityRec.objWidth = GetWidth(CurEntityRec.width, CurEntityRec.qjWidth, CurEntityRec.layerName)
                Entitys.Add(CurEntityRec)
            End If

        Loop
        Return True
    End Function
    ''' <summary>
    ''' Variant of GetEntitys with four differences. It also reads POINT as a circle, it has no
    ''' HATCH case, and it passes Nothing instead of qjWidth to GetWidth. It also reads one extra
    ''' pair past "0 ENDSEC" before returning, so its caller finds the pair after ENDSEC in codes
    ''' instead of ENDSEC itself.
    ''' </summary>
    Private Function GetEntitys1() As Boolean
        Dim CurEntityRec As DXFEntity
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If
        CurEntityRec = Nothing
        Do While codes(1) <> "ENDSEC"
            Select Case codes(1)
                Case "LINE"
                    Dim line As New DXFLine
                    If Not GetLine(line) Then

                        Return False
                    End If
                    CurEntityRec = line
                Case "ARC"
                    Dim arc As New DXFArc
                    If Not GetARC(arc) Then
                        Return False
                    End If
                    CurEntityRec = arc
                Case "CIRCLE"
                    Dim circle As New DXFCirle
                    If Not GetCirle(circle) Then
                        Return False
                    End If
                    CurEntityRec = circle
                ' POINT has a location (10, 20) but no group 40. GetCirle fills the centre and
                ' leaves Radius at whatever a new DXFCirle holds.
                Case "POINT"
                    Dim circle As New DXFCirle
                    If Not GetCirle(circle) Then
                        Return False
                    End If
                    CurEntityRec = circle

                Case "INSERT"
                    Dim insert As New DXFInsert
                    If Not GetInsert(insert) Then
                        Return False

                    End If
                    CurEntityRec = insert

                Case "SEQEND"
                    shuXingBN = False
                    CurEntityRec = Nothing
                    If Not ReadCodes(sr, codes) Then
                        sr.Close()
                        Return False

                    End If
                Case "LWPOLYLINE"
                    Dim LwPolyLine As New DXFLWPolyLine
                    If Not GetLwPolyLine(LwPolyLine) Then
                        Return False
                    End If
                    CurEntityRec = LwPolyLine
                Case "DIMENSION"
                    CurEntityRec = New DXFDimension
                    If Not GetDimension(CurEntityRec) Then
                        Return False
                    End If
                Case "MTEXT"
                    CurEntityRec = New DXFMText
                    If Not GetMText(CurEntityRec) Then
                        Return False
                    End If
                Case "TEXT"
                    CurEntityRec = New DXFText
                    If Not GetText(CurEntityRec) Then
                        Return False
                    End If

                Case "ATTDEF"
                    CurEntityRec = New DXFAttdef
                    If Not GetAttdef(CurEntityRec) Then
                        Return False
                    Else
                        CType(CurEntityRec, DXFAttdef).isbolok = shuXingBN
                    End If
                Case "ATTRIB"
                    CurEntityRec = New DXFAttrib
                    If Not GetAttrib(CurEntityRec) Then
                        Return False
                    Else
                        CType(CurEntityRec, DXFAttrib).isbolok = shuXingBN
                    End If

                Case "SOLID"
                    CurEntityRec = New DxfSolid
                    If Not GetSolid(CurEntityRec) Then
                        Return False
                    End If

                Case "3DFACE"
                    CurEntityRec = New Dxf3dface
                    If Not Get3dface(CurEntityRec) Then
                        Return False
                    End If

                Case "TCH_WALL"
                    CurEntityRec = New TCH_WALL
                    If Not Get_Tch_Wall(CurEntityRec) Then
                        Return False
                    Else
                        Dim wallname As String = CType(CurEntityRec, TCH_WALL).name
                        If wallname Is Nothing Then wallname = ""
                        If Not tchWallCol.Contains(wallname) Then
                            tchWallCol.Add(CurEntityRec, wallname)
                        End If
                    End If
                Case "TCH_OPENING"
                    CurEntityRec = New TCH_OPENING
                    If Not Get_Tch_Opening(CurEntityRec) Then
                        Return False
                    End If
                Case "TCH_TEXT"
                    CurEntityRec = New TCH_TEXT
                    If Not Get_Tch_Text(CurEntityRec) Then
                        Return False
                    End If

                Case Else

                    If Not ReadCodes(sr, codes) Then
                        sr.Close()
                        Return False

                    End If
                    Continue Do
            End Select
            If CurEntityRec IsNot Nothing Then
                GetColor(CurEntityRec.colorDXF, CurEntityRec.layerName, False, CurEntityRec.R, CurEntityRec.G, CurEntityRec.B)
                CurEntityRec.objWidth = GetWidth(CurEntityRec.width, Nothing, CurEntityRec.layerName)
                Entitys.Add(CurEntityRec)
            End If
        Loop
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If
        Return True
    End Function
    ''' <summary>
    ''' Reads the BLOCKS section until "ENDSEC". Each "0 BLOCK" starts a BlockClass, and its header
    ''' pairs (name, layer, base point) are stored. Each "0" pair inside the block hands the entity
    ''' to GetEntity, which appends it to the block. At "0 ENDBLK" the block receives an id and is
    ''' added to BlocksCol under its name, if that name is new.
    ''' </summary>
    Private Function GetBlocks() As Boolean
        Dim curBlocksRec As BlockClass = Nothing
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If
        Do While codes(1) <> "ENDSEC"
            'Find the start of a Block
            If codes(0) = "0" And codes(1) = "BLOCK" Then
                curBlocksRec = New BlockClass

                If Not ReadCodes(sr, codes) Then
                    sr.Close()
                    Return False

                End If
                ' The loop ends on the ENDBLK value. The pairs belonging to the ENDBLK record
                ' itself are then read past by the outer loop, which reacts only to "0 BLOCK".
                Do While codes(1) <> "ENDBLK"
                    Select Case codes(0)
                        Case "0"
                            If curBlocksRec IsNot Nothing Then
                                ' GetEntity leaves the next "0" pair in codes. Continue Do
                                ' therefore skips the ReadCodes below and goes straight back to
                                ' the ENDBLK test.
                                GetEntity(curBlocksRec)
                                Continue Do
                            End If
                        Case "2"
                            If curBlocksRec IsNot Nothing Then
                                curBlocksRec.blockName = codes(1)
                            End If
                        Case "8"
                            If curBlocksRec IsNot Nothing Then
                                curBlocksRec.layerName = codes(1)
                            End If

                        ' Only the block header reaches these cases. Coordinates of entities
                        ' inside the block are consumed by their own parsers through GetEntity.
                        Case "10"
                            If curBlocksRec IsNot Nothing Then
                                curBlocksRec.x = CDbl(codes(1))
                            End If
                        Case "20"
                            If curBlocksRec IsNot Nothing Then
                                curBlocksRec.y = CDbl(codes(1))
                            End If
                    End Select


                    If Not ReadCodes(sr, codes) Then
                        sr.Close()
                        Return False

                    End If
                Loop

                If curBlocksRec IsNot Nothing Then
                    ' The id is one more than the count before adding, so the first stored block
                    ' gets 1 and the third gets 3. A block whose name is already present gets an
                    ' id computed but is not stored, so ids stay consecutive among the stored
                    ' blocks.
                    curBlocksRec.id = BlocksCol.Count + 1
                    If Not BlocksCol.Contains(curBlocksRec.blockName) Then
                        BlocksCol.Add(curBlocksRec, curBlocksRec.blockName)
                    End If

                End If
            End If

            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop
        Return True
    End Function
    ''' <summary>
    ''' Parses the entity whose "0" pair is in codes and appends it, with colour and width resolved,
    ''' to block.entityCol. Like the section loops, it returns with the following "0" pair in codes.
    ''' An old-style POLYLINE is read into a DXFLWPolyLine by GetPolyLine. Any type not listed is
    ''' skipped by GetElse.
    ''' </summary>
    Private Function GetEntity(ByVal block As BlockClass) As Boolean
        Dim entity As DXFEntity = Nothing
        Select Case codes(1)
            Case "LINE"
                entity = New DXFLine
                If Not GetLine(entity) Then
                    Return False
                End If
                If entity IsNot Nothing Then
                    GetColor(entity.colorDXF, entity.layerName, False, entity.R, entity.G, entity.B)
                    entity.objWidth = GetWidth(entity.width, entity.qjWidth, entity.layerName)
                End If
                block.entityCol.Add(entity)
            Case "ARC"
                entity = New DXFArc
                If Not GetARC(entity) Then
                    Return False
                End If
                If entity IsNot Nothing Then
                    GetColor(entity.colorDXF, entity.layerName, False, entity.R, entity.G, entity.B)
                    entity.objWidth = GetWidth(entity.width, entity.qjWidth, entity.layerName)
                End If
                block.entityCol.Add(entity)
            Case "ATTDEF"

                entity = New DXFAttdef
                If Not GetAttdef(entity) Then

                    Return False
                End If
                If entity IsNot Nothing Then
                    GetColor(entity.colorDXF, entity.layerName, False, entity.R, entity.G, entity.B)
                    entity.objWidth = GetWidth(entity.width, entity.qjWidth, entity.layerName)
                End If
                ' Attributes inside a block definition are marked with the current attribute flag,
                ' the same way as those in ENTITIES.
                CType(entity, DXFAttdef).isbolok = shuXingBN
                block.entityCol.Add(entity)
            Case "ATTRIB"

                entity = New DXFAttrib
                If Not GetAttrib(entity) Then

                    Return False
                End If
                If entity IsNot Nothing Then
                    GetColor(entity.colorDXF, entity.layerName, False, entity.R, entity.G, entity.B)
                    entity.objWidth = GetWidth(entity.width, entity.qjWidth, entity.layerName)
                End If
                CType(entity, DXFAttrib).isbolok = shuXingBN
                block.entityCol.Add(entity)
            Case "CIRCLE"
                entity = New DXFCirle
                If Not GetCirle(entity) Then
                    Return False
                End If
                If entity IsNot Nothing Then
                    GetColor(entity.colorDXF, entity.layerName, False, entity.R, entity.G, entity.B)
                    entity.objWidth = GetWidth(entity.width, entity.qjWidth, entity.layerName)
                End If
                block.entityCol.Add(entity)
            Case "LWPOLYLINE"

                entity = New DXFLWPolyLine
                If Not GetLwPolyLine(CType(entity, DXFLWPolyLine)) Then
                    Return False
                End If
                If entity IsNot Nothing Then
                    GetColor(entity.colorDXF, entity.layerName, False, entity.R, entity.G, entity.B)
                    entity.objWidth = GetWidth(entity.width, entity.qjWidth, entity.layerName)
                End If

                block.entityCol.Add(entity)

            Case "POLYLINE"

                entity = New DXFLWPolyLine
                ' GetPolyLine stops on the pair after the last VERTEX, normally "0 SEQEND".
                ' GetBlocks then calls GetEntity on SEQEND, which falls to GetElse and is skipped.
                If Not GetPolyLine(CType(entity, DXFLWPolyLine)) Then
                    Return False
                End If
                If entity IsNot Nothing Then
                    GetColor(entity.colorDXF, entity.layerName, False, entity.R, entity.G, entity.B)
                    entity.objWidth = GetWidth(entity.width, entity.qjWidth, entity.layerName)
                End If

                block.entityCol.Add(entity)

            Case "MTEXT"

                entity = New DXFMText
                If Not GetMText(entity) Then
                    Return False
                End If
                If entity IsNot Nothing Then
                    GetColor(entity.colorDXF, entity.layerName, False, entity.R, entity.G, entity.B)
                    entity.objWidth = GetWidth(entity.width, entity.qjWidth, entity.layerName)
                End If
                block.entityCol.Add(entity)
            Case "SOLID"

                entity = New DxfSolid
                If Not GetSolid(entity) Then
                    Return False
                End If
                If entity IsNot Nothing Then
                    GetColor(entity.colorDXF, entity.layerName, False, entity.R, entity.G, entity.B)
                    entity.objWidth = GetWidth(entity.width, entity.qjWidth, entity.layerName)

                End If

                block.entityCol.Add(entity)
            Case "TEXT"

                entity = New DXFText

                If Not GetText(entity) Then

                    Return False
                End If
                If entity IsNot Nothing Then
                    GetColor(entity.colorDXF, entity.layerName, False, entity.R, entity.G, entity.B)
                    entity.objWidth = GetWidth(entity.width, entity.qjWidth, entity.layerName)
                End If

                block.entityCol.Add(entity)

            Case "3DFACE"

                entity = New Dxf3dface
                If Not Get3dface(entity) Then
                    Return False
                End If

                If entity IsNot Nothing Then
                    GetColor(entity.colorDXF, entity.layerName, False, entity.R, entity.G, entity.B)
                    entity.objWidth = GetWidth(entity.width, entity.qjWidth, entity.layerName)
                End If
                block.entityCol.Add(entity)
            Case "TCH_WALL"
                entity = New TCH_WALL
                If Not Get_Tch_Wall(entity) Then
                    Return False
                Else
                    If entity IsNot Nothing Then
                        GetColor(entity.colorDXF, entity.layerName, False, entity.R, entity.G, entity.B)
                        entity.objWidth = GetWidth(entity.width, entity.qjWidth, entity.layerName)
                    End If
                    block.entityCol.Add(entity)
                End If
            Case "TCH_TEXT"
                entity = New TCH_TEXT
                If Not Get_Tch_Text(entity) Then
                    Return False
                Else
                    If entity IsNot Nothing Then
                        GetColor(entity.colorDXF, entity.layerName, False, entity.R, entity.G, entity.B)
                        entity.objWidth = GetWidth(entity.width, entity.qjWidth, entity.layerName)
                    End If
                    block.entityCol.Add(entity)
                End If

                'INSERT
            Case "INSERT"
                entity = New DXFInsert
                If Not GetInsert(entity) Then
                    Return False
                Else
                    If entity IsNot Nothing Then
                        GetColor(entity.colorDXF, entity.layerName, False, entity.R, entity.G, entity.B)
                        entity.objWidth = GetWidth(entity.width, entity.qjWidth, entity.layerName)
                    End If
                    block.entityCol.Add(entity)
                End If

            Case "DIMENSION"
                entity = New DXFDimension
                ' entity is a DXFEntity variable passed ByRef, so GetDimension can replace the
                ' DXFDimension with one of its subtypes before it is coloured and added.
                If Not GetDimension(entity) Then
                    Return False
                Else
                    If entity IsNot Nothing Then
                        GetColor(entity.colorDXF, entity.layerName, False, entity.R, entity.G, entity.B)
                        entity.objWidth = GetWidth(entity.width, entity.qjWidth, entity.layerName)
                    End If
                    block.entityCol.Add(entity)
                End If
            ' GetElse reads past the unknown entity's pairs to the next "0" pair, so the end
            ' position is the same as after the parsers above.
            Case Else
                GetElse()
        End Select
    End Function
    ''' <summary>
    ''' Fills a LINE from its pairs until the next group 0. It reads 10/20 start, 11/21 end, 8
    ''' layer, 6 line type, 62 colour number, 370 line weight and 43 width as strings, 430 colour
    ''' name, and 210/220/230 extrusion direction. Z values (30, 31) are not read. Returns with the
    ''' next entity's "0" pair in codes.
    ''' </summary>
    Private Function GetLine(ByVal e As DXFLine) As Boolean

        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If

        Do While codes(0) <> "0"
            Select Case codes(0)
                Case "10"
                    e.X1 = CDbl(codes(1))
                Case "20"
                    e.Y1 = CDbl(codes(1))
                Case "11"
                    e.X2 = CDbl(codes(1))
                Case "21"
                    e.Y2 = CDbl(codes(1))
                Case "8"
                    e.layerName = codes(1)
                Case "6"
                    e.ltypeName = codes(1)
                Case "62"
                    e.colorDXF = codes(1)
                Case "370"
                    e.width = codes(1)
                Case "430"
                    e.colorName = codes(1)
                Case "210"
                    e.xls = CDbl(codes(1))
                Case "220"
                    e.yls = CDbl(codes(1))
                Case "230"
                    e.zls = CDbl(codes(1))
                Case "43"
                    e.qjWidth = codes(1)
            End Select

            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop

        Return True
    End Function
    ''' <summary>
    ''' Fills an ARC: 10/20 centre, 40 radius, and 50/51 start and end angles in degrees as they
    ''' appear in the file. It also reads the same common groups as GetLine.
    ''' </summary>
    Private Function GetARC(ByVal e As DXFArc) As Boolean

        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If

        Do While codes(0) <> "0"
            Select Case codes(0)
                Case "10"
                    e.x1 = CDbl(codes(1))
                Case "20"
                    e.y1 = CDbl(codes(1))

                Case "40"
                    e.Radius = CDbl(codes(1))
                Case "50"
                    e.StartAngle = CDbl(codes(1))
                Case "51"
                    e.EndAngle = CDbl(codes(1))
                Case "8"
                    e.layerName = codes(1)
                Case "6"
                    e.ltypeName = codes(1)
                Case "62"
                    e.colorDXF = codes(1)
                Case "370"
                    e.width = codes(1)
                Case "430"
                    e.colorName = codes(1)
                Case "210"
                    e.xls = CDbl(codes(1))
                Case "220"
                    e.yls = CDbl(codes(1))
                Case "230"
                    e.zls = CDbl(codes(1))
                Case "43"
                    e.qjWidth = codes(1)
            End Select

            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop

        Return True
    End Function
    ''' <summary>
    ''' Reads ELLIPSE pairs into a DXFArc. The centre goes to x1, y1 and pt1, and groups 11/21 go to
    ''' pt2. The parameters in groups 41 and 42, in radians, are converted to degrees, subtracted
    ''' from 360 and stored swapped: 41 into EndAngle and 42 into StartAngle. Radius is computed
    ''' after the loop, once both points are complete.
    ''' </summary>
    Private Function GetELLIPSE1(ByVal e As DXFArc) As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False
        End If
        Dim pt1 As New PointDouble
        Dim pt2 As New PointDouble
        Dim QJ As Double = 0
        Do While codes(0) <> "0"
            Select Case codes(0)
                Case "10"
                    e.x1 = CDbl(codes(1))
                    pt1.X = e.x1
                Case "20"
                    e.y1 = CDbl(codes(1))
                    pt1.Y = e.y1
                Case "11"
                    pt2.X = CDbl(codes(1))
                Case "21"
                    pt2.Y = CDbl(codes(1))
                Case "41"
                    ' Example: 41 = 1.5708 (π/2) gives EndAngle 360 − 90 = 270, and 42 = 6.2832
                    ' (2π) gives StartAngle 360 − 360 = 0.
                    e.EndAngle = 360 - CDbl(codes(1)) / Math.PI * 180


                Case "42"
                    e.StartAngle = 360 - CDbl(codes(1)) / Math.PI * 180

                Case "43"
                    e.qjWidth = codes(1)
                Case "8"
                    e.layerName = codes(1)
                Case "6"
                    e.ltypeName = codes(1)
                Case "62"
                    e.colorDXF = codes(1)
                Case "370"
                    e.width = codes(1)
                Case "430"
                    e.colorName = codes(1)
                Case "210"
                    e.xls = CDbl(codes(1))
                Case "220"
                    e.yls = CDbl(codes(1))
                Case "230"
                    e.zls = CDbl(codes(1))


            End Select

            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop
        ' Radius is ComponentMath.CalcDistance between pt1 (groups 10/20) and pt2 (groups 11/21)
        ' exactly as they were read.
        e.Radius = ComponentMath.CalcDistance(pt1, pt2)


        Return True
    End Function
    ''' <summary>
    ''' Fills a CIRCLE: 10/20 centre and 40 radius, plus the common layer, line type, colour, width
    ''' and extrusion groups.
    ''' </summary>
    Private Function GetCirle(ByVal e As DXFCirle) As Boolean

        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If

        Do While codes(0) <> "0"
            Select Case codes(0)
                Case "10"
                    e.x1 = CDbl(codes(1))
                Case "20"
                    e.y1 = CDbl(codes(1))

                Case "40"
                    e.Radius = CDbl(codes(1))
                Case "8"
                    e.layerName = codes(1)
                Case "6"
                    e.ltypeName = codes(1)
                Case "62"
                    e.colorDXF = codes(1)
                Case "43"
                    e.qjWidth = codes(1)
                Case "370"
                    e.width = codes(1)
                Case "430"
                    e.colorName = codes(1)
                Case "210"
                    e.xls = CDbl(codes(1))
                Case "220"
                    e.yls = CDbl(codes(1))
                Case "230"
                    e.zls = CDbl(codes(1))

            End Select
            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop

        Return True
    End Function
    ''' <summary>
    ''' Reads an LWPOLYLINE. Each group 10 starts a new vertex and the following 20 fills its Y, so
    ''' vertices keep file order. A group 42 bulge is appended to tds, and its index is recorded in
    ''' e.ids together with the index of the vertex read last. That lets bulges be matched to
    ''' vertices even though not every vertex has one. Group 70 flags go to mark.
    ''' </summary>
    Private Function GetLwPolyLine(ByVal e As DXFLWPolyLine) As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If

        Do While codes(0) <> "0"
            Select Case codes(0)
                Case "10"
                    If e.pts Is Nothing Then
                        ReDim e.pts(0)
                    Else
                        ' ReDim Preserve to the old Length adds one slot. With 3 points (upper
                        ' bound 2), the new upper bound is 3.
                        ReDim Preserve e.pts(e.pts.Length)
                    End If
                    e.pts(e.pts.Length - 1).X = CDbl(codes(1))
                Case "20"
                    e.pts(e.pts.Length - 1).Y = CDbl(codes(1))
                Case "42"

                    If e.tds Is Nothing Then
                        ReDim e.tds(0)
                    Else
                        ReDim Preserve e.tds(e.tds.Length)
                    End If

                    e.tds(e.tds.Length - 1) = CDbl(codes(1))
                    ' Example: vertices 0, 1 and 2 with a bulge only after vertex 1 give tds(0) =
                    ' that bulge, and the pair (0, 1) is added to ids.
                    e.ids.Add(e.tds.Length - 1, e.pts.Length - 1)

                Case "43"
                    e.qjWidth = codes(1)
                Case "8"
                    e.layerName = codes(1)
                Case "6"
                    e.ltypeName = codes(1)
                Case "62"
                    e.colorDXF = codes(1)
                Case "370"
                    e.width = codes(1)
                Case "430"
                    e.colorName = codes(1)
                Case "70"
                    e.mark = codes(1)
                Case "210"
                    e.xls = CDbl(codes(1))
                Case "220"
                    e.yls = CDbl(codes(1))
                Case "230"
                    e.zls = CDbl(codes(1))
                ' The vertex count in group 90 is not needed, because the array grows with each
                ' group 10.
                Case "90"

            End Select

            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop



        Return True
    End Function
    ''' <summary>
    ''' Reads a HATCH's boundary paths into e.dataCol, a Collection of Collections with one inner
    ''' collection per path. hh holds the last group 72 value and decides where a 10/20 pair goes: 1
    ''' to the current line edge, 2 to the current arc edge, 0 to a running list of polyline
    ''' vertices. Each group 93 opens a new path, and the vertices gathered so far become line
    ''' segments.
    ''' </summary>
    Private Function GetHATCH(ByVal e As DXFHATCH) As Boolean
        Dim hh As Integer
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If
        Dim curpt As LineShape = Nothing
        Dim arc As ArcShape = Nothing
        Dim curpts As PointDouble() = Nothing
        ' -1 means no group 72 has been seen yet. The hatch's own 10/20 elevation point, which
        ' comes before any boundary data, is therefore not taken as a boundary point.
        hh = -1

        ' Until the first group 93, this collection is not part of e.dataCol, so edges completed
        ' before then are not kept.
        Dim hatchBorderPURE As New Collection
        Do While codes(0) <> "0"
            Select Case codes(0)

                Case "8"
                    e.layerName = codes(1)
                Case "10"

                    If hh = 1 Then
                        curpt.Pt1.X = CDbl(codes(1))

                    ElseIf hh = 2 Then
                        arc.OriginPt.X = CDbl(codes(1))

                    ElseIf hh = 0 Then
                        If curpts Is Nothing Then
                            ReDim curpts(0)
                        Else
                            ReDim Preserve curpts(curpts.Length)
                        End If
                        curpts(curpts.Length - 1).X = CDbl(codes(1))
                    End If



                Case "20"

                    If hh = 1 Then

                        curpt.Pt1.Y = CDbl(codes(1))
                    ElseIf hh = 2 Then
                        arc.OriginPt.Y = CDbl(codes(1))
                    ElseIf hh = 0 Then

                        curpts(curpts.Length - 1).Y = CDbl(codes(1))
                    End If

                Case "11"
                    curpt.pt2.X = CDbl(codes(1))
                Case "21"
                    curpt.pt2.Y = CDbl(codes(1))
                    ' A line edge is added to the current path when its end Y (21) arrives, and an
                    ' arc edge when its end angle (51) arrives. Each edge's pairs must therefore
                    ' come in the order 10, 20, 11, 21, or 10, 20, 40, 50, 51.
                    hatchBorderPURE.Add(curpt)
                Case "40"
                    arc.Radius = CDbl(codes(1))
                Case "50"
                    arc.StartAngle = CDbl(codes(1))
                Case "51"
                    arc.EndAngle = CDbl(codes(1))
                    hatchBorderPURE.Add(arc)
                ' Group 72 is used as read. In an edge boundary it is the edge type; in a polyline
                ' boundary it is the has-bulge flag, which is 0 for straight polylines.
                Case "72"
                    hh = CInt(codes(1))

                Case "73"
                Case "93"
                    ' The new path collection is added first. Collection indexes start at 1, so
                    ' e.dataCol(e.dataCol.Count) below refers to this new collection, and the
                    ' segments from vertices gathered before this 93 are appended to it. Fresh
                    ' line and arc objects and an empty vertex list then start the new path.
                    hatchBorderPURE = New Collection
                    e.dataCol.Add(hatchBorderPURE)
                    If Not curpts Is Nothing Then
                        Dim c As Collection = e.dataCol(e.dataCol.Count)
                        Dim i As Integer = 0
                        ' n vertices give n − 1 segments joining neighbours in order, and no
                        ' closing segment is added. Four vertices A, B, C, D give AB, BC and CD.
                        For i = 0 To curpts.Length - 2
                            curpt = New LineShape
                            curpt.Pt1 = curpts(i)
                            curpt.pt2 = curpts(i + 1)
                            c.Add(curpt)
                        Next
                    End If
                    curpt = New LineShape
                    arc = New ArcShape
                    curpts = Nothing


            End Select
            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If

        Loop

        ' Vertices still pending when the hatch ends are turned into segments the same way and
        ' appended to the last path collection.
        If Not curpts Is Nothing Then

            Dim c As Collection = e.dataCol(e.dataCol.Count)
            Dim i As Integer = 0
            For i = 0 To curpts.Length - 2
                curpt = New LineShape
                curpt.Pt1 = curpts(i)
                curpt.pt2 = curpts(i + 1)
                c.Add(curpt)
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' Reads an old-style POLYLINE into a DXFLWPolyLine. The POLYLINE's own pairs are read past
    ''' without being stored. When the first "0 VERTEX" arrives, the inner loop reads all vertex
    ''' records and appends one point per group 10. Layer, line type, colour, width, flags and
    ''' extrusion come from the vertex pairs, so the last vertex read sets those fields. It returns
    ''' on the first "0" pair that is not VERTEX, normally SEQEND.
    ''' </summary>
    Private Function GetPolyLine(ByVal e As DXFLWPolyLine) As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If
        ' This condition lets the "0 VERTEX" pair through; otherwise it would end the loop like
        ' any other group 0.
        Do While codes(0) <> "0" OrElse (codes(0) = "0" AndAlso codes(1) = "VERTEX")


            If codes(1) = "VERTEX" Then
                Do While codes(0) <> "0" OrElse (codes(0) = "0" AndAlso codes(1) = "VERTEX")
                    Select Case codes(0)
                        Case "10"
                            If e.pts Is Nothing Then
                                ReDim e.pts(0)
                            Else
                                ReDim Preserve e.pts(e.pts.Length)
                            End If
                            e.pts(e.pts.Length - 1).X = CDbl(codes(1))

                        Case "20"
                            e.pts(e.pts.Length - 1).Y = CDbl(codes(1))
                        Case "8"
                            e.layerName = codes(1)
                        Case "6"
                            e.ltypeName = codes(1)
                        Case "62"
                            e.colorDXF = codes(1)
                        Case "370"
                            e.width = codes(1)
                        Case "43"
                            e.qjWidth = codes(1)
                        Case "430"
                            e.colorName = codes(1)
                        Case "70"
                            e.mark = codes(1)
                        Case "210"
                            e.xls = CDbl(codes(1))
                        Case "220"
                            e.yls = CDbl(codes(1))
                        Case "230"
                            e.zls = CDbl(codes(1))
                    End Select
                    If Not ReadCodes(sr, codes) Then
                        sr.Close()
                        Return False

                    End If
                Loop
                ' Leaving here keeps the terminating pair, such as "0 SEQEND", in codes for the
                ' caller.
                Exit Do
            End If

            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop

        Return True
    End Function
    ''' <summary>
    ''' Fills a 3DFACE with its four corners (10/20 to 13/23) and stores group 70, the
    ''' invisible-edge flags, as an integer in visibleLine. Z values are not read.
    ''' </summary>
    Private Function Get3dface(ByVal e As Dxf3dface) As Boolean

        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If

        Do While codes(0) <> "0"

            Select Case codes(0)
                Case "10"
                    e.X1 = CDbl(codes(1))
                Case "20"
                    e.Y1 = CDbl(codes(1))
                Case "11"
                    e.X2 = CDbl(codes(1))
                Case "21"
                    e.Y2 = CDbl(codes(1))
                Case "12"
                    e.X3 = CDbl(codes(1))
                Case "22"
                    e.Y3 = CDbl(codes(1))
                Case "13"
                    e.X4 = CDbl(codes(1))
                Case "23"
                    e.Y4 = CDbl(codes(1))
                Case "70"
                    e.visibleLine = CInt(codes(1))
                Case "8"
                    e.layerName = codes(1)
                Case "6"
                    e.ltypeName = codes(1)
                Case "62"
                    e.colorDXF = codes(1)
                Case "370"
                    e.width = codes(1)
                Case "430"
                    e.colorName = codes(1)
            End Select

            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop

        Return True
    End Function
    ''' <summary>
    ''' Reads past every pair of an entity that has no parser, stopping on the next "0" pair. The
    ''' caller then sees the same position as after a real parser.
    ''' </summary>
    Private Function GetElse() As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If
        Do While codes(0) <> "0"

            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop

        Return True
    End Function
    ''' <summary>
    ''' Fills an INSERT: 2 block name, 10/20 insertion point, 41/42 X and Y scale, 50 rotation, plus
    ''' the common groups. Group 66 with value 1 sets shuXingBN, which stays set for the ATTRIB
    ''' records that follow until SEQEND. Any other 66 value clears it.
    ''' </summary>
    Private Function GetInsert(ByVal e As DXFInsert) As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If

        Do While codes(0) <> "0"
            Select Case codes(0)
                Case "1"

                Case "10"
                    e.x = CDbl(codes(1))
                Case "20"
                    e.y = CDbl(codes(1))
                Case "41"
                    e.xScaline = CDbl(codes(1))
                Case "42"
                    e.yScaline = CDbl(codes(1))
                Case "8"
                    e.layerName = codes(1)
                Case "6"
                    e.ltypeName = codes(1)
                Case "62"
                    e.colorDXF = codes(1)
                Case "370"
                    e.width = codes(1)
                Case "430"
                    e.colorName = codes(1)

                Case "2"
                    e.BlockName = codes(1)
                Case "50"
                    e.Angle = CDbl(codes(1))
                Case "210"
                    e.xls = CDbl(codes(1))
                Case "220"
                    e.yls = CDbl(codes(1))
                Case "230"
                    e.zls = CDbl(codes(1))
                ' The flag is shared state. It is set while the INSERT is parsed and read when
                ' each following attribute is created.
                Case "66"
                    If codes(1) = "1" Then
                        shuXingBN = True
                    Else
                        shuXingBN = False
                    End If

            End Select
            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop
        Return True
    End Function
    ''' <summary>
    ''' Reads the common part of a DIMENSION into a temporary DXFDimension d, until a subclass
    ''' marker (group 100) names a known kind. Then e is replaced with the matching subtype and
    ''' handed d through its Copy. The rest of the record goes to that subtype's parser, which stops
    ''' on the next "0" pair. Because e is ByRef, the caller's variable ends up holding the subtype.
    ''' </summary>
    Private Function GetDimension(ByRef e As DXFEntity) As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If
        ' d collects the groups that come before the subclass marker. If no known marker follows,
        ' d is never handed on.
        Dim d As New DXFDimension
        Do While codes(0) <> "0"
            Select Case codes(0)
                Case "8"
                    d.layerName = codes(1)
                Case "6"
                    d.ltypeName = codes(1)
                Case "62"
                    d.colorDXF = codes(1)
                Case "370"
                    d.width = codes(1)
                Case "430"
                    d.colorName = codes(1)
                Case "2"
                    d.BlockName = codes(1)
                Case "10"
                    d.x10 = CDbl(codes(1))
                Case "20"
                    d.y20 = CDbl(codes(1))
                Case "11"
                    d.x11 = CDbl(codes(1))
                Case "21"
                    d.y21 = CDbl(codes(1))
                Case "12"
                    d.x12 = CDbl(codes(1))
                Case "22"
                    d.y22 = CDbl(codes(1))
                Case "70"
                    d.type = CInt(codes(1))
                Case "71"
                    d.action = CInt(codes(1))
                Case "42"
                    d.text = codes(1)
                Case "3"
                    d.DimtyleName = codes(1)
                Case "1"
                    d.text1 = codes(1)
                Case "51"
                    d.textAngle = CDbl(codes(1))
                Case "53"
                    d.TextSZAngle = CDbl(codes(1))
                ' The AcDbDimension marker and unknown markers match none of these cases, so
                ' reading continues. The common groups come before the subclass marker in the
                ' file, so d is complete by the time the switch happens.
                Case "100"
                    Select Case codes(1)
                        Case "AcDbAlignedDimension"
                            e = New DXFAliDim
                            CType(e, DXFAliDim).Copy(d)
                            If Not GetAliDim(CType(e, DXFAliDim)) Then
                                Return False
                            End If

                            Return True
                        Case "AcDbRadialDimension", "AcDbDiametricDimension"
                            e = New DXFRadialDim
                            CType(e, DXFRadialDim).Copy(d)
                            If Not GetRadiaDim(CType(e, DXFRadialDim)) Then
                                Return False
                            End If
                            Return True
                        Case "AcDb3PointAngularDimension"
                            e = New DXF3PointAngularDim
                            CType(e, DXF3PointAngularDim).Copy(d)
                            If Not Get3PointAngularDim(CType(e, DXF3PointAngularDim)) Then
                                Return False
                            End If
                            Return True
                        Case "AcDbOrdinateDimension"
                            e = New DXFOrdinateDim
                            CType(e, DXFOrdinateDim).Copy(d)
                            If Not GetOrdinateDim(CType(e, DXFOrdinateDim)) Then
                                Return False
                            End If
                            Return True
                    End Select

            End Select
            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop


        ' Reaching this point means no known subclass marker was found. The values in d are
        ' dropped, and e still holds the object the caller passed in.
        Return True
    End Function
    ''' <summary>
    ''' Continues an aligned dimension after its marker. It stores definition points 12/22, 13/23
    ''' and 14/24, and the angles from 50 and 52. Any further group 100, such as the
    ''' AcDbRotatedDimension marker that follows in a linear dimension, sets BLN to True.
    ''' </summary>
    Private Function GetAliDim(ByVal e As DXFAliDim) As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If
        Do While codes(0) <> "0"
            Select Case codes(0)
                'Additional data for an aligned dimension: group codes 13, 14, 50 and 52
                Case "12"
                    e.x12 = CDbl(codes(1))
                Case "22"
                    e.y22 = CDbl(codes(1))
                Case "13"
                    e.X13 = CDbl(codes(1))
                Case "23"
                    e.Y23 = CDbl(codes(1))
                Case "14"
                    e.X14 = CDbl(codes(1))
                Case "24"
                    e.Y24 = CDbl(codes(1))
                Case "50" 'Linear or rotated dimension: rotation angle of the dimension block reference.
                    e.angle = CDbl(codes(1)) '外伸角度
                Case "52" 'Linear dimension: oblique angle.
                    e.angle1 = CDbl(codes(1))  '倾斜角度
                Case "100"
                    e.BLN = True

            End Select
            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop

        Return True
    End Function
    ''' <summary>
    ''' Continues a radial or diameter dimension. 15/25 is the definition point on the curve, and
    ''' group 40, the leader length, is stored in lenght.
    ''' </summary>
    Private Function GetRadiaDim(ByVal e As DXFRadialDim) As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If
        Do While codes(0) <> "0"
            Select Case codes(0)
                Case "15"
                    e.X15 = CDbl(codes(1))
                Case "25"
                    e.y25 = CDbl(codes(1))
                Case "40"
                    e.lenght = CDbl(codes(1))
            End Select
            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop


        Return True
    End Function
    ''' <summary>
    ''' Continues a three-point angular dimension with the definition points in groups 13/23 through
    ''' 16/26.
    ''' </summary>
    Private Function Get3PointAngularDim(ByVal e As DXF3PointAngularDim) As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If
        Do While codes(0) <> "0"

            Select Case codes(0)
                Case "13"
                    e.x13 = CDbl(codes(1))
                Case "23"
                    e.y23 = CDbl(codes(1))
                Case "14"
                    e.x14 = CDbl(codes(1))
                Case "24"
                    e.y24 = CDbl(codes(1))
                Case "15"
                    e.x15 = CDbl(codes(1))
                Case "25"
                    e.y25 = CDbl(codes(1))
                Case "16"
                    e.x16 = CDbl(codes(1))
                Case "26"
                    e.y26 = CDbl(codes(1))
            End Select
            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop

        Return True
    End Function
    ''' <summary>
    ''' Continues an ordinate dimension with the feature point 13/23 and the leader end point 14/24.
    ''' </summary>
    Private Function GetOrdinateDim(ByVal e As DXFOrdinateDim) As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If
        Do While codes(0) <> "0"
            Select Case codes(0)
                Case "13"
                    e.x13 = CDbl(codes(1))
                Case "23"
                    e.y23 = CDbl(codes(1))
                Case "14"
                    e.x14 = CDbl(codes(1))
                Case "24"
                    e.y24 = CDbl(codes(1))
            End Select
            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop

        Return True
    End Function
    ''' <summary>
    ''' Fills an ATTDEF: 10/20 and 11/21 points, 40 height, 1 default value (MRstr), 2 tag (BJstr),
    ''' 3 prompt (TSstr), 41 X scale, 50 rotation and 7 text style. It also reads 73 field length,
    ''' 72 and 74 horizontal and vertical justification, and the common groups.
    ''' </summary>
    Private Function GetAttdef(ByVal E As DXFAttdef) As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If
        Do While codes(0) <> "0"
            Select Case codes(0)

                Case "8"
                    E.layerName = codes(1)
                Case "6"
                    E.ltypeName = codes(1)
                Case "62"
                    E.colorDXF = codes(1)
                Case "370"
                    E.width = codes(1)
                Case "430"
                    E.colorName = codes(1)
                Case "10"
                    E.x10 = CDbl(codes(1))
                Case "20"
                    E.y20 = CDbl(codes(1))
                Case "11"
                    E.x11 = CDbl(codes(1))
                Case "21"
                    E.y21 = CDbl(codes(1))
                Case "40"
                    E.hight = CDbl(codes(1))
                Case "1"
                    E.MRstr = codes(1)
                Case "50"
                    E.angle = CDbl(codes(1))
                Case "2"
                    E.BJstr = codes(1)
                Case "3"
                    E.TSstr = codes(1)
                Case "41"
                    E.Xsf = CDbl(codes(1))
                Case "7"
                    E.TXTTypeName = codes(1)
                Case "73"
                    E.lenght = CDbl(codes(1))
                Case "72"
                    E.Lpositive = CInt(codes(1))
                Case "74"
                    E.Hpositive = CInt(codes(1))
            End Select
            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop

        Return True
    End Function
    ''' <summary>
    ''' Reads the same groups as GetAttdef except the prompt, which an ATTRIB does not carry. Group
    ''' 1 is the attribute value and 2 is its tag.
    ''' </summary>
    Private Function GetAttrib(ByVal E As DXFAttrib) As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If

        Do While codes(0) <> "0"
            Select Case codes(0)

                Case "8"
                    E.layerName = codes(1)
                Case "6"
                    E.ltypeName = codes(1)
                Case "62"
                    E.colorDXF = codes(1)
                Case "370"
                    E.width = codes(1)
                Case "430"
                    E.colorName = codes(1)
                Case "10"
                    E.x10 = CDbl(codes(1))
                Case "20"
                    E.y20 = CDbl(codes(1))
                Case "11"
                    E.x11 = CDbl(codes(1))
                Case "21"
                    E.y21 = CDbl(codes(1))
                Case "40"
                    E.hight = CDbl(codes(1))
                Case "1"
                    E.MRstr = codes(1)
                Case "50"
                    E.angle = CDbl(codes(1))
                Case "2"
                    E.BJstr = codes(1)

                Case "41"
                    E.Xsf = CDbl(codes(1))
                Case "7"
                    E.TXTTypeName = codes(1)
                Case "73"
                    E.lenght = CDbl(codes(1))
                Case "72"
                    E.Lpositive = CInt(codes(1))
                Case "74"
                    E.Hpositive = CInt(codes(1))
            End Select
            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop

        Return True
    End Function
    ''' <summary>
    ''' Fills an MTEXT. Long text arrives as any number of group 3 chunks followed by a final group
    ''' 1. The 3 chunks are appended in order to otherStr and the 1 chunk goes to str, so the whole
    ''' text is otherStr joined in order followed by str. Group 71, the attachment point, goes to
    ''' position, and 72, the drawing direction, goes to Direction.
    ''' </summary>
    Private Function GetMText(ByVal e As DXFMText) As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If

        Do While codes(0) <> "0"
            Select Case codes(0)
                Case "10"
                    e.x10 = CDbl(codes(1))
                Case "20"
                    e.y20 = CDbl(codes(1))
                Case "8"
                    e.layerName = codes(1)
                Case "6"
                    e.ltypeName = codes(1)
                Case "62"
                    e.colorDXF = codes(1)
                Case "370"
                    e.width = codes(1)
                Case "430"
                    e.colorName = codes(1)
                Case "40"
                    e.hight = CDbl(codes(1))
                Case "1"
                    e.str = codes(1)
                Case "3"
                    ' otherStr grows by one slot per chunk, so three chunks end with upper bound
                    ' 2, in file order.
                    If e.otherStr Is Nothing Then
                        ReDim e.otherStr(0)
                    Else
                        ReDim Preserve e.otherStr(e.otherStr.Length)
                    End If
                    e.otherStr(e.otherStr.Length - 1) = codes(1)
                Case "50"
                    e.angle = CDbl(codes(1))
                Case "7"
                    e.TextTypeName = codes(1)
                Case "72"
                    e.Direction = CInt(codes(1))
                Case "11"
                    e.x11 = CDbl(codes(1))
                Case "21"
                    e.y21 = CDbl(codes(1))
                Case "71"
                    e.position = CInt(codes(1))

            End Select
            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop

        Return True
    End Function
    ''' <summary>
    ''' Fills a TEXT: 10/20 first alignment point, 11/21 second alignment point, 40 height, 50
    ''' rotation, 41 width factor, 1 text and 71 generation flags. Groups 72/73, the horizontal and
    ''' vertical justification, are kept as strings.
    ''' </summary>
    Private Function GetText(ByVal e As DXFText) As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If

        Do While codes(0) <> "0"
            Select Case codes(0)
                Case "8"
                    e.layerName = codes(1)
                Case "6"
                    e.ltypeName = codes(1)
                Case "62"
                    e.colorDXF = codes(1)
                Case "370"
                    e.width = codes(1)
                Case "430"
                    e.colorName = codes(1)
                Case "40"
                    e.higth = CDbl(codes(1))
                Case "50"
                    e.angle = CDbl(codes(1))
                Case "10"
                    ' A non-numeric group 10 value makes this return False at once, with that pair
                    ' still in codes. In GetEntitys that False ends the whole read.
                    If IsNumeric(codes(1)) Then
                        e.x10 = CDbl(codes(1))
                    Else
                        Return False
                    End If

                Case "20"
                    e.y20 = CDbl(codes(1))
                Case "11"
                    e.x11 = CDbl(codes(1))
                Case "21"
                    e.y21 = CDbl(codes(1))
                Case "1"
                    e.mstr = codes(1)
                Case "72"
                    e.levelType = codes(1)
                Case "73"
                    e.aligType = codes(1)
                Case "41"
                    e.xscaling = CDbl(codes(1))
                Case "71"
                    e.textfx = CInt(codes(1))


            End Select
            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop

        Return True
    End Function
    ''' <summary>
    ''' Fills a SOLID with its four corners, 10/20 to 13/23. Group 42 is read past and 43 is kept as
    ''' qjWidth.
    ''' </summary>
    Private Function GetSolid(ByVal e As DxfSolid) As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False

        End If

        Do While codes(0) <> "0"
            Select Case codes(0)
                Case "10"
                    e.X1 = CDbl(codes(1))
                Case "20"
                    e.Y1 = CDbl(codes(1))
                Case "11"
                    e.X2 = CDbl(codes(1))
                Case "21"
                    e.Y2 = CDbl(codes(1))
                Case "12"
                    e.x3 = CDbl(codes(1))
                Case "22"
                    e.y3 = CDbl(codes(1))
                Case "13"
                    e.x4 = CDbl(codes(1))
                Case "23"
                    e.y4 = CDbl(codes(1))
                Case "42"

                Case "43"
                    e.qjWidth = codes(1)
                Case "8"
                    e.layerName = codes(1)
                Case "6"
                    e.ltypeName = codes(1)
                Case "62"
                    e.colorDXF = codes(1)
                Case "370"
                    e.width = codes(1)
                Case "430"
                    e.colorName = codes(1)
            End Select
            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False

            End If
        Loop

        Return True
    End Function
    ''' <summary>
    ''' Fills a TCH_WALL: 10/20 and 11/21 wall ends, 40 and 41 left and right widths, and 50 angle.
    ''' Group 5, the entity handle, is stored as name, which becomes the wall's key in tchWallCol.
    ''' </summary>
    Private Function Get_Tch_Wall(ByVal e As TCH_WALL) As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False
        End If
        Do While codes(0) <> "0"
            Select Case codes(0)
                Case "10"
                    e.X1 = CDbl(codes(1))
                Case "20"
                    e.Y1 = CDbl(codes(1))
                Case "11"
                    e.X2 = CDbl(codes(1))
                Case "21"
                    e.Y2 = CDbl(codes(1))
                Case "8"
                    e.layerName = codes(1)
                Case "6"
                    e.ltypeName = codes(1)
                Case "62"
                    e.colorDXF = codes(1)
                Case "370"
                    e.width = codes(1)
                Case "430"
                    e.colorName = codes(1)

                Case "40"
                    e.leftWidth = CDbl(codes(1))
                Case "41"
                    e.rightWidth = CDbl(codes(1))
                Case "50"
                    e.angle = CDbl(codes(1))
                ' Because the key comes from the handle, two walls only collide in tchWallCol when
                ' their handles match, or when both lack group 5.
                Case "5"
                    e.name = codes(1)
            End Select
            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False
            End If
        Loop

        Return True
    End Function
    Private Function Get_Tch_Column() As Boolean

    End Function
    ''' <summary>
    ''' Reads a TCH_OPENING that is either single or a group. Until a "100 TDbGroupOpening" marker
    ''' arrives, every field goes to e itself. After it, each "100 TDbOpening" appends a new
    ''' TCH_OPENING to e.mcds, and later fields go to the newest member. Fields read after the group
    ''' marker but before any member exists are dropped.
    ''' </summary>
    Private Function Get_Tch_Opening(ByRef e As TCH_OPENING) As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False
        End If
        Do While codes(0) <> "0"
            Select Case codes(0)
                Case "10"
                    ' Example: the pairs 100 TDbGroupOpening, 100 TDbOpening, 10 5, 100
                    ' TDbOpening, 10 8 give mcds(0).x10 = 5 and mcds(1).x10 = 8, while e.x10 is
                    ' left untouched.
                    If Not e.isZuheMcd Then

                        e.x10 = CDbl(codes(1))
                    ElseIf Not e.mcds Is Nothing Then
                        e.mcds(e.mcds.Length - 1).x10 = CDbl(codes(1))
                    End If

                Case "20"
                    If Not e.isZuheMcd Then
                        e.y20 = CDbl(codes(1))

                    ElseIf Not e.mcds Is Nothing Then
                        e.mcds(e.mcds.Length - 1).y20 = CDbl(codes(1))

                    End If
                Case "11"
                    If Not e.isZuheMcd Then
                        e.x11 = CDbl(codes(1))

                    ElseIf Not e.mcds Is Nothing Then
                        e.mcds(e.mcds.Length - 1).x11 = CDbl(codes(1))

                    End If
                Case "21"
                    If Not e.isZuheMcd Then

                        e.y21 = CDbl(codes(1))
                    ElseIf Not e.mcds Is Nothing Then
                        e.mcds(e.mcds.Length - 1).y21 = CDbl(codes(1))

                    End If
                Case "8"
                    e.layerName = codes(1)
                Case "6"
                    e.ltypeName = codes(1)
                Case "62"
                    e.colorDXF = codes(1)
                Case "370"
                    e.width = codes(1)
                Case "430"
                    e.colorName = codes(1)
                Case "302"
                    If Not e.isZuheMcd Then
                        e.mstr = codes(1)

                    ElseIf Not e.mcds Is Nothing Then
                        e.mcds(e.mcds.Length - 1).mstr = codes(1)

                    End If

                Case "47"
                    If Not e.isZuheMcd Then
                        ' CInt rounds with banker's rounding, so the integer fields here drop
                        ' fractions: "12.5" becomes 12 and "13.5" becomes 14.
                        e.bili = CInt(codes(1))

                    ElseIf Not e.mcds Is Nothing Then
                        e.mcds(e.mcds.Length - 1).bili = CInt(codes(1))

                    End If
                Case "40"
                    If Not e.isZuheMcd Then
                        e.mWidth = CInt(codes(1))

                    ElseIf Not e.mcds Is Nothing Then
                        e.mcds(e.mcds.Length - 1).mWidth = CInt(codes(1))

                    End If
                Case "41"
                    If Not e.isZuheMcd Then
                        e.mHigth = CInt(codes(1))

                    ElseIf Not e.mcds Is Nothing Then
                        e.mcds(e.mcds.Length - 1).mHigth = CInt(codes(1))

                    End If

                Case "140"
                    If Not e.isZuheMcd Then
                        e.higth = CDbl(codes(1))

                    ElseIf Not e.mcds Is Nothing Then
                        e.mcds(e.mcds.Length - 1).higth = CInt(codes(1))

                    End If

                Case "7"
                    If Not e.isZuheMcd Then
                        e.textType = codes(1)

                    ElseIf Not e.mcds Is Nothing Then
                        e.mcds(e.mcds.Length - 1).textType = codes(1)

                    End If
                Case "71"
                    If Not e.isZuheMcd Then
                        e.mType = CInt(codes(1))

                    ElseIf Not e.mcds Is Nothing Then
                        e.mcds(e.mcds.Length - 1).mType = CInt(codes(1))

                    End If
                Case "73"
                    If Not e.isZuheMcd Then
                        e.tcType = CInt(codes(1))

                    ElseIf Not e.mcds Is Nothing Then
                        e.mcds(e.mcds.Length - 1).tcType = CInt(codes(1))

                    End If

                Case "50"
                    If Not e.isZuheMcd Then
                        e.angle = CDbl(codes(1))

                    ElseIf Not e.mcds Is Nothing Then
                        e.mcds(e.mcds.Length - 1).angle = CDbl(codes(1))

                    End If
                Case "45"
                    If Not e.isZuheMcd Then
                        e.mlcMWidth = CInt(codes(1))

                    ElseIf Not e.mcds Is Nothing Then
                        e.mcds(e.mcds.Length - 1).mlcMWidth = CInt(codes(1))

                    End If

                ' Group 330 is a handle reference. Its text is stored as ontheWall, the same kind
                ' of handle string that keys tchWallCol.
                Case "330"


                    If Not e.isZuheMcd Then
                        e.ontheWall = codes(1)

                    ElseIf Not e.mcds Is Nothing Then
                        e.mcds(e.mcds.Length - 1).ontheWall = codes(1)

                    End If
                ' The order of markers matters: a TDbOpening seen before TDbGroupOpening adds no
                ' member.
                Case "100"
                    Select Case codes(1)
                        Case "TDbOpening"
                            If e.isZuheMcd Then
                                If e.mcds Is Nothing Then
                                    ReDim e.mcds(0)
                                Else
                                    ReDim Preserve e.mcds(e.mcds.Length)
                                End If
                                e.mcds(e.mcds.Length - 1) = New TCH_OPENING
                            End If

                        Case "TDbGroupOpening"
                            e.isZuheMcd = True

                    End Select
            End Select
            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False
            End If
        Loop

        Return True
    End Function
    ''' <summary>
    ''' Fills a TCH_TEXT: 10/20 position, 40 height, 47 as an integer in bili, 7 text style, 1 text,
    ''' 72 position code and 50 angle, plus the common groups.
    ''' </summary>
    Private Function Get_Tch_Text(ByVal e As TCH_TEXT) As Boolean
        If Not ReadCodes(sr, codes) Then
            sr.Close()
            Return False
        End If
        Do While codes(0) <> "0"
            Select Case codes(0)
                Case "10"
                    e.x10 = CDbl(codes(1))
                Case "20"
                    e.y20 = CDbl(codes(1))
                Case "8"
                    e.layerName = codes(1)
                Case "6"
                    e.ltypeName = codes(1)
                Case "62"
                    e.colorDXF = codes(1)
                Case "370"
                    e.width = codes(1)
                Case "430"
                    e.colorName = codes(1)
                Case "40"
                    e.higth = CDbl(codes(1))
                Case "47"
                    e.bili = CInt(codes(1))
                Case "7"
                    e.textType = codes(1)
                Case "1"
                    e.mstr = codes(1)
                Case "72"
                    e.position = CInt(codes(1))
                Case "50"
                    e.angle = CDbl(codes(1))


            End Select
            If Not ReadCodes(sr, codes) Then
                sr.Close()
                Return False
            End If
        Loop

        Return True
    End Function


    ''' <summary>
    ''' Converts an AutoCAD colour index, given as a string, to R, G, B. Values below 1 give white,
    ''' and 1 to 9 are fixed colours. For 10 to 249, the tens part picks a hue band and a position
    ''' inside it, and the last digit picks the shade. 250 to 255 are greys. 256 and above show a
    ''' message box and leave the outputs unchanged.
    ''' </summary>
    Public Sub GetRGB(ByVal ACI As String, ByRef Red As Integer, ByRef Green As Integer, ByRef Blue As Integer)
        Dim Shade1, Shade2, Shade3 As Double
        ' Vector is half of the last digit of the string: for "14" it is 2, and for "11" it is
        ' 0.5. A whole value marks an even last digit and a fraction marks an odd one.
        Dim Vector As Double = CDbl(Right(ACI, 1)) / 2
        Dim intACI As Integer = CInt(ACI)
        ' Any number below 1, such as "0" or a negative layer colour like "-7", becomes white.
        If intACI < 1 Then
            Red = 255
            Green = 255
            Blue = 255
            Exit Sub
        ElseIf intACI < 10 Then


        Else

            Dim ShadeProgress, SpreadConst, Selector As Double
            Dim RGB As Boolean
            Dim Base As Integer
            Dim BaseInc As Integer
            ' Each band covers 30 or 50 indexes and has a base tens value and a direction. In RGB
            ' bands the second channel rises with the tens part (BaseInc 1); in the others it
            ' falls (BaseInc -1).
            If intACI < 60 Then
                RGB = True
                Base = 1
            ElseIf intACI < 90 Then
                RGB = False
                Base = 6
            ElseIf intACI < 140 Then
                RGB = True
                Base = 9
            ElseIf intACI < 170 Then
                RGB = False
                Base = 14
            ElseIf intACI < 220 Then
                RGB = True
                Base = 17
            ElseIf intACI < 250 Then
                RGB = False
                Base = 22
            ElseIf intACI < 256 Then
                ' Indexes 250 to 255 skip the shade calculation and are handled as greys below.
                GoTo grayscale
            Else
                MsgBox("Invalid ACI number (0-255 valid).")
                Exit Sub
            End If
            ' An even last digit starts the second channel lower than an odd one within the same
            ' tens value: 0 versus 0.5 in RGB bands, and 0.75 versus 0.875 in the others.
            If RGB = True Then
                ShadeProgress = IIf(Vector = Int(Vector), 0, 0.5)
            Else
                ShadeProgress = IIf(Vector = Int(Vector), 0.75, 0.875)
            End If
            BaseInc = IIf(RGB = True, 1, -1)
            SpreadConst = IIf(Vector = Int(Vector), 0.25, 0.125)
            ' Selector is the last digit halved and truncated, plus 1. Last digits 0/1 use Shade1
            ' 1, 2/3 use 0.65, 4/5 use 0.5, 6/7 use 0.3 and 8/9 use 0.15.
            Selector = Fix(Vector) + 1
            Shade1 = Choose(Selector, 1, 0.65, 0.5, 0.3, 0.15)

            ' Example, ACI 30: Vector is 0, so ShadeProgress is 0 and SpreadConst is 0.25. Left
            ' gives "3", (3 − 1) × 0.25 = 0.5, and Shade1 is 1, so Shade2 is 0.5. In the 10–59
            ' band that gives R 255, G 128 (127.5 rounded to even) and B 0.
            Shade2 = (ShadeProgress + (BaseInc * (CDbl(Left(ACI, Len(ACI) - 1)) - Base) * SpreadConst)) * Shade1
            ' 2 × Vector Mod 2 is 1 for an odd last digit and 0 for an even one, so only odd
            ' indexes get a third channel, at half of Shade1. For ACI 11: Shade1 is 1, Shade2 0.5
            ' and Shade3 0.5, giving 255, 128, 128.
            Shade3 = (2 * Vector Mod 2) * 0.5 * Shade1


        End If

' Every path that does not exit above arrives here. The Select then assigns the three channels
' from the index, using the shades only for 10 to 249.
grayscale:

        Select Case CInt(ACI)

            Case 1 ' For Standard Red
                Red = 255
                Green = 0
                Blue = 0
            Case 2 ' For Standard Yellow
                Red = 255
                Green = 255
                Blue = 0
            Case 3 ' For Standard Green
                Red = 0
                Green = 255
                Blue = 0
            Case 4 ' For Standard Cyan
                Red = 0
                Green = 255
                Blue = 255
            Case 5 ' For Standard Blue
                Red = 0
                Green = 0
                Blue = 255
            Case 6 ' For Standard Magenta
                Red = 255
                Green = 0
                Blue = 255
            Case 7 ' For Standard White
                Red = 255
                Green = 255
                Blue = 255
            Case 8 ' For Gray
                Red = 128
                Green = 128
                Blue = 128
            Case 9
                Red = 192
                Green = 192
                Blue = 192
            Case Is < 60 ' Default for ACI 10-59
                Red = 255 * Shade1
                Green = 255 * Shade2
                Blue = 255 * Shade3
            Case Is < 90 ' Default for ACI 60-89
                Red = 255 * Shade2
                Green = 255 * Shade1
                Blue = 255 * Shade3
            Case Is < 140 ' Default for ACI 90-139
                Red = 255 * Shade3
                Green = 255 * Shade1
                Blue = 255 * Shade2
            Case Is < 170 ' Default for ACI 140-169
                Red = 255 * Shade3
                Green = 255 * Shade2
                Blue = 255 * Shade1
            Case Is < 220 ' Default for ACI 170-219
                Red = 255 * Shade2
                Green = 255 * Shade3
                Blue = 255 * Shade1
            Case Is < 250 ' Default for ACI 220-249
                Red = 255 * Shade1
                Green = 255 * Shade3
                Blue = 255 * Shade2
            Case Is < 256 ' Default for ACI 250-255 (GRAYSCALE)
                ' The last digit picks one of six grey levels. 250 gives 255 × 0.33 = 84.15,
                ' stored as 84; 255 gives 255.
                Red = 255 * CDbl(Choose(Vector * 2 + 1, 0.33, 0.464, 0.598, 0.732, 0.866, 1))
                Green = Red
                Blue = Red
        End Select

    End Sub
    ''' <summary>
    ''' Resolves an entity colour into R, G, B. An empty string or "256" takes the colour of the
    ''' entity's layer, if LayCol has it. "0" gives white unless isBlock is True. Any other value is
    ''' converted by GetRGB. When the layer is unknown, or when isBlock is True for "0", R, G and B
    ''' keep the values they had.
    ''' </summary>
    Public Sub GetColor(ByVal colorStr As String, ByVal layer As String, ByVal isBlock As Boolean, ByRef R As Integer, ByRef G As Integer, ByRef B As Integer)
        If colorStr = "" Or colorStr = "256" Then
            If LayCol.Contains(layer) Then
                R = CType(LayCol(layer), LayerClass).R
                G = CType(LayCol(layer), LayerClass).G
                B = CType(LayCol(layer), LayerClass).B
            End If
            Return
        ElseIf colorStr = "0" Then
            ' Every caller in this class passes False, so "0" always comes out white here.
            If isBlock = False Then
                R = 255
                G = 255
                B = 255
            End If
            Return
        Else
            GetRGB(colorStr, R, G, B)
            Return
        End If
    End Sub
    ''' <summary>
    ''' Reduces widths to a pen size of 1, 2 or 3. A non-empty ColorPenWidth wins: numeric values
    ''' below 1 in magnitude give 1, below 1.5 give 2, and larger ones give 3. Non-numeric text
    ''' gives 1. Otherwise penWidth, a DXF line weight string, decides, falling back to the layer's
    ''' line weight when it is empty.
    ''' </summary>
    Public Function GetWidth(ByVal penWidth As String, ByVal ColorPenWidth As String, ByVal layer As String) As Integer

        ' A Nothing string compares equal to "" in Visual Basic, so passing Nothing here goes to
        ' the line-weight branch.
        If ColorPenWidth <> "" Then
            If IsNumeric(ColorPenWidth) Then
                If Math.Abs(CDbl(ColorPenWidth)) < 1 Then
                    Return 1
                ElseIf Math.Abs(CDbl(ColorPenWidth)) < 1.5 Then
                    Return 2
                Else
                    Return 3
                End If
            Else
                Return 1
            End If
        Else
            If penWidth = "" Then
                If layer Is Nothing Then
                    Return 1
                Else
                    If LayCol.Contains(layer) Then
                        ' Looks up the layer's own group 370 and maps it with no layer fallback,
                        ' so the recursion goes only one level deep. Example: an entity on layer
                        ' "A" with no 370, where the layer's line weight is "50", gets 3.
                        Return GetWidth(CType(LayCol(layer), LayerClass).penWidth, Nothing, Nothing)
                    Else
                        Return 1
                    End If
                End If
            ElseIf penWidth = "-3" OrElse penWidth = "-1" Then
                ' The by-layer (-1) and default (-3) line weights give 1 here without looking up
                ' the layer.
                Return 1
            ElseIf penWidth = "-2" Then
                ' This branch is reached only when ColorPenWidth is empty or Nothing, so the
                ' by-block weight "-2" yields 1.
                If ColorPenWidth Is Nothing OrElse ColorPenWidth = "" Then
                    Return 1
                Else
                    Return CInt(ColorPenWidth)
                End If

            Else
                ' Any other line weight, thin or thick, maps to 3.
                Return 3
            End If
        End If

    End Function
    ''' <summary>
    ''' Empties every Shared collection so that a new ReadDXF starts from nothing. Minx, miny, Maxx
    ''' and maxy are left as they are.
    ''' </summary>
    Public Shared Sub delete()
        LayCol.Clear()
        BlocksCol.Clear()
        DimstyleCol.Clear()
        Entitys.Clear()
        LTypeCol.Clear()
        StyleCol.Clear()
        tchWallCol.Clear()
    End Sub
End Class
