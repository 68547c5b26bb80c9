Namespace NewUserControlProjectGongJinag
    ''' <summary>
    ''' The name 055 PlaneDrawLib's forms call the DevExpress look-and-check helpers by; they stand in
    ''' NewUserControlProjectLorleRel.DevOperatingClass, whose shared members this class hands on.
    ''' </summary>
    Public Class DevOperatingClass
        Inherits NewUserControlProjectLorleRel.DevOperatingClass
    End Class
End Namespace
