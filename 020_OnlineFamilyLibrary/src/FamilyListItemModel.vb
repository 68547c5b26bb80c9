''' <summary>
''' Holds one family library entry for list display: a check flag, an audit status starting at
''' AuditStatusEnum.未提交, ID, name, Revit version, optional category Guid, preview picture and file
''' paths, descriptive text fields, uploader and creation time.
''' </summary>
Public Class FamilyListItemModel
    Public Property IsCheck As Boolean = False
    Public Property AuditStatus As AuditStatusEnum = AuditStatusEnum.未提交
    Public Property ID As String

    Public Property Name As String

    Public Property RevitVersion As String
    Public Property CategoryID As Guid?

    Public Property PictureAnnexFilePath As String


    Public Property Photo As Bitmap

    Public Property AnnexFilePath As String

    Public Property MajorType As String
    Public Property DimensionMarking As String
    Public Property Material As String
    Public Property IdentifyingData As String
    Public Property Other As String
    Public Property UploadUser As String
    Public Property CreatedTime As DateTime

End Class
