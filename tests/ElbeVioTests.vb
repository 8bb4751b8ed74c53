<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ElbeVioTests

    <Fact>
    Public Sub ClickOnUpButtonStepsValueAndRaisesValueChanged()
        Dim c = Make()
        Dim got As Decimal = -1
        AddHandler c.ValueChanged, Sub(s, e) got = e.Value
        ' The text " 0" starts with a space, so position 1 is the ones digit and Up steps by one.
        Place(c, 1)
        Click(c._B_Up)
        Assert.Equal(1D, c.Value)
        Assert.Equal(1D, got)
        Assert.Equal(" 1", c.Text)
    End Sub

    <Fact>
    Public Sub MakRgnFitsBothButtonsSideBySideAfterResizeAndFontChange()
        Dim c = Make()
        For Each change As Action In {Sub() c.Size = New Size(200, 40), Sub() c.Font = New Font("MS UI Gothic", 16)}
            change()
            ' DoEvents lets the resize or the font change take effect before the sizes are read.
            Application.DoEvents()
            Dim p = c._SC.Panel2
            ' The buttons must fill Panel2 exactly: down on the left, up against it, each as high
            ' as the panel.
            Assert.Equal(c._B_Dn.Width + c._B_Up.Width, p.Width)
            Assert.Equal(0, c._B_Dn.Left)
            Assert.Equal(c._B_Dn.Right, c._B_Up.Left)
            Assert.Equal(p.Height, c._B_Up.Height)
            ' 三角形: 外側の端は中央だけ、内側の端は全高
            Assert.True(c._B_Dn.Region.IsVisible(15, 5))
            Assert.False(c._B_Dn.Region.IsVisible(3, 5))
            Assert.True(c._B_Up.Region.IsVisible(3, 5))
            Assert.False(c._B_Up.Region.IsVisible(15, 5))
        Next
    End Sub

    <Fact>
    Public Sub TimeFieldsStepDownToZeroThenBorrow()
        Dim c = Make(ElbeVio.EnumInputType.時分秒)
        c.Value = 20261216.010001D
        ' In "01時00分01秒" position 7 is the ones digit of the seconds. One second down reaches
        ' 01:00:00, and the next borrows to give 00:59:59.
        Key(c, Keys.Down, 7)
        Assert.Equal("01時00分00秒", c.Text)
        Key(c, Keys.Down, 7)
        Assert.Equal("00時59分59秒", c.Text)
        c.Value = 20261216.010001D
        ' Position 1 is the ones digit of the hours. Stepping below hour 0 borrows a day, giving
        ' 23 o'clock on the 15th.
        Key(c, Keys.Down, 1)
        Assert.Equal("00時00分01秒", c.Text)
        Key(c, Keys.Down, 1)
        Assert.Equal("23時00分01秒", c.Text)
        Assert.Equal(20261215, c.IntDate)

        c = Make(ElbeVio.EnumInputType.年月日)
        c.Value = 20000101
        ' At the ones digit of the day, one day before 2000-01-01 borrows into both the month and
        ' the year.
        Key(c, Keys.Down, 9)
        Assert.Equal("1999年12月31日", c.Text)
    End Sub

    <Fact>
    Public Sub AutoIncrementOffStepsDateFieldAndNumberByIncrement()
        Dim c = Make(ElbeVio.EnumInputType.年月日)
        c.AutoIncrement = False
        c.Value = 20000102
        ' Position 9 is the ones digit of the day, so with AutoIncrement off the click still adds
        ' one day.
        Place(c, 9)
        Click(c._B_Up)
        Assert.Equal("2000年01月03日", c.Text)

        c = Make()
        c.AutoIncrement = False
        c.Increment = 5
        c.Value = 100
        ' Position 1 is the hundreds digit of " 100", yet each click moves the value by Increment
        ' 5.
        Place(c, 1)
        Click(c._B_Up)
        Assert.Equal(105D, c.Value)
        Click(c._B_Dn)
        Click(c._B_Dn)
        Assert.Equal(95D, c.Value)
    End Sub
    <Fact>
    Public Sub DigitTypedOverEachDateFieldChangesJustThatDigit()
        ' 2000-01-02 03:04:05, a 7 typed over the ones digit of each field the type shows
        Dim was = {2000, 1, 2, 3, 4, 5}
        For Each typ In DateTypes()
            Dim c = Make(typ)
            For Each unit In typ.ToString()
                c.Value = 20000102.030405D
                Dim before = c.Text
                ' The ones digit sits just before its unit character. For 年 the 7 replaces the
                ' last 0 of 2000, giving 2007.
                Dim pos = before.IndexOf(unit) - 1
                Key(c, Keys.D7, pos)
                Assert.Equal(before.Remove(pos, 1).Insert(pos, "7"), c.Text)
                Dim want = CType(was.Clone(), Integer())
                want("年月日時分秒".IndexOf(unit)) = If(unit = "年"c, 2007, 7)
                Assert.Equal(want, {c.Year, c.Month, c.Day, c.Hour, c.Minute, c.Second})
                Assert.Equal(want(0) * 10000 + want(1) * 100 + want(2), c.IntDate)
                Assert.Equal(want(3) * 10000 + want(4) * 100 + want(5), c.IntTime)
            Next
        Next
    End Sub

    <Fact>
    Public Sub ValueIsHeldToTheRangeOfItsMode()
        Dim c = Make()
        c.Maximum = 50
        c.Minimum = -50
        c.Value = 60
        Assert.Equal(50D, c.Value)
        c.Value = -60
        Assert.Equal(-50D, c.Value)

        c = Make(ElbeVio.EnumInputType.年月日)
        c.Value = 40000000
        ' Year 4000 is not taken, so the text still shows the date the new control loaded, today.
        Assert.Equal(Today.ToString("yyyy年MM月dd日"), c.Text)
        c.Value = -1
        Assert.Equal(0D, c.Value)
    End Sub

    <Fact>
    Public Sub PageUpGoesToMaximumAndPageDownToMinimumAsTheMenuSays()
        Dim c = Make()
        c.Value = 5
        Key(c, Keys.PageUp)
        Assert.Equal(c.Maximum, c.Value)
        Key(c, Keys.PageDown)
        Assert.Equal(c.Minimum, c.Value)

        c = Make(ElbeVio.EnumInputType.年月日)
        c.Value = 20000102
        Key(c, Keys.PageUp)
        ' In a date type, PageUp and PageDown leave the value as it was.
        Key(c, Keys.PageDown)
        Assert.Equal(20000102D, c.Value)
    End Sub
End Class
