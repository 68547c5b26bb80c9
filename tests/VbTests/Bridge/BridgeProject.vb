Imports System.IO
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

''' <summary>
''' A session of the Revit stand-in on a model that the test writes (lengths in millimetres), handed to the bridge
''' commands as the host hands it, and the files the commands read beside BridgeModelChange.dll: the adaptive family
''' template (RFT\2019\自适应公制常规模型.rft) and workbooks the test writes (the bridge families are the add-in's shipped
''' RFA\2019\桥梁族\*.rfa).
''' Disposing closes the commands' windows and removes the files.
''' </summary>
Public NotInheritable Class BridgeProject
    Implements IDisposable

    Public Const Mm As Double = 1 / 304.8
    Public Shared ReadOnly AddInDir As String = Path.GetDirectoryName(GetType(BridgeModelChange.RoadCommonClass).Assembly.Location)
    Public ReadOnly Doc As Document
    Public ReadOnly CommandData As ExternalCommandData
    Private ReadOnly _files As New List(Of String)

    Public Sub New(model As XElement)
        Dim file As String = Temp(".xml")
        model.Save(file)
        Dim app As New Application("2019")
        Dim ui As New UIApplication(app)
        RevitLibIxreVik.RevitVersion.Init(app)
        Doc = app.OpenDocumentFile(file)
        CommandData = New ExternalCommandData(ui)
    End Sub

    Private Function Temp(ext As String) As String
        Dim file As String = Path.Combine(Path.GetTempPath(), "bridge-" & Guid.NewGuid().ToString("N") & ext)
        _files.Add(file)
        Return file
    End Function

    ''' <summary>A model file the commands read, at the path given (under the add-in's folder).</summary>
    Public Sub WriteModel(relativePath As String, model As XElement)
        Dim file As String = Path.Combine(AddInDir, relativePath)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        model.Save(file)
        _files.Add(file)
    End Sub

    ''' <summary>The adaptive generic model template that the route commands make their families from.</summary>
    Public Sub WriteTemplate()
        WriteModel(Path.Combine("RFT", "2019", "自适应公制常规模型.rft"),
                   <Model version="2019"><Family id="1" name="自适应公制常规模型" category="OST_GenericModel"/></Model>)
    End Sub

    ''' <summary>An .xls workbook with the sheets given: each a header row and then the rows (numbers as numbers).</summary>
    Public Function Workbook(ParamArray sheets As (Name As String, Rows As Object()())()) As String
        Dim file As String = Temp(".xls")
        Dim book As New HSSFWorkbook()
        For Each s In sheets
            Dim sheet As ISheet = book.CreateSheet(s.Name)
            For r As Integer = 0 To s.Rows.Length - 1
                Dim row As IRow = sheet.CreateRow(r)
                For c As Integer = 0 To s.Rows(r).Length - 1
                    Dim v = s.Rows(r)(c)
                    If TypeOf v Is String Then row.CreateCell(c).SetCellValue(CStr(v)) Else row.CreateCell(c).SetCellValue(CDbl(v))
                Next
            Next
        Next
        Using fs As New FileStream(file, FileMode.Create)
            book.Write(fs)
        End Using
        Return file
    End Function

    ''' <summary>
    ''' Imports a drawing (ASCII DXF, millimetres) that holds the given entities into the project, as the user imports
    ''' a CAD drawing; gives the import.
    ''' </summary>
    Public Function ImportDrawing(ParamArray entities As String()) As ImportInstance
        Dim file As String = Temp(".dxf")
        IO.File.WriteAllText(file, String.Join(vbLf, {"0", "SECTION", "2", "ENTITIES"}.Concat(entities).Concat({"0", "ENDSEC", "0", "EOF"})) & vbLf)
        Dim id As ElementId = Nothing
        Change(Sub() Doc.Import(file, New DWGImportOptions(), Nothing, id))
        Return CType(Doc.GetElement(id), ImportInstance)
    End Function

    ''' <summary>A 3D polyline of a drawing through the points (millimetres), on the layer.</summary>
    Public Shared Function Polyline3D(layer As String, ParamArray points As XYZ()) As String
        Dim parts As New List(Of String) From {"0", "POLYLINE", "8", layer, "66", "1", "70", "8", "10", "0", "20", "0", "30", "0"}
        For Each p In points
            parts.AddRange({"0", "VERTEX", "8", layer, "10", Num(p.X), "20", Num(p.Y), "30", Num(p.Z), "70", "32"})
        Next
        parts.AddRange({"0", "SEQEND"})
        Return String.Join(vbLf, parts)
    End Function

    ''' <summary>A line of a drawing (millimetres), on the layer.</summary>
    Public Shared Function DrawingLine(layer As String, x0 As Double, y0 As Double, x1 As Double, y1 As Double) As String
        Return String.Join(vbLf, {"0", "LINE", "8", layer, "10", Num(x0), "20", Num(y0), "30", "0", "11", Num(x1), "21", Num(y1), "31", "0"})
    End Function

    Private Shared Function Num(v As Double) As String
        Return v.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Runs the change in a transaction of its own.</summary>
    Public Sub Change(work As Action)
        Using t As New Transaction(Doc, "test")
            t.Start()
            work()
            t.Commit()
        End Using
    End Sub

    ''' <summary>The instances of the family of that name.</summary>
    Public Function InstancesOf(familyName As String) As List(Of FamilyInstance)
        Return New FilteredElementCollector(Doc).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)() _
            .Where(Function(i) i.Symbol.Family.Name = familyName).ToList()
    End Function

    ''' <summary>The curves an instance's geometry holds (those of its family, placed), in model coordinates.</summary>
    Public Shared Function CurvesOf(e As Element) As List(Of Curve)
        Dim result As New List(Of Curve)
        For Each g As GeometryObject In e.Geometry(New Options())
            If TypeOf g Is GeometryInstance Then
                result.AddRange(CType(g, GeometryInstance).GetInstanceGeometry().OfType(Of Curve)())
            ElseIf TypeOf g Is Curve Then
                result.Add(CType(g, Curve))
            End If
        Next
        Return result
    End Function

    ''' <summary>The solids an instance's geometry holds, in model coordinates.</summary>
    Public Shared Function SolidsOf(e As Element) As List(Of Solid)
        Dim result As New List(Of Solid)
        For Each g As GeometryObject In e.Geometry(New Options())
            If TypeOf g Is GeometryInstance Then
                result.AddRange(CType(g, GeometryInstance).GetInstanceGeometry().OfType(Of Solid)())
            ElseIf TypeOf g Is Solid Then
                result.Add(CType(g, Solid))
            End If
        Next
        Return result
    End Function

    ''' <summary>A point given in millimetres, in feet.</summary>
    Public Shared Function Pt(x As Double, y As Double, z As Double) As XYZ
        Return New XYZ(x * Mm, y * Mm, z * Mm)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In OpenFormsNow()
            If f.GetType().Assembly Is GetType(BridgeModelChange.RoadCommonClass).Assembly Then f.Close()
        Next
        For Each f In _files
            If File.Exists(f) Then File.Delete(f)
        Next
    End Sub
End Class
