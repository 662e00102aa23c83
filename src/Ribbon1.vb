' Reads liquid, tank, bubble and display settings from Sheet1. It then draws a depth scale and
' oval shapes, and animates bubbles rising through a tank while a squid, an octopus and ten
' flowers cross from left to right. The first button runs IniSet, InCntl, PictSet and Bubble in
' that order: InCntl fills the shared fields Rou, Ita, Hwa, Rob, nBubble and the on/off flags and
' counts input errors in iErr. PictSet then creates the shapes held in the PictB, PictIka,
' PictTako and PictHanadai arrays, which Bubble moves and deletes until every bubble reaches the
' surface. The second button runs ResetSt, which removes every shape on the sheet and clears the
' output and error cells. Lengths are worked out in millimetres and turned into points by dividing
' by Dtpp.
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

Public Class Ribbon1
    Const Pi As Double = 3.14159265358979
    Const StandardGravity As Double = 9.80665
    ''' <summary>
    ''' Dividing a millimetre length by Dtpp gives the points that Excel shape positions and sizes
    ''' use, e.g. 80 mm / 0.3527777 ≈ 226.8 points.
    ''' </summary>
    Const Dtpp As Single = 0.3527777  '1ポイント = 0.3527777mm

    ''' <summary>
    ''' Scratch text of the cell currently being read; each read in InCntl overwrites it.
    ''' </summary>
    Private InBuff As String
    ''' <summary>
    ''' Count of input errors: IniSet zeroes it, OutCellErr adds one per bad cell, and Button1_Click
    ''' draws nothing unless it is still 0.
    ''' </summary>
    Private iErr As Integer
    Private iBug As Integer
    ''' <summary>
    ''' Row of the input cell being read, also passed to OutCellErr so the NG mark lands on the same
    ''' row.
    ''' </summary>
    Private iRowCal As Integer
    Private iRowDwbug As Integer
    ''' <summary>
    ''' Smallest accepted value for the four physical inputs; anything below it, including 0 and
    ''' negatives, is reported as an error.
    ''' </summary>
    Private Const Eps As Double = 0.00001
    Private Rou As Double '液密度[kg/m3]
    Private Ita As Double '粘度[Pa.s]
    Private Hwa As Double '水槽水深[m]
    Private Rob As Double '泡の直径[m]

    ''' <summary>
    ''' Upper bound of every 1-based bubble loop; InCntl rejects values over 100 because PictB and
    ''' Bubble's per-bubble arrays end at index 100.
    ''' </summary>
    Private nBubble As Integer

    ''' <summary>
    ''' On/off flags (1/0) read by InCntl; Bubble also sets ika and tako back to 0 once their shape
    ''' has left the drawing, which stops further moves.
    ''' </summary>
    Private ika As Integer
    Private tako As Integer
    Private hanadai As Integer

    '泡のシェイプを格納する配列
    Private PictB(100) As Microsoft.Office.Interop.Excel.Shape
    ''' <summary>
    ''' The squid and octopus use only index 1, the flowers use 1 to 10 and the bubbles 1 to
    ''' nBubble; index 0 is never used.
    ''' </summary>
    Private PictIka(10) As Microsoft.Office.Interop.Excel.Shape
    Private PictTako(10) As Microsoft.Office.Interop.Excel.Shape
    Private PictHanadai(10) As Microsoft.Office.Interop.Excel.Shape


    Private Sub Ribbon1_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' The order matters: InCntl must fill the fields before PictSet sizes shapes from Rob and Hwa,
    ''' and Bubble moves the shapes PictSet stored. Any exception, including a shape call failing
    ''' mid-animation, ends the run with a message box.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs)
        Try
            Call IniSet()     '初期化
            Call InCntl()     '入力を読む
            If iErr = 0 Then
                Call PictSet()    'シェイプを置く
                Call Bubble()     '泡の計算と表示
            End If
        Catch ex As Exception
            MessageBox.Show("予期しないエラーが発生しました。" & "[" & ex.Message & "]")
        End Try

    End Sub

    ''' <summary>
    ''' Runs the sheet reset; an exception is reported in a message box instead of reaching Excel.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Button2.Click
        Try
            Call ResetSt()    'シートのリセットをする
        Catch ex As Exception
            MessageBox.Show("予期しないエラーが発生しました。" & "[" & ex.Message & "]")
        End Try

    End Sub

    ''' <summary>
    ''' Clears the previous run's error count, inputs and flags, so a second click starts from zero
    ''' instead of carrying old values into InCntl.
    ''' </summary>
    Private Sub IniSet()

        iErr = 0 ' 0:異常なし
        iRowCal = 0
        iRowDwbug = 0

        Rou = 0
        Ita = 0
        Hwa = 0
        Rob = 0

        nBubble = 0

        ika = 0
        tako = 0
        hanadai = 0

    End Sub


    ''' <summary>
    ''' Reads rows 7 to 11 and 17 to 19 of Sheet1 into the shared fields; each bad value is marked
    ''' through OutCellErr rather than stopping the read, so all errors show at once.
    ''' </summary>
    Private Sub InCntl()

        Dim oWs As Excel.Worksheet

        Globals.Sheet1.Select()
        oWs = Globals.ThisWorkbook.Application.ActiveSheet
        '液密度[kg/m3]

        iRowCal = 7
        ' Column 13 holds the value typed by the user; when it is blank, the value in column 14 on
        ' the same row is used instead.
        InBuff = Trim(oWs.Cells(iRowCal, 13).Value)
        If InBuff <> "" Then
            If IsNumeric(InBuff) = True Then
                ' Val is reached only after IsNumeric accepted the text, so it does not silently
                ' turn non-numeric text into 0 here.
                Rou = Val(InBuff)
                If Rou < Eps Then
                    Call OutCellErr(iRowCal, 13, "　ρ > 0として下さい。")
                End If
            Else
                Call OutCellErr(iRowCal, 13, "数値を入力して下さい。")
            End If
        Else
            ' Values taken from column 14 are not range-checked the way typed values are.
            Rou = oWs.Cells(iRowCal, 14).Value
        End If

        iRowCal = 8
        InBuff = Trim(oWs.Cells(iRowCal, 13).Value)
        If InBuff <> "" Then
            If IsNumeric(InBuff) = True Then
                Ita = Val(InBuff)
                If Ita < Eps Then
                    Call OutCellErr(iRowCal, 13, "　η > 0として下さい。")
                End If
            Else
                Call OutCellErr(iRowCal, 13, "数値を入力して下さい。")
            End If
        Else
            Ita = oWs.Cells(iRowCal, 14).Value
        End If

        iRowCal = 9
        InBuff = Trim(oWs.Cells(iRowCal, 13).Value)
        If InBuff <> "" Then
            If IsNumeric(InBuff) = True Then
                Hwa = Val(InBuff)
                If Hwa < Eps Then
                    Call OutCellErr(iRowCal, 13, "　h > 0として下さい。")
                End If
            Else
                Call OutCellErr(iRowCal, 13, "数値を入力して下さい。")
            End If
        Else
            Hwa = oWs.Cells(iRowCal, 14).Value
        End If

        iRowCal = 10
        InBuff = Trim(oWs.Cells(iRowCal, 13).Value)
        If InBuff <> "" Then
            If IsNumeric(InBuff) = True Then
                Rob = Val(InBuff)
                If Rob < Eps Then
                    Call OutCellErr(iRowCal, 13, "　Ro > 0として下さい。")
                End If
            Else
                Call OutCellErr(iRowCal, 13, "数値を入力して下さい。")
            End If
        Else
            Rob = oWs.Cells(iRowCal, 14).Value
        End If


        iRowCal = 11
        InBuff = Trim(oWs.Cells(iRowCal, 13).Value)
        If InBuff <> "" Then
            ' TryParse rejects decimals such as "2.5" as non-numeric; only the upper limit of 100
            ' is checked.
            If Integer.TryParse(InBuff, nBubble) = True Then
                If nBubble > 100 Then
                    Call OutCellErr(iRowCal, 13, "泡の数は100以下で指定して下さい。 ")
                End If
            Else
                Call OutCellErr(iRowCal, 13, "数値を入力して下さい。 ")
            End If
        Else
            nBubble = oWs.Cells(iRowCal, 14).Value
        End If


        iRowCal = 17
        ' Rows 17 and 18 are not trimmed and switch on only for an exact "○"; blank or anything
        ' else means off.
        InBuff = oWs.Cells(iRowCal, 13).Value
        If InBuff = "○" Then
            ika = 1
        Else
            ika = 0
        End If

        iRowCal = 18
        InBuff = oWs.Cells(iRowCal, 13).Value
        If InBuff = "○" Then
            tako = 1
        Else
            tako = 0
        End If

        iRowCal = 19
        InBuff = oWs.Cells(iRowCal, 13).Value
        ' Row 19 differs: only "×" turns the flowers off, so a blank or any other text leaves them
        ' on.
        If InBuff = "○" Then
            hanadai = 1
        ElseIf InBuff = "×" Then
            hanadai = 0
        Else
            hanadai = 1
        End If


    End Sub


    ''' <summary>
    ''' Runs the animation: it seeds random sizes and sway widths, draws the depth scale and a
    ''' countdown, then loops in steps of Dt = 0.1 s. Each step updates every rising bubble's depth,
    ''' speed and diameter, writes the first ten bubbles to the sheet, deletes those that reached
    ''' the surface and moves the remaining shapes. It returns only once every bubble has reached
    ''' the surface.
    ''' </summary>
    Private Sub Bubble()

        Dim oWs As Excel.Worksheet
        Dim ViewDb As Double                    '目盛りの表示値
        Dim Dt As Double                        '微小時間[s]
        Dim Grav As Double                      '重力加速度[m/s2]
        Dim ihana(10) As Integer                '花の表示フラグ配列
        Dim dMemo As Double                     '目盛りの間隔
        Dim ArY0(100) As Double                 '泡の位置(前回値)
        Dim ArY1(100) As Double                 '泡の位置(今回値)
        Dim rate As Double                      '表示の縮尺
        Dim i As Integer
        Dim s1 As Integer
        Dim ArMikan(100) As Integer             '計算済みフラグ　0：未計算、1：計算済み
        Dim iUp(100) As Integer                 '上昇終了フラグ配列
        Dim nCalc As Integer                    '計算した泡の数
        Dim HanaXt() As Double                  '花のX座標格納配列
        Dim IkaXt As Double                     '烏賊のX座標
        Dim TakoXt As Double                    'タコのX座標
        Dim HanaYt() As Double                  '花のY座標格納配列
        Dim YoIka As Double                     '烏賊のY座標
        Dim Yo As Double                        'タコのY座標
        Dim j As Integer                        '目盛りの数
        Dim nEnd As Integer                     '上昇終了した泡の数
        Dim nTimes As Integer                   '水深の桁
        Dim RDou1 As Double                     '乱数係数
        Dim ArD(100) As Double                  '泡の直径
        Dim ArHuwa(100) As Double               '水深に応じた泡の直径
        Dim ArD0(100) As Double                 '乱数による泡の初期直径
        Dim Stha As Double                      '揺れの角度
        Dim sTimes As Double                    '計算経過時間
        Dim ArDt(100) As Double                 '泡の上昇速度
        Dim aryHanaVx() As Double               '花のX方向速度格納配列
        Dim IkaVx As Double                     '烏賊のX方向速度
        Dim IkaVy As Double                     '烏賊のY方向速度
        Dim TakoVx As Double                    'タコのX方向速度
        Dim TakoVy As Double                    'タコのY方向速度
        Dim aryHanaVy() As Double               '花のY方向速度格納配列
        Dim ArT0(100) As Double                 '揺れ幅(-30～30)
        Dim sScale0 As Single
        Dim sScale1 As Single
        Dim k As Integer
        Dim j0 As Integer
        Dim j1 As Integer
        Dim j2 As Integer
        Dim u As Integer
        Dim u1 As Integer
        Dim u2 As Integer
        Dim u3 As Integer
        Dim u4 As Integer
        Dim u5 As Integer
        Dim u6 As Integer
        Dim u7 As Integer
        Dim u8 As Integer
        Dim u9 As Integer
        Dim u10 As Integer

        Globals.Sheet1.Select()
        oWs = Globals.ThisWorkbook.Application.ActiveSheet

        ' Metres of water per millimetre of drawing: the tank is 150 mm tall, so Hwa = 3 gives
        ' rate = 0.02 m/mm.
        rate = Hwa / 150
        ' ArY holds depth below the surface in metres, so every bubble starts at the bottom (Hwa)
        ' and rises toward 0.
        Call ClaD1(ArY0, 100, Hwa)

        sTimes = 0
        Dt = 0.1    'sec
        Grav = StandardGravity

        Call ClaD1(ArDt, 100, 0)
        Call CLaI1(iUp, 100, 0)

        nEnd = 0
        ' Every flower starts on when hanadai is 1 and off when it is 0.
        Call CLaI1(ihana, 10, hanadai)

        '泡の初期直径を乱数で決める
        For i = 1 To nBubble
            Randomize()
            ' Int(2001 * Rnd() + 10000) is 10000 to 12000, so RDou1 is 1.0000 to 1.2000 and each
            ' starting diameter is Rob to 1.2 × Rob.
            RDou1 = Int(2001 * Rnd() + 10000) / 10000.0
            ArD0(i) = Rob * RDou1
            ArD(i) = ArD0(i)
        Next i

        For i = 1 To nBubble
            With PictB(i)
                ' Height is rescaled relative to the shape's original size by ArD0 / Rob, e.g. 1.1
                ' for a bubble drawn 10% larger than Rob.
                sScale0 = ArD0(i) / Rob
                .ScaleHeight(sScale0, Microsoft.Office.Core.MsoTriState.msoTrue)
            End With
        Next i

        '揺れ幅を乱数で決める
        For i = 1 To nBubble
            ' Int(600001 * Rnd()) / 10000 is 0 to 60, so each sway width ArT0 is between -30 and
            ' +30 mm.
            ArT0(i) = 30 - Int(600001 * Rnd() + 0) / 10000
        Next i

        ' Tick spacing in mm is a tenth of Hwa's leading digit times its power of ten. For Hwa =
        ' 25: nTimes = 1, Int(2.5) × 10 / 10 = 2 m, and 2 / (25 / 150) = 12 mm, giving ticks at 0,
        ' 2, … 24 m (j = 12). For Hwa = 0.5, Int floors Log10 to -1 and ticks fall every 0.05 m.
        nTimes = Int(Math.Log10(Hwa))
        dMemo = Int(Hwa / 10 ^ nTimes) * 10 ^ nTimes / 10 / rate
        j = Int(Hwa / (dMemo * rate))

        ViewDb = 0

        For k = 0 To j                     '目盛り表示
            ViewDb = k * dMemo * rate
            ' A short white line from x 8 to 12 mm at each tick; the surface is at y 50 mm, the
            ' same origin the bubbles use.
            With oWs.Shapes.AddLine(8 / Dtpp, (50 + dMemo * k) / Dtpp, 12 / Dtpp, (50 + dMemo * k) / Dtpp).Line
                .Weight = 0.75
                .ForeColor.RGB = RGB(&HFF, &HFF, &HFF)
            End With
            ' The label box is raised 10 points so the 20-point-high box sits centred on its tick;
            ' ViewDb is the depth in metres at that tick.
            With oWs.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, 12 / Dtpp, (50 + dMemo * k) / Dtpp - 10, 50, 20)
                .TextFrame.Characters.Text = Str(ViewDb)
                .TextFrame.Characters.Font.Color = RGB(&HFF, &HFF, &HFF)
                .TextEffect.FontSize = 10
                .Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                .Fill.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
            End With
        Next k

        aryHanaVx = New Double(10) {}
        aryHanaVy = New Double(10) {}

        ' Speeds are in mm per second and are divided by 60 on each cycle, e.g. 10 / 60 ≈ 0.167 mm
        ' per cycle for the squid.
        IkaVx = 10
        IkaVy = -4
        TakoVx = 10
        TakoVy = 1.5

        For j1 = 1 To 10			                  '花の速度
            aryHanaVx(j1) = 15
            aryHanaVy(j1) = 0
        Next j1

        HanaXt = New Double(10) {}
        HanaYt = New Double(10) {}

        IkaXt = 0
        YoIka = 0
        TakoXt = 0
        Yo = 0

        For j2 = 1 To 10			                   '花の座標の初期化
            HanaXt(j2) = 0
            HanaYt(j2) = 0
        Next j2

        'カウントダウン
        oWs.Cells(2, 2).Value = "３"
        ' Sleep keeps processing window messages, so each digit in B2 stays visible for about a
        ' second before the blank clears the cell.
        Call Sleep(1)   '要求時間[秒]待ちます
        oWs.Cells(2, 2).Value = "２"
        Call Sleep(1)
        oWs.Cells(2, 2).Value = "１"
        Call Sleep(1)
        oWs.Cells(2, 2).Value = "０"
        Call Sleep(1)
        oWs.Cells(2, 2).Value = ""

        ' ##### サイクル開始 #####
        While True

            ' One pass is one time step. The loop computes the bubbles, writes results, removes
            ' surfaced bubbles, moves all shapes, then carries the new values into the next step.
            nCalc = 0

            Call CLaI1(ArMikan, 100, 0)  '未計算0

            For i = 1 To nBubble
                ' ArMikan is cleared just above on every pass, so in practice only bubbles still
                ' rising (iUp = 0) are computed.
                If (ArMikan(i) = 0 And iUp(i) = 0) Then   '未計算0 And 上昇終了0
                    s1 = 0
                    ' The Do loop body runs exactly once. Speed = 2 / (9 η) × d² × ρ × g, e.g. η =
                    ' 0.001, d = 0.001 m, ρ = 1000 gives about 2.18 m/s.
                    Do
                        s1 = s1 + 1
                        '上昇速度
                        ArDt(i) = 2 / (9 * Ita) * ArD(i) ^ 2 * Rou * Grav
                        ' Depth falls by speed × Dt, e.g. 2.18 m/s × 0.1 s ≈ 0.22 m per step.
                        ArY1(i) = ArY0(i) - ArDt(i) * Dt
                        '水深に応じた泡の直径
                        ArHuwa(i) = ArD0(i) * ((101325 + Rou * Grav * Hwa) / (101325 + Rou * Grav * ArY1(i))) ^ (1 / 3)
                        ' ArHuwa grows the starting diameter by the cube root of (101325 + ρgHwa)
                        ' / (101325 + ρgy). For Hwa = 10, ρ = 1000 at y = 0 the ratio is about
                        ' 1.97, or about 1.25 × the start. ArD then moves two thirds of the way
                        ' toward it, e.g. 1.00 toward 1.03 gives 1.02, and that value is used for
                        ' drawing in this step.
                        ArD(i) = ArD(i) + 2 / 3 * (ArHuwa(i) - ArD(i))
                    Loop While s1 <> 1
                    ArMikan(i) = 1
                    nCalc = nCalc + 1  '計算した泡をカウントする
                End If
            Next i

            i = 1
            Do
                ' Results are written for bubbles 1 to 10 in columns 13 to 22 regardless of
                ' nBubble. Unused slots show 0, and ResetSt clears the same range.
                oWs.Cells(24, 13).Value = sTimes     '経過時間sec
                oWs.Cells(25, 13 + i - 1).Value = ArHuwa(i)
                oWs.Cells(26, 13 + i - 1).Value = ArY1(i)
                oWs.Cells(27, 13 + i - 1).Value = ArDt(i)
                i = i + 1
            Loop While i <= 10

            '液面に達した泡を消す
            For i = 1 To nBubble
                ' Reaching depth 0 or above the surface marks the bubble done once. iUp then
                ' excludes it from every later calculation and move, so its deleted shape is never
                ' touched again.
                If (iUp(i) = 0 AndAlso ArY1(i) <= 0) Then
                    iUp(i) = 1
                    nEnd = nEnd + 1     '上昇終了数
                    PictB(i).Delete()
                    If nEnd = nBubble Then
                        For j0 = 1 To 2
                            ' Lets Excel repaint after the last bubble's shape is removed, before
                            ' the loop exits.
                            System.Windows.Forms.Application.DoEvents()
                        Next j0
                    End If
                End If
            Next i

            ' This is the only exit from the While loop. With nBubble = 0 or less it exits on the
            ' first cycle, after the countdown and the scale are drawn.
            If nEnd >= nBubble Then
                Exit Sub
            End If

            '泡の移動
            For i = 1 To nBubble
                If iUp(i) = 0 Then
                    ' The sway angle runs from 0 at the bottom to π/2 at the surface, so the
                    ' sideways offset ArT0 × sin grows from 0 to the full ArT0 around x = 80 mm.
                    Stha = (Hwa - ArY0(i)) / Hwa * Pi / 2
                    With PictB(i)
                        .Left = (ArT0(i) * Math.Sin(Stha) + 80) / Dtpp
                        ' The 150 mm tank starts at y 50 mm, so depth Hwa maps to 200 mm, where
                        ' PictSet placed the bubbles.
                        .Top = (50 + ArY1(i) / rate) / Dtpp
                        sScale1 = ArD(i) / Rob
                        ' Height follows the blended diameter ArD relative to Rob; width keeps the
                        ' size set in PictSet.
                        .ScaleHeight(sScale1, Microsoft.Office.Core.MsoTriState.msoTrue)
                    End With
                End If
            Next i

            '烏賊の移動
            If ika <> 0 Then
                Randomize()
                RDou1 = Int(4001 * Rnd() + 10000) / 10000.0
                ' Each step the squid moves 1/6 mm right and rises 4 × RDou1 / 60 mm, with RDou1
                ' between 1.0 and 1.4, so its upward drift wobbles at random.
                IkaXt += IkaVx / 60
                YoIka += IkaVy * RDou1 / 60
                With PictIka(1)
                    .Left = IkaXt / Dtpp
                    .Top = (175 + YoIka) / Dtpp
                    .Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                End With
                ' Past x 140 mm the shape is deleted and the flag cleared, so this block is never
                ' entered again.
                If IkaXt > 140 Then
                    ika = 0
                    PictIka(1).Delete()
                End If
            End If

            'タコの移動
            If tako <> 0 Then
                TakoXt += TakoVx / 60
                ' Octopus height swings through four full sine periods over 140 mm, with an
                ' amplitude growing linearly from 0 to 10 mm at the right edge.
                Yo = TakoXt / 140 * 10 * Math.Sin(TakoXt / 140 * 8 * Pi)
                With PictTako(1)
                    .Left = TakoXt / Dtpp
                    .Top = (100 + Yo) / Dtpp
                End With
                If TakoXt > 140 Then
                    tako = 0
                    PictTako(1).Delete()
                End If
            End If

            '花の移動
            If ihana(1) <> 0 Then
                ' Flower 1 moves straight right at 0.25 mm per step, since its Y speed is 0; its X
                ' position sets when the other flowers start.
                HanaXt(1) += aryHanaVx(1) / 60
                HanaYt(1) += aryHanaVy(1) / 60
                With PictHanadai(1)
                    .Left = HanaXt(1) / Dtpp
                    .Top = (60 + HanaYt(1)) / Dtpp
                End With
                If HanaXt(1) > 140 Then
                    ihana(1) = 0
                    PictHanadai(1).Delete()
                    For u1 = 1 To 2
                        System.Windows.Forms.Application.DoEvents()
                    Next u1
                End If
            End If

            ' The empty branch holds each flower at x 0 until flower 1 has passed its own
            ' threshold (12, 12, 6, 20, 22, 18, 30, 35 or 40 mm). Flower 1 keeps its last X after
            ' it is deleted, so flowers already released keep moving.
            If HanaXt(1) < 12 Then
            ElseIf ihana(2) <> 0 Then
                HanaXt(2) += aryHanaVx(2) / 60
                ' One full sine period over the 140 mm width with a 5 mm amplitude; flowers 3, 5,
                ' 6, 7, 8 and 9 use the same period with other amplitudes or signs.
                HanaYt(2) = 5 * Math.Sin(HanaXt(2) / 140 * 2 * Pi)
                With PictHanadai(2)
                    .Left = HanaXt(2) / Dtpp
                    .Top = (60 + HanaYt(2)) / Dtpp
                End With
                If HanaXt(2) > 140 Then
                    ihana(2) = 0
                    PictHanadai(2).Delete()
                    For u2 = 1 To 2
                        System.Windows.Forms.Application.DoEvents()
                    Next u2
                End If
            End If

            If HanaXt(1) < 12 Then
            ElseIf ihana(3) <> 0 Then
                HanaXt(3) += aryHanaVx(3) / 60
                HanaYt(3) = -5 * Math.Sin(HanaXt(3) / 140 * 2 * Pi)
                With PictHanadai(3)
                    .Left = HanaXt(3) / Dtpp
                    .Top = (60 + HanaYt(3)) / Dtpp
                End With
                If HanaXt(3) > 140 Then
                    ihana(3) = 0
                    PictHanadai(3).Delete()
                    For u3 = 1 To 2
                        System.Windows.Forms.Application.DoEvents()
                    Next u3
                End If
            End If

            If HanaXt(1) < 6 Then
            ElseIf ihana(4) <> 0 Then
                HanaXt(4) += aryHanaVx(4) / 60
                ' Half a sine period over 140 mm, so flower 4 bows by at most 1 mm at x 70 mm.
                HanaYt(4) = 1 * Math.Sin(HanaXt(4) / 140 * Pi)
                With PictHanadai(4)
                    .Left = HanaXt(4) / Dtpp
                    .Top = (60 + HanaYt(4)) / Dtpp
                End With
                If HanaXt(4) > 140 Then
                    ihana(4) = 0
                    PictHanadai(4).Delete()
                    For u4 = 1 To 2
                        System.Windows.Forms.Application.DoEvents()
                    Next u4
                End If
            End If

            If HanaXt(1) < 20 Then
            ElseIf ihana(5) <> 0 Then
                HanaXt(5) += aryHanaVx(5) / 60
                HanaYt(5) = 2.5 * Math.Sin(HanaXt(5) / 140 * 2 * Pi)
                With PictHanadai(5)
                    .Left = HanaXt(5) / Dtpp
                    .Top = (60 + HanaYt(5)) / Dtpp
                End With
                If HanaXt(5) > 140 Then
                    ihana(5) = 0
                    PictHanadai(5).Delete()
                    For u5 = 1 To 2
                        System.Windows.Forms.Application.DoEvents()
                    Next u5
                End If
            End If

            If HanaXt(1) < 22 Then
            ElseIf ihana(6) <> 0 Then
                HanaXt(6) += aryHanaVx(6) / 60
                HanaYt(6) = -2.5 * Math.Sin(HanaXt(6) / 140 * 2 * Pi)
                With PictHanadai(6)
                    .Left = HanaXt(6) / Dtpp
                    .Top = (60 + HanaYt(6)) / Dtpp
                End With
                If HanaXt(6) > 140 Then
                    ihana(6) = 0
                    PictHanadai(6).Delete()
                    For u6 = 1 To 2
                        System.Windows.Forms.Application.DoEvents()
                    Next u6
                End If
            End If

            If HanaXt(1) < 18 Then
            ElseIf ihana(7) <> 0 Then
                HanaXt(7) += aryHanaVx(7) / 60
                HanaYt(7) = -0.1 * Math.Sin(HanaXt(7) / 140 * 2 * Pi)
                With PictHanadai(7)
                    .Left = HanaXt(7) / Dtpp
                    .Top = (60 + HanaYt(7)) / Dtpp
                End With
                If HanaXt(7) > 140 Then
                    ihana(7) = 0
                    PictHanadai(7).Delete()
                    For u7 = 1 To 2
                        System.Windows.Forms.Application.DoEvents()
                    Next u7
                End If
            End If

            If HanaXt(1) < 30 Then
            ElseIf ihana(8) <> 0 Then
                HanaXt(8) += aryHanaVx(8) / 60
                HanaYt(8) = -0.1 * Math.Sin(HanaXt(8) / 140 * 2 * Pi)
                With PictHanadai(8)
                    .Left = HanaXt(8) / Dtpp
                    .Top = (60 + HanaYt(8)) / Dtpp
                End With
                If HanaXt(8) > 140 Then
                    ihana(8) = 0
                    PictHanadai(8).Delete()
                    For u8 = 1 To 2
                        System.Windows.Forms.Application.DoEvents()
                    Next u8
                End If
            End If

            If HanaXt(1) < 35 Then
            ElseIf ihana(9) <> 0 Then
                HanaXt(9) += aryHanaVx(9) / 60
                HanaYt(9) = -5 * Math.Sin(HanaXt(9) / 140 * 2 * Pi)
                With PictHanadai(9)
                    .Left = HanaXt(9) / Dtpp
                    .Top = (60 + HanaYt(9)) / Dtpp
                End With
                If HanaXt(9) > 140 Then
                    ihana(9) = 0
                    PictHanadai(9).Delete()
                    For u9 = 1 To 2
                        System.Windows.Forms.Application.DoEvents()
                    Next u9
                End If
            End If

            If HanaXt(1) < 40 Then
            ElseIf ihana(10) <> 0 Then
                HanaXt(10) += aryHanaVx(10) / 60
                ' Flower 10 stays on the y 60 mm line.
                HanaYt(10) = 0
                With PictHanadai(10)
                    .Left = HanaXt(10) / Dtpp
                    .Top = (60 + HanaYt(10)) / Dtpp
                End With
                If HanaXt(10) > 140 Then
                    ihana(10) = 0
                    PictHanadai(10).Delete()
                    For u10 = 1 To 2
                        System.Windows.Forms.Application.DoEvents()
                    Next u10
                End If
            End If

            For u = 1 To 2
                ' Lets Excel handle pending messages, including repaints of the moved shapes, on
                ' every step; no wait is added, so steps run as fast as Excel allows.
                System.Windows.Forms.Application.DoEvents()
            Next u

            ' Simulated time shown in the sheet, not wall-clock time.
            sTimes += Dt

            '次の時刻へ値を引き継ぐ
            For i = 1 To nBubble
                If iUp(i) = 0 Then
                    ' Only rising bubbles carry their new depth and diameter into the next step;
                    ' finished ones keep their last values.
                    ArY0(i) = ArY1(i)
                    ArD(i) = ArHuwa(i)
                End If
            Next i
        End While

    End Sub

    ''' <summary>
    ''' Places the shapes that Bubble() moves: the bubbles at the tank's bottom (x 80 mm, y 200 mm),
    ''' sized for Rob, and the squid, octopus and flowers that are on, at the left edge.
    ''' </summary>
    Private Sub PictSet()

        Dim oWs As Excel.Worksheet
        Dim sSize As Single                     '泡の大きさ[ポイント]
        Dim i As Integer

        Globals.Sheet1.Select()
        oWs = Globals.ThisWorkbook.Application.ActiveSheet

        ' 150 mm of drawing stands for Hwa metres, so Rob metres is Rob / (Hwa / 150) mm.
        sSize = Rob / (Hwa / 150) / Dtpp
        ' Example: Rob = 0.005 m with Hwa = 3 gives 0.005 / 0.02 = 0.25 mm, about 0.71 points
        ' across.
        For i = 1 To nBubble
            PictB(i) = oWs.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeOval, 80 / Dtpp, 200 / Dtpp, sSize, sSize)
        Next i

        If ika = 1 Then             '烏賊
            PictIka(1) = oWs.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeOval, 0, 175 / Dtpp, 15 / Dtpp, 6 / Dtpp)
        End If
        If tako = 1 Then            'タコ
            PictTako(1) = oWs.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeOval, 0, 100 / Dtpp, 12 / Dtpp, 10 / Dtpp)
        End If
        If hanadai = 1 Then         '花
            For i = 1 To 10
                ' All ten flowers start stacked at the same spot; Bubble releases them one by one.
                PictHanadai(i) = oWs.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeOval, 0, 60 / Dtpp, 5 / Dtpp, 5 / Dtpp)
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Brings Sheet1 back to how the template opened, the typed inputs aside: deletes the shapes a
    ''' run left, clears the results, the countdown and the NG marks, and the red font.
    ''' </summary>
    Private Sub ResetSt()

        Dim oWs As Excel.Worksheet
        Dim i As Integer
        Dim jCol As Integer

        Globals.Sheet1.Select()
        oWs = Globals.ThisWorkbook.Application.ActiveSheet

        '目盛り、泡、烏賊、タコ、花を消す
        For i = oWs.Shapes.Count To 1 Step -1
            ' Deleting from the last index down keeps the remaining indexes valid. Every shape on
            ' the sheet is removed, including any not created by this code.
            oWs.Shapes.Item(i).Delete()
        Next i

        oWs.Cells(2, 2).Value = ""          'カウントダウン
        oWs.Cells(24, 13).Value = ""        '経過時間
        For i = 25 To 27                    '泡の直径、水深、上昇速度
            For jCol = 13 To 22
                oWs.Cells(i, jCol).Value = ""
            Next jCol
        Next i

        For i = 7 To 11
            oWs.Cells(i, 15).Value = ""     '結果
            oWs.Cells(i, 16).Value = ""     'メッセージ
            ' Undoes the red font OutCellErr sets on the input, result and message cells.
            oWs.Cells(i, 13).Font.Color = RGB(0, 0, 0)  '既定の黒文字
            oWs.Cells(i, 15).Font.Color = RGB(0, 0, 0)
            oWs.Cells(i, 16).Font.Color = RGB(0, 0, 0)
        Next i

    End Sub

    ''' <summary>
    ''' Waits about sec seconds while processing window messages, so Excel keeps repainting during
    ''' the countdown.
    ''' </summary>
    Private Sub Sleep(ByVal sec As Integer)

        Dim dStart As DateTime = DateTime.Now
        Dim ts As TimeSpan

        ' ts.Seconds is only the seconds part of the elapsed time, which equals whole elapsed
        ' seconds for waits under a minute.
        Do
            ts = DateTime.Now.Subtract(dStart)
            System.Windows.Forms.Application.DoEvents()
        Loop While ts.Seconds < sec

    End Sub

    ''' <summary>
    ''' Marks one input row as failed: "NG" goes in column 15, the message in column 16, and the
    ''' input cell and both marks turn red. The added error count stops Button1_Click from drawing.
    ''' </summary>
    Private Sub OutCellErr(ByVal iRow As Integer, ByVal jCol As Integer, ByVal Msg As String)

        Dim oWs As Excel.Worksheet

        Globals.Sheet1.Select()
        oWs = Globals.ThisWorkbook.Application.ActiveSheet
        oWs.Cells(iRow, 15).Value = "NG "	'結果
        oWs.Cells(iRow, 16).Value = Msg
        oWs.Cells(iRow, jCol).Font.color = RGB(&HC0, 0, 0)	'赤文字
        oWs.Cells(iRow, 15).Font.color = RGB(&HC0, 0, 0)	'結果欄：赤文字
        oWs.Cells(iRow, 16).Font.color = RGB(&HC0, 0, 0)	'メッセージ欄：赤文字

        iErr = iErr + 1

    End Sub

    ''' <summary>
    ''' Fills indexes 1 to iE with IVal and leaves index 0 untouched; iE must not exceed the array's
    ''' upper bound.
    ''' </summary>
    Private Sub CLaI1(ByRef IArry() As Integer, ByVal iE As Integer, ByVal IVal As Integer)

        Dim i As Integer

        For i = 1 To iE
            IArry(i) = IVal
        Next i

    End Sub

    ''' <summary>
    ''' Double version of CLaI1, with the same 1-based range.
    ''' </summary>
    Private Sub ClaD1(ByRef DArray() As Double, ByVal iE As Integer, ByVal DVal As Double)

        Dim i As Integer

        For i = 1 To iE
            DArray(i) = DVal
        Next i

    End Sub

End Class
