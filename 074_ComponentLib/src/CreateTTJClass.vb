''' <summary>
''' Declares a public class that has no fields, methods or base class.
''' </summary>
Public Class CreateTTJClass

    

End Class
