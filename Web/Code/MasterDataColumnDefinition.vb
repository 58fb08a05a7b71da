' Holds a bound data field name and the header text that labels it as one master data column.
Imports System.Web.UI.WebControls

Public Class MasterDataColumnDefinition
    Public Property DataField As String
    Public Property HeaderText As String
End Class
