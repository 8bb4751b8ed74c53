' Implements a spin-edit user control that shows either a decimal number or a date/time in a rich
' text box between two triangular step buttons. Every value lives in _Val. In number mode it is a
' plain Decimal. In date layouts it is the packed form yyyyMMdd.HHmmss, where the date is the
' integer part and hours, minutes and seconds take two decimal places each. Buttons, arrow keys,
' the wheel and a pair of timers step the field under the cursor: _ModInc picks the step, then
' _ValueUp or _ValueDown apply it, while typed keys edit digits through _DirectInput. _ValueChange
' then rebuilds _Text, restyles the text box and raises ValueChanged or DateTimeChanged. Property
' setters raise StatusChanged, and the InputType setter resets the formatting state and swaps the
' context menu when the mode changes.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Public Class ElbeVio
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Character index into _Text where the edit cursor sits, from 0 up to _Text.Length.
    ''' _ValueChange re-anchors it from the right end each time the text is rebuilt, and _ModInc and
    ''' _DirectInput read it to pick the digit being stepped or typed.
    ''' </summary>
    Private _CurPos As Integer ' カーソル位置
    Private _Dec As Integer ' 小数点以下桁数
    Private _OldPos As Integer
    Private _Pad As Integer ' ゼロパディング
    Private _PrvLen As Integer
    ''' <summary>
    ''' Direction for held-button repeat: the MouseDown handlers set 1 for the up button and 2 for
    ''' the down button, and _TimCalc_Elapsed steps up on 1 and down on any other value.
    ''' </summary>
    Private _Tgt As Integer
    ''' <summary>
    ''' _ValD, _ValH, _ValMi, _ValMo, _ValS and _ValY hold the day, hour, minute, month, second and
    ''' year split out of _Val. In date layouts _ValueChange recomputes all six from _Val, so a
    ''' direct assignment to one of them lasts only until its next call.
    ''' </summary>
    Private _ValD As Integer
    Private _ValH As Integer
    Private _ValMi As Integer
    Private _ValMo As Integer
    Private _ValS As Integer
    Private _ValY As Integer
    ''' <summary>
    ''' The value everything else is derived from. In number mode it is the number itself; otherwise
    ''' it is yyyyMMdd plus HH/100, mm/10^4 and ss/10^6, so 13:45:30 adds .134530 to the date.
    ''' </summary>
    Private _Val As Decimal ' 値
    ''' <summary>
    ''' Step used by _ValueUp and _ValueDown, in _Val's own units. _ModInc overwrites it from the
    ''' cursor position before each step in date layouts, and in number mode while AutoIncrement is
    ''' on; the date carry and borrow loops change it again while they run.
    ''' </summary>
    Private _Inc As Decimal ' 増減値
    Private _Max As Decimal ' 最大値
    Private _Min As Decimal ' 最小値
    ''' <summary>
    ''' Upper bound of the date field being stepped: 12 for months, 31 for days, 23 for hours, 59
    ''' for minutes and seconds, plus a year limit. It is set by _ModInc and reset by the carry and
    ''' borrow branches of the step loops.
    ''' </summary>
    Private _ZnMax As Decimal ' 各桁の最大値
    ''' <summary>
    ''' Place value of the stepped date field inside _Val: 10000 for the year, 100 for the month, 1
    ''' for the day, 0.01 for the hour, 0.0001 for the minute and 0.000001 for the second. The field
    ''' is therefore the last two digits of Int(_Val / _ZnBase).
    ''' </summary>
    Private _ZnBase As Decimal ' 各桁の基本位置数
    Private _Preset As Decimal ' プリセット値
    ''' <summary>
    ''' The string _ValueChange last wrote to the text box. In number mode it begins with a space,
    ''' so index 0 is that space and the first digit or sign sits at index 1.
    ''' </summary>
    Private _Text As String ' 表示文字列
    Private _ChkStr As String
    Private _AutoInc As Boolean ' オートインクリメント
    Private _InsMode As Boolean ' 上書きモード時
    Private _KeyInp As Boolean ' キーボードから直接入力を許可
    Private _Sep As Boolean ' 桁区切り表示
    ''' <summary>
    ''' Re-entry guard for _ValueChange: it is set while the text box is rewritten and restyled, and
    ''' any nested call during that time returns without doing anything.
    ''' </summary>
    Private _Skip As Boolean
    ''' <summary>
    ''' Set by the date step loops when a step of a day or more lands on a date that _DateChk
    ''' rejects and the day-31 walk back does not apply. _ValueChange then paints the whole text
    ''' red. Each step attempt clears it first.
    ''' </summary>
    Private _DateErr As Boolean
    Private _AutoSize As Boolean ' サイズ自動調整
    ''' <summary>
    ''' Current display mode. Any value other than 数値 selects one of the date/time layouts and
    ''' switches _Val to the packed form.
    ''' </summary>
    Private _InpTyp As EnumInputType
    Private _PrvInpTyp As EnumInputType
    ''' <summary>
    ''' What Me_Enter does to the value when focus enters; it acts only in number mode.
    ''' </summary>
    Private _ValEnt As ENumValueOnEnter ' 値入力時
    ''' <summary>
    ''' Where Me_Enter puts the cursor when focus enters, again only in number mode. 自動 picks the
    ''' right end in insert mode and the left end in overwrite mode.
    ''' </summary>
    Private _CulEnt As ENumCulletPosOnEnter ' カーソル位置入力時
    ''' <summary>
    ''' Font for digits, sign, separators, point and the leading space; the Font setter replaces it.
    ''' </summary>
    Private _Font As Font
    ''' <summary>
    ''' Smaller font for every other character, such as the date unit characters. It is set only in
    ''' the constructor, so changing Font leaves it as it is.
    ''' </summary>
    Private _SFont As Font
    Private _BCol As Color
    Private _FCol As Color
    ''' <summary>
    ''' Colors the character under the cursor in overwrite mode; in insert mode that character keeps
    ''' the foreground color.
    ''' </summary>
    Private _SCol As Color
    Private _Align As HorizontalAlignment
    Private _PrvAlign As HorizontalAlignment

#Region " 列挙 "
    ''' <summary>
    ''' The order of these members matters. _DirectInput indexes a table by the enum value to find
    ''' where the shown digits start in the yyyyMMddHHmmss string, so adding or reordering members
    ''' has to be matched in that table.
    ''' </summary>
    Public Enum EnumInputType
        ' 入力形式
        数値
        年月日時分秒
        年月日時分
        年月日時
        年月日
        年月
        月日
        時分秒
        時分
        分秒
    End Enum

    ''' <summary>
    ''' Choices for what Me_Enter does to the value in number mode: keep it, jump to Maximum or
    ''' Minimum, reset it to 0, or load Preset.
    ''' </summary>
    Public Enum ENumValueOnEnter
        ' 入力時の値
        保持
        Max
        Min
        リセット
        プリセット
    End Enum

    ''' <summary>
    ''' Choices for where Me_Enter puts the cursor in number mode: keep it, the right end, the left
    ''' end, or 自動, which follows the insert/overwrite mode.
    ''' </summary>
    Public Enum ENumCulletPosOnEnter
        ' 入力時のカーソル位置
        保持
        右端
        左端
        自動
    End Enum
#End Region

#Region " プロパティ定義 "
    ''' <summary>
    ''' Raised by _ValueChange in date layouts. It carries the text, the packed value and only the
    ''' fields the layout shows; the fields it does not show stay 0.
    ''' </summary>
    Public Event DateTimeChanged(ByVal sender As Object, ByVal e As DateTimeChangedEventArgs)
    ''' <summary>
    ''' Raised by most property setters and by some menu actions after a setting changes; value
    ''' edits made by keys and steps do not raise it.
    ''' </summary>
    Public Event StatusChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Raised by _ValueChange in number mode. Cursor moves also go through _ValueChange, so it can
    ''' fire when the value has not changed.
    ''' </summary>
    Public Event ValueChanged(ByVal sender As Object, ByVal e As ValueChangedEventArgs)
    ''' <summary>
    ''' Raised when stepping up would pass Maximum and the value wraps to Minimum. When handlers
    ''' run, _Val has already wrapped but the text has not yet been rebuilt.
    ''' </summary>
    Public Event ValueOver(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Raised when stepping down would fall below Minimum and the value wraps to Maximum; as with
    ''' ValueOver, the text is rebuilt only after handlers return.
    ''' </summary>
    Public Event ValueUnder(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Property InputType() As EnumInputType
        Get
            Return _InpTyp
        End Get
        Set(ByVal Value As EnumInputType)
            Dim _DRst As Integer

            _PrvInpTyp = _InpTyp
            _InpTyp = Value

            ' _DRst stays 0 only for number mode with key input allowed. In every other case
            ' insert mode is turned off, so date layouts always edit in overwrite mode.
            If _InpTyp = EnumInputType.数値 AndAlso _KeyInp = True Then
                _DRst = 0
            Else
                _DRst = 1
            End If

            If _DRst Then
                _InsMode = False
            End If

            ' Switching to any date layout discards the number formatting: step 1, no decimals, no
            ' padding, no separators and preset 0. It then starts from the current time, so the
            ' packed value holds a real date before the first step.
            If Me._InpTyp <> EnumInputType.数値 Then
                _Inc = 1
                _Dec = 0
                _Preset = 0
                _Pad = 0
                _Sep = False
                _TB_UD.ContextMenuStrip = _CMS_Date
                Me._TT.SetToolTip(_B_Up, "＋")
                Me._TT.SetToolTip(_B_Dn, "－")
                ' Builds the packed form from the clock. For 13:45:30 the fraction is 13/100 +
                ' 45/10000 + 30/1000000 = .134530, added to yyyyMMdd.
                Me._Val = Now.Year * 10000 + Now.Month * 100 + Now.Day + Now.Hour / 100 + Now.Minute / 10000 + Now.Second / 1000000
                Me._ValY = Now.Year
                Me._ValMo = Now.Month
                Me._ValD = Now.Day
                Me._ValH = Now.Hour
                Me._ValMi = Now.Minute
                Me._ValS = Now.Second

                Select Case Me._InpTyp
                    Case EnumInputType.年月日時分秒
                        Me._Text = Now.ToString("yyyy年MM月dd日HH時mm分ss秒")

                    Case EnumInputType.年月日時分
                        Me._Text = Now.ToString("yyyy年MM月dd日HH時mm分")
                        Me._ValS = 0

                    Case EnumInputType.年月日時
                        Me._Text = Now.ToString("yyyy年MM月dd日HH時")
                        Me._ValMi = 0
                        Me._ValS = 0

                    Case EnumInputType.年月日
                        Me._Text = Today.ToString("yyyy年MM月dd日")
                        Me._ValH = 0
                        Me._ValMi = 0
                        Me._ValS = 0

                    Case EnumInputType.年月
                        Me._Text = Now.ToString("yyyy年MM月")
                        Me._ValD = 1
                        Me._ValH = 0
                        Me._ValMi = 0
                        Me._ValS = 0

                    Case EnumInputType.月日
                        Me._Text = Now.ToString("MM月dd日")
                        Me._ValH = 0
                        Me._ValMi = 0
                        Me._ValS = 0

                    Case EnumInputType.時分秒
                        Me._Text = Now.ToString("HH時mm分ss秒")

                    Case EnumInputType.時分
                        Me._Text = Now.ToString("HH時mm分")
                        Me._ValS = 0

                    Case EnumInputType.分秒
                        Me._Text = Now.ToString("mm分ss秒")
                        Me._ValH = 0
                End Select

                ' Rebuilds the text from _Val and raises DateTimeChanged for the new layout.
                Me._ValueChange()

            Else
                ' Number mode: the button tooltips show the bounds, the number context menu is
                ' attached, and the value restarts at 0 before the text is rebuilt.
                Me._TT.SetToolTip(_B_Up, "Max " + Me._Max.ToString)
                Me._TT.SetToolTip(_B_Dn, "Min " + Me._Min.ToString)
                _TB_UD.ContextMenuStrip = _CMS_Num
                Me._Val = 0
                Me._ValueChange()

            End If

            ' StatusChanged is raised once after either branch.
            Me._StatusChange()
        End Set
    End Property

    Public Property Value() As Decimal
        Get
            Return _Val
        End Get

        Set(ByVal Value As Decimal)
            ' Number mode clamps to Minimum..Maximum. Date modes only raise values below 0 to 0
            ' and replace values above 30000000 with the current time in the packed form.
            If Me._InpTyp = EnumInputType.数値 Then
                If Value < Me._Min Then
                    Value = _Min
                ElseIf Value > Me._Max Then
                    Value = _Max
                End If
            Else
                If Value > 30000000 Then
                    ' The current time in packed form: the 14-digit yyyyMMddHHmmss string divided
                    ' by 10^6 moves HHmmss behind the point.
                    Value = CDec(Now.ToString("yyyyMMddHHmmss")) / 1000000
                End If
                If Value < 0 Then
                    Value = 0
                End If
            End If
            ' Assigning the current value again does nothing, so no change event is raised. Key,
            ' menu and step actions in this class write _Val directly and do not pass through this
            ' setter.
            If Value <> Me._Val Then
                Me._Val = Value
                Me._ValueChange()
            End If
        End Set
    End Property

    Public Property ValueOnEnter() As ENumValueOnEnter
        Get
            Return _ValEnt
        End Get
        Set(ByVal Value As ENumValueOnEnter)
            Me._ValEnt = Value
            Me._StatusChange()
        End Set
    End Property

    Public Property Maximum() As Decimal
        Get
            Return _Max
        End Get
        Set(ByVal Value As Decimal)
            ' A maximum below Minimum is raised to Minimum, so Minimum <= Maximum holds after the
            ' call.
            If Value < Me._Min Then Value = _Min
            Me._Max = Value
            If Me._InpTyp = EnumInputType.数値 Then
                Me._TT.SetToolTip(_B_Up, "Max " + Me._Max.ToString)
            Else
                Me._TT.SetToolTip(_B_Up, "")
            End If
            ' In number mode a value above the new maximum is pulled down to it, and StatusChanged
            ' is raised.
            If Me._InpTyp = EnumInputType.数値 AndAlso Value < Me._Val Then
                Me._Val = Me._Max
                Me._StatusChange()
            End If
        End Set
    End Property

    Public Property Minimum() As Decimal
        Get
            Return _Min
        End Get
        Set(ByVal Value As Decimal)
            ' A minimum above Maximum is lowered to Maximum, so Minimum <= Maximum holds after the
            ' call.
            If Value > Me._Max Then Value = _Max
            Me._Min = Value
            If Me._InpTyp = EnumInputType.数値 Then
                Me._TT.SetToolTip(_B_Dn, "Min " + Me._Min.ToString)
            Else
                Me._TT.SetToolTip(_B_Dn, "")
            End If
            ' In number mode a value below the new minimum is raised to it, and StatusChanged is
            ' raised.
            If Me._InpTyp = EnumInputType.数値 AndAlso Value > Me._Val Then
                Me._Val = Me._Min
                Me._StatusChange()
            End If
        End Set
    End Property

    Public Property Increment() As Decimal
        Get
            Return _Inc
        End Get
        Set(ByVal Value As Decimal)
            ' This value is used for a step only in number mode with AutoIncrement off; otherwise
            ' _ModInc replaces it from the cursor position before each step.
            Me._Inc = Value
            Me._StatusChange()
        End Set
    End Property

    Public Property Preset() As Decimal
        Get
            ' Date layouts have no preset: the getter reports 0, and the setter stores 0 without
            ' raising StatusChanged.
            If Me._InpTyp = EnumInputType.数値 Then
                Return _Preset
            Else
                Return 0
            End If
        End Get
        Set(ByVal Value As Decimal)
            If Me._InpTyp = EnumInputType.数値 Then
                Me._Preset = Value
                Me._StatusChange()
            Else
                Me._Preset = 0
            End If
        End Set
    End Property

    Public Property AutoIncrement() As Boolean
        Get
            Return _AutoInc
        End Get
        Set(ByVal Value As Boolean)
            ' When on, the number-mode step is the place value of the digit under the cursor, as
            ' worked out by _ModInc. Date layouts step per field whatever this is set to.
            Me._AutoInc = Value
            Me._StatusChange()
        End Set
    End Property

    Public Property InsertMode() As Boolean
        Get
            Return _InsMode
        End Get
        Set(ByVal Value As Boolean)
            Dim _DRst As Integer

            Me._InsMode = Value

            ' Insert mode is accepted only in number mode with AllowKeyInput on; in any other case
            ' the request falls back to overwrite.
            If _InpTyp = EnumInputType.数値 AndAlso _KeyInp = True Then
                _DRst = 0
            Else
                _DRst = 1
            End If

            If _DRst Then
                Me._InsMode = False
            End If
            Me._StatusChange()
            ' _ValueChange re-colors the character under the cursor: foreground color in insert
            ' mode, SelectionColor in overwrite mode.
            Me._ValueChange()
        End Set
    End Property

    Public Property AllowKeyInput() As Boolean
        Get
            Return _KeyInp
        End Get
        Set(ByVal Value As Boolean)
            Dim _DRst As Integer

            ' Turning key input off also forces overwrite mode, by the same rule as InsertMode.
            ' With it off, the digit keys are ignored and the numeric-pad plus and minus keys step
            ' the value instead.
            Me._KeyInp = Value

            If _InpTyp = EnumInputType.数値 AndAlso _KeyInp = True Then
                _DRst = 0
            Else
                _DRst = 1
            End If

            If _DRst Then
                Me._InsMode = False
            End If
            Me._StatusChange()
            Me._ValueChange()
        End Set
    End Property

    Public Property CulletPositionOnEnter() As ENumCulletPosOnEnter
        Get
            Return _CulEnt
        End Get
        Set(ByVal Value As ENumCulletPosOnEnter)
            Me._CulEnt = Value
            ' 自動 puts the cursor at the end in insert mode and at the start in overwrite mode.
            ' Only _CurPos changes here; the text box follows on the next _ValueChange or Enter.
            If Me._CulEnt = ENumCulletPosOnEnter.自動 Then
                If Me._InsMode = True Then
                    Me._CurPos = Me._Text.Length
                Else
                    Me._CurPos = 0
                End If
            End If
            Me._StatusChange()
        End Set
    End Property

    Public Property ThousandsSeparator() As Boolean
        Get
            Return _Sep
        End Get
        Set(ByVal Value As Boolean)
            ' _ValueChange switches the format between 0 and #,0, so 1234 shows as 1,234. The
            ' separator menu item toggles the same field.
            Me._Sep = Value
            Me._StatusChange()
            Me._ValueChange()
        End Set
    End Property

    Public Property DecimalPlaces() As Integer
        Get
            Return _Dec
        End Get
        Set(ByVal Value As Integer)
            ' Sets how many zeros follow the point in the format _ValueChange builds, so 2 gives
            ' 0.00. It also sets how many digits from the right _DirectInput treats as the
            ' fraction when it puts the point back.
            Me._Dec = Value
            Me._StatusChange()
            Me._ValueChange()
        End Set
    End Property

    Public Property PaddingZeroLength() As Integer
        Get
            Return _Pad
        End Get
        Set(ByVal Value As Integer)
            ' Minimum count of integer digits for non-negative numbers. _ValueChange pads with
            ' leading zeros, so 42 with a length of 5 shows as 00042.
            Me._Pad = Value
            Me._StatusChange()
            Me._ValueChange()
        End Set
    End Property

    Public Shadows Property TextAlign() As HorizontalAlignment
        Get
            Return _Align
        End Get
        Set(ByVal Value As HorizontalAlignment)
            ' Applied to the text box now, and again by _ValueChange, which selects the whole text
            ' on every rebuild.
            Me._Align = Value
            Me._TB_UD.SelectionAlignment = Value
            Me._StatusChange()
            Me._ValueChange()
        End Set
    End Property

    Public Property AddButtonColor() As System.Drawing.Color
        Get
            Return _B_Up.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me._B_Up.BackColor = Value
            _StatusChange()
        End Set
    End Property

    Public Property SubButtonColor() As System.Drawing.Color
        Get
            Return Me._B_Dn.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me._B_Dn.BackColor = Value
            Me._StatusChange()
        End Set
    End Property

    Public Property IntDate() As Integer
        Get
            If Me._InpTyp <> EnumInputType.数値 Then
                ' The integer part of the packed value, that is yyyyMMdd as a number; 0 in number
                ' mode.
                Return Int(_Val)
            Else
                Return 0
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Accepts only an 8-digit number in a date layout. It keeps the time fraction of _Val
            ' and splits the digits into year, month and day; any other input is ignored.
            If Me._InpTyp <> EnumInputType.数値 AndAlso Value.ToString.Length = 8 Then
                Me._Val = Value + _Val Mod 1
                Me._ValY = Value.ToString.Substring(0, 4)
                Me._ValMo = Value.ToString.Substring(4, 2)
                Me._ValD = Value.ToString.Substring(6, 2)
                Me._ValueChange()
            End If
        End Set
    End Property

    Public Property IntTime() As Integer
        Get
            If Me._InpTyp <> EnumInputType.数値 Then
                ' The fraction times 10^6 gives HHmmss as an integer, so .134530 returns 134530.
                Return (_Val Mod 1) * 1000000
            Else
                Return 0
            End If
        End Get
        Set(ByVal Value As Integer)
            If Me._InpTyp <> EnumInputType.数値 Then
                ' Replaces the fraction and keeps the date. For example, 93000 becomes .093000,
                ' and its zero-padded string 093000 splits into hour 09, minute 30 and second 00.
                Me._Val = Int(Me._Val) + Value / 1000000
                Me._ValH = Value.ToString("000000").Substring(0, 2)
                Me._ValMi = Value.ToString("000000").Substring(2, 2)
                Me._ValS = Value.ToString("000000").Substring(4, 2)
                Me._ValueChange()
            End If
        End Set
    End Property

    ''' <summary>
    ''' This and the five readers below return the stored field, which _ValueChange keeps in step
    ''' with _Val; in number mode they return 0.
    ''' </summary>
    Public ReadOnly Property Year() As Integer
        Get
            If Me._InpTyp <> EnumInputType.数値 Then
                Return Me._ValY
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property Month() As Integer
        Get
            If Me._InpTyp <> EnumInputType.数値 Then
                Return Me._ValMo
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property Day() As Integer
        Get
            If Me._InpTyp <> EnumInputType.数値 Then
                Return Me._ValD
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property Hour() As Integer
        Get
            If Me._InpTyp <> EnumInputType.数値 Then
                Return Me._ValH
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property Minute() As Integer
        Get
            If Me._InpTyp <> EnumInputType.数値 Then
                Return Me._ValMi
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property Second() As Integer
        Get
            If Me._InpTyp <> EnumInputType.数値 Then
                Return Me._ValS
            Else
                Return 0
            End If
        End Get
    End Property

    Public Property SelectionColor() As Color
        Get
            Return _SCol
        End Get
        Set(ByVal Value As Color)
            ' Used by _ValueChange only for the character under the cursor, and only in overwrite
            ' mode.
            Me._SCol = Value
            Me._StatusChange()
        End Set
    End Property

    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal Value As Color)
            MyBase.BackColor = Value
            Me._BCol = Value
            Me._TB_UD.BackColor = Me._BCol
            Me._StatusChange()
        End Set
    End Property

    Public Overrides Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal Value As Font)
            MyBase.Font = Value
            ' _Font becomes the digit font that _ValueChange applies, while the small font for
            ' other characters is left as it is. _MakRgn then refits the split and the buttons.
            Me._Font = Value
            Me._TB_UD.Font = Me._Font
            Me._StatusChange()
            Me._MakRgn()
        End Set
    End Property

    Public Overrides Property ForeColor() As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal Value As Color)
            MyBase.ForeColor = Value
            Me._FCol = Value
            Me._TB_UD.ForeColor = Me._FCol
            Me._StatusChange()
        End Set
    End Property

    Public Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Visible = Value
            Me._StatusChange()
        End Set
    End Property

    ''' <summary>
    ''' Read-only copy of what the text box shows, including the leading space in number mode and
    ''' the unit characters in date layouts.
    ''' </summary>
    Public ReadOnly Property Text() As String
        Get
            Return _Text
        End Get
    End Property

    Public Shadows Property AutoSize() As Boolean
        Get
            Return _AutoSize
        End Get
        Set(ByVal Value As Boolean)
            MyBase.AutoSize = Value
            Me._AutoSize = Value
            Me._StatusChange()
        End Set
    End Property

    Public Sub New()
        ' Fonts and colors are set before InitializeComponent and later pushed through the
        ' property setters, so the text box receives them.
        Me._Font = New Font("MS UI Gothic", 11, FontStyle.Bold)
        Me._SFont = New Font("MS UI Gothic", 8, FontStyle.Bold)
        Me._BCol = System.Drawing.SystemColors.Window
        Me._FCol = System.Drawing.SystemColors.WindowText
        Me._SCol = Color.RoyalBlue
        Me._Align = HorizontalAlignment.Right
        Me._PrvAlign = HorizontalAlignment.Left

        Try
            'この呼び出しは、Windows フォーム デザイナーで必要です。
            Me.InitializeComponent()

            ' Every field the setters below read is set before them: the InputType setter reads
            ' _KeyInp for the insert rule and _Max and _Min for the tooltips.
            Me._Sep = False
            Me._AutoInc = True
            Me._InsMode = False
            Me._AutoSize = False
            Me._KeyInp = True
            Me._InpTyp = EnumInputType.数値
            Me._CulEnt = ENumCulletPosOnEnter.保持
            Me._ValEnt = ENumValueOnEnter.保持
            Me._Inc = 1
            Me._Max = 999999
            Me._Min = -999999
            Me._Dec = 0
            Me._Pad = 0
            Me._Preset = 0
            Me._ValY = 0
            Me._ValMo = 0
            Me._ValD = 0
            Me._ValH = 0
            Me._ValMi = 0
            Me._ValS = 0
            Me._Val = 0
            ' _Text must not be Nothing before the first _ValueChange, which reads _Text.Length to
            ' keep the cursor's distance from the right end.
            Me._Text = "0"
            ' Re-assigning the current mode runs the InputType setter for its side effects: number
            ' tooltips and menu, value 0, and the first text rebuild.
            Me.InputType = Me._InpTyp
            ' Assigning through Font, ForeColor and BackColor copies each value into the text box;
            ' Font also refits the buttons.
            Me.Font = Me._Font
            Me.ForeColor = Me._FCol
            Me.BackColor = Me._BCol
            Me.SelectionColor = Me._SCol
            Me.AutoSize = False
            Me._MakRgn()
        Catch ex As Exception
            ' Any failure during construction is only passed to _LogOut, which writes nothing
            ' outside DEBUG builds.
            Me._LogOut(ex)
        End Try
    End Sub


#End Region

#Region " 独自メソッド "
    ''' <summary>
    ''' Steps the value up once. Number mode adds _Inc and wraps to Minimum when the result would
    ''' pass Maximum. Date layouts add _Inc to the field at the cursor; when that field would pass
    ''' its bound, they reset it to its lowest value and retry with one unit of the next larger
    ''' field.
    ''' </summary>
    Private Sub _ValueUp(ByVal _Src As String)
        ' _ZnVal holds the current value of the field being stepped.
        Dim _ZnVal As Decimal

        Try
            ' カーソル位置の取得
            Me._CurPos = Me._TB_UD.SelectionStart

            ' With AutoIncrement on in number mode, the step comes from the digit under the cursor
            ' and overwrites the Increment property. Date stepping always takes _Inc, _ZnBase and
            ' _ZnMax from _ModInc, whatever AutoIncrement is.
            If Me._InpTyp <> EnumInputType.数値 OrElse Me._AutoInc = True Then Me._ModInc()
            ' Number mode example: with Maximum 999999 and step 1, 999998 becomes 999999, and the
            ' next step wraps to Minimum and raises ValueOver.
            If Me._InpTyp = EnumInputType.数値 Then
                ' 数値モード
                If Me._Val <= Me._Max - Me._Inc Then
                    Me._Val = Me._Val + Me._Inc
                Else
                    Me._Val = Me._Min
                    RaiseEvent ValueOver(Me, New EventArgs)
                End If
                Me._ValueChange()
            Else
                ' 時刻モード
                Do While True
                    ' The year has no field above it, so it is the whole integer part divided by
                    ' 10000. Every other field is the last two digits of Int(_Val / _ZnBase): with
                    ' minutes 45 at base 0.0001, the shifted integer ends in 45, and subtracting
                    ' its hundreds leaves 45.
                    If Me._ZnBase >= 10000 Then
                        _ZnVal = Int(Me._Val / Me._ZnBase)
                    Else
                        _ZnVal = Int(Me._Val / Me._ZnBase) - Int(Me._Val / (Me._ZnBase * 100)) * 100
                    End If
                    ' Each attempt starts uncolored; only a rejected step of a day or more sets
                    ' the flag again.
                    Me._DateErr = False
                    ' The step fits when the field plus _Inc / _ZnBase units stays within _ZnMax.
                    ' Minutes 45 stepped by ten (0.001 / 0.0001 = 10) pass because 45 <= 49;
                    ' minutes 55 do not, and go to the carry branch.
                    If _ZnVal <= Me._ZnMax - Me._Inc / Me._ZnBase Then
                        ' 他の桁で繰り上がり無し
                        If Me._Inc >= 1 AndAlso Not Me._DateChk(Me._Val + Me._Inc) Then
                            ' Only steps of a day or more reach _DateChk; time steps are never
                            ' date-checked. When the target is invalid and the day is 31, the day
                            ' walks back until the target is valid, stopping at 28 at the latest.
                            ' For example, day 31 stepped one month into a 30-day month lands on
                            ' day 30.
                            If Int(Me._Val Mod 100) = 31 Then
                                ' 31日は移動先の月末まで戻す (2月は28日か29日)
                                Do
                                    Me._Val = Me._Val - 1
                                Loop Until Int(Me._Val Mod 100) = 28 OrElse Me._DateChk(Me._Val + Me._Inc)
                            Else
                                ' Any other invalid target is applied anyway and shown in red. For
                                ' example, day 30 stepped up by one day in a 30-day month becomes
                                ' day 31 in red.
                                Me._DateErr = True
                            End If
                        End If
                        Me._Val = Me._Val + Me._Inc
                        Me._ValueChange()
                        Exit Do
                    Else
                        ' Carry: the field is reset to its lowest value (1 for year, month and
                        ' day, 0 for the time fields), and the rest of the step is dropped. So
                        ' minutes 55 plus ten give minutes 00 with the hour one up.
                        If Me._ZnBase >= 1 Then
                            Me._Val = Me._Val - (_ZnVal - 1) * Me._ZnBase
                        Else
                            Me._Val = Me._Val - _ZnVal * Me._ZnBase
                        End If
                        ' The next pass steps the next larger field by one unit: its place value
                        ' is 100 times the current one, and _ZnMax is updated to match. Day 31 of
                        ' month 12 plus one day thus becomes day 01 of month 01, with the year one
                        ' up.
                        Me._Inc = Me._ZnBase * 100
                        Me._ZnBase = Me._ZnBase * 100

                        ' 各桁の最大値の設定
                        If Me._ZnBase = 10000 Then
                            Me._ZnMax = 3000
                        ElseIf Me._ZnBase = 100 Then
                            Me._ZnMax = 12
                        ElseIf Me._ZnBase = 1 Then
                            Me._ZnMax = 31
                        ElseIf Me._ZnBase = 0.01D Then
                            Me._ZnMax = 23
                        ElseIf Me._ZnBase = 0.0001D Then
                            Me._ZnMax = 59
                        ElseIf Me._ZnBase = 0.000001D Then
                            Me._ZnMax = 59
                        End If
                    End If
                Loop
            End If

        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Steps the value down once, mirroring _ValueUp. Number mode subtracts _Inc and wraps to
    ''' Maximum with ValueUnder when the result would fall below Minimum. Date layouts borrow from
    ''' the next larger field when the field at the cursor would drop below its lowest value.
    ''' </summary>
    Private Sub _ValueDown(ByVal _Src As String)
        Dim _ZnMin As Decimal
        Dim _ZnVal As Decimal

        Try
            ' カーソル位置の取得
            Me._CurPos = Me._TB_UD.SelectionStart

            If Me._InpTyp <> EnumInputType.数値 OrElse Me._AutoInc = True Then Me._ModInc()
            ' Number mode example: with Minimum -999999 and step 1, -999998 becomes -999999, and
            ' the next step wraps to Maximum.
            If Me._InpTyp = EnumInputType.数値 Then
                ' 数値モード
                If Me._Val >= Me._Min + Me._Inc Then
                    Me._Val = Me._Val - Me._Inc
                Else
                    Me._Val = Me._Max
                    RaiseEvent ValueUnder(Me, New EventArgs)
                End If
                Me._ValueChange()

            Else
                ' 時刻モード
                Do While True
                    If Me._ZnBase >= 10000 Then
                        _ZnVal = Int(Me._Val / Me._ZnBase)
                    Else
                        _ZnVal = Int(Me._Val / Me._ZnBase) - Int(Me._Val / (Me._ZnBase * 100)) * 100
                    End If

                    ' _ZnMin is the lowest legal field value: 1 for year, month and day, 0 for
                    ' hour, minute and second.
                    If Me._ZnBase >= 1 Then
                        _ZnMin = 1
                    Else
                        _ZnMin = 0
                    End If
                    Me._DateErr = False
                    ' The step fits when the field keeps at least _ZnMin after losing _Inc / _ZnBase
                    ' units.
                    If _ZnVal >= _ZnMin + Me._Inc / Me._ZnBase Then
                        ' As when stepping up, only steps of a day or more are date-checked. For
                        ' example, day 31 stepped one month back into a 30-day month walks back to
                        ' day 30, stopping at 28 at the latest.
                        If Me._Inc >= 1 AndAlso Not Me._DateChk(Me._Val - Me._Inc) Then
                            If Int(Me._Val Mod 100) = 31 Then
                                ' 31日は移動先の月末まで戻す (2月は28日か29日)
                                Do
                                    Me._Val = Me._Val - 1
                                Loop Until Int(Me._Val Mod 100) = 28 OrElse Me._DateChk(Me._Val - Me._Inc)
                            Else
                                ' Other invalid targets are applied and painted red.
                                Me._DateErr = True
                            End If
                        End If
                        Me._Val = Me._Val - Me._Inc
                        Me._ValueChange()
                        Exit Do
                    Else
                        ' Borrow: the field is set to its bound (month 12, day 31, hour 23, minute
                        ' or second 59), and the next pass steps the next larger field down by one
                        ' unit. Day 01 of month 05 minus one day therefore sets day 31, then the
                        ' walk back makes it day 30 of month 04. Day 01 of month 01 becomes day 31
                        ' of month 12, one year earlier.
                        Me._Val = Me._Val - (_ZnVal - Me._ZnMax) * Me._ZnBase
                        Me._Inc = Me._ZnBase * 100
                        Me._ZnBase = Me._ZnBase * 100

                        ' 各桁の最大値の設定
                        If Me._ZnBase = 10000 Then
                            Me._ZnMax = 3000
                        ElseIf Me._ZnBase = 100 Then
                            Me._ZnMax = 12
                        ElseIf Me._ZnBase = 1 Then
                            Me._ZnMax = 31
                        ElseIf Me._ZnBase = 0.01D Then
                            Me._ZnMax = 23
                        ElseIf Me._ZnBase = 0.0001D Then
                            Me._ZnMax = 59
                        ElseIf Me._ZnBase = 0.000001D Then
                            Me._ZnMax = 59
                        End If
                    End If
                Loop
            End If

        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds _Text from _Val, writes it into the text box with redraw suspended and restyles it
    ''' one character at a time. It then places and highlights the cursor and raises ValueChanged or
    ''' DateTimeChanged. Value edits, cursor moves and most display settings end here.
    ''' </summary>
    Private Sub _ValueChange()
        Dim _Fmt As String
        Dim _Str As String
        Dim _Len As Integer
        Dim _RvsPos As Integer
        Dim _Idx As Integer
        Dim _e As ValueChangedEventArgs
        Dim _eDT As DateTimeChangedEventArgs

        Try
            If Me._Skip = True Then Return

            ' The guard stays set until the text box is restyled, so a call arriving in between
            ' returns at once instead of rebuilding mid-update.
            Me._Skip = True
            ' カーソル位置外れ防止に右から調整
            _RvsPos = Me._Text.Length - Me._CurPos

            If Me._InpTyp = EnumInputType.数値 Then
                ' 数値モード
                _Fmt = "0"
                ' Format example: with separators on and DecimalPlaces 2 the format is #,0.00, so
                ' 1234.5 shows as 1,234.50.
                If Me._Sep = True Then _Fmt = "#,0"
                If Me._Dec > 0 Then
                    _Fmt = _Fmt + "."
                    For _Idx = 1 To Me._Dec
                        _Fmt = _Fmt + "0"
                    Next
                End If

                Me._Text = Trim(Me._Val.ToString(_Fmt))

                ' Zero padding counts integer digits only and skips negative values. With a length
                ' of 6, separators on and a value of 1234, "1,234" is padded to "001,234"; the
                ' added zeros get no separators.
                If Int(Me._Val).ToString.Length < Me._Pad AndAlso Me._Val >= 0 Then
                    Me._Text = Me._Text.PadLeft(Me._Text.Length + Me._Pad - Int(Me._Val).ToString.Length, "0"c)
                End If
                ' The leading space becomes part of _Text. _DirectInput drops it when collecting
                ' digits, while _ModInc treats it as the next higher digit place, so stepping with
                ' the cursor on it in " 5" adds 10.
                Me._Text = " " + Me._Text

            Else
                ' 時刻モード
                Me._ValY = CInt(Int(Me._Val / 10000))
                ' Field split of the packed value: Int(_Val / 10000) is the year, and the next two
                ' pairs of integer digits are the month and day. Multiplying _Val by 100, 10^4 and
                ' 10^6 shifts the hour, minute and second in front of the point.
                Me._ValMo = CInt((Int(Me._Val / 100) Mod 100))
                Me._ValD = CInt(Int(Me._Val Mod 100))
                Me._ValH = CInt(Int(Me._Val * 100 Mod 100))
                Me._ValMi = CInt(Int(Me._Val * 10000 Mod 100))
                Me._ValS = CInt(Int(Me._Val * 1000000 Mod 100))

                ' Each layout shows only its own fields, zero-padded to two digits (four for the
                ' year) and separated by unit characters. The text length is therefore fixed per
                ' layout, which the position tables in _ModInc rely on.
                Select Case Me._InpTyp
                    Case EnumInputType.年月日時分秒
                        Me._Text = Me._ValY.ToString("0000") + "年" + Me._ValMo.ToString("00") + "月" + Me._ValD.ToString("00") + "日" + Me._ValH.ToString("00") + "時" + Me._ValMi.ToString("00") + "分" + Me._ValS.ToString("00") + "秒"

                    Case EnumInputType.年月日時分
                        Me._Text = Me._ValY.ToString("0000") + "年" + Me._ValMo.ToString("00") + "月" + Me._ValD.ToString("00") + "日" + Me._ValH.ToString("00") + "時" + Me._ValMi.ToString("00") + "分"

                    Case EnumInputType.年月日時
                        Me._Text = Me._ValY.ToString("0000") + "年" + Me._ValMo.ToString("00") + "月" + Me._ValD.ToString("00") + "日" + Me._ValH.ToString("00") + "時"

                    Case EnumInputType.年月日
                        Me._Text = Me._ValY.ToString("0000") + "年" + Me._ValMo.ToString("00") + "月" + Me._ValD.ToString("00") + "日"

                    Case EnumInputType.年月
                        Me._Text = Me._ValY.ToString("0000") + "年" + Me._ValMo.ToString("00") + "月"

                    Case EnumInputType.月日
                        Me._Text = Me._ValMo.ToString("00") + "月" + Me._ValD.ToString("00") + "日"

                    Case EnumInputType.時分秒
                        Me._Text = Me._ValH.ToString("00") + "時" + Me._ValMi.ToString("00") + "分" + Me._ValS.ToString("00") + "秒"

                    Case EnumInputType.時分
                        Me._Text = Me._ValH.ToString("00") + "時" + Me._ValMi.ToString("00") + "分"

                    Case EnumInputType.分秒
                        Me._Text = Me._ValMi.ToString("00") + "分" + Me._ValS.ToString("00") + "秒"

                End Select

            End If

            ' Redraw is suspended while the text is replaced and restyled, so the many selection
            ' changes below are not painted one by one.
            BeginControlUpdate(Me._TB_UD)

            Me._TB_UD.Text = Me._Text

            ' 表示文字の判定
            For _Idx = 0 To Me._Text.Length - 1
                ' 0番からカーソル位置で成形
                _Len = Me._Text.Length - _Idx - 1
                ' Walks from the last character to the first, selecting each one in turn. Digits,
                ' sign, separators, point and the leading space get the main font; every other
                ' character, such as a date unit, gets the small font.
                Me._TB_UD.SelectionStart = _Len
                Me._TB_UD.SelectionLength = 1
                _Str = Me._Text.Substring(_Len, 1)
                If _Str = "0" OrElse _Str = "1" OrElse _Str = "2" OrElse _Str = "3" OrElse _Str = "4" OrElse _Str = "5" OrElse _Str = "6" OrElse _Str = "7" OrElse _Str = "8" OrElse _Str = "9" OrElse _Str = "-" OrElse _Str = "," OrElse _Str = "." OrElse _Str = " " Then
                    Me._TB_UD.SelectionFont = Me._Font
                Else
                    Me._TB_UD.SelectionFont = Me._SFont
                End If
            Next
            ' The whole text then gets the alignment and one color: red when the last date step
            ' was rejected by _DateChk, otherwise the foreground color.
            Me._TB_UD.SelectionStart = 0
            Me._TB_UD.SelectionLength = Me._Text.Length
            Me._TB_UD.SelectionAlignment = Me._Align
            If Me._DateErr = True Then
                Me._TB_UD.SelectionColor = Color.Red
            Else
                Me._TB_UD.SelectionColor = Me._FCol
            End If
            ' Example: a cursor on the last 9 of " 999" is one place from the right end; after
            ' stepping to " 1,000" it is again one place from the right, on the last 0.
            Me._CurPos = Me._Text.Length - _RvsPos
            If Me._CurPos < 0 Then Me._CurPos = 0
            If Me._CurPos >= Me._Text.Length Then Me._CurPos = Me._Text.Length
            ' カーソル位置をカンマには置かない仕様
            If Me._CurPos < Me._Text.Length AndAlso (Me._Text.Substring(Me._CurPos, 1) = "," OrElse Me._Text.Substring(Me._CurPos, 1) = ".") Then
                ' The point is skipped in the same way, so the cursor lands on the digit after it.
                Me._CurPos += 1
            End If
            Me._TB_UD.SelectionStart = Me._CurPos
            ' The character under the cursor is marked by color rather than by a selection:
            ' foreground color in insert mode, SelectionColor in overwrite mode. A cursor at the
            ' end marks nothing, and the selection is collapsed again afterwards.
            If Me._CurPos < Me._Text.Length Then
                Me._TB_UD.SelectionLength = 1
                If Me._InsMode = True Then
                    Me._TB_UD.SelectionColor = Me._FCol
                Else
                    Me._TB_UD.SelectionColor = Me._SCol
                End If
            End If
            Me._TB_UD.SelectionLength = 0

            EndControlUpdate(Me._TB_UD)

            ' The guard is cleared before the events, so a handler that changes a property can
            ' rebuild the text again.
            Me._Skip = False

            ' ValueChanged is raised by every call that gets this far, including cursor moves that
            ' leave the value unchanged.
            If Me._InpTyp = EnumInputType.数値 Then
                ' 数値モード
                _e = New ValueChangedEventArgs()
                _e.Value = Me._Val
                RaiseEvent ValueChanged(Me, _e)
            Else
                ' 時刻モード
                _eDT = New DateTimeChangedEventArgs()
                _eDT.Text = Me._Text
                _eDT.Value = Me._Val
                ' Fields the layout does not show are reported as 0, and DateTime as
                ' Date.MinValue.
                _eDT.DateTime = Date.MinValue
                _eDT.IntDate = 0
                _eDT.IntTime = 0
                _eDT.Year = 0
                _eDT.Month = 0
                _eDT.Day = 0
                _eDT.Hour = 0
                _eDT.Minute = 0
                _eDT.Second = 0
                If Me._InpTyp = EnumInputType.年月日時分秒 Then
                    ' DateTime is filled only for layouts with year, month and day, and only when
                    ' IsDate accepts the displayed text. DateValue keeps only the date part, so
                    ' the time stays at midnight.
                    If IsDate(Me._Text) = True Then _eDT.DateTime = DateValue(Me._Text)
                    _eDT.IntDate = Me._ValY * 10000 + Me._ValMo * 100 + Me._ValD
                    _eDT.IntTime = Me._ValH * 10000 + Me._ValMi * 100 + Me._ValS
                    _eDT.Year = Me._ValY
                    _eDT.Month = Me._ValMo
                    _eDT.Day = Me._ValD
                    _eDT.Hour = Me._ValH
                    _eDT.Minute = Me._ValMi
                    _eDT.Second = Me._ValS
                ElseIf Me._InpTyp = EnumInputType.年月日時分 Then
                    If IsDate(Me._Text) = True Then _eDT.DateTime = DateValue(Me._Text)
                    _eDT.IntDate = Me._ValY * 10000 + Me._ValMo * 100 + Me._ValD
                    _eDT.IntTime = Me._ValH * 10000 + Me._ValMi * 100
                    _eDT.Year = Me._ValY
                    _eDT.Month = Me._ValMo
                    _eDT.Day = Me._ValD
                    _eDT.Hour = Me._ValH
                    _eDT.Minute = Me._ValMi
                ElseIf Me._InpTyp = EnumInputType.年月日時 Then
                    If IsDate(Me._Text) = True Then _eDT.DateTime = DateValue(Me._Text)
                    _eDT.IntDate = Me._ValY * 10000 + Me._ValMo * 100 + Me._ValD
                    _eDT.IntTime = Me._ValH * 10000
                    _eDT.Year = Me._ValY
                    _eDT.Month = Me._ValMo
                    _eDT.Day = Me._ValD
                    _eDT.Hour = Me._ValH
                ElseIf Me._InpTyp = EnumInputType.年月日 Then
                    If IsDate(Me._Text) = True Then _eDT.DateTime = DateValue(Me._Text)
                    _eDT.IntDate = Me._ValY * 10000 + Me._ValMo * 100 + Me._ValD
                    _eDT.Year = Me._ValY
                    _eDT.Month = Me._ValMo
                    _eDT.Day = Me._ValD
                ElseIf Me._InpTyp = EnumInputType.年月 Then
                    ' Year-month keeps the yyyyMMdd positions with day 00, so month 03 adds 300 to
                    ' the year times 10000.
                    _eDT.IntDate = Me._ValY * 10000 + Me._ValMo * 100
                    _eDT.Year = Me._ValY
                    _eDT.Month = Me._ValMo
                ElseIf Me._InpTyp = EnumInputType.月日 Then
                    ' Month-day has no year, so IntDate is just MMdd.
                    _eDT.IntDate = Me._ValMo * 100 + Me._ValD
                    _eDT.Month = Me._ValMo
                    _eDT.Day = Me._ValD
                ElseIf Me._InpTyp = EnumInputType.時分秒 Then
                    _eDT.IntTime = Me._ValH * 10000 + Me._ValMi * 100 + Me._ValS
                    _eDT.Hour = Me._ValH
                    _eDT.Minute = Me._ValMi
                    _eDT.Second = Me._ValS
                ElseIf Me._InpTyp = EnumInputType.時分 Then
                    _eDT.IntTime = Me._ValH * 10000 + Me._ValMi * 100
                    _eDT.Hour = Me._ValH
                    _eDT.Minute = Me._ValMi
                ElseIf Me._InpTyp = EnumInputType.分秒 Then
                    ' Minute-second reports IntTime as mmss, without an hour.
                    _eDT.IntTime = Me._ValMi * 100 + Me._ValS
                    _eDT.Minute = Me._ValMi
                    _eDT.Second = Me._ValS
                End If
                RaiseEvent DateTimeChanged(Me, _eDT)
            End If

        Catch ex As Exception
            Me._LogOut(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Applies one typed key to the digits of the display. Characters accepted by _NumChk, except
    ''' the point, are split at the cursor into _Bak (before) and _Sel (from the cursor on);
    ''' separators, the space and unit characters drop out. The new digit string is parsed with
    ''' CDec, and when DecimalPlaces is set the point is put back that many places from the right.
    ''' In a date mode the digits go back into the packed form; fields the type does not show keep
    ''' their values. In number mode the result is held to Minimum..Maximum.
    ''' </summary>
    Private Sub _DirectInput(ByVal _Key As String)
        Dim _Idx As Integer
        Dim _Bak As String
        Dim _Str As String
        Dim _Sel As String
        Dim _Ins As Boolean
        Dim _Tmp As String

        Try
            ' カーソル位置
            _Ins = Me._InsMode

            _Bak = ""
            _Sel = ""
            ' Example: " 1,234" with the cursor on 3 (index 4) gives _Bak "12" and _Sel "34"; the
            ' space and the separator are dropped.
            For _Idx = 0 To Me._Text.Length - 1
                _Str = Me._Text.Substring(_Idx, 1)
                If Me._NumChk(_Str) = True AndAlso _Str <> "." Then
                    If _Idx < Me._CurPos Then
                        _Bak = _Bak + _Str
                    Else
                        _Sel = _Sel + _Str
                    End If
                End If
            Next

            ' In number mode typing at the end of the text always inserts, which makes entry
            ' calculator-like. With DecimalPlaces 2, " 0.00" plus 5 gives "0005", then 0.05. Date
            ' text is always overwritten, so a digit typed at its end has nothing to replace.
            If Me._InpTyp <> EnumInputType.数値 Then
                _Ins = False
            ElseIf Me._CurPos = Me._Text.Length Then
                ' 最後では置き換え
                _Ins = True
            End If

            ' Delete removes the first digit of _Sel, the one under the cursor; it is ignored in
            ' date layouts and at the end of the text. For example, " 123" with the cursor on 2
            ' becomes 13.
            If _Key = "Del" Then
                If Me._InpTyp = EnumInputType.数値 AndAlso Me._CurPos < Me._Text.Length Then
                    _Tmp = _Bak + _Sel.Substring(1)
                    ' DecimalPlaces counts from the right: with 2 and the digits 12345, the string
                    ' becomes 123.45.
                    If Me._Dec > 0 AndAlso Not _Tmp.Contains(".") Then
                        _Tmp = _Tmp.Insert(_Tmp.Length - Me._Dec, ".")
                    End If
                    Me._Val = CDec(_Tmp)
                Else
                    Return
                End If
            ElseIf _Key = "Back" Then
                ' Backspace removes the last digit of _Bak, the one left of the cursor; it is
                ' ignored in date layouts and at position 0.
                If Me._InpTyp = EnumInputType.数値 AndAlso Me._CurPos > 0 Then
                    _Tmp = _Bak.Substring(0, _Bak.Length - 1) + _Sel
                    If Me._Dec > 0 AndAlso Not _Tmp.Contains(".") Then
                        _Tmp = _Tmp.Insert(_Tmp.Length - Me._Dec, ".")
                    End If
                    Me._Val = CDec(_Tmp)
                Else
                    Return
                End If
            ElseIf Me._InpTyp = EnumInputType.数値 AndAlso _Key = "-" Then
                ' This only adds a minus sign; a second "-" does nothing. F5 and the menu flip the
                ' sign. The sign goes before the display's digits, and the point is put back as for
                ' Delete and Backspace.
                If Me._Text.Contains("-") = False Then
                    _Tmp = "-" + _Bak + _Sel
                    If Me._Dec > 0 AndAlso Not _Tmp.Contains(".") Then
                        _Tmp = _Tmp.Insert(_Tmp.Length - Me._Dec, ".")
                    End If
                    Me._Val = CDec(_Tmp)
                Else
                    Return
                End If
            ElseIf _Key = "." Then
                ' The point is accepted only when the text has none, which with the formats
                ' _ValueChange builds means DecimalPlaces is 0. It goes in at the cursor, and in
                ' overwrite mode it replaces the digit there.
                If Me._InpTyp = EnumInputType.数値 AndAlso Me._Text.Contains(".") = False Then
                    If _Ins = True Then
                        Me._Val = CDec(_Bak + _Key + _Sel)
                    Else
                        Me._Val = CDec(_Bak + _Key + _Sel.Substring(1))
                    End If
                Else
                    Return
                End If
            Else
                ' Overwrite example: " 123" with the cursor on 2 and key 9 gives 193; insert gives
                ' 1923.
                If _Ins = True Then
                    _Tmp = _Bak + _Key + _Sel
                Else
                    _Tmp = _Bak + _Key + _Sel.Substring(1)
                End If
                If Me._InpTyp <> EnumInputType.数値 Then
                    ' 日付: 表示の数字を yyyyMMddHHmmss の該当位置に戻し、表示されない桁は現在の値のまま
                    _Str = (Me._Val * 1000000).ToString("00000000000000")
                    ' Start of the shown digits in the 14-character string, indexed by the enum
                    ' value: 0 for the layouts that begin with the year, 4 for month-day, 8 for
                    ' hour-minute and hour-minute-second, 10 for minute-second. In hour-minute,
                    ' "13時45分" with 2 typed over the 4 gives 1325, which replaces the four HHmm
                    ' characters from index 8.
                    _Idx = {0, 0, 0, 0, 0, 0, 4, 8, 8, 10}(Me._InpTyp)
                    ' Dividing by 10^6 turns the edited yyyyMMddHHmmss back into the packed form.
                    Me._Val = CDec(_Str.Remove(_Idx, _Tmp.Length).Insert(_Idx, _Tmp)) / 1000000
                Else
                    If Me._Dec > 0 Then _Tmp = _Tmp.Insert(_Tmp.Length - Me._Dec, ".")
                    Me._Val = CDec(_Tmp)
                End If
            End If
            ' 数値モードは最小値から最大値の範囲に収める
            If Me._InpTyp = EnumInputType.数値 Then Me._Val = Math.Min(Math.Max(Me._Val, Me._Min), Me._Max)
            ' In overwrite mode the cursor moves one place right. Because _ValueChange keeps the
            ' distance from the right end, overwriting the 2 in " 123" leaves the cursor on 3.
            ' Inserting 9 there gives " 1923" with the cursor still on 2.
            If _Ins = False Then Me._CurPos += 1
            Me._ValueChange()

        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Raises StatusChanged. An exception thrown by a handler is caught here and passed to _LogOut,
    ''' so it does not reach the setter that called.
    ''' </summary>
    Private Sub _StatusChange()
        Try
            RaiseEvent StatusChanged(Me, New EventArgs)
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the step for the next _ValueUp or _ValueDown from the cursor position. In number mode
    ''' this is the place value of the digit under the cursor. In date layouts a fixed table per
    ''' layout gives the field's step, its place value (_ZnBase) and its bound (_ZnMax). It returns
    ''' at once in number mode with AutoIncrement off, so Increment stays in force.
    ''' </summary>
    Private Sub _ModInc()
        Dim _CurPos As Integer
        Dim _DotPos As Integer
        Dim _RegPos As Integer
        Dim _ChkPos As Integer
        Dim _Str As String
        ' The local _Inc and _CurPos shadow the fields of the same names; only the final
        ' assignment in number mode writes the field.
        Dim _Inc As Decimal = 1

        Try
            If Me._AutoInc = False AndAlso Me._InpTyp = EnumInputType.数値 Then
                Return
            End If

            _CurPos = Me._CurPos
            ' A cursor after the last character counts as being on it, so End followed by a step
            ' changes the last digit or field.
            If _CurPos = Me._Text.Length Then _CurPos -= 1

            If Me._InpTyp = EnumInputType.数値 Then
                _DotPos = Me._Text.IndexOf(".")
                ' A cursor on the point counts as being on the first decimal digit.
                If _CurPos = _DotPos Then _CurPos += 1
                ' Right of the point the step is 10 to the minus distance from the point. In "
                ' 12.345" the point is at index 3, so a cursor on 4 (index 5) gives 0.01.
                If _DotPos > -1 AndAlso (_CurPos > _DotPos) Then
                    ' 小数点位置以降
                    For _RegPos = 0 To _CurPos - _DotPos - 1
                        _Inc = _Inc / 10
                    Next
                Else
                    ' Left of the point, each character from the cursor up to the one before the
                    ' units digit multiplies the step by 10, unless it is a separator or the sign.
                    ' In " 1,234" a cursor on 1 counts 3, 2 and 1 and gives 1000. On the leading
                    ' space of " 5" the count gives 10.
                    _RegPos = Me._Text.IndexOf(",")
                    If _CurPos = _RegPos Then _CurPos += 1
                    If _DotPos = -1 Then _DotPos = Me._Text.Length
                    ' A cursor on the units digit, or anywhere right of it before the point, keeps
                    ' the step at 1.
                    If _CurPos < _DotPos - 1 Then
                        For _RegPos = 0 To _DotPos - 2
                            _ChkPos = _DotPos - _RegPos - 2
                            If _ChkPos < _CurPos Then
                                Exit For
                            Else
                                _Str = Me._Text.Substring(_ChkPos, 1)
                                If _Str <> "" AndAlso _Str <> "," AndAlso _Str <> "-" Then _Inc = _Inc * 10
                            End If
                        Next
                    End If
                End If

                Me._Inc = _Inc

            Else
                ' 時刻
                Select Case Me._InpTyp
                    ' Positions follow the fixed layout yyyy年MM月dd日HH時mm分ss秒. Each digit steps its
                    ' own place: index 0 is a thousand years, 5 is ten months, 11 is ten hours.
                    ' Each unit character steps the field to its left by one, like that field's
                    ' units digit.
                    Case EnumInputType.年月日時分秒
                        Select Case _CurPos
                            Case 0
                                Me._Inc = 10000000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 1
                                Me._Inc = 1000000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 2
                                Me._Inc = 100000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 3, 4
                                Me._Inc = 10000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 5
                                Me._Inc = 1000
                                Me._ZnMax = 12 : Me._ZnBase = 100
                            Case 6, 7
                                Me._Inc = 100
                                Me._ZnMax = 12 : Me._ZnBase = 100
                            Case 8
                                Me._Inc = 10
                                Me._ZnMax = 31 : Me._ZnBase = 1
                            Case 9, 10
                                Me._Inc = 1
                                Me._ZnMax = 31 : Me._ZnBase = 1
                            Case 11
                                Me._Inc = 0.1
                                Me._ZnMax = 23 : Me._ZnBase = 0.01
                            Case 12, 13
                                Me._Inc = 0.01
                                Me._ZnMax = 23 : Me._ZnBase = 0.01
                            Case 14
                                Me._Inc = 0.001
                                Me._ZnMax = 59 : Me._ZnBase = 0.0001
                            Case 15, 16
                                Me._Inc = 0.0001
                                Me._ZnMax = 59 : Me._ZnBase = 0.0001
                            Case 17
                                Me._Inc = 0.00001
                                Me._ZnMax = 59 : Me._ZnBase = 0.000001
                            Case Else
                                Me._Inc = 0.000001
                                Me._ZnMax = 59 : Me._ZnBase = 0.000001
                        End Select
                    ' Same table as above, ending at the minutes: the last minute digit and
                    ' anything after it step one minute.
                    Case EnumInputType.年月日時分
                        Select Case _CurPos
                            Case 0
                                Me._Inc = 10000000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 1
                                Me._Inc = 1000000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 2
                                Me._Inc = 100000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 3, 4
                                Me._Inc = 10000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 5
                                Me._Inc = 1000
                                Me._ZnMax = 12 : Me._ZnBase = 100
                            Case 6, 7
                                Me._Inc = 100
                                Me._ZnMax = 12 : Me._ZnBase = 100
                            Case 8
                                Me._Inc = 10
                                Me._ZnMax = 31 : Me._ZnBase = 1
                            Case 9, 10
                                Me._Inc = 1
                                Me._ZnMax = 31 : Me._ZnBase = 1
                            Case 11
                                Me._Inc = 0.1
                                Me._ZnMax = 23 : Me._ZnBase = 0.01
                            Case 12, 13
                                Me._Inc = 0.01
                                Me._ZnMax = 23 : Me._ZnBase = 0.01
                            Case 14
                                Me._Inc = 0.001
                                Me._ZnMax = 59 : Me._ZnBase = 0.0001
                            Case Else
                                Me._Inc = 0.0001
                                Me._ZnMax = 59 : Me._ZnBase = 0.0001
                        End Select
                    ' Same table, ending at the hour: positions from 12 on step one hour.
                    Case EnumInputType.年月日時
                        Select Case _CurPos
                            Case 0
                                Me._Inc = 10000000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 1
                                Me._Inc = 1000000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 2
                                Me._Inc = 100000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 3, 4
                                Me._Inc = 10000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 5
                                Me._Inc = 1000
                                Me._ZnMax = 12 : Me._ZnBase = 100
                            Case 6, 7
                                Me._Inc = 100
                                Me._ZnMax = 12 : Me._ZnBase = 100
                            Case 8
                                Me._Inc = 10
                                Me._ZnMax = 31 : Me._ZnBase = 1
                            Case 9, 10
                                Me._Inc = 1
                                Me._ZnMax = 31 : Me._ZnBase = 1
                            Case 11
                                Me._Inc = 0.1
                                Me._ZnMax = 23 : Me._ZnBase = 0.01
                            Case Else
                                Me._Inc = 0.01
                                Me._ZnMax = 23 : Me._ZnBase = 0.01
                        End Select
                    ' Same table, ending at the day: positions from 9 on step one day.
                    Case EnumInputType.年月日
                        Select Case _CurPos
                            Case 0
                                Me._Inc = 10000000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 1
                                Me._Inc = 1000000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 2
                                Me._Inc = 100000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 3, 4
                                Me._Inc = 10000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 5
                                Me._Inc = 1000
                                Me._ZnMax = 12 : Me._ZnBase = 100
                            Case 6, 7
                                Me._Inc = 100
                                Me._ZnMax = 12 : Me._ZnBase = 100
                            Case 8
                                Me._Inc = 10
                                Me._ZnMax = 31 : Me._ZnBase = 1
                            Case Else
                                Me._Inc = 1
                                Me._ZnMax = 31 : Me._ZnBase = 1
                        End Select
                    ' Year and month only: positions from 6 on step one month.
                    Case EnumInputType.年月
                        Select Case _CurPos
                            Case 0
                                Me._Inc = 10000000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 1
                                Me._Inc = 1000000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 2
                                Me._Inc = 100000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 3, 4
                                Me._Inc = 10000
                                Me._ZnMax = 2099 : Me._ZnBase = 10000
                            Case 5
                                Me._Inc = 1000
                                Me._ZnMax = 12 : Me._ZnBase = 100
                            Case Else
                                Me._Inc = 100
                                Me._ZnMax = 12 : Me._ZnBase = 100
                        End Select
                    ' Layout MM月dd日: positions 0 to 2 step the month by 10 or 1, and positions
                    ' from 3 on step the day.
                    Case EnumInputType.月日
                        Select Case _CurPos
                            Case 0
                                Me._Inc = 1000
                                Me._ZnMax = 12 : Me._ZnBase = 100
                            Case 1, 2
                                Me._Inc = 100
                                Me._ZnMax = 12 : Me._ZnBase = 100
                            Case 3
                                Me._Inc = 10
                                Me._ZnMax = 31 : Me._ZnBase = 1
                            Case Else
                                Me._Inc = 1
                                Me._ZnMax = 31 : Me._ZnBase = 1
                        End Select
                    ' Layout HH時mm分ss秒: the time part of the full table, shifted eleven places to
                    ' the left.
                    Case EnumInputType.時分秒
                        Select Case _CurPos
                            Case 0
                                Me._Inc = 0.1
                                Me._ZnMax = 23 : Me._ZnBase = 0.01
                            Case 1, 2
                                Me._Inc = 0.01
                                Me._ZnMax = 23 : Me._ZnBase = 0.01
                            Case 3
                                Me._Inc = 0.001
                                Me._ZnMax = 59 : Me._ZnBase = 0.0001
                            Case 4, 5
                                Me._Inc = 0.0001
                                Me._ZnMax = 59 : Me._ZnBase = 0.0001
                            Case 6
                                Me._Inc = 0.00001
                                Me._ZnMax = 59 : Me._ZnBase = 0.000001
                            Case Else
                                Me._Inc = 0.000001
                                Me._ZnMax = 59 : Me._ZnBase = 0.000001
                        End Select
                    ' Layout HH時mm分: positions from 4 on step one minute.
                    Case EnumInputType.時分
                        Select Case _CurPos
                            Case 0
                                Me._Inc = 0.1
                                Me._ZnMax = 23 : Me._ZnBase = 0.01
                            Case 1, 2
                                Me._Inc = 0.01
                                Me._ZnMax = 23 : Me._ZnBase = 0.01
                            Case 3
                                Me._Inc = 0.001
                                Me._ZnMax = 59 : Me._ZnBase = 0.0001
                            Case Else
                                Me._Inc = 0.0001
                                Me._ZnMax = 59 : Me._ZnBase = 0.0001
                        End Select
                    ' Layout mm分ss秒: position 3 steps ten seconds, and positions from 4 on step
                    ' one second.
                    Case EnumInputType.分秒
                        Select Case _CurPos
                            Case 0
                                Me._Inc = 0.001
                                Me._ZnMax = 59 : Me._ZnBase = 0.0001
                            Case 1, 2
                                Me._Inc = 0.0001
                                Me._ZnMax = 59 : Me._ZnBase = 0.0001
                            Case 3
                                Me._Inc = 0.00001
                                Me._ZnMax = 59 : Me._ZnBase = 0.000001
                            Case Else
                                Me._Inc = 0.000001
                                Me._ZnMax = 59 : Me._ZnBase = 0.000001
                        End Select
                End Select
            End If

        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Tells whether a packed value is a real calendar date and time. It splits the fields, builds
    ''' yyyy/MM/dd HH:mm:ss and asks IsDate. Values below 10000000, that is years before 1000, are
    ''' rejected without parsing, and any exception counts as invalid. Month 04 day 31 is rejected;
    ''' month 04 day 30 is accepted.
    ''' </summary>
    Private Function _DateChk(ByVal _Val As Decimal) As Boolean

        Dim _Y As Decimal
        Dim _Mo As Decimal
        Dim _D As Decimal
        Dim _H As Decimal
        Dim _Mi As Decimal
        Dim _S As Decimal
        Dim _Str As String

        Try
            If _Val < 10000000 Then Return False
            _Y = Int(_Val / 10000)
            _Mo = Int(_Val / 100) - _Y * 100
            _D = Int(_Val) - _Y * 10000 - _Mo * 100
            ' Each finer field is the shifted integer minus all coarser fields at the same shift:
            ' the hour is Int(_Val * 100) minus Y*10^6, Mo*10^4 and D*100.
            _H = Int(_Val * 100) - _Y * 1000000 - _Mo * 10000 - _D * 100
            _Mi = Int(_Val * 10000) - _Y * 100000000 - _Mo * 1000000 - _D * 10000 - _H * 100
            _S = Int(_Val * 1000000) - _Y * 10000000000 - _Mo * 100000000 - _D * 1000000 - _H * 10000 - _Mi * 100
            _Str = _Y.ToString("0000") + "/" + _Mo.ToString("00") + "/" + _D.ToString("00") + " " + _H.ToString("00") + ":" + _Mi.ToString("00") + ":" + _S.ToString("00")
            If IsDate(_Str) = True Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Me._LogOut(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True for a single digit, the point or the minus sign; separators, spaces and unit characters
    ''' give false. _DirectInput uses it to collect digits, and the arrow keys use it to skip
    ''' non-digit positions.
    ''' </summary>
    Private Function _NumChk(ByVal _Str As String) As Boolean
        Try
            If _Str = "0" OrElse _Str = "1" OrElse _Str = "2" OrElse _Str = "3" OrElse _Str = "4" OrElse _Str = "5" OrElse _Str = "6" OrElse _Str = "7" OrElse _Str = "8" OrElse _Str = "9" OrElse _Str = "." OrElse _Str = "-" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Me._LogOut(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fits the buttons to the control after construction, a resize or a font change. Panel2 gets
    ''' the width of both buttons side by side, so neither lies over the other, and each button is
    ''' cut to a triangle pointing away from the other one. A control too narrow for that keeps its
    ''' split.
    ''' </summary>
    Private Sub _MakRgn()
        Dim _Wid As Integer
        Dim _Pth As Drawing2D.GraphicsPath

        Try
            ' ボタン2つ分の幅を右側に確保
            _Wid = Me._SC.Width - Me._SC.SplitterWidth - Me._B_Dn.Width - Me._B_Up.Width
            If _Wid >= Me._SC.Panel1MinSize Then Me._SC.SplitterDistance = _Wid

            ' 左向きの三角形
            _Pth = New Drawing2D.GraphicsPath()
            _Pth.AddPolygon(New Point() {New Point(0, Me._B_Dn.Height \ 2), New Point(Me._B_Dn.Width, 0), New Point(Me._B_Dn.Width, Me._B_Dn.Height)})
            ' Setting Region also limits hit testing to the triangle, so clicks outside it do not
            ' reach the button.
            Me._B_Dn.Region = New Region(_Pth)

            ' 右向きの三角形
            _Pth = New Drawing2D.GraphicsPath()
            _Pth.AddPolygon(New Point() {New Point(0, 0), New Point(Me._B_Up.Width, Me._B_Up.Height \ 2), New Point(0, Me._B_Up.Height)})
            Me._B_Up.Region = New Region(_Pth)
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends WM_SETREDRAW with 0, so the control stops repainting until EndControlUpdate. Reading
    ''' Handle creates the window handle if it does not exist yet, and HandleRef keeps the control
    ''' alive for the call.
    ''' </summary>
    Private Shared Sub BeginControlUpdate(ByVal control As Control)

        Dim handleRef As New HandleRef(control, control.Handle)
        SendMessage(handleRef, WM_SETREDRAW, _
          IntPtr.Zero, IntPtr.Zero)

    End Sub

    ''' <summary>
    ''' Re-enables redraw with 1, then invalidates, because changes made while redraw was off were
    ''' not painted.
    ''' </summary>
    Private Shared Sub EndControlUpdate(ByVal control As Control)

        Dim handleRef As New HandleRef(control, control.Handle)
        SendMessage(handleRef, WM_SETREDRAW, _
          New IntPtr(1), IntPtr.Zero)
        control.Invalidate()
    End Sub

    Private Const WM_SETREDRAW As Integer = &HB

    <System.Runtime.InteropServices.DllImport("user32.dll")> _
    Public Shared Function SendMessage(ByVal hWnd As System.Runtime.InteropServices.HandleRef, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function


    ''' <summary>
    ''' Logs a caught exception in DEBUG builds only. Err.log in the current directory is
    ''' overwritten with the time and the exception, so it holds only the latest error, and the same
    ''' text goes to the debug output. In other builds the body is empty, so every exception caught
    ''' in this control is dropped silently.
    ''' </summary>
    Private Sub _LogOut(ByVal _OutEx As Exception)
#If DEBUG Then
        Try
            Using _SW As New System.IO.StreamWriter("Err.log", False, System.Text.Encoding.GetEncoding(932))
                _SW.WriteLine(Now.ToString)
                _SW.WriteLine(_OutEx.ToString)
            End Using

            System.Diagnostics.Debug.WriteLine(_OutEx.ToString)

        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine(ex.ToString)
        End Try
#End If
    End Sub
#End Region

#Region " UD用タイマー処理 "
    ''' <summary>
    ''' One step happens immediately on press. Holding the button then starts _TimDelay, whose first
    ''' tick hands over to the repeating _TimCalc, and _Tgt remembers the direction for those ticks.
    ''' </summary>
    Private Sub _B_Up_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _B_Up.MouseDown
        Try
            Me._ValueUp("_B_Up")
            Me._Tgt = 1
            Me._TimDelay.Start()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    Private Sub _B_Dn_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _B_Dn.MouseDown
        Try
            Me._ValueDown("_B_Dn")
            Me._Tgt = 2
            Me._TimDelay.Start()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Releasing either button stops both timers, ending a repeat or cancelling one that has not
    ''' begun.
    ''' </summary>
    Private Sub _B_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _B_Up.MouseUp, _B_Dn.MouseUp

        Try
            Me._TimDelay.Stop()
            Me._TimCalc.Stop()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' One step per wheel event, whatever the size of Delta: a positive Delta steps up, and any
    ''' other steps down. The step comes from the cursor position, as for the buttons.
    ''' </summary>
    Private Sub _TB_UD_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _TB_UD.MouseWheel
        Try
            If e.Delta > 0 Then
                Me._ValueUp("Wheel")
            Else
                Me._ValueDown("Wheel")
            End If
        Catch ex As Exception
            Me._LogOut(ex)
        End Try

    End Sub

    ''' <summary>
    ''' A click moves the cursor to the clicked character. Clearing the selection and rebuilding
    ''' re-highlights that character and moves it off a separator or point.
    ''' </summary>
    Private Sub _TB_UD_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _TB_UD.MouseUp

        Try
            ' カーソル位置の取得
            Me._CurPos = Me._TB_UD.SelectionStart
            Me._TB_UD.SelectionLength = 0
            Me._ValueChange()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the keys that KeyUp acts on as handled here at KeyDown; every other key returns before
    ''' that and keeps the text box's default handling. Digits, point, Backspace and Delete count
    ''' only while key input is allowed. An exception still reaches the Handled line.
    ''' </summary>
    Private Sub _TB_UD_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _TB_UD.KeyDown
        Try

            ' -----------------------------------------------------------
            ' 一部キーはKeyDownで捕捉する必要あり
            ' 半角全角キーから日本語入力への切り替えはON
            ' -----------------------------------------------------------
            If e.KeyCode = Keys.Home OrElse e.KeyCode = Keys.End OrElse e.KeyCode = Keys.Prior OrElse e.KeyCode = Keys.Next OrElse e.KeyCode = Keys.F5 OrElse e.KeyCode = Keys.F8 OrElse e.KeyCode = Keys.F9 OrElse e.KeyCode = Keys.F10 OrElse e.KeyCode = Keys.F11 OrElse e.KeyCode = Keys.F12 Then

            ElseIf e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down OrElse e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Right OrElse e.KeyCode = Keys.Insert OrElse e.KeyCode = Keys.Add OrElse e.KeyCode = Keys.OemMinus OrElse e.KeyCode = Keys.Subtract Then

            ElseIf Me._KeyInp = True AndAlso (e.KeyCode = Keys.D0 OrElse e.KeyCode = Keys.D1 OrElse e.KeyCode = Keys.D2 OrElse e.KeyCode = Keys.D3 OrElse e.KeyCode = Keys.D4 OrElse e.KeyCode = Keys.D5 OrElse e.KeyCode = Keys.D6 OrElse e.KeyCode = Keys.D7 OrElse e.KeyCode = Keys.D8 OrElse e.KeyCode = Keys.D9 OrElse e.KeyCode = Keys.NumPad0 OrElse e.KeyCode = Keys.NumPad1 OrElse e.KeyCode = Keys.NumPad2 OrElse e.KeyCode = Keys.NumPad3 OrElse e.KeyCode = Keys.NumPad4 OrElse e.KeyCode = Keys.NumPad5 OrElse e.KeyCode = Keys.NumPad6 OrElse e.KeyCode = Keys.NumPad7 OrElse e.KeyCode = Keys.NumPad8 OrElse e.KeyCode = Keys.NumPad9 OrElse e.KeyCode = Keys.Decimal OrElse e.KeyCode = Keys.OemPeriod OrElse e.KeyCode = Keys.Back OrElse e.KeyCode = Keys.Delete) Then

            Else
                Return
            End If
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
        e.Handled = True
    End Sub

    ''' <summary>
    ''' All key actions run on release, so a held key acts once when it is let go, not with each
    ''' auto-repeat.
    ''' </summary>
    Private Sub _TB_UD_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _TB_UD.KeyUp

        Try

            If e.KeyCode = Keys.Home Then
                ' 左端へ
                Me._CurPos = 0
                ' In number mode index 0 is the leading space, so after Home the cursor sits on
                ' that space, before the first digit.
                Me._TB_UD.SelectionStart = Me._CurPos
                Me._ValueChange()
                e.Handled = True
            ElseIf e.KeyCode = Keys.End Then
                ' 右端へ
                Me._CurPos = Me._Text.Length
                Me._TB_UD.SelectionStart = Me._CurPos
                Me._ValueChange()
                e.Handled = True
            ElseIf e.KeyCode = Keys.Next Then
                ' 最小値へ
                If Me._InpTyp = EnumInputType.数値 Then
                    ' Key actions write _Val directly and rebuild, without going through the Value
                    ' setter.
                    Me._Val = Me._Min
                    Me._ValueChange()
                End If
                e.Handled = True
            ElseIf e.KeyCode = Keys.Prior Then
                ' 最大値へ
                If Me._InpTyp = EnumInputType.数値 Then
                    Me._Val = Me._Max
                    Me._ValueChange()
                End If
                e.Handled = True
            ElseIf e.KeyCode = Keys.F5 Then
                ' 符号反転
                If Me._InpTyp = EnumInputType.数値 Then
                    Me._Val = Me._Val * (-1)
                    Me._ValueChange()
                End If
                e.Handled = True
            ElseIf e.KeyCode = Keys.F8 Then
                ' プリセット
                If Me._InpTyp = EnumInputType.数値 Then
                    ' F8 stores the current value as the preset without raising StatusChanged,
                    ' unlike the menu item that does the same.
                    Me._Preset = Me._Val
                End If
                e.Handled = True
            ElseIf e.KeyCode = Keys.F9 Then
                ' プリセットへ
                If Me._InpTyp = EnumInputType.数値 Then
                    Me._Val = Me._Preset
                    Me._ValueChange()
                End If
                e.Handled = True
            ElseIf e.KeyCode = Keys.F10 Then
                ' リセット
                If Me._InpTyp = EnumInputType.数値 Then
                    Me._Val = 0
                    Me._ValueChange()
                End If
                e.Handled = True
            ElseIf e.KeyCode = Keys.F11 Then
                ' Date layouts only: today's yyyyMMdd plus the current fraction (_Val Mod 1), so a
                ' time of .134530 is kept.
                If Me._InpTyp <> EnumInputType.数値 Then
                    ' 今日の日付へ
                    Me._Val = Today.Year * 10000 + Today.Month * 100 + Today.Day + (Me._Val Mod 1)
                    Me._ValueChange()
                End If
                e.Handled = True
            ElseIf e.KeyCode = Keys.F12 Then
                ' Date layouts only: the date part is kept, and the fraction becomes the current
                ' hour/100 + minute/10^4 + second/10^6.
                If Me._InpTyp <> EnumInputType.数値 Then
                    ' 現在の時刻へ
                    Me._Val = Int(Me._Val) + Now.Hour / 100 + Now.Minute / 10000 + Now.Second / 1000000
                    Me._ValueChange()
                End If
                e.Handled = True
            ElseIf e.KeyCode = Keys.Insert Then
                ' 挿入・上書き
                Me._InsMode = Not Me._InsMode
                ' The toggle falls back to overwrite in date layouts or with key input off, the
                ' same rule as InsertMode; unlike that setter, no StatusChanged is raised here.
                If Me._InpTyp <> EnumInputType.数値 OrElse Me._KeyInp = False Then
                    Me._InsMode = False
                End If
                Me._ValueChange()
                e.Handled = True
            ElseIf e.KeyCode = Keys.Up Then
                ' 上矢印キー
                Me._ValueUp("key")
                e.Handled = True
            ElseIf e.KeyCode = Keys.Add Then
                ' テンキー＋キー
                If Me._KeyInp = False Then
                    ' Numeric-pad plus steps up only while key input is off; with key input on,
                    ' its release does nothing.
                    Me._ValueUp("key")
                    e.Handled = True
                End If
            ElseIf e.KeyCode = Keys.Down Then
                ' 下矢印キー
                Me._ValueDown("key")
                e.Handled = True
            ElseIf e.KeyCode = Keys.OemMinus OrElse e.KeyCode = Keys.Subtract Then
                ' テンキー− キー
                If Me._KeyInp = False Then
                    ' The minus keys step down only while key input is off; with it on, they type
                    ' a sign through _DirectInput.
                    Me._ValueDown("key")
                Else
                    Me._DirectInput("-")
                End If
                e.Handled = True
            ElseIf e.KeyCode = Keys.Left Then
                ' 左矢印キー
                Me._CurPos = Me._TB_UD.SelectionStart - 1
                If Me._CurPos < 0 Then Me._CurPos = 0
                ' Left skips once more over a unit character, separator, space or the point. The
                ' point has to be skipped here, because _ValueChange would push a cursor on it
                ' back to the right. In "13時45分" a cursor on 4 moves past 時 onto 3.
                If Me._NumChk(Me._Text.Substring(Me._CurPos, 1)) = False OrElse Me._Text.Substring(Me._CurPos, 1) = "." Then Me._CurPos -= 1
                If Me._CurPos < 0 Then Me._CurPos = 0
                Me._TB_UD.SelectionStart = Me._CurPos
                Me._ValueChange()
                e.Handled = True
            ElseIf e.KeyCode = Keys.Right Then
                ' 右矢印キー
                Me._CurPos = Me._TB_UD.SelectionStart + 1
                If Me._CurPos >= Me._Text.Length Then Me._CurPos = Me._Text.Length
                ' Right skips once more over a unit character, separator or space; a cursor left
                ' on the point is moved on by _ValueChange.
                If Me._CurPos < Me._Text.Length AndAlso Me._NumChk(Me._Text.Substring(Me._CurPos, 1)) = False Then Me._CurPos += 1
                Me._TB_UD.SelectionStart = Me._CurPos
                Me._ValueChange()
                e.Handled = True
            ElseIf (Me._KeyInp = True AndAlso (e.KeyCode = Keys.D0 OrElse e.KeyCode = Keys.D1 OrElse e.KeyCode = Keys.D2 OrElse e.KeyCode = Keys.D3 OrElse e.KeyCode = Keys.D4 OrElse e.KeyCode = Keys.D5 OrElse e.KeyCode = Keys.D6 OrElse e.KeyCode = Keys.D7 OrElse e.KeyCode = Keys.D8 OrElse e.KeyCode = Keys.D9 OrElse e.KeyCode = Keys.NumPad0 OrElse e.KeyCode = Keys.NumPad1 OrElse e.KeyCode = Keys.NumPad2 OrElse e.KeyCode = Keys.NumPad3 OrElse e.KeyCode = Keys.NumPad4 OrElse e.KeyCode = Keys.NumPad5 OrElse e.KeyCode = Keys.NumPad6 OrElse e.KeyCode = Keys.NumPad7 OrElse e.KeyCode = Keys.NumPad8 OrElse e.KeyCode = Keys.NumPad9 OrElse e.KeyCode = Keys.Decimal OrElse e.KeyCode = Keys.OemPeriod OrElse e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Back)) Then
                ' Each key maps to the character _DirectInput expects; Delete and Backspace are
                ' passed as the words Del and Back.
                Select Case e.KeyCode
                    Case Keys.D0, Keys.NumPad0
                        Me._DirectInput("0")
                    Case Keys.D1, Keys.NumPad1
                        Me._DirectInput("1")
                    Case Keys.D2, Keys.NumPad2
                        Me._DirectInput("2")
                    Case Keys.D3, Keys.NumPad3
                        Me._DirectInput("3")
                    Case Keys.D4, Keys.NumPad4
                        Me._DirectInput("4")
                    Case Keys.D5, Keys.NumPad5
                        Me._DirectInput("5")
                    Case Keys.D6, Keys.NumPad6
                        Me._DirectInput("6")
                    Case Keys.D7, Keys.NumPad7
                        Me._DirectInput("7")
                    Case Keys.D8, Keys.NumPad8
                        Me._DirectInput("8")
                    Case Keys.D9, Keys.NumPad9
                        Me._DirectInput("9")
                    Case Keys.Decimal, Keys.OemPeriod
                        Me._DirectInput(".")
                    Case Keys.Delete
                        Me._DirectInput("Del")
                    Case Keys.Back
                        ' バックスペース
                        Me._DirectInput("Back")
                    Case Keys.OemMinus
                        Me._DirectInput("-")

                End Select
                e.Handled = True
            End If

        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    Private Sub _TimDelay_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _TimDelay.Elapsed

        Try
            ' MouseUp が先に止めたタイマーの、待ち行列に残った呼び出しは捨てる
            If Me._TimDelay.Enabled = False Then Return
            ' The delay timer fires once: it stops itself and starts the repeating _TimCalc, so
            ' repeat begins only after the button has been held for the delay interval.
            Me._TimDelay.Stop()
            Me._TimCalc.Start()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    Private Sub _TimCalc_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _TimCalc.Elapsed
        Try
            ' The timer is stopped during the step and restarted after, so ticks cannot queue up
            ' when a step takes longer than the interval. A tick queued before MouseUp stopped the
            ' timer is dropped.
            If Me._TimCalc.Enabled = False Then Return
            Me._TimCalc.Stop()
            ' _Tgt 1 steps up and any other value steps down. Inside _ValueUp and _ValueDown,
            ' _ModInc recomputes the step from the cursor whenever it applies.
            If Me._Tgt = 1 Then
                Me._ValueUp("Timer")
            Else
                Me._ValueDown("Timer")
            End If
            Me._TimCalc.Start()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub
#End Region

#Region " コントロールのフォーカス制御 "
    ''' <summary>
    ''' Focus entering the control is passed to the text box. In number mode the value is then set
    ''' as ValueOnEnter says and the cursor placed as CulletPositionOnEnter says; date layouts keep
    ''' both.
    ''' </summary>
    Private Sub Me_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        Try
            Me._TB_UD.Focus()
            If Me._InpTyp = EnumInputType.数値 Then
                If Me._ValEnt = ENumValueOnEnter.Max Then
                    Me._Val = Me._Max
                    Me._ValueChange()
                ElseIf Me._ValEnt = ENumValueOnEnter.Min Then
                    Me._Val = Me._Min
                    Me._ValueChange()
                ElseIf Me._ValEnt = ENumValueOnEnter.プリセット Then
                    Me._Val = Me._Preset
                    Me._ValueChange()
                ElseIf Me._ValEnt = ENumValueOnEnter.リセット Then
                    Me._Val = 0
                    Me._ValueChange()
                End If

                ' The cursor is set after any value reset, overriding where _ValueChange left it.
                If Me._CulEnt <> ENumCulletPosOnEnter.保持 Then

                    If Me._CulEnt = ENumCulletPosOnEnter.右端 Then
                        Me._CurPos = Me._Text.Length
                    ElseIf Me._CulEnt = ENumCulletPosOnEnter.左端 Then
                        Me._CurPos = 0
                    ElseIf Me._CulEnt = ENumCulletPosOnEnter.自動 Then
                        If Me._InsMode = True Then
                            Me._CurPos = Me._Text.Length
                        Else
                            Me._CurPos = 0
                        End If
                    End If

                    Me._TB_UD.SelectionStart = Me._CurPos
                    Me._TB_UD.SelectionLength = 0
                End If
            End If

        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hovering over the text takes focus, which can raise Enter and so apply ValueOnEnter just
    ''' from moving the mouse over the control.
    ''' </summary>
    Private Sub _TB_UD_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _TB_UD.MouseEnter
        Try
            Me.Focus()
            Me._TB_UD.Focus()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A button that gets focus hands it back to the text box, where the key handlers are attached.
    ''' </summary>
    Private Sub _B_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _B_Up.GotFocus, _B_Dn.GotFocus
        Try
            Me._TB_UD.Focus()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub
#End Region

#Region " ContextMenu "
    ''' <summary>
    ''' The number menu shows the current mode as item text, 挿入モード in insert mode and 上書きモード in
    ''' overwrite mode, and ticks the separator item to match.
    ''' </summary>
    Private Sub _CMS_Num_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _CMS_Num.Opening
        Try
            If Me._InsMode = True Then
                Me._MI_Ins.Text = "挿入モード"
            Else
                Me._MI_Ins.Text = "上書きモード"
            End If
            Me._MI_Sep.Checked = Me._Sep
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Today is offered only for layouts with a date part, and Now only for layouts with a time
    ''' part; layouts with both parts offer both.
    ''' </summary>
    Private Sub _CMS_Date_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _CMS_Date.Opening
        Try
            If Me._InpTyp = EnumInputType.年月日時分秒 OrElse Me._InpTyp = EnumInputType.年月日時分 OrElse Me._InpTyp = EnumInputType.年月日時 OrElse Me._InpTyp = EnumInputType.年月日 OrElse Me._InpTyp = EnumInputType.年月 OrElse Me._InpTyp = EnumInputType.月日 Then
                Me._MI_Today.Visible = True
            Else
                Me._MI_Today.Visible = False
            End If
            If Me._InpTyp = EnumInputType.年月日時分秒 OrElse Me._InpTyp = EnumInputType.年月日時分 OrElse Me._InpTyp = EnumInputType.年月日時 OrElse Me._InpTyp = EnumInputType.時分秒 OrElse Me._InpTyp = EnumInputType.時分 OrElse Me._InpTyp = EnumInputType.分秒 Then
                Me._MI_Now.Visible = True
            Else
                Me._MI_Now.Visible = False
            End If
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Menu actions write _Val directly and rebuild, without going through the Value setter.
    ''' </summary>
    Private Sub _MI_Max_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _MI_Max.Click
        Try
            Me._Val = Me._Max
            Me._ValueChange()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    Private Sub _MI_Min_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _MI_Min.Click
        Try
            Me._Val = Me._Min
            Me._ValueChange()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    Private Sub _MI_Preset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _MI_Preset.Click
        Try
            Me._Val = Me._Preset
            Me._ValueChange()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    Private Sub _MI_Reset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _MI_Reset.Click
        Try
            Me._Val = 0
            Me._ValueChange()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    Private Sub _MI_Rev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _MI_Rev.Click
        Try
            Me._Val = Me._Val * (-1)
            Me._ValueChange()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    Private Sub _MI_Today_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _MI_Today.Click
        Try
            ' 今日の日付へ
            Me._Val = Today.Year * 10000 + Today.Month * 100 + Today.Day + (Me._Val Mod 1)
            ' Like F11, this keeps the time fraction of the current value.
            Me._ValueChange()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    Private Sub _MI_Now_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _MI_Now.Click
        Try
            ' 現在の時刻へ
            Me._Val = Int(Me._Val) + Now.Hour / 100 + Now.Minute / 10000 + Now.Second / 1000000
            Me._ValueChange()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    Private Sub _MI_Ins_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _MI_Ins.Click
        Try
            ' Raises StatusChanged only; the cursor color changes on the next _ValueChange.
            Me._InsMode = Not Me._InsMode
            Me._StatusChange()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    Private Sub _MI_Sep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _MI_Sep.Click
        Try
            ' Toggles separators and rebuilds the text at once; no StatusChanged is raised here.
            Me._Sep = Not Me._Sep
            Me._ValueChange()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub

    Private Sub _MI_ToPreset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _MI_ToPreset.Click
        Try
            ' Stores the current value as the preset used by F9, the preset menu item and
            ' ValueOnEnter.
            Me._Preset = Me._Val
            Me._StatusChange()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Any resize refits the split and the triangular button regions.
    ''' </summary>
    Private Sub Me_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        Try
            Me._MakRgn()
        Catch ex As Exception
            Me._LogOut(ex)
        End Try

    End Sub
End Class
