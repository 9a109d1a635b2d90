' Stand-in for the GrapeCity InputMan number box (GrapeCity.Win.Input.Number): a text box that holds a number or
' nothing, keeps it within MinValue..MaxValue, shows it through its format pattern (so Text reads "0012" with the
' pattern "0000"), and steps it with spin buttons or the Up/Down keys, raising SpinUp and SpinDown.

Imports System.ComponentModel
Imports System.Globalization

Namespace Global.GrapeCity.Win.Input

    Public Class Number
        Inherits TextBox
        Implements ISupportInitialize

        Private _value As Decimal?
        Private _shown As String = ""
        Private _busy As Boolean
        Private _format As NumberFormat
        Private _displayFormat As NumberDisplayFormat
        Private _spin As Spin
        Private ReadOnly _buttons As New EdgeButtons(True)

        Public Event SpinUp As EventHandler
        Public Event SpinDown As EventHandler

        Public Property MinValue As Decimal = Decimal.MinValue
        Public Property MaxValue As Decimal = Decimal.MaxValue
        Public Property DropDown As DropDown

        Public Sub New()
            Controls.Add(_buttons)
            AddHandler _buttons.Pressed, AddressOf StepValue
        End Sub

        Public Property Format As NumberFormat
            Get
                Return _format
            End Get
            Set(value As NumberFormat)
                _format = value
                ShowValue()
            End Set
        End Property

        Public Property DisplayFormat As NumberDisplayFormat
            Get
                Return _displayFormat
            End Get
            Set(value As NumberDisplayFormat)
                _displayFormat = value
                ShowValue()
            End Set
        End Property

        Public Property Spin As Spin
            Get
                Return _spin
            End Get
            Set(value As Spin)
                _spin = value
                _buttons.Visible = value Is Nothing OrElse value.Shown
                _buttons.Dock = If(value IsNot Nothing AndAlso value.Position = ButtonPosition.Left, DockStyle.Left, DockStyle.Right)
            End Set
        End Property

        ''' <summary>A Decimal, or Nothing when the box is empty.</summary>
        Public Property Value As Object
            Get
                If _value.HasValue Then Return _value.Value
                Return Nothing
            End Get
            Set(value As Object)
                If value Is Nothing OrElse IsDBNull(value) Then
                    _value = Nothing
                Else
                    _value = Clamp(CDec(value))
                End If
                ShowValue()
            End Set
        End Property

        Private Function Clamp(v As Decimal) As Decimal
            Return Math.Min(MaxValue, Math.Max(MinValue, v))
        End Function

        Private Function FormatValue() As String
            If Not _value.HasValue Then Return ""
            Dim pattern = If(_format IsNot Nothing, _format.Pattern, If(_displayFormat IsNot Nothing, _displayFormat.Pattern, ""))
            Return _value.Value.ToString(If(pattern = "", "0", pattern), CultureInfo.CurrentCulture)
        End Function

        Private Sub ShowValue()
            Text = FormatValue()
        End Sub

        ''' <summary>Whatever is typed or set as Text is read as a number and shown again through the format.
        ''' Text that is not a number brings back the previous value; "" empties the box.</summary>
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            If _busy Then Return
            Dim raw = MyBase.Text.Trim()
            Dim v As Decimal? = _value
            Dim d As Decimal
            If raw = "" Then
                v = Nothing
            ElseIf Decimal.TryParse(raw, NumberStyles.Number, CultureInfo.CurrentCulture, d) Then
                v = Clamp(d)
                ' Deleting a digit of an all-zero text ("0000" -> "000") empties the box.
                If Focused AndAlso d = 0 AndAlso _value.HasValue AndAlso _value.Value = 0 AndAlso MyBase.Text.Length < _shown.Length Then v = Nothing
            End If
            _value = v
            Dim formatted = FormatValue()
            If formatted <> MyBase.Text Then
                _busy = True
                MyBase.Text = formatted
                _busy = False
                If Focused Then SelectionStart = formatted.Length
            End If
            If formatted = _shown Then Return
            _shown = formatted
            MyBase.OnTextChanged(e)
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) AndAlso Not (e.KeyChar = "-"c AndAlso MinValue < 0) Then e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down Then
                StepValue(e.KeyCode = Keys.Up)
                e.Handled = True
            End If
            MyBase.OnKeyDown(e)
        End Sub

        ''' <summary>One spin step up or down within the range; an empty box starts from 0 (or the nearest bound).</summary>
        Private Sub StepValue(up As Boolean)
            If [ReadOnly] OrElse Not Enabled Then Return
            Dim inc = If(_spin Is Nothing, 1, _spin.Increment)
            Value = Clamp(If(_value, Clamp(0D)) + If(up, inc, -inc))
            If up Then RaiseEvent SpinUp(Me, EventArgs.Empty) Else RaiseEvent SpinDown(Me, EventArgs.Empty)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ShowValue()
        End Sub
    End Class

End Namespace
