''' <summary>
''' Puts an ElbeVio on a shown form and raises its inner controls' own protected On... methods,
''' so the control's Handles methods run as they do for a user.
''' </summary>
Module Drive
    Function Make(Optional ByVal typ As ElbeVio.EnumInputType = ElbeVio.EnumInputType.数値) As ElbeVio
        Dim f As New Form With {.ClientSize = New Size(320, 40)}
        Dim c As New ElbeVio With {.Size = New Size(300, 26)}
        f.Controls.Add(c)
        f.Show()
        If typ <> ElbeVio.EnumInputType.数値 Then c.InputType = typ
        Application.DoEvents()
        Return c
    End Function

    Sub Raise(ByVal target As Object, ByVal name As String, ByVal e As EventArgs)
        target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
    End Sub

    ''' <summary>Clicks the text at pos, the control's way to take the cursor.</summary>
    Sub Place(ByVal c As ElbeVio, ByVal pos As Integer)
        c._TB_UD.SelectionStart = pos
        Raise(c._TB_UD, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    ''' <summary>The nine date/time types, every input type but 数値.</summary>
    Function DateTypes() As IEnumerable(Of ElbeVio.EnumInputType)
        Return [Enum].GetValues(GetType(ElbeVio.EnumInputType)).Cast(Of ElbeVio.EnumInputType)().Skip(1)
    End Function

    ''' <summary>Places the cursor at pos when given, then presses and releases the key.</summary>
    Sub Key(ByVal c As ElbeVio, ByVal k As Keys, Optional ByVal pos As Integer = -1)
        If pos >= 0 Then Place(c, pos)
        Raise(c._TB_UD, "OnKeyDown", New KeyEventArgs(k))
        Raise(c._TB_UD, "OnKeyUp", New KeyEventArgs(k))
    End Sub

    Sub Press(ByVal b As Button, ByVal down As Boolean)
        Raise(b, If(down, "OnMouseDown", "OnMouseUp"), New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
    End Sub

    Sub Click(ByVal b As Button)
        Press(b, True)
        Press(b, False)
    End Sub

    ''' <summary>Runs the message loop for ms milliseconds, so the timers' steps arrive.</summary>
    Sub Pump(ByVal ms As Integer)
        Dim sw = Stopwatch.StartNew()
        Do While sw.ElapsedMilliseconds < ms
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    ''' <summary>Runs body under the invariant culture, which CDec and the number formats read.</summary>
    Sub Invariant(ByVal body As Action)
        Dim was = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Try
            body()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = was
        End Try
    End Sub
End Module
