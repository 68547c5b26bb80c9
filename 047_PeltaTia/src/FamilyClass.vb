' Finds or creates element types and family symbols in a Revit document by name. Each type getter
' collects all types of one class and returns the one whose name matches exactly. Otherwise it
' duplicates a fallback type under that name, so it changes the document and needs an open
' transaction. Family symbol lookups find a family by exact name and take its first symbol through
' the shared GetFamilySymbols helper. GetFamily also loads a family file in a sub-transaction when
' the name is not yet present.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Mechanical
Imports System.Windows.Forms
Imports System.Linq
Imports Autodesk.Revit.UI

Public Class FamilyClass

    ''' <summary>
    ''' 获取文字类型
    ''' </summary>
    Public Shared Function GetTextNoteTypeElementType(document As Document, familName As String) As ElementType
        ' Name matching is exact and case-sensitive; the document must hold at least one text note
        ' type, or there is nothing to duplicate.
        Dim textNotes As IList(Of Element) = New FilteredElementCollector(document).OfClass(GetType(TextNoteType)).ToElements()
        Dim noteType As ElementType = Nothing
        Dim nowSelect As Element = Nothing
        Dim selectTextNote As Element = Nothing
        Dim index = 0
        For Each pipeType As TextNoteType In textNotes
            If index = 0 Then
                selectTextNote = pipeType
            End If
            If pipeType.Name = familName Then
                nowSelect = pipeType
                Exit For
            End If
        Next
        If nowSelect Is Nothing Then
            noteType = TryCast(selectTextNote, ElementType)
            noteType = noteType.Duplicate(familName)
        Else
            noteType = TryCast(nowSelect, ElementType)
        End If
        Return noteType
    End Function
    ''' <summary>
    ''' 获取管道类型
    ''' </summary>
    Public Shared Function GetPipeTypeElementType(document As Document, familName As String) As ElementType
        ' Same find-or-duplicate pattern as for text note types, applied to pipe types.
        Dim pipeTypes As IList(Of Element) = New FilteredElementCollector(document).OfClass(GetType(PipeType)).ToElements()
        Dim resultType As ElementType = Nothing
        Dim nowSelect As Element = Nothing
        Dim selectPipeType As Element = Nothing
        Dim index = 0
        For Each pipe As PipeType In pipeTypes
            If index = 0 Then
                selectPipeType = pipe
            End If
            If pipe.Name = familName Then
                nowSelect = pipe
                Exit For
            End If
        Next
        If nowSelect Is Nothing Then
            resultType = TryCast(selectPipeType, ElementType)
            resultType = resultType.Duplicate(familName)
        Else
            resultType = TryCast(nowSelect, ElementType)
        End If
        Return resultType
    End Function


    ''' <summary>
    ''' 获取风管类型
    ''' </summary>
    Public Shared Function GetDuctTypeElementType(document As Document, familName As String) As ElementType
        Dim pipeTypes As IList(Of Element) = New FilteredElementCollector(document).OfClass(GetType(DuctType)).ToElements()
        Dim pipeType As ElementType = Nothing
        Dim nowSelect As Element = Nothing
        Dim selectPipeType As Element = Nothing
        Dim index = 0

        ' The exact name is checked first; the fallback chosen below only matters when no type
        ' carries that name.
        nowSelect = pipeTypes.FirstOrDefault(Function(x) x.Name = familName)

        ' 复制的基础类型：优先选择"矩形-狮山标准0似溶解"，再选择"圆口方彷-傡崖标准柔性短管"，最后选择第一个
        If pipeTypes.Any(Function(x) x.Name.Contains("矩形-狮山标准0似溶解")) Then
            selectPipeType = pipeTypes.FirstOrDefault(Function(x) x.Name.Contains("矩形-狮山标准0似溶解"))
        ElseIf pipeTypes.Any(Function(x) x.Name.Contains("圆口方彷-傡崖标准柔性短管")) Then
            selectPipeType = pipeTypes.FirstOrDefault(Function(x) x.Name.Contains("圆口方彷-傡崖标准柔性短管"))
        Else
            ' FirstOrDefault returns Nothing on a document without duct types, leaving nothing to
            ' duplicate.
            selectPipeType = pipeTypes.FirstOrDefault()
        End If
        If nowSelect Is Nothing Then
            pipeType = TryCast(selectPipeType, ElementType)
            pipeType = pipeType.Duplicate(familName)
        Else
            pipeType = TryCast(nowSelect, ElementType)
        End If
        Return pipeType
    End Function

    ''' <summary>
    ''' 获取桥架类型
    ''' </summary>
    Public Shared Function GetConduitTypeElementType(document As Document, familName As String) As ElementType
        Dim pipeTypes As IList(Of Element) = New FilteredElementCollector(document).OfClass(GetType(Electrical.ConduitType)).ToElements()
        Dim pipeType As ElementType = Nothing
        Dim nowSelect As Element = Nothing
        Dim selectPipeType As Element = Nothing
        Dim index = 0
        ' Only types with IsWithFitting set take part, both as the fallback and as the name match,
        ' so a same-named type without fittings is not returned.
        For Each pipe As Electrical.ConduitType In pipeTypes
            If pipe.IsWithFitting = True Then
                If index = 0 Then
                    selectPipeType = pipe
                End If
                If pipe.Name = familName Then
                    nowSelect = pipe
                    Exit For
                End If
            End If
        Next
        If nowSelect Is Nothing Then
            pipeType = TryCast(selectPipeType, ElementType)
            pipeType = pipeType.Duplicate(familName)
        Else
            pipeType = TryCast(nowSelect, ElementType)
        End If
        Return pipeType
    End Function

    ''' <summary>
    ''' 获取族符号
    ''' </summary>
    Public Shared Function GetFamilySymbol(document As Document, familName As String) As FamilySymbol
        Dim collector As New FilteredElementCollector(document)
        Dim elesName As IList(Of Element) = collector.OfClass(GetType(Family)).ToElements()
        Dim elements As New List(Of Element)
        Dim fs As FamilySymbol = Nothing
        ' Equals compares the family name case-sensitively; the first matching family wins, and
        ' Nothing is returned when none matches.
        For Each fam As Family In elesName
            If fam.Name.Equals(familName) Then
                fs = GetFamilySymbol(document, fam)
                Exit For
            End If
        Next
        Return fs
    End Function
    ''' <summary>
    ''' 获取族符号
    ''' </summary>
    Public Shared Function GetFamilySymbolElement(document As Document, familName As String) As Element
        Dim collector As New FilteredElementCollector(document)
        Dim elesName As IList(Of Element) = collector.OfClass(GetType(Family)).ToElements()
        Dim elements As New List(Of Element)
        Dim fs As Element = Nothing
        For Each fam As Family In elesName
            If fam.Name.Equals(familName) Then
                elements = GetFamilySymbols(fam)
                Exit For
            End If
        Next
        ' Unlike GetFamilySymbol, the first symbol is returned as a plain Element and is not
        ' activated, so no transaction is needed; Nothing comes back when the family is missing or
        ' has no symbols.
        If elements.Count > 0 Then
            fs = elements(0)
        End If
        Return fs
    End Function


    ''' <summary>
    ''' 获取符号 单个
    ''' </summary>
    Public Shared Function GetFamilySymbol(document As Document, familyItem As Family) As FamilySymbol
        Dim familyItems As List(Of Element) = New List(Of Element)()
        Dim familySymbols As FamilySymbol = Nothing
        Try
            familyItems = GetFamilySymbols(familyItem)
        Catch ex As Exception
        End Try
        If familyItems.Count = 0 Then
            Return familySymbols
        End If
        familySymbols = TryCast(familyItems(0), FamilySymbol)
        ' Activating a symbol changes the document, so this overload also needs an open
        ' transaction.
        familySymbols.Activate()
        Return familySymbols
    End Function
    ''' <summary>
    ''' Instance method: looks the symbol up by family name first and loads the file at pathFelie
    ''' only when that fails, so an existing family is reused rather than reloaded.
    ''' </summary>
    Public Function GetFamily(doc As Document, famName As String, pathFelie As String) As FamilySymbol
        Dim familySymbols = GetFamilySymbol(doc, famName)
        If familySymbols Is Nothing Then
            '加载族
            Dim t As SubTransaction = New SubTransaction(doc)
            t.Start()
            Dim ops As OverwriteFamilyLoadOptions = New OverwriteFamilyLoadOptions()
            Dim loadedFamily As Family = Nothing
            Try
                Dim isLoaded = doc.LoadFamily(pathFelie, loadedFamily) '返回值
                t.Commit()
            Catch
                If t.GetStatus() = TransactionStatus.Started Then t.RollBack()
                Throw
            Finally
                t.Dispose()
            End Try
            Try
                ' If LoadFamily produced no family, the helper yields an empty list and the method
                ' returns Nothing straight away, skipping the name lookup below.
                Dim familyItems As List(Of Element) = GetFamilySymbols(loadedFamily)
                If familyItems.Count = 0 Then Return familySymbols
                familySymbols = TryCast(familyItems(0), FamilySymbol)
            Catch ex As Exception

            End Try
        End If
        ' A last lookup by name covers a first symbol that could not be read; any symbol obtained
        ' from the loaded family is activated here before use.
        If familySymbols Is Nothing Then
            familySymbols = GetFamilySymbol(doc, famName)
        Else
            familySymbols.Activate()
        End If
        Return familySymbols
    End Function

    ''' <summary>
    ''' Resolves each symbol id through the family's own document; an exception ends the loop and
    ''' returns whatever was collected so far, so callers get a possibly empty list rather than an
    ''' error.
    ''' </summary>
    Private Shared Function GetFamilySymbols(familyItem As Family) As List(Of Element)
        Dim familyItems As List(Of Element) = New List(Of Element)()

        Try
            For Each elementID As ElementId In familyItem.GetFamilySymbolIds()
                Dim element As Element = familyItem.Document.GetElement(elementID)
                familyItems.Add(element)
            Next
        Catch ex As Exception
        End Try

        Return familyItems
    End Function

End Class
