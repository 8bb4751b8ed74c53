''' <summary>
''' Number mode: stepping, the keys, typing, the display and the number menu.
''' </summary>
Public Class NumberTests

    <Fact>
    Public Sub StepsByTheDigitUnderTheCursorAndWrapsWithOverAndUnder()
        Dim c = Make()
        Dim over = 0, under = 0
        AddHandler c.ValueOver, Sub(s, e) over += 1
        AddHandler c.ValueUnder, Sub(s, e) under += 1
        c.Maximum = 250
        c.Minimum = -50
        c.Value = 120
        ' Position 1 of " 120" is the hundreds digit, so 120 + 100 = 220. Another 100 would pass
        ' the Maximum 250, so the value wraps to the Minimum -50 and ValueOver is raised once.
        Place(c, 1)
        Click(c._B_Up)
        Assert.Equal(220D, c.Value)
        Click(c._B_Up)
        Assert.Equal(-50D, c.Value)
        Assert.Equal(1, over)

        c.Value = -40
        ' Position 2 of " -40" is the 4, so one ten down gives -50. The next step, at the same
        ' cursor, wraps to the Maximum 250 with one ValueUnder.
        Key(c, Keys.Down, 2)
        Assert.Equal(-50D, c.Value)
        Key(c, Keys.Down)
        Assert.Equal(250D, c.Value)
        Assert.Equal(1, under)
    End Sub

    <Fact>
    Public Sub StepSizeFollowsTheCursorPastCommaPointAndEnd()
        Invariant(
            Sub()
                Dim c = Make()
                c.ThousandsSeparator = True
                c.DecimalPlaces = 2
                ' " 1,234.56": the comma and the point act on the next digit, the end on the last
                Dim steps = {1000D, 100D, 100D, 10D, 1D, 0.1D, 0.1D, 0.01D, 0.01D}
                For pos = 1 To 9
                    c.Value = 1234.56D
                    Key(c, Keys.Up, pos)
                    Assert.Equal(1234.56D + steps(pos - 1), c.Value)
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub HoldingAButtonRepeatsAfterTheDelayUntilMouseUp()
        Dim c = Make()
        Place(c, 1)
        Press(c._B_Up, True)
        ' The press itself steps once, and within 300 ms no repeat has arrived yet.
        Pump(300)
        Assert.Equal(1D, c.Value)
        Pump(900)
        ' 離す前に溜まったタイマーの呼び出しは、離した後で値を進めない
        Threading.Thread.Sleep(250)
        Press(c._B_Up, False)
        Dim held = c.Value
        Assert.True(held >= 3D, held.ToString)
        Pump(400)
        Assert.Equal(held, c.Value)

        Press(c._B_Up, True)
        ' The message loop does not run during these 600 ms, so no tick is handled before the
        ' release and only the press step counts.
        Threading.Thread.Sleep(600)
        Press(c._B_Up, False)
        Pump(400)
        Assert.Equal(held + 1D, c.Value)
    End Sub

    <Fact>
    Public Sub WheelStepsUpOnPositiveDeltaAndDownOtherwise()
        Dim c = Make()
        Place(c, 1)
        Raise(c._TB_UD, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, 120))
        Assert.Equal(1D, c.Value)
        ' A delta of 0 is not positive, so it steps down.
        Raise(c._TB_UD, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, 0))
        Assert.Equal(0D, c.Value)
    End Sub

    <Fact>
    Public Sub ArrowHomeAndEndKeysMoveTheCursorPastSeparators()
        Invariant(
            Sub()
                Dim c = Make()
                c.ThousandsSeparator = True
                c.Value = 1234
                ' In " 1,234", Left from the 2 at 3 skips the comma and reaches the 1, where Up
                ' adds 1000. Right skips the comma back to 3, where Down takes 100.
                Key(c, Keys.Left, 3)
                Assert.Equal(1, c._TB_UD.SelectionStart)
                Key(c, Keys.Up)
                Assert.Equal(2234D, c.Value)
                Key(c, Keys.Right)
                Assert.Equal(3, c._TB_UD.SelectionStart)
                Key(c, Keys.Down)
                Assert.Equal(2134D, c.Value)
                Key(c, Keys.End)
                Assert.Equal(c.Text.Length, c._TB_UD.SelectionStart)
                Key(c, Keys.Home)
                Assert.Equal(0, c._TB_UD.SelectionStart)
            End Sub)
    End Sub

    <Fact>
    Public Sub NumpadPlusAndMinusStepOnlyWithoutKeyInput()
        Dim c = Make()
        c.Value = 5
        ' With key input allowed, numpad + changes nothing and - flips 5 to -5.
        Key(c, Keys.Add, 1)
        Assert.Equal(5D, c.Value)
        Key(c, Keys.Subtract)
        Assert.Equal(-5D, c.Value)

        c.AllowKeyInput = False
        ' Without key input these keys step instead. Position 2 of " -5" is the ones digit, so +
        ' gives -4 and two presses of - give -6.
        Key(c, Keys.Add, 2)
        Assert.Equal(-4D, c.Value)
        Key(c, Keys.Subtract)
        Key(c, Keys.Subtract)
        Assert.Equal(-6D, c.Value)
    End Sub

    <Fact>
    Public Sub TypedDigitsOverwriteOrInsertAndTheEndAlwaysInserts()
        Dim c = Make()
        c.Value = 123
        ' Position 2 of " 123" is the 2, and 9 overwrites it to give 193. In insert mode 5 goes in
        ' before the 9, giving 1593.
        Key(c, Keys.D9, 2)
        Assert.Equal(193D, c.Value)
        Key(c, Keys.Insert)
        Assert.True(c.InsertMode)
        Key(c, Keys.D5, 2)
        Assert.Equal(1593D, c.Value)
        Key(c, Keys.Insert)
        Assert.False(c.InsertMode)
        ' At the end the 7 is appended even in overwrite mode. The next 1 would make 159371, which
        ' is held at the Maximum 99999.
        Key(c, Keys.D7, c.Text.Length)
        Assert.Equal(15937D, c.Value)
        c.Maximum = 99999
        Key(c, Keys.D1)
        Assert.Equal(99999D, c.Value)
    End Sub

    <Fact>
    Public Sub PointAndDecimalPlacesEnterLikeACalculator()
        Invariant(
            Sub()
                Dim c = Make()
                c.DecimalPlaces = 2
                ' Digits typed at the end come in from the right: 5 reads as 0.05, and 7 then
                ' shifts it to 0.57.
                Key(c, Keys.D5, c.Text.Length)
                Assert.Equal(0.05D, c.Value)
                Key(c, Keys.D7)
                Assert.Equal(0.57D, c.Value)
                c.Value = 1234
                Key(c, Keys.OemMinus)
                Assert.Equal(-1234D, c.Value)

                ' With DecimalPlaces 0 the point inserts, or overwrites the digit at the cursor.
                c = Make()
                c.Value = 1234
                ' Position 3 of " 1234" is the 3. Overwriting it with the point gives "12.4", and
                ' inserting before it gives "12.34".
                Key(c, Keys.Decimal, 3)
                Assert.Equal(12.4D, c.Value)
                c.Value = 1234
                c.InsertMode = True
                Key(c, Keys.OemPeriod, 3)
                Assert.Equal(12.34D, c.Value)
            End Sub)
    End Sub

    <Fact>
    Public Sub DeleteAndBackspaceActOnlyWhereThereIsADigit()
        Invariant(
            Sub()
                Dim c = Make()
                c.Value = 123
                Key(c, Keys.Delete, c.Text.Length)
                ' Delete at the end, and Backspace at 0 or just after the leading space, find no
                ' digit to remove, so 123 stays.
                Key(c, Keys.Back, 0)
                Key(c, Keys.Back, 1)
                Assert.Equal(123D, c.Value)
                Key(c, Keys.Delete, 1)
                ' Delete at 1 removes the 1, giving 23, and Backspace at the end then removes the
                ' 3.
                Assert.Equal(23D, c.Value)
                Key(c, Keys.Back, c.Text.Length)
                Assert.Equal(2D, c.Value)

                c.DecimalPlaces = 2
                c.Value = 1.23D
                ' " 1.23" without its 1 reads as 0.23.
                Key(c, Keys.Delete, 1)
                Assert.Equal(0.23D, c.Value)

                c.InputType = ElbeVio.EnumInputType.年月日
                c.Value = 20000102
                Key(c, Keys.Delete, 0)
                Key(c, Keys.Back, 9)
                Assert.Equal(20000102D, c.Value)
            End Sub)
    End Sub

    <Fact>
    Public Sub FunctionKeysFlipRegisterRecallAndReset()
        Dim c = Make()
        c.Value = 7
        ' F5 flips the sign, F8 stores the value as Preset, F10 resets to 0 and F9 brings the
        ' Preset back.
        Key(c, Keys.F5)
        Assert.Equal(-7D, c.Value)
        Key(c, Keys.F8)
        Assert.Equal(-7D, c.Preset)
        Key(c, Keys.F10)
        Assert.Equal(0D, c.Value)
        Key(c, Keys.F9)
        Assert.Equal(-7D, c.Value)
    End Sub

    <Fact>
    Public Sub DisplayFollowsSeparatorDecimalsPaddingAndMarksTheCursorDigit()
        Invariant(
            Sub()
                Dim c = Make()
                c.ThousandsSeparator = True
                c.DecimalPlaces = 2
                c.Value = 1234.5D
                Assert.Equal(" 1,234.50", c.Text)

                c.ThousandsSeparator = False
                c.DecimalPlaces = 0
                c.PaddingZeroLength = 5
                c.Value = 42
                ' PaddingZeroLength 5 pads 42 to five digits, while -42 is shown without zeros.
                Assert.Equal(" 00042", c.Text)
                c.Value = -42
                Assert.Equal(" -42", c.Text)

                c.TextAlign = HorizontalAlignment.Center
                c.SelectionColor = Color.Green
                Place(c, 2)
                c._TB_UD.Select(2, 1)
                ' In overwrite mode the digit under the cursor takes SelectionColor and the one
                ' before it does not. In insert mode the mark goes away.
                Assert.Equal(Color.Green.ToArgb(), c._TB_UD.SelectionColor.ToArgb())
                Assert.Equal(HorizontalAlignment.Center, c._TB_UD.SelectionAlignment)
                c._TB_UD.Select(1, 1)
                Assert.NotEqual(Color.Green.ToArgb(), c._TB_UD.SelectionColor.ToArgb())
                c.InsertMode = True
                c._TB_UD.Select(2, 1)
                Assert.NotEqual(Color.Green.ToArgb(), c._TB_UD.SelectionColor.ToArgb())
            End Sub)
    End Sub

    <Fact>
    Public Sub NumberMenuItemsSetTheValueAndOpeningShowsTheModes()
        Dim c = Make()
        c.Maximum = 9
        c.Minimum = -9
        c.Value = 3
        c._MI_Max.PerformClick()
        Assert.Equal(9D, c.Value)
        c._MI_Min.PerformClick()
        Assert.Equal(-9D, c.Value)
        c._MI_ToPreset.PerformClick()
        c._MI_Reset.PerformClick()
        ' ToPreset stores -9 before Reset clears the value to 0. Preset then recalls -9, and Rev
        ' flips it to 9.
        Assert.Equal(0D, c.Value)
        c._MI_Preset.PerformClick()
        Assert.Equal(-9D, c.Value)
        c._MI_Rev.PerformClick()
        Assert.Equal(9D, c.Value)

        c._MI_Ins.PerformClick()
        c._MI_Sep.PerformClick()
        ' Opening the menu updates its items: Ins reads 挿入モード in insert mode and 上書きモード otherwise,
        ' and Sep is checked while the separator is on.
        Raise(c._CMS_Num, "OnOpening", New ComponentModel.CancelEventArgs())
        Assert.True(c.InsertMode)
        Assert.Equal("挿入モード", c._MI_Ins.Text)
        Assert.True(c._MI_Sep.Checked)
        c._MI_Ins.PerformClick()
        Raise(c._CMS_Num, "OnOpening", New ComponentModel.CancelEventArgs())
        Assert.Equal("上書きモード", c._MI_Ins.Text)
    End Sub
End Class
