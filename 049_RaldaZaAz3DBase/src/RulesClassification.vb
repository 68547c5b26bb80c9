' Extends ClassificationItem with the specialty the classification belongs to.
Imports RaldaZa.AzBase3D

Public Class RulesClassification
    Inherits ClassificationItem
    Public Property SpecialtyData As SpecialtyItem
End Class
