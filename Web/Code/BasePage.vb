' Before each render, walks the page's whole control tree to cap text box lengths, then gives the
' page a default title if none was set. A fixed, case-insensitive table maps known text box IDs to
' limits. Any other box whose ID contains "search" or "keyword" gets 200. Each capped box gets the
' MaxLength property, a matching maxlength attribute and a data-maxlength-label attribute.
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class BasePage
    Inherits System.Web.UI.Page

    Protected ReadOnly Property AppTitle As String
        Get
            Return "Sample Inventory Suite"
        End Get
    End Property

    ''' <summary>
    ''' Limits are applied before the base call raises PreRender, so page handlers see them and can
    ''' change them. The title default comes after that call, so a title set in those handlers is
    ''' kept.
    ''' </summary>
    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        ApplyDefaultFieldLimits(Me)
        MyBase.OnPreRender(e)

        If String.IsNullOrWhiteSpace(Page.Title) Then
            Page.Title = AppTitle
        End If
    End Sub

    Private Shared Sub ApplyDefaultFieldLimits(ByVal root As Control)
        Dim commonLimits As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase) From {
            {"txtUserName", 100},
            {"txtLoginName", 100},
            {"txtPassword", 200},
            {"txtCurrentPassword", 200},
            {"txtNewPassword", 200},
            {"txtConfirmPassword", 200},
            {"txtResetPassword", 200},
            {"txtInstrumentNo", 100},
            {"txtDeleteReason", 500}
        }

        ApplyDefaultFieldLimitsRecursive(root, commonLimits)
    End Sub

    Private Shared Sub ApplyDefaultFieldLimitsRecursive(ByVal root As Control, ByVal commonLimits As IDictionary(Of String, Integer))
        If root Is Nothing Then
            Return
        End If

        Dim textBox = TryCast(root, TextBox)
        If textBox IsNot Nothing Then
            Dim configuredLimit As Integer = 0
            ' The table wins over the name test. The Nothing check matters because a dictionary
            ' lookup with a Nothing key throws. For example, "txtFindSearch" is not in the table
            ' but contains "search", so it gets 200 labelled "Search".
            If textBox.ID IsNot Nothing AndAlso commonLimits.TryGetValue(textBox.ID, configuredLimit) Then
                ApplyMaxLength(textBox, configuredLimit)
            ElseIf IsSearchField(textBox.ID) Then
                ApplyMaxLength(textBox, 200, "Search")
            End If
        End If

        For Each child As Control In root.Controls
            ApplyDefaultFieldLimitsRecursive(child, commonLimits)
        Next
    End Sub

    Private Shared Function IsSearchField(ByVal controlId As String) As Boolean
        If String.IsNullOrWhiteSpace(controlId) Then
            Return False
        End If

        Return controlId.IndexOf("search", StringComparison.OrdinalIgnoreCase) >= 0 OrElse
               controlId.IndexOf("keyword", StringComparison.OrdinalIgnoreCase) >= 0
    End Function

    Private Shared Sub ApplyMaxLength(ByVal textBox As TextBox, ByVal maxLength As Integer, Optional ByVal label As String = Nothing)
        ' A zero or negative limit leaves the box untouched.
        If textBox Is Nothing OrElse maxLength <= 0 Then
            Return
        End If

        textBox.MaxLength = maxLength
        textBox.Attributes("maxlength") = maxLength.ToString(CultureInfo.InvariantCulture)

        ' An explicit label wins, then the control ID; with neither, no label attribute is
        ' written.
        If Not String.IsNullOrWhiteSpace(label) Then
            textBox.Attributes("data-maxlength-label") = label
        ElseIf Not String.IsNullOrWhiteSpace(textBox.ID) Then
            textBox.Attributes("data-maxlength-label") = textBox.ID
        End If
    End Sub

End Class
