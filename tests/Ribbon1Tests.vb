' The ribbon's jobs as the host runs them: the template opened, the inputs typed, ThisWorkbook
' started, Load raised and a button pressed. No test may reach a MessageBox: it waits for a click.
Public Class Ribbon1Tests
    Private Const Calc As String = "計算開始"
    Private Const Reset As String = "シートのリセット"
    Private ReadOnly Sheet As Excel.Worksheet
    Private ReadOnly Ribbon As RibbonBase

    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test starts from a freshly opened
    ''' template with Load already raised.
    ''' </summary>
    Public Sub New()
        Dim book = New Excel.Application().Workbooks.Open(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ExcelTemplate1.csv"))
        Sheet = book.Worksheets(1)
        Ribbon = New ExcelTemplate1.ThisWorkbook(New ApplicationFactory, book).CreateRibbonObjects()(0)
        Ribbon.PerformLoad()
    End Sub

    Private Sub Press(ByVal label As String)
        ' Single throws if no button, or more than one, has the label.
        Ribbon.Tabs(0).Groups(0).Items.Single(Function(b) b.Label = label).PerformClick()
    End Sub

    Private Function Cell(ByVal row As Integer, ByVal col As Integer) As Excel.Range
        Return Sheet.Cells(row, col)
    End Function

    Private Function LabelsLeft() As String()
        ' Shapes whose text was never set give Nothing and are dropped, so only the shapes that
        ' carry text are counted.
        Return Enumerable.Range(1, Sheet.Shapes.Count).Select(Function(i) Sheet.Shapes.Item(i).TextFrame.Characters.Text).Where(Function(t) t IsNot Nothing).ToArray()
    End Function

    <Fact>
    Public Sub LoadShowsTheTabWithTwoLargeButtons()
        Dim ribbonTab = Assert.Single(Ribbon.Tabs)
        Assert.Equal("cynoRex", ribbonTab.Label)
        Dim group = Assert.Single(ribbonTab.Groups)
        Assert.Equal("泡", group.Label)
        Assert.Equal({Calc, Reset}, group.Items.Select(Function(b) b.Label))
        For Each button In group.Items
            Assert.Equal(Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge, button.ControlSize)
            Assert.True(button.ShowImage)
            Assert.NotNull(button.Image)
        Next
    End Sub

    <Fact>
    Public Sub CalcRisesEveryBubbleToTheSurface()
        ' The five inputs go into M7 to M11, the cells whose marks land in O and P of the same
        ' row.
        Cell(7, 13).Value = 1000.0
        Cell(8, 13).Value = 1.0
        Cell(9, 13).Value = 0.5
        Cell(10, 13).Value = 0.004
        Cell(11, 13).Value = 3.0
        Press(Calc)

        Assert.True(Cell(24, 13).Value > 0)
        For col = 13 To 15
            Assert.True(Cell(25, col).Value >= 0.004)
            Assert.True(Cell(26, col).Value <= 0)
            Assert.True(Cell(27, col).Value > 0)
        Next
        ' The scale's ticks and labels, the squid, the octopus and ten flowers stay; no bubble does.
        Dim labels = LabelsLeft()
        Assert.Equal(" 0", labels(0))
        ' Each text shape is counted twice, once with its tick, plus the twelve kept shapes: five
        ' labels would give 22.
        Assert.Equal(2 * labels.Length + 12, Sheet.Shapes.Count)
    End Sub

    <Fact>
    Public Sub CalcEndsOnANegativeBubbleCount()
        ' Only the count is bad, and the run still writes 0 into M24.
        Cell(11, 13).Value = -1.0
        Press(Calc)

        Assert.Equal(0.0, Cell(24, 13).Value)
    End Sub

    <Fact>
    Public Sub CalcMarksBadEntriesAndRunsNothing()
        ' Rows 7, 8 and 11 are bad and row 9 is left as the template has it, so only three rows
        ' get marks.
        Cell(7, 13).Value = 0.0
        Cell(8, 13).Value = "abc"
        Cell(11, 13).Value = 101.0
        Press(Calc)

        ' The expected messages are compared character for character, including their leading and
        ' trailing spaces.
        For Each mark In {(7, "　ρ > 0として下さい。"), (8, "数値を入力して下さい。"), (11, "泡の数は100以下で指定して下さい。 ")}
            Assert.Equal("NG ", Cell(mark.Item1, 15).Value)
            Assert.Equal(mark.Item2, Cell(mark.Item1, 16).Value)
            For Each col In {13, 15, 16}
                ' VB's RGB adds red, green*256 and blue*65536, so the expected colour is 192.
                Assert.Equal(RGB(&HC0, 0, 0), Cell(mark.Item1, col).Font.Color)
            Next
        Next
        Assert.Null(Cell(9, 15).Value)
        ' A rejected run draws no shape and leaves M24 empty.
        Assert.Equal(0, Sheet.Shapes.Count)
        Assert.Null(Cell(24, 13).Value)
    End Sub

    <Fact>
    Public Sub CalcTakesTheDefaultsForBlankInputs()
        ' Anything but ○ turns the squid and the octopus off; only × turns the flowers off.
        Cell(17, 13).Value = "×"
        ' M18 and M19 are emptied so the defaults take their place.
        Cell(18, 13).Value = Nothing
        Cell(19, 13).Value = Nothing
        Press(Calc)

        ' N11 gives five bubbles, N10 their least diameter.
        For col = 13 To 22
            ' Only M25 to Q25, the five columns below 18, hold diameters of at least 0.005. In R
            ' to V the comparison must be false, and under late binding an empty cell compares as
            ' zero.
            Assert.Equal(col < 18, Cell(25, col).Value >= 0.005)
        Next
        ' The squid and the octopus are turned off and the ten flowers stay, so only ten shapes
        ' are added to the text shapes and their ticks.
        Assert.Equal(2 * LabelsLeft().Length + 10, Sheet.Shapes.Count)
    End Sub

    <Fact>
    Public Sub ResetClearsWhatARunLeftAndKeepsTheInputs()
        Cell(9, 13).Value = 0.2
        Cell(11, 13).Value = 2.0
        ' The first round resets after a good run, the second after a rejected one. Both must
        ' leave the same cleared sheet.
        Press(Calc)
        Press(Reset)
        AssertReset()

        Cell(8, 13).Value = "abc"
        Press(Calc)
        Press(Reset)
        AssertReset()
        ' Reset must keep every input, even text that is not a number.
        Assert.Equal("abc", Cell(8, 13).Value)
        Assert.Equal(0.2, Cell(9, 13).Value)
        Assert.Equal(2.0, Cell(11, 13).Value)
    End Sub

    Private Sub AssertReset()
        Assert.Equal(0, Sheet.Shapes.Count)
        ' B2, M24, M25 to V27 and O7 to P11 are checked. Interpolation turns Nothing into "", so
        ' an empty cell passes as well as an empty string.
        Dim cleared = {(2, 2), (24, 13)}.Concat(From row In {25, 26, 27}, col In Enumerable.Range(13, 10) Select (row, col)).Concat(From row In Enumerable.Range(7, 5), col In {15, 16} Select (row, col))
        For Each place In cleared
            Assert.Equal("", $"{Cell(place.Item1, place.Item2).Value}")
        Next
        For Each place In From row In Enumerable.Range(7, 5), col In {13, 15, 16} Select (row, col)
            ' The red marks on M, O and P of rows 7 to 11 must go back to colour 0.
            Assert.Equal(0, Cell(place.Item1, place.Item2).Font.Color)
        Next
    End Sub

End Class
