' The host's part, in short: opens the template in the stand-in, types the cells given as
' arguments (M11=3 M8=abc), starts the workbook, shows its ribbon, presses 計算開始 and then
' シートのリセット, and prints the sheet after each.
Module Program

    Sub Main(ByVal args() As String)
        Console.OutputEncoding = New Text.UTF8Encoding(False)
        ' The template is read from the folder the program runs from, so ExcelTemplate1.csv has to
        ' sit beside the executable.
        Dim book = New Excel.Application().Workbooks.Open(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ExcelTemplate1.csv"))
        Dim sheet = book.Worksheets(1)
        Dim number As Double

        For Each arg In args
            Dim entry = arg.Split("="c)
            ' Each argument must look like M11=3; one without "=" has no entry(1) and fails when
            ' its value is read.
            Dim letters = entry(0).ToUpperInvariant().TakeWhile(AddressOf Char.IsLetter).ToArray()
            ' Letters are read as base 26 with A as 1: "M" gives 13, and "AA" gives 1*26+1 = 27.
            Dim col = letters.Aggregate(0, Function(n, c) n * 26 + AscW(c) - AscW("A"c) + 1)
            Dim row = Integer.Parse(entry(0).Substring(letters.Length))
            ' Text that parses as a number under the current culture is stored as a Double, as the
            ' template's numbers are; anything else stays text. CObj lets both branches of If
            ' share the type Object.
            sheet.Cells(row, col).Value = If(Double.TryParse(entry(1), number), CObj(number), entry(1))
        Next

        ' The ThisWorkbook constructor fills Globals before CreateRibbonObjects runs, so the
        ' ribbon it returns can reach the sheet and the factory.
        Dim ribbon = New ExcelTemplate1.ThisWorkbook(New ApplicationFactory, book).CreateRibbonObjects()(0)
        ' Load is raised before the tabs are listed, so the labels and images are already set when
        ' they are printed.
        ribbon.PerformLoad()
        For Each ribbonTab In ribbon.Tabs
            Console.WriteLine($"タブ {ribbonTab.Label}")
            For Each group In ribbonTab.Groups
                Console.WriteLine($"  グループ {group.Label}")
                For Each button In group.Items
                    Console.WriteLine($"    ボタン {button.Label} {button.ControlSize} 画像{If(button.ShowImage AndAlso button.Image IsNot Nothing, "あり", "なし")}")
                Next
            Next
        Next

        For Each label In {"計算開始", "シートのリセット"}
            ' Single throws unless exactly one button carries the label. Reset is pressed second
            ' so it acts on what the calculation left.
            ribbon.Tabs(0).Groups(0).Items.Single(Function(b) b.Label = label).PerformClick()
            Console.WriteLine($"--- {label} の後")
            Console.WriteLine($"M24 {sheet.Cells(24, 13).Value}")
            For Each row In {25, 26, 27}
                ' Columns 13 to 22 are M to V.
                Console.WriteLine($"M{row}:V{row} " & String.Join(" ", Enumerable.Range(13, 10).Select(Function(c) sheet.Cells(row, c).Value)))
            Next
            For row = 7 To 11
                Console.WriteLine($"O{row}:P{row} {sheet.Cells(row, 15).Value}{sheet.Cells(row, 16).Value} (M{row} の文字色 {sheet.Cells(row, 13).Font.Color})")
            Next
            ' Shapes are numbered from 1, as in Excel.
            Dim texts = Enumerable.Range(1, sheet.Shapes.Count).Select(Function(i) sheet.Shapes.Item(i).TextFrame.Characters.Text)
            Console.WriteLine($"シェイプ {texts.Count()} 個 (目盛り{String.Join(",", texts.Where(Function(t) t IsNot Nothing))})")
        Next
    End Sub

End Module
