' Holds one product family's data as plain settable properties, with no validation or behaviour of
' its own.
Imports System.Data.SqlClient

Public Class ProductFamilyRecord
    Public Property FamilyId As Integer
    Public Property EnterpriseId As Integer
    Public Property FamilyName As String
    Public Property Description As String
    Public Property CategoryId As Integer
    Public Property GroupId As Integer
    Public Property SubGroupId As Integer
    Public Property CompanyId As Integer
    Public Property VariantCount As Integer
    Public Property CreatedByLoginId As Integer
    Public Property EntryTime As Date
    ''' <summary>
    ''' Nullable, unlike EntryTime, so Nothing can mean no modification time was recorded.
    ''' </summary>
    Public Property ModifiedTime As Date?
End Class
