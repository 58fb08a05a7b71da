' Groups one bonus calculation's header with its line and detail records.
Imports System.Collections.Generic

Public Class BonusCalculationResultRecord
    Public Property Header As BonusCalculationHeaderRecord
    ''' <summary>
    ''' Both lists start empty, not Nothing.
    ''' </summary>
    Public Property Lines As New List(Of BonusCalculationLineRecord)
    Public Property Details As New List(Of BonusCalculationDetailRecord)
End Class
