Imports System
Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' Finds the lowest free number inside an existing continuous sequence.
''' </summary>
Public NotInheritable Class SequenceNumberHelper

    ''' <summary>
    ''' All members are Shared, so the private constructor keeps the class from being instantiated.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Reads the first column of each row and counts up from the start value while each value
    ''' equals the expected one, then returns the first value not found. The query must return its
    ''' values in ascending order, because the walk stops at the first value above the expected one.
    ''' Example: with start 1 and rows 1, 2, 4, the expected value goes 1, 2, 3, then 4 exceeds 3
    ''' and the result is 3.
    ''' </summary>
    Public Shared Function GetNextMissingInteger(connection As SqlConnection, sql As String, configureCommand As Action(Of SqlCommand), Optional startValue As Integer = 1) As Integer
        ' A start of zero or below is raised to 1. With no rows at all, this clamped start is
        ' returned.
        Dim expectedValue As Integer = Math.Max(startValue, 1)
        ' Only a connection opened here is closed again. A connection that the caller passed in
        ' already open, for instance inside its transaction, is left open.
        Dim connectionWasClosed As Boolean = connection.State <> ConnectionState.Open

        Try
            Using command As New SqlCommand(sql, connection)
                If configureCommand IsNot Nothing Then
                    configureCommand(command)
                End If

                If connectionWasClosed Then
                    connection.Open()
                End If

                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' NULL values are skipped rather than ending the walk.
                        If reader.IsDBNull(0) Then
                            Continue While
                        End If

                        Dim currentValue As Integer = Convert.ToInt32(reader(0))
                        ' Values below the expected one are skipped without ending the walk,
                        ' including repeats such as the second 1 in 1, 1, 2.
                        If currentValue < expectedValue Then Continue While
                        If currentValue > expectedValue Then Exit While

                        expectedValue += 1
                    End While
                End Using
            End Using
        Finally
            If connectionWasClosed AndAlso connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        End Try

        Return expectedValue
    End Function

    ''' <summary>
    ''' Uses the same walk as GetNextMissingInteger, with Int64 values for sequences beyond the
    ''' Integer range.
    ''' </summary>
    Public Shared Function GetNextMissingLong(connection As SqlConnection, sql As String, configureCommand As Action(Of SqlCommand), Optional startValue As Long = 1L) As Long
        Dim expectedValue As Long = Math.Max(startValue, 1L)
        Dim connectionWasClosed As Boolean = connection.State <> ConnectionState.Open

        Try
            Using command As New SqlCommand(sql, connection)
                If configureCommand IsNot Nothing Then
                    configureCommand(command)
                End If

                If connectionWasClosed Then
                    connection.Open()
                End If

                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        If reader.IsDBNull(0) Then
                            Continue While
                        End If

                        Dim currentValue As Long = Convert.ToInt64(reader(0))
                        If currentValue < expectedValue Then Continue While
                        If currentValue > expectedValue Then Exit While

                        expectedValue += 1L
                    End While
                End Using
            End Using
        Finally
            If connectionWasClosed AndAlso connection.State = ConnectionState.Open Then
                connection.Close()
            End If
        End Try

        Return expectedValue
    End Function

    ''' <summary>
    ''' Takes an exclusive lock on resource until the transaction ends, so a next number read while
    ''' it is held is not handed out twice. Every insert that numbers the same rows takes the same
    ''' resource.
    ''' </summary>
    Public Shared Sub LockSequence(connection As SqlConnection, transaction As SqlTransaction, resource As String)
        ' sp_getapplock with owner Transaction needs the caller's open transaction and holds the
        ' lock until commit or rollback. The SELECT returns the procedure's status code.
        Using command As New SqlCommand("DECLARE @Result int; EXEC @Result = sp_getapplock @Resource=@Resource, @LockMode='Exclusive', @LockOwner='Transaction'; SELECT @Result", connection, transaction)
            command.Parameters.AddWithValue("@Resource", resource)
            ' SQL Server returns 0 or 1 when the lock is granted, and a negative code on timeout,
            ' cancel, deadlock or error.
            If Convert.ToInt32(command.ExecuteScalar()) < 0 Then
                Throw New InvalidOperationException("The next number could not be reserved.")
            End If
        End Using
    End Sub

End Class
