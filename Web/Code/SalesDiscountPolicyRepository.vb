Imports System.Data.SqlClient
Imports System.Globalization

''' <summary>
''' One global sales discount policy, stored as two AppSystemSettings rows. Missing or
''' non-numeric values read as 0, so GetPolicy never returns Nothing.
''' </summary>
Public Class SalesDiscountPolicyRepository
    ''' <summary>
    ''' Both full key strings are what GetPolicy filters and matches on and what SaveSetting writes,
    ''' so renaming one leaves any row stored under the old key unread.
    ''' </summary>
    Private Const MinimumMarginSettingKey As String = "SalesDiscountPolicy.MinimumMarginPercent"
    Private Const AutoBarcodeSettingKey As String = "SalesDiscountPolicy.AutoBarcodeStartingNumber"

    Public Function GetPolicy() As SalesDiscountPolicyRecord
        Dim policy As New SalesDiscountPolicyRecord()
        Using cn As SqlConnection = DatabaseFactory.CreateConnection()
            ' The IN filter returns only rows for these two keys, so the loop runs zero, one or
            ' two times; if a key were stored twice, the row read later would overwrite the
            ' earlier value.
            Using cmd As New SqlCommand("SELECT SettingKey, SettingValue FROM AppSystemSettings WHERE SettingKey IN (@MarginKey, @BarcodeKey)", cn)
                cmd.Parameters.AddWithValue("@MarginKey", MinimumMarginSettingKey)
                cmd.Parameters.AddWithValue("@BarcodeKey", AutoBarcodeSettingKey)
                cn.Open()
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        Dim value As String = Convert.ToString(reader("SettingValue"))
                        ' Any row that is not the margin key is taken as the barcode key, which
                        ' holds because the query returns only those two keys. VB passes the
                        ' property ByRef by copying the parsed value back into it after the call.
                        If String.Equals(Convert.ToString(reader("SettingKey")), MinimumMarginSettingKey, StringComparison.OrdinalIgnoreCase) Then
                            Decimal.TryParse(value, NumberStyles.Number, CultureInfo.InvariantCulture, policy.MinimumMarginPercent)
                        Else
                            Long.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, policy.AutoBarcodeStartingNumber)
                        End If
                    End While
                End Using
            End Using
        End Using
        Return policy
    End Function

    Public Sub SavePolicy(ByVal policy As SalesDiscountPolicyRecord)
        Using cn As SqlConnection = DatabaseFactory.CreateConnection()
            cn.Open()
            ' Both values are written with the invariant culture so GetPolicy's invariant parse
            ' reads them back: 12.5 is stored as "12.5" whatever the server culture.
            SaveSetting(cn, MinimumMarginSettingKey, policy.MinimumMarginPercent.ToString(CultureInfo.InvariantCulture))
            SaveSetting(cn, AutoBarcodeSettingKey, policy.AutoBarcodeStartingNumber.ToString(CultureInfo.InvariantCulture))
        End Using
    End Sub

    Private Shared Sub SaveSetting(ByVal cn As SqlConnection, ByVal key As String, ByVal value As String)
        ' The row is updated when the key exists and inserted otherwise, so saving also creates
        ' settings that GetPolicy found missing; ModifiedTime takes the database server's clock.
        Using cmd As New SqlCommand("IF EXISTS (SELECT 1 FROM AppSystemSettings WHERE SettingKey=@SettingKey) UPDATE AppSystemSettings SET SettingValue=@SettingValue, ModifiedTime=GETDATE() WHERE SettingKey=@SettingKey ELSE INSERT INTO AppSystemSettings (SettingKey, SettingValue, ModifiedTime) VALUES (@SettingKey, @SettingValue, GETDATE())", cn)
            cmd.Parameters.AddWithValue("@SettingKey", key)
            cmd.Parameters.AddWithValue("@SettingValue", value)
            cmd.ExecuteNonQuery()
        End Using
    End Sub
End Class
