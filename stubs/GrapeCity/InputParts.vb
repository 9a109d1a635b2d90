' Stand-in for the small parts of GrapeCity InputMan (GrapeCity.Win.Input) that the designers of the number box
' set: its number formats, its spin and drop-down button settings and their enums, plus the button strip that the
' Number and Date stand-ins draw inside their text box.

Namespace Global.GrapeCity.Win.Input

    Public Enum ButtonPosition
        Right = 0
        Left = 1
    End Enum

    Public Enum Visibility
        NotShown = 0
        Shown = 1
    End Enum

    ''' <summary>Number format: the first argument is a .NET numeric format pattern ("" = plain integer).</summary>
    Public Class NumberFormat
        Friend ReadOnly Pattern As String

        Public Sub New(pattern As String, positivePrefix As String, positiveSuffix As String, negativePrefix As String,
                       negativeSuffix As String, decimalSeparator As String, groupSeparator As String)
            Me.Pattern = If(pattern, "")
        End Sub
    End Class

    Public Class NumberDisplayFormat
        Inherits NumberFormat

        Public Sub New(pattern As String, positivePrefix As String, positiveSuffix As String, negativePrefix As String,
                       negativeSuffix As String, decimalSeparator As String, groupSeparator As String)
            MyBase.New(pattern, positivePrefix, positiveSuffix, negativePrefix, negativeSuffix, decimalSeparator, groupSeparator)
        End Sub
    End Class

    ''' <summary>Spin buttons: the step and whether and where they are shown.</summary>
    Public Class Spin
        Friend ReadOnly Increment As Integer
        Friend ReadOnly Position As ButtonPosition
        Friend ReadOnly Shown As Boolean

        Public Sub New(orientation As Orientation, increment As Integer, allowSpin As Boolean, wrap As Boolean,
                       position As ButtonPosition, useThemes As Boolean, visibility As Visibility, flatStyle As FlatStyle)
            Me.Increment = If(increment = 0, 1, increment)
            Me.Position = position
            Shown = visibility <> Visibility.NotShown
        End Sub
    End Class

    ''' <summary>Drop-down button settings of the number box (the designers keep it not shown).</summary>
    Public Class DropDown
        Public Sub New(position As ButtonPosition, useThemes As Boolean, visibility As Visibility, flatStyle As FlatStyle)
        End Sub
    End Class

    ''' <summary>Buttons drawn at the edge of a box: two stacked spin arrows, or one drop-down arrow.</summary>
    Friend Class EdgeButtons
        Inherits Control

        Private ReadOnly _spin As Boolean
        Public Event Pressed(up As Boolean)

        Public Sub New(spin As Boolean)
            _spin = spin
            SetStyle(ControlStyles.Selectable, False)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
            Cursor = Cursors.Default
            Width = 16
            Dock = DockStyle.Right
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If _spin Then
                Dim half = Height \ 2
                ControlPaint.DrawScrollButton(e.Graphics, 0, 0, Width, half, ScrollButton.Up, ButtonState.Normal)
                ControlPaint.DrawScrollButton(e.Graphics, 0, half, Width, Height - half, ScrollButton.Down, ButtonState.Normal)
            Else
                ControlPaint.DrawComboButton(e.Graphics, ClientRectangle, ButtonState.Normal)
            End If
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button = MouseButtons.Left Then RaiseEvent Pressed(e.Y < Height \ 2)
        End Sub
    End Class

End Namespace
