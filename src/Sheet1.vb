''' <summary>The workbook's first sheet, which holds the inputs, the tank and the results.</summary>
Public Class Sheet1
    Private ReadOnly Base As Excel.Worksheet

    Public Sub New(ByVal sheet As Excel.Worksheet)
        Base = sheet
    End Sub

    Public Sub [Select]()
        Base.Select()
    End Sub
End Class
