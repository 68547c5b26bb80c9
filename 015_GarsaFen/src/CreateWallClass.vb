' Reads wall dimensions from the first sheet of an Excel workbook the user chooses and builds a
' layered wall from them: one structural wall plus an insulation wall and a finish wall on each
' side of it. Execute calls ImportExcel, which opens the file, picks a level, reads the sheet
' through GetDataBySheet into an ExcelData and passes its fields to CreateWallByExcelData. That
' method converts millimetre values to feet and creates the walls in two transactions. It gets
' each wall type from GetWallType, which runs its own transaction and so has to be called while no
' other transaction is open on the document.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports System.Collections.ObjectModel
Imports NPOI
Imports System.IO
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports NPOI.HSSF.UserModel

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class CreateWallClass
    Implements IExternalCommand
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document
    Private oldElem As Element = Nothing
    Private oldOsg As OverrideGraphicSettings = New OverrideGraphicSettings()
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        ' The sender and event arguments are never read, so Nothing is passed for both.
        ImportExcel(Nothing, Nothing)
        Return Result.Succeeded
    End Function
    Public Sub ImportExcel(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ds As System.Data.DataSet = New System.Data.DataSet()
        Dim dt As System.Data.DataTable = Nothing
        Dim fileDialog As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Dim fileStream As System.IO.FileStream
        fileDialog.Filter = "Excel(*.xlsx)|*.xlsx|Excel(*.xls)|*.xls"
        ' Cancelling the file dialog ends the command without touching the document.
        If (fileDialog.ShowDialog() = System.Windows.Forms.DialogResult.Cancel) Then Exit Sub
        Try
            ' Any failure to open the file for reading is reported as the file being held by
            ' another program, and the command stops.
            fileStream = New System.IO.FileStream(fileDialog.FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        Catch ex As Exception
            MsgBox("该文件被另一程序打开", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End Try

        ' The level comes from element id 311 when that element is a Level; otherwise the first
        ' Level the collector returns is used.
        Dim levelId As ElementId = New ElementId(311)
        If Not TypeOf m_activeDoc.GetElement(levelId) Is Level Then levelId = New FilteredElementCollector(m_activeDoc).OfClass(GetType(Level)).FirstElementId()
        ' A path ending in "x" (either case) is read with the XSSF (.xlsx) reader; anything
        ' else goes to the HSSF (.xls) reader.
        Try
            If LCase(Right(fileStream.Name, 1)) = "x" Then
                Dim workbook As NPOI.XSSF.UserModel.XSSFWorkbook = New NPOI.XSSF.UserModel.XSSFWorkbook(fileStream)
                Dim sheetCount As Integer = workbook.NumberOfSheets
                Dim mEsabData As ExcelData = GetDataBySheet(workbook.GetSheetAt(0))
                ' A sheet without a usable header row or data rows gives Nothing. Exit Sub still
                ' runs the Finally below, so the stream is closed on every path out of this Try.
                If mEsabData Is Nothing Then Exit Sub
                CreateWallByExcelData(m_activeDoc, levelId, mEsabData.wallName, mEsabData.baseZ, mEsabData.ptX, mEsabData.ptY, mEsabData.wallLength, mEsabData.wallHight, mEsabData.wallWidth, 0, mEsabData.bwLength, mEsabData.bwHight, mEsabData.bwWidth, mEsabData.zsLength, mEsabData.zsHight, mEsabData.zsWidth)
            Else
                Dim workbook As NPOI.HSSF.UserModel.HSSFWorkbook = New NPOI.HSSF.UserModel.HSSFWorkbook(fileStream)
                '通过索引获取sheet
                Dim sheetCount As Integer = workbook.NumberOfSheets
                GetDataBySheet(workbook.GetSheetAt(0))
                Dim mEsabData As ExcelData = GetDataBySheet(workbook.GetSheetAt(0))
                If mEsabData Is Nothing Then Exit Sub
                CreateWallByExcelData(m_activeDoc, levelId, mEsabData.wallName, mEsabData.baseZ, mEsabData.ptX, mEsabData.ptY, mEsabData.wallLength, mEsabData.wallHight, mEsabData.wallWidth, 0, mEsabData.bwLength, mEsabData.bwHight, mEsabData.bwWidth, mEsabData.zsLength, mEsabData.zsHight, mEsabData.zsWidth)
            End If
        Finally
            fileStream.Close()
        End Try

        Exit Sub
    End Sub
    ''' <summary>
    ''' Holds one wall's values as read from the sheet, for the structural (wall), insulation (bw)
    ''' and finish (zs) layers. The W widths go into the Length fields, the H heights into the Hight
    ''' fields and the B thicknesses into the Width fields. Numbers that are never found stay 0, and
    ''' wallName stays empty.
    ''' </summary>
    Public Class ExcelData
        Public wallName As String = ""
        Public baseZ As Double
        Public ptX As Double
        Public ptY As Double
        Public wallLength As Double
        Public wallHight As Double
        Public wallWidth As Double
        Public bwLength As Double
        Public bwHight As Double
        Public bwWidth As Double
        Public zsLength As Double
        Public zsHight As Double
        Public zsWidth As Double
    End Class
    ''' <summary>
    ''' Row 0 acts only as a guard: it must exist and hold at least one cell, and the sheet must
    ''' have a row after it, or Nothing is returned. Every later row is scanned cell by cell for
    ''' label text. The component name is taken from the cell right after its label, and each number
    ''' from the cell three to the right, stored only when that cell reads as numeric. A label found
    ''' again later overwrites the earlier value.
    ''' </summary>
    Public Function GetDataBySheet(ByVal sheet As NPOI.SS.UserModel.ISheet) As ExcelData
        Dim res As ExcelData = New ExcelData()
        Dim headerRow As IRow = sheet.GetRow(0)
        If headerRow Is Nothing Then Return Nothing
        Dim cellCount As Integer = headerRow.FirstCellNum
        Dim lastCount As Integer = headerRow.LastCellNum
        If lastCount - cellCount < 1 Then Return Nothing
        If sheet.LastRowNum < 1 Then Return Nothing
        For rowNum As Integer = 1 To sheet.LastRowNum
            If sheet.GetRow(rowNum) Is Nothing Then
                Continue For
            End If
            ' LastCellNum is one past the last cell index, hence the minus one; missing and empty
            ' cells are skipped.
            For i As Integer = 0 To sheet.GetRow(rowNum).LastCellNum - 1
                If sheet.GetRow(rowNum).GetCell(i) Is Nothing Then
                Else
                    If sheet.GetRow(rowNum).GetCell(i).ToString = "" Then
                    Else
                        Dim aacell As NPOI.SS.UserModel.ICell = sheet.GetRow(rowNum).GetCell(i)
                        Dim acellStr As String = aacell.ToString()
                        Select Case acellStr
                            Case "构件名称"
                                res.wallName = Convert.ToString(sheet.GetRow(rowNum).GetCell(i + 1))
                            Case "墙板底标高"
                                ' Example: a row with this label in column A and 2.5 in column D
                                ' sets baseZ to 2.5; text in column D leaves baseZ at 0.
                                If IsNumeric(Convert.ToString(sheet.GetRow(rowNum).GetCell(i + 3))) Then
                                    res.baseZ = CDbl(sheet.GetRow(rowNum).GetCell(i + 3).ToString())
                                End If
                            Case "结构层中心坐标X"
                                If IsNumeric(Convert.ToString(sheet.GetRow(rowNum).GetCell(i + 3))) Then
                                    res.ptX = CDbl(sheet.GetRow(rowNum).GetCell(i + 3).ToString())
                                End If
                            Case "结构层中心坐标Y"
                                If IsNumeric(Convert.ToString(sheet.GetRow(rowNum).GetCell(i + 3))) Then
                                    res.ptY = CDbl(sheet.GetRow(rowNum).GetCell(i + 3).ToString())
                                End If
                            Case "结构层宽度W"
                                If IsNumeric(Convert.ToString(sheet.GetRow(rowNum).GetCell(i + 3))) Then
                                    res.wallLength = CDbl(sheet.GetRow(rowNum).GetCell(i + 3).ToString())
                                End If
                            Case "结构层高度H"
                                If IsNumeric(Convert.ToString(sheet.GetRow(rowNum).GetCell(i + 3))) Then
                                    res.wallHight = CDbl(sheet.GetRow(rowNum).GetCell(i + 3).ToString())
                                End If
                            Case "结构层厚度B"
                                If IsNumeric(Convert.ToString(sheet.GetRow(rowNum).GetCell(i + 3))) Then
                                    res.wallWidth = CDbl(sheet.GetRow(rowNum).GetCell(i + 3).ToString())
                                End If
                            Case "保温层宽度W"
                                If IsNumeric(Convert.ToString(sheet.GetRow(rowNum).GetCell(i + 3))) Then
                                    res.bwLength = CDbl(sheet.GetRow(rowNum).GetCell(i + 3).ToString())
                                End If
                            Case "保温层高度H"
                                If IsNumeric(Convert.ToString(sheet.GetRow(rowNum).GetCell(i + 3))) Then
                                    res.bwHight = CDbl(sheet.GetRow(rowNum).GetCell(i + 3).ToString())
                                End If
                            Case "保温层厚度B"
                                If IsNumeric(Convert.ToString(sheet.GetRow(rowNum).GetCell(i + 3))) Then
                                    res.bwWidth = CDbl(sheet.GetRow(rowNum).GetCell(i + 3).ToString())
                                End If
                            Case "饰面层宽度W"
                                If IsNumeric(Convert.ToString(sheet.GetRow(rowNum).GetCell(i + 3))) Then
                                    res.zsLength = CDbl(sheet.GetRow(rowNum).GetCell(i + 3).ToString())
                                End If
                            Case "饰面层高度H"
                                If IsNumeric(Convert.ToString(sheet.GetRow(rowNum).GetCell(i + 3))) Then
                                    res.zsHight = CDbl(sheet.GetRow(rowNum).GetCell(i + 3).ToString())
                                End If
                            Case "饰面层厚度B"
                                If IsNumeric(Convert.ToString(sheet.GetRow(rowNum).GetCell(i + 3))) Then
                                    res.zsWidth = CDbl(sheet.GetRow(rowNum).GetCell(i + 3).ToString())
                                End If
                        End Select
                    End If
                End If
            Next
        Next
        Return res
    End Function
    ''' <summary>
    ''' down_offset is passed straight to Wall.Create as the base offset for all five walls, and
    ''' ImportExcel always passes 0. The structural wall runs along +Y from (poiX, poiY) for length,
    ''' so its Orientation is horizontal and perpendicular to that line, and that decides where the
    ''' layer walls go.
    ''' </summary>
    Public Sub CreateWallByExcelData(ByVal doc As Document, ByVal levelId As ElementId, ByVal typeName As String, ByVal baseZ As Double, ByVal poiX As Double, ByVal poiY As Double, ByVal length As Double _
                                     , ByVal height As Double, ByVal width As Double, ByVal down_offset As Double, ByVal bwLength As Double, ByVal bwHight As Double, ByVal bwWidth As Double _
                                     , ByVal zsLength As Double, ByVal zsHight As Double, ByVal zsWidth As Double)
        Dim wallTypeId As ElementId = GetWallType(doc, typeName, width / 304.8)
        ' baseZ is scaled by 1000 before the millimetre-to-foot division that every other length
        ' gets; for example, baseZ 3 becomes 3000 mm and then a Z of 3000 / 304.8 ≈ 9.84 ft.
        Dim newBaseZ As Double = baseZ * 1000
        Dim pt1 As XYZ = New XYZ(poiX / 304.8, poiY / 304.8, newBaseZ / 304.8)
        Dim pt2 As XYZ = New XYZ(pt1.X, pt1.Y + length / 304.8, pt1.Z)
        ' A length near 0 (under 0.001 ft, for example when width W is missing from the sheet)
        ' creates no walls at all.
        If pt1.DistanceTo(pt2) < 0.001 Then Return
        Dim wallLine As Line = Line.CreateBound(pt1, pt2)

        ' GetWallType opens its own transaction, so this one is committed before the next two wall
        ' types are fetched and is started again afterwards.
        Dim trans As Transaction = New Transaction(m_activeDoc, "CreateWall")
        trans.Start()
        Dim mWall As Wall = Wall.Create(doc, wallLine, wallTypeId, levelId, height / 304.8, down_offset, False, False)
        trans.Commit()

        Dim byWallType As ElementId = GetWallType(doc, typeName & "-保温", bwWidth / 304.8)
        Dim zsWallType As ElementId = GetWallType(doc, typeName & "-饰面", zsWidth / 304.8)
        ' Each insulation line is offset by ±(width + bwWidth)/2 along Orientation, so each
        ' insulation wall stands against a face of the structural wall. Each finish line lies a
        ' further (bwWidth + zsWidth)/2 outward, against the insulation.
        Dim linePt1 As XYZ = wallLine.GetEndPoint(0) + mWall.Orientation * (width + bwWidth) / 304.8 / 2
        Dim linePt2 As XYZ = wallLine.GetEndPoint(1) + mWall.Orientation * (width + bwWidth) / 304.8 / 2
        Dim newLine As Line = Line.CreateBound(linePt1, linePt2)
        Dim linePt11 As XYZ = wallLine.GetEndPoint(0) - mWall.Orientation * (width + bwWidth) / 304.8 / 2
        Dim linePt12 As XYZ = wallLine.GetEndPoint(1) - mWall.Orientation * (width + bwWidth) / 304.8 / 2
        Dim newLine1 As Line = Line.CreateBound(linePt11, linePt12)

        ' ExtendLine moves both ends outward by half the length difference, so each insulation
        ' wall comes out bwLength long and centred on the structural wall. For example, length
        ' 3000 and bwLength 3200 add 100 mm at each end; a smaller bwLength shortens the wall
        ' instead.
        Dim cc As Curve = ExtendLine(newLine, (bwLength - length) / 304.8 / 2)
        Dim cc1 As Curve = ExtendLine(newLine1, (bwLength - length) / 304.8 / 2)

        ' The finish lines are the insulation lines shifted outward, one along Orientation and one
        ' against it, then sized to zsLength the same way.
        Dim cc2 As Curve = ExtendLine(newLine.CreateTransformed(Transform.CreateTranslation(mWall.Orientation * (bwWidth + zsWidth) / 304.8 / 2)), (zsLength - length) / 304.8 / 2)
        Dim cc3 As Curve = ExtendLine(newLine1.CreateTransformed(Transform.CreateTranslation(mWall.Orientation.Negate() * (bwWidth + zsWidth) / 304.8 / 2)), (zsLength - length) / 304.8 / 2)
        trans.Start()
        ' Each layer wall takes its own height from the sheet, so layer heights are not tied to
        ' the structural height.
        Wall.Create(doc, cc, byWallType, levelId, bwHight / 304.8, down_offset, False, False)
        Wall.Create(doc, cc2, zsWallType, levelId, zsHight / 304.8, down_offset, False, False)

        Wall.Create(doc, cc1, byWallType, levelId, bwHight / 304.8, down_offset, False, False)
        Wall.Create(doc, cc3, zsWallType, levelId, zsHight / 304.8, down_offset, False, False)
        trans.Commit()
    End Sub
    ''' <summary>
    ''' The curve is expected to be a Line. Each end is moved outward along the line's direction by
    ''' outLength, so the result is 2 × outLength longer, or shorter when outLength is negative.
    ''' </summary>
    Private Function ExtendLine(ByVal curve As Curve, ByVal outLength As Double) As Curve
        Dim baseLine As Line = TryCast(curve, Line)
        Dim direct As XYZ = baseLine.Direction
        Dim start As XYZ = XYZ.Zero
        Dim [end] As XYZ = XYZ.Zero
        start = baseLine.GetEndPoint(0) - direct * outLength
        [end] = baseLine.GetEndPoint(1) + direct * outLength

        Dim line2 As Line = Line.CreateBound(start, [end])
        Return line2
    End Function
    ''' <summary>
    ''' Returns the id of the basic-wall type named typeName and creates that type when it is
    ''' missing. width, in feet, is used only for a newly created type, so an existing type keeps
    ''' its own thickness.
    ''' </summary>
    Public Function GetWallType(ByVal doc As Document, ByVal typeName As String, ByVal width As Double) As ElementId
        Dim aaTran As Transaction = New Transaction(m_activeDoc, "GetWallType")
        aaTran.Start()
        Dim wallTypeCos As Collection = New Collection()
        Dim theFilter As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(WallType))
        For Each type As WallType In theFilter.ToElements
            If type.get_Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString() = "基本墙" Then
                ' Collection keys compare without regard to case, and the first type found with a
                ' given name is the one kept.
                If Not wallTypeCos.Contains(type.Name) Then
                    wallTypeCos.Add(type, type.Name)
                End If
            End If
        Next
        Dim mWallType As WallType = Nothing
        If wallTypeCos.Contains(typeName) Then
            mWallType = CType(wallTypeCos(typeName), WallType)
            aaTran.Commit()
            Return mWallType.Id
        Else
            ' VB Collection indexes start at 1, so the new type is duplicated from the first
            ' basic-wall type found.
            mWallType = CType(wallTypeCos(1), WallType)
            mWallType = CType(mWallType.Duplicate(typeName), WallType)
            Dim compStructure As CompoundStructure = mWallType.GetCompoundStructure()
            ' The duplicate's layers are replaced by one structural layer of the requested width,
            ' and StructuralMaterialIndex 0 points at that single layer.
            Dim mWallStructureList As List(Of CompoundStructureLayer) = New List(Of CompoundStructureLayer)()
            Dim layer1 As CompoundStructureLayer = New CompoundStructureLayer()
            layer1.Width = width
            layer1.Function = MaterialFunctionAssignment.Structure
            mWallStructureList.Add(layer1)
            compStructure.SetLayers(mWallStructureList)
            compStructure.StructuralMaterialIndex = 0
            mWallType.SetCompoundStructure(compStructure)

            aaTran.Commit()
            Return mWallType.Id
        End If
    End Function
End Class
