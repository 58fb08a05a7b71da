' Lists and edits records of one master-data kind, chosen by DefinitionKey, through a grid and a
' name and abbreviation form. Every load relabels the layout from the definition, but only the
' first request binds the grid and resets the form, so postbacks keep the selection and any typed
' values. Selecting a row fills the form and stores the record id in a hidden field. Save and
' delete read that id back, with a cleared form holding 0, then rebind, clear and report status.
' Every service call passes the current user along with the definition key.
Imports System.Globalization
Imports System.Web.UI.WebControls

Partial Public Class Controls_MasterDataEditor
    Inherits System.Web.UI.UserControl

    Private _DefinitionKey As String
    Private ReadOnly _service As New MasterDataService()
    Private ReadOnly _currentUserService As New CurrentUserService()

    Public Property DefinitionKey As String
        Get
            Return _DefinitionKey
        End Get
        Set(value As String)
            _DefinitionKey = value
        End Set
    End Property

    ''' <summary>
    ''' The definition is looked up again on each access, not cached, so DefinitionKey must be set
    ''' before Load because PrepareLayout reads it on every request.
    ''' </summary>
    Private ReadOnly Property Definition As MasterDataDefinition
        Get
            Return MasterDataService.GetDefinition(DefinitionKey)
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        PrepareLayout()

        ' Binding and clearing here on a postback would wipe the form fields before the click
        ' handlers read them.
        If IsPostBack Then
            Return
        End If

        BindRecords()
        ClearForm()
    End Sub

    Protected Sub gvRecords_SelectedIndexChanged(sender As Object, e As EventArgs) Handles gvRecords.SelectedIndexChanged
        ' SelectedDataKey holds the selected row's key, converted invariantly to match how the id
        ' is later written to hfRecordId.
        Dim recordId As Integer = Convert.ToInt32(gvRecords.SelectedDataKey.Value, CultureInfo.InvariantCulture)
        Dim currentUser = _currentUserService.GetCurrentUser()
        Dim record = _service.GetRecord(currentUser, DefinitionKey, recordId)

        If record Is Nothing Then
            ShowMessage("Record was not found.", True)
            Return
        End If

        hfRecordId.Value = record.Id.ToString(CultureInfo.InvariantCulture)
        txtName.Text = record.Name
        txtAbbreviation.Text = record.Abbreviation
        ShowMessage("", False)
    End Sub

    Protected Sub gvRecords_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvRecords.RowDataBound
        If e.Row.RowType <> DataControlRowType.DataRow Then
            Return
        End If

        ' Rows without the select button are left unstyled; otherwise a click anywhere on the row
        ' clicks that button on the client, so the whole row acts as it.
        Dim rowSelectButton = TryCast(e.Row.FindControl("btnRowSelect"), LinkButton)
        If rowSelectButton Is Nothing Then
            Return
        End If

        ' Appending and then trimming avoids a leading space when the row had no class, e.g. ""
        ' becomes "clickable-grid-row".
        e.Row.CssClass = (e.Row.CssClass & " clickable-grid-row").Trim()
        e.Row.Attributes("onclick") = "document.getElementById('" & rowSelectButton.ClientID & "').click();"
        e.Row.Attributes("title") = "Open " & ToTitleCase(Definition.DisplaySingular)
        e.Row.Style("cursor") = "pointer"
    End Sub

    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If Page.IsValid = False Then
            Return
        End If

        Dim currentUser = _currentUserService.GetCurrentUser()
        ' An empty or unparseable hidden id becomes 0 through ParseInteger.
        Dim record = New MasterDataRecord() With {
            .Id = ParseInteger(hfRecordId.Value),
            .Name = txtName.Text,
            .Abbreviation = txtAbbreviation.Text
        }

        Dim errorMessage As String = Nothing
        ' On failure the service fills errorMessage, which is shown unchanged while the form keeps
        ' the user's input.
        If _service.Save(currentUser, DefinitionKey, record, errorMessage) = False Then
            ShowMessage(errorMessage, True)
            Return
        End If

        BindRecords()
        ClearForm()
        ShowMessage(ToTitleCase(Definition.DisplaySingular) & " saved successfully.", False)
    End Sub

    ''' <summary>
    ''' Unlike save there is no Page.IsValid check; with a cleared form the service receives id 0.
    ''' </summary>
    Protected Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim currentUser = _currentUserService.GetCurrentUser()
        Dim errorMessage As String = Nothing
        Dim deleted = _service.Delete(currentUser, DefinitionKey, ParseInteger(hfRecordId.Value), errorMessage)

        If deleted = False Then
            ShowMessage(errorMessage, True)
            Return
        End If

        BindRecords()
        ClearForm()
        ShowMessage(ToTitleCase(Definition.DisplaySingular) & " deleted successfully.", False)
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnNew.Click, btnClear.Click
        ClearForm()
        ShowMessage("", False)
    End Sub

    Private Sub PrepareLayout()
        litListEyebrow.Text = Definition.Eyebrow
        litListTitle.Text = "Existing " & Definition.DisplayPlural.ToLowerInvariant()
        litEditorTitle.Text = ToTitleCase(Definition.DisplaySingular) & " editor"
        btnNew.Text = "New " & Definition.DisplaySingular
        btnSave.Text = "Save " & Definition.DisplaySingular
        pnlAbbreviation.Visible = Definition.HasAbbreviation

        ' Column 1 is treated as the abbreviation column, and the count guard avoids an
        ' out-of-range index when the grid has fewer columns.
        If gvRecords.Columns.Count > 1 Then
            gvRecords.Columns(1).Visible = Definition.HasAbbreviation
        End If
    End Sub

    Private Sub BindRecords()
        gvRecords.DataSource = _service.GetRecords(_currentUserService.GetCurrentUser(), DefinitionKey)
        gvRecords.DataBind()

        If gvRecords.Columns.Count > 1 Then
            gvRecords.Columns(1).Visible = Definition.HasAbbreviation
        End If
    End Sub

    Private Sub ClearForm()
        hfRecordId.Value = "0"
        txtName.Text = String.Empty
        txtAbbreviation.Text = String.Empty
        ' -1 drops the grid's selection so it matches the emptied form.
        gvRecords.SelectedIndex = -1
    End Sub

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblMessage.Text = message
        ' A blank message gets only the base class, so neither error nor success styling shows.
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message",
                                If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    Private Function ParseInteger(value As String) As Integer
        Dim parsedValue As Integer
        ' The TryParse result is ignored because parsedValue is 0 on failure, e.g. "abc" gives 0.
        Integer.TryParse(value, parsedValue)
        Return parsedValue
    End Function

    Private Function ToTitleCase(value As String) As String
        If String.IsNullOrWhiteSpace(value) Then
            Return String.Empty
        End If

        ' Uses the current culture, e.g. "unit of measure" becomes "Unit Of Measure".
        Return CultureInfo.CurrentCulture.TextInfo.ToTitleCase(value)
    End Function
End Class
