''' <summary>
''' The nine date/time modes: layout, stepping with carry, the red text, the events, today and now.
''' </summary>
Public Class DateTests

    <Fact>
    Public Sub EachDateTypeLoadsNowWithItsLayoutDateMenuAndTooltips()
        For Each typ In DateTypes()
            Dim c = Make(typ)
            ' Each unit character follows four zeros for 年 and two for the others, so 年月日 gives
            ' "0000年00月00日". Digits in the text are zeroed before comparing, so only the layout is
            ' checked.
            Dim layout = String.Concat(typ.ToString().Select(Function(u) If(u = "年"c, "0000", "00") & u))
            Assert.Equal(layout, Text.RegularExpressions.Regex.Replace(c.Text, "\d", "0"))
            Assert.Equal(CInt(Today.ToString("yyyyMMdd")), c.IntDate)
            ' Selecting the first unit character and then the first digit shows that the units are
            ' drawn smaller than the digits.
            c._TB_UD.Select(c.Text.IndexOf(typ.ToString()(0)), 1)
            Dim unitSize = c._TB_UD.SelectionFont.Size
            c._TB_UD.Select(0, 1)
            Assert.True(unitSize < c._TB_UD.SelectionFont.Size)
            Assert.Same(c._CMS_Date, c._TB_UD.ContextMenuStrip)
            Assert.Equal("＋", c._TT.GetToolTip(c._B_Up))
            Assert.Equal("－", c._TT.GetToolTip(c._B_Dn))
        Next
    End Sub

    <Fact>
    Public Sub StepSizeFollowsTheCursorInEveryDateType()
        ' 1000-01-02 03:04:05 steps up without a carry from every digit. A unit character, and the
        ' end, act on the digit before it.
        For Each typ In DateTypes()
            Dim c = Make(typ)
            For pos = 0 To c.Text.Length
                c.Value = 10000102.030405D
                Dim before = c.Text
                ' q is the digit expected to rise. The end counts as the last character, and a
                ' unit character moves back one, so in "03時04分" position 2 steps the 3.
                Dim q = Math.Min(pos, before.Length - 1)
                If Not Char.IsDigit(before(q)) Then q -= 1
                Key(c, Keys.Up, pos)
                Assert.Equal(before.Remove(q, 1).Insert(q, ChrW(AscW(before(q)) + 1)), c.Text)
            Next
        Next
    End Sub

    <Fact>
    Public Sub StepsCarryIntoHigherFieldsAndAnImpossibleDateTurnsRed()
        Dim c = Make(ElbeVio.EnumInputType.年月日時分秒)
        c.Value = 20001231.235959D
        ' Position 18 is the ones digit of the seconds, and one more second carries through every
        ' field into the next year.
        Key(c, Keys.Up, 18)
        Assert.Equal("2001年01月01日00時00分00秒", c.Text)
        c.Value = 20001215.120000D
        ' Position 6 is the ones digit of the month, so December plus one month gives January of
        ' the next year.
        Key(c, Keys.Up, 6)
        Assert.Equal("2001年01月15日12時00分00秒", c.Text)

        c.Value = 20000430.120000D
        ' The day field counts on to 31 even in April, and that impossible date is shown in red.
        ' Only the next step carries into May.
        Key(c, Keys.Up, 9)
        Assert.Equal("2000年04月31日12時00分00秒", c.Text)
        c._TB_UD.Select(0, 1)
        Assert.Equal(Color.Red.ToArgb(), c._TB_UD.SelectionColor.ToArgb())
        Key(c, Keys.Up, 9)
        Assert.Equal("2000年05月01日12時00分00秒", c.Text)
        c._TB_UD.Select(0, 1)
        Assert.NotEqual(Color.Red.ToArgb(), c._TB_UD.SelectionColor.ToArgb())

        ' 31日からの月送り、1日からの日戻しは移動先の月末
        c.Value = 20010131.120000D
        ' 2001 is not a leap year, so January 31 plus a month ends on the 28th. 2000 is a leap
        ' year, so March 1 minus a day gives February 29.
        Key(c, Keys.Up, 6)
        Assert.Equal("2001年02月28日12時00分00秒", c.Text)
        c.Value = 20000301.120000D
        Key(c, Keys.Down, 9)
        Assert.Equal("2000年02月29日12時00分00秒", c.Text)
    End Sub

    <Fact>
    Public Sub DateTimeChangedCarriesTheFieldsItsTypeShows()
        Dim was = {2000, 1, 2, 3, 4, 5}
        For Each typ In DateTypes()
            Dim c = Make(typ)
            Dim got As DateTimeChangedEventArgs = Nothing
            AddHandler c.DateTimeChanged, Sub(s, e) got = e
            c.Value = 20000102.030405D
            ' f keeps each field whose unit appears in the type's name and zeroes the rest. For 時分
            ' that is 0,0,0,3,4,0, giving an IntDate of 0 and an IntTime of 30400, while Value
            ' stays whole.
            Dim f = Enumerable.Range(0, 6).Select(Function(i) If(typ.ToString().Contains("年月日時分秒"(i)), was(i), 0)).ToArray()
            Assert.Equal(c.Text, got.Text)
            Assert.Equal(20000102.030405D, got.Value)
            Assert.Equal(f, {got.Year, got.Month, got.Day, got.Hour, got.Minute, got.Second})
            Assert.Equal(f(0) * 10000 + f(1) * 100 + f(2), got.IntDate)
            Assert.Equal(f(3) * 10000 + f(4) * 100 + f(5), got.IntTime)
        Next
    End Sub

    <Fact>
    Public Sub TodayAndNowSetOnePartAndTheMenuShowsWhatTheTypeHas()
        Dim c = Make(ElbeVio.EnumInputType.年月日時分秒)
        Dim today = CInt(Date.Today.ToString("yyyyMMdd"))
        ' F11 and the Today item replace only the date and keep 03:04:05. F12 and Now replace only
        ' the time, with five seconds allowed for the test to run.
        For Each setToday As Action In {Sub() Key(c, Keys.F11), Sub() c._MI_Today.PerformClick()}
            c.Value = 20000102.030405D
            setToday()
            Assert.Equal(today, c.IntDate)
            Assert.Equal(30405, c.IntTime)
        Next
        For Each setNow As Action In {Sub() Key(c, Keys.F12), Sub() c._MI_Now.PerformClick()}
            c.Value = 20000102.030405D
            setNow()
            Assert.Equal(20000102, c.IntDate)
            Assert.InRange((Date.Now.TimeOfDay - New TimeSpan(c.Hour, c.Minute, c.Second)).TotalSeconds, 0, 5)
        Next

        For Each typ In {ElbeVio.EnumInputType.年月日時, ElbeVio.EnumInputType.月日, ElbeVio.EnumInputType.分秒}
            c.InputType = typ
            Raise(c._CMS_Date, "OnOpening", New ComponentModel.CancelEventArgs())
            ' When the menu opens, Today is hidden for 分秒, which has no date field, and Now is
            ' hidden for 月日, which has no time field.
            Assert.Equal(typ <> ElbeVio.EnumInputType.分秒, c._MI_Today.Available)
            Assert.Equal(typ <> ElbeVio.EnumInputType.月日, c._MI_Now.Available)
        Next
    End Sub

    <Fact>
    Public Sub IntDateTakesEightDigitsOnlyAndIntTimeSetsTheTime()
        Dim c = Make(ElbeVio.EnumInputType.年月日時分秒)
        c.Value = 20000102.030405D
        ' 1231 has only four digits and is ignored. 19991231 replaces the date but keeps the time,
        ' and IntTime then replaces the time.
        c.IntDate = 1231
        Assert.Equal(20000102, c.IntDate)
        c.IntDate = 19991231
        Assert.Equal("1999年12月31日03時04分05秒", c.Text)
        c.IntTime = 235958
        Assert.Equal("1999年12月31日23時59分58秒", c.Text)
        Assert.Equal({1999, 12, 31, 23, 59, 58}, {c.Year, c.Month, c.Day, c.Hour, c.Minute, c.Second})

        c = Make()
        ' In number mode IntDate is neither taken nor reported.
        c.IntDate = 20000102
        Assert.Equal(0, c.IntDate)
        Assert.Equal(0D, c.Value)
    End Sub
End Class
