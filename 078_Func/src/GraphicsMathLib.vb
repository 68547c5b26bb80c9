' The Revit add-in's parts name this library's geometry classes in the namespace GraphicsMathLib (the
' name of the library in their version): GraphicsMathLib.ComponentMath, .LayerObjectClass, .OverlayClass,
' .SameGraphyClass. The namespace GraphicsMathLib also holds 004's Unit, so it can't be an import alias
' of Func; these names stand for Func's classes instead, and everything they offer is Func's.
Namespace Global.GraphicsMathLib
    ''' <summary>Func.ComponentMath under the name the Revit add-in's parts use.</summary>
    Public Class ComponentMath
        Inherits Global.Func.ComponentMath
    End Class
    ''' <summary>Func.LayerObjectClass under the name the Revit add-in's parts use.</summary>
    Public Class LayerObjectClass
        Inherits Global.Func.LayerObjectClass
    End Class
    ''' <summary>Func.OverlayClass under the name the Revit add-in's parts use.</summary>
    Public Class OverlayClass
        Inherits Global.Func.OverlayClass
    End Class
    ''' <summary>Func.SameGraphyClass under the name the Revit add-in's parts use.</summary>
    Public Class SameGraphyClass
        Inherits Global.Func.SameGraphyClass
    End Class
End Namespace
