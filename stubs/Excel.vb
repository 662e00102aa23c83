' Stand-in for Excel's object model (Microsoft.Office.Interop.Excel): the members the workbook
' calls, and Workbooks.Open for the host. Cells keep their values and font colours, shapes keep
' their place and size until deleted. It draws nothing.
Namespace Microsoft.Office.Interop.Excel

    Public Class Application
        ''' <summary>
        ''' ActiveSheet can be set directly here, while Excel's is read-only and changes only
        ''' through Select or Activate.
        ''' </summary>
        Public Property ActiveSheet As Worksheet

        Public ReadOnly Property Workbooks As Workbooks
            Get
                ' A new collection is built on each read and does not keep opened workbooks,
                ' unlike Excel's single Workbooks collection.
                Return New Workbooks(Me)
            End Get
        End Property
    End Class

    Public Class Workbooks
        Private ReadOnly App As Application

        Friend Sub New(ByVal app As Application)
            Me.App = app
        End Sub

        ''' <summary>
        ''' Opens a workbook document in CSV, UTF-8, as its first and active sheet: one line a row,
        ''' one field a column, numbers as Double.
        ''' </summary>
        Public Function Open(ByVal Filename As String) As Workbook
            Dim sheet As New Worksheet(App)
            Dim lines = IO.File.ReadAllLines(Filename, Text.Encoding.UTF8)
            Dim number As Double

            For row = 1 To lines.Length
                ' Lines are split on every comma, so a quoted field that holds a comma is cut in
                ' two, unlike Excel's CSV import.
                Dim fields = lines(row - 1).Split(","c)
                For col = 1 To fields.Length
                    If Double.TryParse(fields(col - 1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) Then
                        sheet.Cells(row, col).Value = number
                    ElseIf fields(col - 1) <> "" Then
                        sheet.Cells(row, col).Value = fields(col - 1)
                    End If
                Next col
            Next row
            sheet.Select()
            Return New Workbook(App, sheet)
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly Sheets As Worksheet()
        Public ReadOnly Property Application As Application

        Friend Sub New(ByVal app As Application, ParamArray sheets As Worksheet())
            Application = app
            Me.Sheets = sheets
        End Sub

        Public Function Worksheets(ByVal Index As Integer) As Worksheet
            Return Sheets(Index - 1)
        End Function
    End Class

    Public Class Worksheet
        Private ReadOnly App As Application
        Private ReadOnly Store As New Dictionary(Of (Integer, Integer), Range)
        Public ReadOnly Property Shapes As New Shapes

        Friend Sub New(ByVal app As Application)
            Me.App = app
        End Sub

        Public Sub [Select]()
            App.ActiveSheet = Me
        End Sub

        Public Function Cells(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Range
            Dim cell As Range = Nothing
            If Not Store.TryGetValue((RowIndex, ColumnIndex), cell) Then
                cell = New Range
                Store.Add((RowIndex, ColumnIndex), cell)
            End If
            Return cell
        End Function
    End Class

    Public Class Range
        Public Property Value As Object
        Public ReadOnly Property Font As New Font
    End Class

    Public Class Font
        Public Property Color As Integer
    End Class

    Public Class Shapes
        Private ReadOnly List As New List(Of Shape)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Function Item(ByVal Index As Integer) As Shape
            Return List(Index - 1)
        End Function

        Public Function AddLine(ByVal BeginX As Single, ByVal BeginY As Single, ByVal EndX As Single, ByVal EndY As Single) As Shape
            Return Add(BeginX, BeginY, EndX - BeginX, EndY - BeginY)
        End Function

        Public Function AddTextbox(ByVal Orientation As Microsoft.Office.Core.MsoTextOrientation, ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As Shape
            Return Add(Left, Top, Width, Height)
        End Function

        Public Function AddShape(ByVal Type As Microsoft.Office.Core.MsoAutoShapeType, ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As Shape
            Return Add(Left, Top, Width, Height)
        End Function

        Private Function Add(ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As Shape
            Dim shape As New Shape(Me, Height) With {.Left = Left, .Top = Top, .Width = Width}
            List.Add(shape)
            Return shape
        End Function

        Friend Sub Remove(ByVal shape As Shape)
            List.Remove(shape)
        End Sub
    End Class

    Public Class Shape
        Private ReadOnly Owner As Shapes
        Private ReadOnly OriginalHeight As Single
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
        Public Property Visible As Microsoft.Office.Core.MsoTriState = Microsoft.Office.Core.MsoTriState.msoTrue
        Public ReadOnly Property Line As New LineFormat
        Public ReadOnly Property Fill As New FillFormat
        Public ReadOnly Property TextFrame As New TextFrame
        Public ReadOnly Property TextEffect As New TextEffectFormat

        Friend Sub New(ByVal owner As Shapes, ByVal height As Single)
            Me.Owner = owner
            OriginalHeight = height
            Me.Height = height
        End Sub

        ''' <summary>
        ''' Any shape is scaled from its first height when msoTrue is passed, while Excel accepts
        ''' msoTrue only for pictures and OLE objects and raises an error otherwise.
        ''' </summary>
        Public Sub ScaleHeight(ByVal Factor As Single, ByVal RelativeToOriginalSize As Microsoft.Office.Core.MsoTriState)
            If RelativeToOriginalSize = Microsoft.Office.Core.MsoTriState.msoTrue Then
                Height = OriginalHeight * Factor
            Else
                Height *= Factor
            End If
        End Sub

        Public Sub Delete()
            Owner.Remove(Me)
        End Sub
    End Class

    Public Class LineFormat
        Public Property Weight As Single
        Public Property Visible As Microsoft.Office.Core.MsoTriState = Microsoft.Office.Core.MsoTriState.msoTrue
        Public ReadOnly Property ForeColor As New ColorFormat
    End Class

    Public Class ColorFormat
        Public Property RGB As Integer
    End Class

    Public Class FillFormat
        Public Property Visible As Microsoft.Office.Core.MsoTriState = Microsoft.Office.Core.MsoTriState.msoTrue
    End Class

    Public Class TextFrame
        Public ReadOnly Property Characters As New Characters
    End Class

    Public Class Characters
        Public Property Text As String
        Public ReadOnly Property Font As New Font
    End Class

    Public Class TextEffectFormat
        Public Property FontSize As Single
    End Class

End Namespace
