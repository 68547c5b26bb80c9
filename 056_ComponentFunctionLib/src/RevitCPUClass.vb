' Helpers around the active document doc: find or load a family by name, make sure work happens in
' a floor or structural plan, and map a view's level to its floor level.
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik.RevitFloorClass
Imports FuncIxreVik.PubModule
Public Class RevitCPUClass

    ''' <summary>
    ''' Returns the first loaded family whose name equals familyName exactly; only when none exists
    ''' does it try loading an .rfa file from beside the executing assembly.
    ''' </summary>
    Public Shared Function GetFamily(ByVal FileName As String, ByVal familyName As String) As Family
        Dim family1 As Autodesk.Revit.DB.Family = Nothing
        For Each f As Autodesk.Revit.DB.Family In New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.Family))
            If f.Name = familyName Then
                family1 = f
                Exit For
            End If
        Next

        ' family1 is still Nothing here only when no family of that name is loaded.
        If family1 Is Nothing Then
            ' Path is <assembly folder>\RFA\<Revit VersionNumber>\[FileName\]familyName.rfa;
            ' FileName "" and familyName "Col" give ...\RFA\<version>\Col.rfa, while FileName
            ' "Steel" inserts a Steel subfolder.
            Dim familyfilename1 As String = ""
            If FileName = "" Then
                familyfilename1 = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\RFA\" & doc.Application.VersionNumber & "\" & familyName & ".rfa"
            Else
                familyfilename1 = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\RFA\" & doc.Application.VersionNumber & "\" & FileName & "\" & familyName & ".rfa"
            End If
            ' Dir returns an empty string when the file does not exist, and the method then
            ' returns Nothing instead of calling LoadFamily.
            If Dir(familyfilename1) = "" Then
                Return Nothing
            End If
            doc.LoadFamily(familyfilename1, family1)
        End If

        Return family1
    End Function

    ''' <summary>
    ''' Returns True at once when the active view is a floor or structural plan; otherwise it shows
    ''' SelectFloorForm modally and returns True only if that dialog ends with OK.
    ''' </summary>
    Public Shared Function CheckViewPlan(uiapp As Autodesk.Revit.UI.UIApplication, m_doc As Autodesk.Revit.DB.Document) As Boolean
        Dim _viewPlan As Autodesk.Revit.DB.ViewPlan = TryCast(m_doc.ActiveView, Autodesk.Revit.DB.ViewPlan)
        If _viewPlan Is Nothing Then
            Using frm As New FuncIxreVik.SelectFloorForm
                frm.init(uiapp)
                frm.ShowDialog()
                If frm.DialogResult = System.Windows.Forms.DialogResult.OK Then
                    Return True
                Else
                    Return False
                End If
            End Using
        Else
            Dim _vfType As Autodesk.Revit.DB.ViewFamilyType = TryCast(m_doc.GetElement(_viewPlan.GetTypeId()), Autodesk.Revit.DB.ViewFamilyType)
            If _vfType.ViewFamily.ToString <> "FloorPlan" AndAlso _vfType.ViewFamily.ToString <> "StructuralPlan" Then
                Using frm As New FuncIxreVik.SelectFloorForm
                    frm.init(uiapp)
                    frm.ShowDialog()
                    If frm.DialogResult = System.Windows.Forms.DialogResult.OK Then
                        Return True
                    Else
                        Return False
                    End If
                End Using
            End If
            Return True
        End If
    End Function

    Public Shared Function GetFloorLevel(ByVal m_doc As Autodesk.Revit.DB.Document, ByVal level As Autodesk.Revit.DB.Level) As Autodesk.Revit.DB.Level
        '获取标高
        If level Is Nothing Then
            Return Nothing
        End If
        Dim b1flevel As Autodesk.Revit.DB.Level = RevitLibIxreVik.RevitFloorClass.GetFloorLevel(m_doc, level)
        Return b1flevel
    End Function


End Class
