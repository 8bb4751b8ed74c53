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
End Class
