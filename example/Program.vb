''' <summary>
''' The example: one form with an ElbeVio in number mode and one in 年月日時分秒 mode. Each
''' ValueChanged and DateTimeChanged is written to the console.
''' </summary>
Module Program
    Sub Main()
        Dim _Form As New Form With {.Text = "ElbeVio", .ClientSize = New Size(340, 90)}
        Dim _Num As New ElbeVio.ElbeVio With {.Location = New Point(10, 10), .Size = New Size(320, 26)}
        Dim _Date As New ElbeVio.ElbeVio With {.Location = New Point(10, 50), .Size = New Size(320, 26)}

        _Num.DecimalPlaces = 2
        _Num.ThousandsSeparator = True
        _Date.InputType = ElbeVio.ElbeVio.EnumInputType.年月日時分秒
        AddHandler _Num.ValueChanged, Sub(s, e) Console.WriteLine("ValueChanged: " & e.Value.ToString)
        AddHandler _Date.DateTimeChanged, Sub(s, e) Console.WriteLine("DateTimeChanged: " & e.Text)

        _Form.Controls.Add(_Num)
        _Form.Controls.Add(_Date)
        Application.Run(_Form)
    End Sub
End Module
