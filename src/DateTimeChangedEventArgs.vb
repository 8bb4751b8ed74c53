''' <summary>
''' Carries one date/time moment to event handlers in several parallel forms: a Date, a text string,
''' a Decimal value, two integers, and separate year-to-second parts. Each property only reads or
''' writes its own private field, with no validation and no link between them, so setting one form
''' never updates the others. Whoever raises the event must fill every form its handlers read;
''' anything left unset keeps its type's default (0, Nothing, or the default Date).
''' </summary>
Public Class DateTimeChangedEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' Backing fields for IntTime and IntDate; their integer layout is set entirely by whoever
    ''' fills them.
    ''' </summary>
    Private vTm As Int32
    Private vDt As Int32
    Private vH As Int32 'Hour
    Private vMi As Int32 'Minutes
    Private vS As Int32 'Seconds
    Private vY As Int32 'Year (absolute i.e. 2002)
    Private vMo As Int32 'Month 1='JAN'... 12='DEC'
    Private vD As Int32 'Day 1 to 31
    Private vVal As Decimal 'Value
    Private vDtTm As Date 'Date Time
    Private vDtTmStr As String 'Date/Time as text string

    ''' <summary>
    ''' Returns the default Date unless a value was stored; it is not built from the separate
    ''' components.
    ''' </summary>
    Public Property DateTime() As Date
        Get
            Return vDtTm
        End Get
        Set(ByVal NewValue As Date)
            vDtTm = NewValue
        End Set
    End Property

    Public Property Value() As Decimal
        Get
            Return vVal
        End Get
        Set(ByVal NewValue As Decimal)
            vVal = NewValue
        End Set
    End Property

    Public Property Text() As String
        Get
            Return vDtTmStr
        End Get
        Set(ByVal NewValue As String)
            vDtTmStr = NewValue
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored integer as given; it is not derived from DateTime, Text or the
    ''' components.
    ''' </summary>
    Public Property IntDate() As Int32
        Get
            Return vDt
        End Get
        Set(ByVal NewValue As Int32)
            vDt = NewValue
        End Set
    End Property

    Public Property IntTime() As Int32
        Get
            Return vTm
        End Get
        Set(ByVal NewValue As Int32)
            vTm = NewValue
        End Set
    End Property

    ''' <summary>
    ''' Component values are kept exactly as set, so the ranges noted on the fields are not enforced
    ''' here.
    ''' </summary>
    Public Property Year() As Int32
        Get
            Return vY
        End Get
        Set(ByVal NewValue As Int32)
            vY = NewValue
        End Set
    End Property

    Public Property Month() As Int32
        Get
            Return vMo
        End Get
        Set(ByVal NewValue As Int32)
            vMo = NewValue
        End Set
    End Property

    Public Property Day() As Int32
        Get
            Return vD
        End Get
        Set(ByVal NewValue As Int32)
            vD = NewValue
        End Set
    End Property


    Public Property Hour() As Int32
        Get
            Return vH
        End Get
        Set(ByVal NewValue As Int32)
            vH = NewValue
        End Set
    End Property

    Public Property Minute() As Int32
        Get
            Return vMi
        End Get
        Set(ByVal NewValue As Int32)
            vMi = NewValue
        End Set
    End Property

    Public Property Second() As Int32
        Get
            Return vS
        End Get
        Set(ByVal NewValue As Int32)
            vS = NewValue
        End Set
    End Property


End Class
