Imports System
Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' Finds the lowest free number inside an existing continuous sequence.
''' </summary>
Public NotInheritable Class SequenceNumberHelper

    Private Sub New()
    End Sub

    Public Shared Function GetNextMissingInteger(connection As SqlConnection, sql As String, configureCommand As Action(Of SqlCommand), Optional startValue As Integer = 1) As Integer
        Dim expectedValue As Integer = Math.Max(startValue, 1)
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

                        Dim currentValue As Integer = Convert.ToInt32(reader(0))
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

End Class
