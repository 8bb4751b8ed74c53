''' <summary>
''' Carries one Decimal value to event handlers, stored and returned unchanged.
''' </summary>
Public Class ValueChangedEventArgs
    Inherits EventArgs

    Private v As Decimal
    Public Property Value() As Decimal
        Get
            Return v
        End Get
        Set(ByVal NewValue As Decimal)
            v = NewValue
        End Set
    End Property
End Class
