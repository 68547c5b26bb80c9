' The add-in's own place and session, as 040 WelreMex (and 012) name them: App.RvtData (the session a command runs
' in), App.RootPath (the add-in's folder, which holds PropertyConfig\, RFA\, Resources\).
Public Class App
    ''' <summary>The session a command runs in (RevitData.Revit).</summary>
    Public Shared ReadOnly Property RvtData As RevitData
        Get
            Return RevitData.Revit
        End Get
    End Property

    ''' <summary>The add-in's folder: where the add-in's assembly sits.</summary>
    Public Shared ReadOnly Property RootPath As String
        Get
            Return IO.Path.GetDirectoryName(GetType(App).Assembly.Location)
        End Get
    End Property
End Class
