' Defines 3D versions of the plumbing, HVAC and electric kind projects. Each subclasses its own
' base kind project, also implements IKindProject3D, and adds no members beyond a constructor that
' forwards everything.
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzCommon3D.AzData


Public Class PlumbingKindProject3D
    Inherits PlumbingKindProject
    Implements IKindProject3D

#Region "构造函数"

    ''' <summary>
    ''' Passes the arguments unchanged to PlumbingKindProject; since the kind project id is a Byte,
    ''' it can only range from 0 to 255.
    ''' </summary>
    Public Sub New(ByVal singleProjData As SingleProject, ByVal kindProjId As Byte, ByVal systemManager As AzSystemManager)
        MyBase.New(singleProjData, kindProjId, systemManager)
    End Sub

#End Region
End Class

Public Class HvacKindProject3D
    Inherits HvacKindProject
    Implements IKindProject3D

#Region "构造函数"

    Public Sub New(ByVal singleProjData As SingleProject, ByVal kindProjId As Byte, ByVal systemManager As AzSystemManager)
        MyBase.New(singleProjData, kindProjId, systemManager)
    End Sub

#End Region
End Class

Public Class ElectricKindProject3D
    Inherits ElectricKindProject
    Implements IKindProject3D

#Region "构造函数"

    ''' <summary>
    ''' Construction works exactly as in ElectricKindProject, so any setup rules are those of the
    ''' base class.
    ''' </summary>
    Public Sub New(ByVal singleProjData As SingleProject, ByVal kindProjId As Byte, ByVal systemManager As AzSystemManager)
        MyBase.New(singleProjData, kindProjId, systemManager)
    End Sub

#End Region
End Class
