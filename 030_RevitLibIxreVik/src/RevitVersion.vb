''' <summary>
''' The version layer for the running Revit: an object of class VersionNNNN (assembly VersionNNNN.dll beside this
''' one) whose members make the calls whose form differs between Revit versions. RevitVersionClass calls them late
''' bound, so one layer per version can offer the same members. The layer taken is the newest one not newer than the
''' version given to Init (the newest one there is when Init has not run).
''' </summary>
Public Class RevitVersion
    Private Shared m_Version As Object
    Private Shared m_VersionNumber As String

    ''' <summary>
    ''' Takes the running Revit's version from its application; the layer is loaded again on next use.
    ''' </summary>
    Public Shared Sub Init(app As Autodesk.Revit.ApplicationServices.Application)
        m_VersionNumber = app.VersionNumber
        m_Version = Nothing
    End Sub

    Public Shared ReadOnly Property Version As Object
        Get
            If m_Version Is Nothing Then m_Version = LoadLayer(m_VersionNumber)
            Return m_Version
        End Get
    End Property

    Private Shared Function LoadLayer(versionNumber As String) As Object
        Dim folder As String = IO.Path.GetDirectoryName(GetType(RevitVersion).Assembly.Location)
        Dim best As Integer = 0
        For Each file As String In IO.Directory.GetFiles(folder, "Version*.dll")
            Dim year As Integer
            If Integer.TryParse(IO.Path.GetFileNameWithoutExtension(file).Substring(7), year) AndAlso year > best AndAlso
               (String.IsNullOrEmpty(versionNumber) OrElse year <= CInt(versionNumber)) Then
                best = year
            End If
        Next
        If best = 0 Then Throw New InvalidOperationException("No version layer for Revit " & versionNumber & " in " & folder)
        Dim layer As Reflection.Assembly = Reflection.Assembly.LoadFrom(IO.Path.Combine(folder, "Version" & best & ".dll"))
        Return Activator.CreateInstance(layer.GetType("Version" & best & ".Version" & best, True))
    End Function
End Class
