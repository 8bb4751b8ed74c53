''' <summary>
''' Properties, entering the control and the error log.
''' </summary>
Public Class ControlTests

    ''' <summary>
    ''' CallByName with CallType.Let sets each property by its name, so one loop covers every
    ''' setting. The name is also the assertion message, so a failure says which setting raised no
    ''' StatusChanged.
    ''' </summary>
    <Fact>
    Public Sub EverySettingRaisesStatusChangedAndReachesTheInnerControls()
        Dim c = Make()
        Dim count = 0
        AddHandler c.StatusChanged, Sub(s, e) count += 1
        ' CObj on the first value makes the array's element type (String, Object), so each value
        ' reaches CallByName as its own Decimal, Boolean, enum, Color or Font.
        Dim settings = {("ValueOnEnter", CObj(ElbeVio.ENumValueOnEnter.Max)), ("Increment", 2D), ("Preset", 3D),
            ("AutoIncrement", False), ("InsertMode", True), ("AllowKeyInput", False), ("CulletPositionOnEnter", ElbeVio.ENumCulletPosOnEnter.右端),
            ("ThousandsSeparator", True), ("DecimalPlaces", 1), ("PaddingZeroLength", 3), ("TextAlign", HorizontalAlignment.Left),
            ("AddButtonColor", Color.Red), ("SubButtonColor", Color.Blue), ("SelectionColor", Color.Green), ("BackColor", Color.Yellow),
            ("ForeColor", Color.Navy), ("Font", New Font("MS UI Gothic", 14)), ("Visible", False), ("AutoSize", True),
            ("InputType", ElbeVio.EnumInputType.時分)}
        For Each setting In settings
            Dim before = count
            CallByName(c, setting.Item1, CallType.Let, setting.Item2)
            Assert.True(count > before, setting.Item1)
        Next
        ' The colors and the font must also have been passed on to the two buttons and the inner
        ' text box.
        Assert.Equal(Color.Red, c._B_Up.BackColor)
        Assert.Equal(Color.Blue, c._B_Dn.BackColor)
        Assert.Equal(Color.Yellow, c._TB_UD.BackColor)
        Assert.Equal(Color.Navy, c._TB_UD.ForeColor)
        Assert.Equal(14.0F, c._TB_UD.Font.Size)
        ' By now InputType is 時分, the last setting in the list, and in that mode Preset stays 0
        ' whatever is set.
        c.Preset = 5
        Assert.Equal(0D, c.Preset)
    End Sub

    <Fact>
    Public Sub MaximumAndMinimumKeepTheirOrderAndPullTheValueIn()
        Dim c = Make()
        c.Value = 5
        ' Maximum 3 pulls Value 5 down to 3. A Minimum of 8 is then held at 3, and a Maximum of 1
        ' below that Minimum is held at 3 too.
        c.Maximum = 3
        Assert.Equal(3D, c.Value)
        c.Minimum = 8
        Assert.Equal(3D, c.Minimum)
        c.Maximum = 1
        Assert.Equal(3D, c.Maximum)
        c.Minimum = -10
        c.Maximum = 10
        c.Minimum = 7
        Assert.Equal(7D, c.Value)
    End Sub

    <Fact>
    Public Sub InsertModeOnlyInNumberModeWithKeyInput()
        Dim c = Make()
        c.InsertMode = True
        Assert.True(c.InsertMode)
        ' Turning key input off clears insert mode, and while it is off neither the property nor
        ' the Insert key turns it back on. The switch to 時分 below does the same.
        c.AllowKeyInput = False
        Assert.False(c.InsertMode)
        c.InsertMode = True
        Key(c, Keys.Insert)
        Assert.False(c.InsertMode)

        c.AllowKeyInput = True
        c.InsertMode = True
        c.InputType = ElbeVio.EnumInputType.時分
        Assert.False(c.InsertMode)
        c.InsertMode = True
        Key(c, Keys.Insert)
        Assert.False(c.InsertMode)
    End Sub

    <Fact>
    Public Sub EnteringSetsTheValueAndCursorInNumberModeOnly()
        Dim c = Make()
        c.Maximum = 50
        c.Preset = 9
        ' Maximum is 50 and Preset is 9. Max gives 50 with the cursor at 3, the end of " 50". Min
        ' gives the default Minimum -999999 at the left end. プリセット gives 9, and 自動 leaves the
        ' cursor at 0 in overwrite mode. リセット gives 0, and 保持 keeps the clicked position 0.
        Dim cases = {(ElbeVio.ENumValueOnEnter.Max, ElbeVio.ENumCulletPosOnEnter.右端, 50D, " 50".Length),
            (ElbeVio.ENumValueOnEnter.Min, ElbeVio.ENumCulletPosOnEnter.左端, -999999D, 0),
            (ElbeVio.ENumValueOnEnter.プリセット, ElbeVio.ENumCulletPosOnEnter.自動, 9D, 0),
            (ElbeVio.ENumValueOnEnter.リセット, ElbeVio.ENumCulletPosOnEnter.保持, 0D, 0)}
        For Each t In cases
            c.ValueOnEnter = t.Item1
            c.CulletPositionOnEnter = t.Item2
            Place(c, 0)
            Raise(c, "OnEnter", EventArgs.Empty)
            Assert.Equal(t.Item3, c.Value)
            Assert.Equal(t.Item4, c._TB_UD.SelectionStart)
        Next
        ' In insert mode 自動 puts the cursor at the end of the text instead.
        c.InsertMode = True
        c.ValueOnEnter = ElbeVio.ENumValueOnEnter.Max
        c.CulletPositionOnEnter = ElbeVio.ENumCulletPosOnEnter.自動
        Raise(c, "OnEnter", EventArgs.Empty)
        Assert.Equal(c.Text.Length, c._TB_UD.SelectionStart)

        c.InputType = ElbeVio.EnumInputType.年月日
        c.Value = 20000102
        ' In a date type, entering keeps the value even though ValueOnEnter is still Max.
        Raise(c, "OnEnter", EventArgs.Empty)
        Assert.Equal(20000102D, c.Value)
    End Sub

    <Fact>
    Public Sub HoverAndTheButtonsHandFocusToTheText()
        Dim c = Make()
        Dim other As New TextBox()
        c.Parent.Controls.Add(other)
        ' The other text box takes focus first, so the assertions show the control pulling focus
        ' back to its text.
        other.Focus()
        Raise(c._TB_UD, "OnMouseEnter", EventArgs.Empty)
        Assert.True(c._TB_UD.Focused)
        c._B_Up.Focus()
        Assert.True(c._TB_UD.Focused)
    End Sub

    <Fact>
    Public Sub ACaughtExceptionIsLoggedToErrLogLatestOnly()
        ' The log is deleted first so only this run's entries count; it is read in code page 932,
        ' Shift_JIS.
        IO.File.Delete("Err.log")
        Dim c = Make()
        c.Value = 12
        Key(c, Keys.Back, 1)
        Key(c, Keys.Back, 1)
        Dim log = IO.File.ReadAllText("Err.log", Text.Encoding.GetEncoding(932))
        ' Both Backspaces at position 1 of " 12" are expected to log an
        ' ArgumentOutOfRangeException from _DirectInput. A single match after two shows that the
        ' file holds only the latest one.
        Assert.Equal(1, Text.RegularExpressions.Regex.Matches(log, "ArgumentOutOfRangeException").Count)
        Assert.Contains("_DirectInput", log)
    End Sub
End Class
