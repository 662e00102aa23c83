''' <summary>
''' The customization's start: the host hands in its factory and the opened workbook. Sets Globals
''' and makes the ribbon, as VSTO's generated code does.
''' </summary>
Public Class ThisWorkbook
    Friend ReadOnly Application As Excel.Application

    Public Sub New(ByVal factory As ApplicationFactory, ByVal workbook As Excel.Workbook)
        Application = workbook.Application
        Globals.Factory = factory
        Globals.ThisWorkbook = Me
        Globals.Sheet1 = New Sheet1(workbook.Worksheets(1))
    End Sub

    ''' <summary>The ribbons the host shows.</summary>
    Public Function CreateRibbonObjects() As RibbonBase()
        Return New RibbonBase() {New Ribbon1()}
    End Function
End Class

Friend NotInheritable Class Globals
    Friend Shared Factory As ApplicationFactory
    Friend Shared ThisWorkbook As ThisWorkbook
    Friend Shared Sheet1 As Sheet1
End Class
