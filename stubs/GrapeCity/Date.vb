' Stand-in for the GrapeCity InputMan date box (GrapeCity.Win.Input.Date and its DateFormat): a text box that holds a
' date, a time or both, as its format pattern says, or nothing. The user types a value (Up/Down steps the part under
' the caret) or picks a date from a calendar; Text reads as the formatted value. Value is a DateTimeValue, a
' reference type, so the code can test it with Is Nothing, compare it with > and call Value.ToString(format).

Imports System.ComponentModel
Imports System.Globalization

Namespace Global.GrapeCity.Win.Input

    ''' <summary>Date format: a .NET date/time pattern ("yyyy/MM/dd HH:mm:ss", "yyyy/MM/dd", "HH:mm:ss").</summary>
    Public Class DateFormat
        Friend ReadOnly Pattern As String

        Public Sub New(pattern As String)
            Me.Pattern = If(String.IsNullOrEmpty(pattern), "yyyy/MM/dd", pattern)
        End Sub
    End Class

    ''' <summary>The value of a date box: a date and time that is Nothing when the box is empty.</summary>
    Public NotInheritable Class DateTimeValue
        Private ReadOnly _value As DateTime

        Public Sub New(value As DateTime)
            _value = value
        End Sub

        Public Overloads Function ToString(format As String) As String
            Return _value.ToString(format)
        End Function

        Public Overrides Function ToString() As String
            Return _value.ToString()
        End Function

        Public Shared Operator >(a As DateTimeValue, b As DateTimeValue) As Boolean
            Return a._value > b._value
        End Operator

        Public Shared Operator <(a As DateTimeValue, b As DateTimeValue) As Boolean
            Return a._value < b._value
        End Operator

        Public Shared Widening Operator CType(value As DateTime) As DateTimeValue
            Return New DateTimeValue(value)
        End Operator

        Public Shared Narrowing Operator CType(value As DateTimeValue) As DateTime
            Return value._value
        End Operator
    End Class

    Public Class [Date]
        Inherits TextBox
        Implements ISupportInitialize

        Private _format As New DateFormat("yyyy/MM/dd")
        Private _value As DateTime?
        Private ReadOnly _button As New EdgeButtons(False)

        Public Sub New()
            Controls.Add(_button)
            AddHandler _button.Pressed, Sub(up) ShowCalendar()
        End Sub

        Public Property Format As DateFormat
            Get
                Return _format
            End Get
            Set(value As DateFormat)
                _format = If(value, New DateFormat(""))
                _button.Visible = HasPart("yMd")
                ShowValue()
            End Set
        End Property

        Public Property Value As DateTimeValue
            Get
                Return If(_value.HasValue, New DateTimeValue(_value.Value), Nothing)
            End Get
            Set(value As DateTimeValue)
                Text = If(value Is Nothing, "", CType(value, DateTime).ToString(_format.Pattern))
            End Set
        End Property

        Private Function HasPart(letters As String) As Boolean
            Return _format.Pattern.IndexOfAny(letters.ToCharArray()) >= 0
        End Function

        Private Sub ShowValue()
            Text = If(_value.HasValue, _value.Value.ToString(_format.Pattern), "")
        End Sub

        ''' <summary>The value follows the text: "" empties it, a readable date or time sets it (keeping only the
        ''' parts the format shows), anything else leaves the last value until the box is left.</summary>
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            Dim s = Text.Trim()
            Dim d As DateTime
            If s = "" Then
                _value = Nothing
            ElseIf DateTime.TryParseExact(s, _format.Pattern, CultureInfo.CurrentCulture, DateTimeStyles.None, d) OrElse DateTime.TryParse(s, d) Then
                If Not HasPart("yMd") Then d = DateTime.MinValue.Add(d.TimeOfDay)
                If Not HasPart("Hhms") Then d = d.Date
                _value = d
            End If
            MyBase.OnTextChanged(e)
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            ShowValue()
            MyBase.OnLostFocus(e)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then ShowValue()
            If (e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down) AndAlso Not [ReadOnly] Then
                StepPart(If(e.KeyCode = Keys.Up, 1, -1))
                e.Handled = True
            End If
            MyBase.OnKeyDown(e)
        End Sub

        ''' <summary>Steps the part of the value under the caret (year, month, day, hour, minute or second).</summary>
        Private Sub StepPart(delta As Integer)
            Dim pos = SelectionStart
            If Not _value.HasValue Then
                Value = DateTime.Now
            Else
                ShowValue()
                Dim p = _format.Pattern
                Dim i = Math.Min(pos, p.Length - 1)
                If i > 0 AndAlso "yMdHhms".IndexOf(p(i)) < 0 Then i -= 1
                Dim d = _value.Value
                If Not HasPart("yMd") Then d = DateTime.Today.Add(d.TimeOfDay)
                Select Case p(i)
                    Case "y"c : d = d.AddYears(delta)
                    Case "M"c : d = d.AddMonths(delta)
                    Case "d"c : d = d.AddDays(delta)
                    Case "H"c, "h"c : d = d.AddHours(delta)
                    Case "m"c : d = d.AddMinutes(delta)
                    Case "s"c : d = d.AddSeconds(delta)
                End Select
                Value = d
            End If
            SelectionStart = Math.Min(pos, Text.Length)
        End Sub

        ''' <summary>Drops a calendar under the box; the picked day replaces the date and keeps the time.</summary>
        Private Sub ShowCalendar()
            If [ReadOnly] OrElse Not Enabled Then Return
            Dim cal As New MonthCalendar With {.MaxSelectionCount = 1}
            If _value.HasValue Then cal.SetDate(_value.Value)
            Dim popup As New ToolStripDropDown With {.Padding = Padding.Empty}
            popup.Items.Add(New ToolStripControlHost(cal) With {.Margin = Padding.Empty, .Padding = Padding.Empty})
            AddHandler cal.DateSelected,
                Sub(s, ev)
                    Value = ev.Start.Date.Add(If(_value.HasValue, _value.Value.TimeOfDay, TimeSpan.Zero))
                    popup.Close()
                End Sub
            AddHandler popup.Closed, Sub(s, ev) popup.Dispose()
            popup.Show(Me, New Point(0, Height))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ShowValue()
        End Sub
    End Class

End Namespace
