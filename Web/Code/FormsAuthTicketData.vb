' Packs a user id, session token and role list into one pipe-delimited string and parses it back,
' with roles comma-joined in the third field.
Imports System
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq

Public Class FormsAuthTicketData
    Public Property UserId As Integer
    Public Property SessionToken As String
    Public Property Roles As List(Of String) = New List(Of String)()

    Public Shared Function Serialize(ByVal userId As Integer, ByVal sessionToken As String, ByVal roles As IEnumerable(Of String)) As String
        Dim roleText As String = String.Join(",", If(roles, Enumerable.Empty(Of String)()))
        ' For 7, "abc" and roles Admin, Sales this gives "7|abc|Admin,Sales"; Nothing roles leave
        ' an empty third field.
        Return String.Format(CultureInfo.InvariantCulture, "{0}|{1}|{2}", userId, sessionToken, roleText)
    End Function

    Public Shared Function Deserialize(ByVal userData As String) As FormsAuthTicketData
        Dim result As New FormsAuthTicketData()
        ' Blank input returns defaults: UserId 0, no token and an empty role list; a non-numeric
        ' first field likewise leaves UserId at 0.
        If String.IsNullOrWhiteSpace(userData) Then
            Return result
        End If

        Dim parts = userData.Split("|"c)
        If parts.Length > 0 Then Integer.TryParse(parts(0), result.UserId)
        If parts.Length > 1 Then result.SessionToken = parts(1)
        If parts.Length > 2 AndAlso Not String.IsNullOrWhiteSpace(parts(2)) Then
            result.Roles = parts(2).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(item) item.Trim()).Where(Function(item) item.Length > 0).ToList()
        End If

        Return result
    End Function
End Class
