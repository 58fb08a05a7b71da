' Applies business rules to cash sessions before handing work to CashSessionRepository: who may
' open, edit and close them, who may add deposits, and which history scope a user sees. Query
' methods pass straight through to the repository. SaveSession, AddDeposit and CloseSession
' validate in a fixed order, report the first failure through a ByRef message and return False
' without saving anything. CanManageSessions is the single role check, and CanAddDeposits and
' GetSessionHistory reuse it. Posting dates for sessions and deposits are vetted by
' BranchSettingsService before amounts are checked.
Imports System
Imports System.Collections.Generic
Imports System.Web.UI.WebControls

Public Class CashSessionService

    ' Service dependencies for business rules and repository persistence.
    Private ReadOnly _repository As CashSessionRepository
    ' Service dependencies for business rules and repository persistence.
    Private ReadOnly _branchSettingsService As BranchSettingsService

    ' Initialize service dependencies.
    Public Sub New()
        ' Both dependencies are created here rather than passed in, so each service instance
        ' builds its own repository and settings service.
        _repository = New CashSessionRepository()
        _branchSettingsService = New BranchSettingsService()
    End Sub

    ' Provide cashier lookup options used for session assignment and transaction access.
    Public Function GetCashierOptions(currentUser As UserIdentity) As List(Of LookupItemRecord)
        Return _repository.GetCashierOptions(currentUser)
    End Function

    ' Evaluate whether current role can open and close sessions.
    Public Function CanManageSessions(currentUser As UserIdentity) As Boolean
        ' A null user yields False, and any one of the listed role names grants management rights,
        ' so adding a role means extending this chain.
        Return currentUser IsNot Nothing AndAlso
               (currentUser.HasRole("Admin") OrElse currentUser.HasRole("Administrator") OrElse
                currentUser.HasRole("Manager") OrElse currentUser.HasRole("CEO") OrElse
                currentUser.HasRole("TORMEVIO"))
    End Function

    ' Evaluate whether current role can add deposits inside an open session.
    Public Function CanAddDeposits(currentUser As UserIdentity, session As CashSessionRecord) As Boolean
        ' Deposits need an open session plus either management rights or being the user assigned
        ' to it; e.g. a user with UserId 7 and no manager role can deposit only into a session
        ' whose AssignedLoginId is 7.
        Return currentUser IsNot Nothing AndAlso
               session IsNot Nothing AndAlso
               Not session.IsClosed AndAlso
               (CanManageSessions(currentUser) OrElse currentUser.UserId = session.AssignedLoginId)
    End Function

    ' Provide cash account lookup options.
    Public Function GetCashAccountOptions(currentUser As UserIdentity) As List(Of LookupItemRecord)
        Return _repository.GetCashAccountOptions(currentUser)
    End Function

    ' Provide fixed target category options used by deposit destination selectors.
    Public Function GetDepositTargetCategories() As List(Of ListItem)
        ' The second argument of each ListItem is the category key later passed to
        ' GetDepositTargetOptions and compared in AddDeposit, so the value "CashAccounts" must
        ' stay in step with the check there.
        Dim items As New List(Of ListItem)
        items.Add(New ListItem("Bank Account", "BankAccounts"))
        items.Add(New ListItem("Cash Account", "CashAccounts"))
        Return items
    End Function

    ' Provide deposit target options for a selected fixed category.
    Public Function GetDepositTargetOptions(currentUser As UserIdentity, categoryKey As String) As List(Of LookupItemRecord)
        Return _repository.GetDepositTargetOptions(currentUser, categoryKey)
    End Function

    ' Resolve current open session for the active user.
    Public Function GetOpenSession(currentUser As UserIdentity) As CashSessionRecord
        Return _repository.GetOpenSession(currentUser)
    End Function

    ' Resolve a specific session by identifier.
    Public Function GetSession(currentUser As UserIdentity, sessionId As Integer) As CashSessionRecord
        Return _repository.GetSession(currentUser, sessionId)
    End Function

    ' Retrieve closed-session history rows, using branch-wide scope for managers.
    Public Function GetSessionHistory(currentUser As UserIdentity, fromDate As Date, toDate As Date, keyword As String) As List(Of CashSessionHistoryRecord)
        ' Managers get every session in the branch, while other users get the repository's
        ' own-history query with the same date and keyword filters.
        If CanManageSessions(currentUser) Then
            Return _repository.GetBranchSessionHistory(currentUser, fromDate, toDate, keyword)
        End If

        Return _repository.GetSessionHistory(currentUser, fromDate, toDate, keyword)
    End Function

    ' Retrieve closed-session history rows across the current branch.
    Public Function GetBranchSessionHistory(currentUser As UserIdentity, fromDate As Date, toDate As Date, keyword As String) As List(Of CashSessionHistoryRecord)
        Return _repository.GetBranchSessionHistory(currentUser, fromDate, toDate, keyword)
    End Function

    ' Load deposits for a specific session.
    Public Function GetDeposits(currentUser As UserIdentity, sessionId As Integer) As List(Of CashSessionDepositRecord)
        Return _repository.GetDeposits(currentUser, sessionId)
    End Function

    ' Validate and save cash session to repository.
    Public Function SaveSession(currentUser As UserIdentity, session As CashSessionRecord,
                                ByRef sessionId As Integer, ByRef validationMessage As String) As Boolean
        ' Checks run in order and stop at the first failure; sessionId is assigned only on
        ' success, so callers should ignore it when False is returned.
        If currentUser Is Nothing Then
            validationMessage = "User session was not found."
            Return False
        End If

        If Not CanManageSessions(currentUser) Then
            validationMessage = "Only managers can open or update cash sessions."
            Return False
        End If

        ' No message is set here on failure; the same validationMessage variable is passed into
        ' the date check, which is the source of any text on this path.
        If Not _branchSettingsService.CanPostTransactionDate(currentUser, session.SessionDate, validationMessage) Then
            Return False
        End If

        If session.AssignedLoginId <= 0 Then
            validationMessage = "Select a user for this cash session."
            Return False
        End If

        If session.CashAccountId <= 0 Then
            validationMessage = "Select a cash account."
            Return False
        End If

        If session.OpeningAmount < 0D Then
            validationMessage = "Opening cash cannot be negative."
            Return False
        End If

        ' A SessionId of zero or less marks a new session, which is refused if the assigned user
        ' already has any open session, so this method does not give a cashier a second open
        ' session.
        If session.SessionId <= 0 Then
            Dim openSession As CashSessionRecord = _repository.GetOpenSessionForAssignedUser(currentUser, session.AssignedLoginId)
            If openSession IsNot Nothing Then
                validationMessage = "This user already has an open cash session. Close it before creating a new one."
                Return False
            End If
        Else
            ' Updates re-read the stored session, so closed state is judged from persisted data
            ' rather than from the incoming record.
            Dim existing As CashSessionRecord = _repository.GetSession(currentUser, session.SessionId)
            If existing Is Nothing Then
                validationMessage = "Cash session was not found."
                Return False
            End If

            If existing.IsClosed Then
                validationMessage = "Closed cash sessions cannot be edited."
                Return False
            End If

            ' Only a change of assigned user needs the open-session check; an open session found
            ' for the new user is tolerated only if it is this same session.
            If existing.AssignedLoginId <> session.AssignedLoginId Then
                Dim openSession As CashSessionRecord = _repository.GetOpenSessionForAssignedUser(currentUser, session.AssignedLoginId)
                If openSession IsNot Nothing AndAlso openSession.SessionId <> session.SessionId Then
                    validationMessage = "This user already has another open cash session."
                    Return False
                End If
            End If
        End If

        ' The repository's return value becomes the saved session id, and the message is cleared
        ' so callers see a clean success.
        sessionId = _repository.SaveSession(currentUser, session)
        validationMessage = Nothing
        Return True
    End Function

    ' Validate and add deposit record to repository.
    Public Function AddDeposit(currentUser As UserIdentity, deposit As CashSessionDepositRecord, ByRef validationMessage As String) As Boolean
        If currentUser Is Nothing Then
            validationMessage = "User session was not found."
            Return False
        End If

        ' The session is loaded from the deposit's SessionId, so rights and limits are judged
        ' against stored session state, not caller-supplied values.
        Dim session As CashSessionRecord = _repository.GetSession(currentUser, deposit.SessionId)
        If session Is Nothing Then
            validationMessage = "Cash session was not found."
            Return False
        End If

        If session.IsClosed Then
            validationMessage = "This cash session is already closed."
            Return False
        End If

        If Not CanAddDeposits(currentUser, session) Then
            validationMessage = "You can only add deposits for your assigned cash session."
            Return False
        End If

        If Not _branchSettingsService.CanPostTransactionDate(currentUser, deposit.DepositDate, validationMessage) Then
            Return False
        End If

        If deposit.DepositToAccountId <= 0 Then
            validationMessage = "Select a deposit account."
            Return False
        End If

        If deposit.Amount <= 0D Then
            validationMessage = "Deposit amount must be greater than zero."
            Return False
        End If

        ' Moving cash into its own cash account is rejected; the category compare ignores case,
        ' and a bank target with the same numeric id passes because ids are compared only for the
        ' CashAccounts category.
        If String.Equals(deposit.DepositToCategoryKey, "CashAccounts", StringComparison.OrdinalIgnoreCase) AndAlso
           deposit.DepositToAccountId = session.CashAccountId Then
            validationMessage = "Deposit target cannot be the same cash account."
            Return False
        End If

        ' Prevent over-deposit beyond the current expected closing amount.
        If deposit.Amount > session.ExpectedClosingAmount Then
            ' The limit is inclusive; e.g. with ExpectedClosingAmount 500, a deposit of 500 passes
            ' and 500.01 fails.
            validationMessage = "Deposit amount cannot exceed the available cash in the current session."
            Return False
        End If

        ' No id is returned for the new deposit, and the message is cleared to signal success.
        _repository.AddDeposit(currentUser, deposit)
        validationMessage = Nothing
        Return True
    End Function

    ' Validate and close cash session by recording final balances.
    Public Function CloseSession(currentUser As UserIdentity, sessionId As Integer,
                                 actualClosingAmount As Decimal, closingRemarks As String,
                                 ByRef validationMessage As String) As Boolean
        ' Unlike AddDeposit, closing requires management rights even for the user assigned to the
        ' session.
        If currentUser Is Nothing Then
            validationMessage = "User session was not found."
            Return False
        End If

        If Not CanManageSessions(currentUser) Then
            validationMessage = "Only managers can close cash sessions."
            Return False
        End If

        ' Zero is an allowed closing amount; only negatives are refused, and this happens before
        ' the session is loaded.
        If actualClosingAmount < 0D Then
            validationMessage = "Actual closing amount cannot be negative."
            Return False
        End If

        Dim session As CashSessionRecord = _repository.GetSession(currentUser, sessionId)
        If session Is Nothing Then
            validationMessage = "Cash session was not found."
            Return False
        End If

        If session.IsClosed Then
            validationMessage = "This cash session is already closed."
            Return False
        End If

        ' The expected amount is taken from the stored session at this moment, not from the
        ' caller, and is passed to the repository alongside the counted amount and remarks.
        _repository.CloseSession(currentUser, sessionId, session.ExpectedClosingAmount, actualClosingAmount, closingRemarks)
        validationMessage = Nothing
        Return True
    End Function

End Class
