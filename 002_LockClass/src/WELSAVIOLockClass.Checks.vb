''' <summary>
''' The per-command checks under the names the commands of the other parts call them (the checks of the
''' dongle-era lock, BaseLockClass), each asking the lock backend (LockBLL) what that check asked:
''' CheckDog, GJCheckDog and AZCheckDog whether a lock is online and valid (BaseLockClass.CheckLockOnLine:
''' IsOnLine here); CaclTJCheckDog and CaclGJCheckDog the calculation licence of 土建 and 钢筋 with its
''' code (1 licensed, 2 not: the study version, 4 the area is not licensed), which IsCheckMajorCalculate
''' gives.
''' </summary>
Partial Public NotInheritable Class WELSAVIOLockClass
    ''' <summary>the area that CaclTJCheckDog checks (one of AreaEnum's names)</summary>
    Private Shared _areaName As String = "北京"

    ''' <summary>
    ''' Sets the area of the project (an area text such as "福建省..."): the first area name it
    ''' contains, else 北京, as BaseLockClass.InitArea reads it.
    ''' </summary>
    Public Shared Sub InitArea(ByVal area As String)
        _areaName = If([Enum].GetNames(GetType(AreaEnum)).FirstOrDefault(Function(name) area.Contains(name)), "北京")
    End Sub

    Public Shared Function CheckDog() As Boolean
        Return IsOnLine()
    End Function

    Public Shared Function GJCheckDog() As Boolean
        Return IsOnLine()
    End Function

    Public Shared Function AZCheckDog() As Boolean
        Return IsOnLine()
    End Function

    Public Shared Function CaclTJCheckDog() As Integer
        Return IsCheckMajorCalculate(SpecialtyProductEnum.土建, _areaName).Item1
    End Function

    Public Shared Function CaclGJCheckDog() As Integer
        Return IsCheckMajorCalculate(SpecialtyProductEnum.钢筋, _areaName).Item1
    End Function
End Class
