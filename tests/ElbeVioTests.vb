<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ElbeVioTests

    <Fact>
    Public Sub ClickOnUpButtonStepsValueAndRaisesValueChanged()
        Dim c = Make()
        Dim got As Decimal = -1
        AddHandler c.ValueChanged, Sub(s, e) got = e.Value
        c._TB_UD.SelectionStart = 1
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
            Application.DoEvents()
            Dim p = c._SC.Panel2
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
        Key(c, Keys.Down, 7)
        Assert.Equal("01時00分00秒", c.Text)
        Key(c, Keys.Down, 7)
        Assert.Equal("00時59分59秒", c.Text)
        c.Value = 20261216.010001D
        Key(c, Keys.Down, 1)
        Assert.Equal("00時00分01秒", c.Text)
        Key(c, Keys.Down, 1)
        Assert.Equal("23時00分01秒", c.Text)
        Assert.Equal(20261215, c.IntDate)

        c = Make(ElbeVio.EnumInputType.年月日)
        c.Value = 20000101
        Key(c, Keys.Down, 9)
        Assert.Equal("1999年12月31日", c.Text)
    End Sub

    <Fact>
    Public Sub AutoIncrementOffStepsDateFieldAndNumberByIncrement()
        Dim c = Make(ElbeVio.EnumInputType.年月日)
        c.AutoIncrement = False
        c.Value = 20000102
        c._TB_UD.SelectionStart = 9
        Click(c._B_Up)
        Assert.Equal("2000年01月03日", c.Text)

        c = Make()
        c.AutoIncrement = False
        c.Increment = 5
        c.Value = 100
        c._TB_UD.SelectionStart = 1
        Click(c._B_Up)
        Assert.Equal(105D, c.Value)
        Click(c._B_Dn)
        Click(c._B_Dn)
        Assert.Equal(95D, c.Value)
    End Sub
End Class
