' Stand-in for the Infragistics tab control (Infragistics.Win.UltraWinTabControl: UltraTabControl, UltraTab, its
' tabs collection, page containers, SelectedTabChangedEventArgs) and for Infragistics.Win.Appearance, written from
' the calls in frmMain: tab headers drawn on top, one page shown at a time, tabs that can be hidden, header text
' colour per tab, SelectedTab read and set, SelectedTabChanged raised whenever the selection changes.

Namespace Global.Infragistics.Win

    ''' <summary>The look of a tab header: only its text colour is used.</summary>
    Public Class Appearance
        Friend Tab As UltraWinTabControl.UltraTab
        Private _foreColor As Color = SystemColors.ControlText

        Public Property ForeColor As Color
            Get
                Return _foreColor
            End Get
            Set(value As Color)
                _foreColor = value
                If Tab IsNot Nothing AndAlso Tab.Owner IsNot Nothing Then Tab.Owner.Invalidate()
            End Set
        End Property
    End Class

End Namespace

Namespace Global.Infragistics.Win.UltraWinTabControl

    ''' <summary>
    ''' Carries no data in this stub, unlike the Infragistics event arguments, which name the newly
    ''' selected tab and the one selected before it.
    ''' </summary>
    Public Class SelectedTabChangedEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>The container of one tab's controls.</summary>
    Public Class UltraTabPageControl
        Inherits Panel
    End Class

    ''' <summary>The container of controls shared by all tabs; it lies behind the pages.</summary>
    Public Class UltraTabSharedControlsPage
        Inherits Panel
    End Class

    Public Class UltraTab
        Friend Owner As UltraTabControl
        Private _visible As Boolean = True
        Private _text As String = ""
        Private ReadOnly _appearance As New Appearance()

        Public Sub New()
            _appearance.Tab = Me
        End Sub

        Public Property TabPage As UltraTabPageControl

        Public ReadOnly Property Appearance As Appearance
            Get
                Return _appearance
            End Get
        End Property

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                If Owner IsNot Nothing Then Owner.Invalidate()
            End Set
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return If(Owner Is Nothing, -1, Owner.Tabs.IndexOf(Me))
            End Get
        End Property

        ''' <summary>A hidden tab has no header and cannot be selected.</summary>
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If _visible = value Then Return
                _visible = value
                If Owner IsNot Nothing Then Owner.TabVisibleChanged(Me)
            End Set
        End Property
    End Class

    Public Class UltraTabsCollection
        Private ReadOnly _owner As UltraTabControl
        Private ReadOnly _tabs As New List(Of UltraTab)

        Friend Sub New(owner As UltraTabControl)
            _owner = owner
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As UltraTab
            Get
                Return _tabs(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _tabs.Count
            End Get
        End Property

        Public Sub AddRange(tabs As UltraTab())
            For Each t In tabs
                t.Owner = _owner
                _tabs.Add(t)
            Next
            _owner.TabsAdded()
        End Sub

        Friend Function IndexOf(tab As UltraTab) As Integer
            Return _tabs.IndexOf(tab)
        End Function
    End Class

    Public Class UltraTabControl
        Inherits Control

        Private _selected As UltraTab
        Private ReadOnly _headers As New Dictionary(Of UltraTab, Rectangle)

        Public Event SelectedTabChanged As EventHandler(Of SelectedTabChangedEventArgs)

        Public ReadOnly Property Tabs As UltraTabsCollection
        Public Property SharedControlsPage As UltraTabSharedControlsPage

        Public Sub New()
            Tabs = New UltraTabsCollection(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        End Sub

        ''' <summary>Setting a hidden tab, or a tab of another control, is ignored.</summary>
        Public Property SelectedTab As UltraTab
            Get
                Return _selected
            End Get
            Set(value As UltraTab)
                If value Is _selected OrElse value Is Nothing OrElse value.Owner IsNot Me OrElse Not value.Visible Then Return
                SelectTab(value, True)
            End Set
        End Property

        Private Sub SelectTab(tab As UltraTab, raise As Boolean)
            _selected = tab
            ArrangePages()
            If raise Then RaiseEvent SelectedTabChanged(Me, New SelectedTabChangedEventArgs())
        End Sub

        Friend Sub TabsAdded()
            If _selected Is Nothing Then
                For i = 0 To Tabs.Count - 1
                    If Tabs(i).Visible Then _selected = Tabs(i) : Exit For
                Next
            End If
            ArrangePages()
        End Sub

        ''' <summary>Hiding the selected tab selects the next shown tab (or else the previous one).</summary>
        Friend Sub TabVisibleChanged(tab As UltraTab)
            If Not tab.Visible AndAlso tab Is _selected Then
                Dim nextTab As UltraTab = Nothing
                For i = tab.Index + 1 To Tabs.Count - 1
                    If Tabs(i).Visible Then nextTab = Tabs(i) : Exit For
                Next
                If nextTab Is Nothing Then
                    For i = tab.Index - 1 To 0 Step -1
                        If Tabs(i).Visible Then nextTab = Tabs(i) : Exit For
                    Next
                End If
                SelectTab(nextTab, True)
            ElseIf tab.Visible AndAlso _selected Is Nothing Then
                SelectTab(tab, True)
            End If
            Invalidate()
        End Sub

        Private ReadOnly Property HeaderHeight As Integer
            Get
                Return Font.Height + 8
            End Get
        End Property

        ''' <summary>Every page fills the area under the headers; only the selected tab's page is shown.</summary>
        Private Sub ArrangePages()
            Dim area As New Rectangle(1, HeaderHeight + 1, Math.Max(0, Width - 2), Math.Max(0, Height - HeaderHeight - 2))
            If SharedControlsPage IsNot Nothing Then
                SharedControlsPage.Bounds = area
                SharedControlsPage.SendToBack()
            End If
            For i = 0 To Tabs.Count - 1
                Dim page = Tabs(i).TabPage
                If page Is Nothing Then Continue For
                page.Bounds = area
                page.Visible = Tabs(i) Is _selected
            Next
            Invalidate()
        End Sub

        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            ArrangePages()
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            ArrangePages()
        End Sub

        ''' <summary>The first selection (made when the tabs were added) is announced once the control exists.</summary>
        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            If _selected IsNot Nothing Then RaiseEvent SelectedTabChanged(Me, New SelectedTabChangedEventArgs())
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            Dim h = HeaderHeight
            g.Clear(BackColor)
            g.DrawRectangle(SystemPens.ControlDark, 0, h, Width - 1, Height - h - 1)
            _headers.Clear()
            Dim x = 2
            For i = 0 To Tabs.Count - 1
                Dim t = Tabs(i)
                If Not t.Visible Then Continue For
                Dim w = TextRenderer.MeasureText(t.Text, Font).Width + 16
                _headers(t) = If(t Is _selected, New Rectangle(x - 2, 0, w + 4, h + 1), New Rectangle(x, 2, w, h - 2))
                x += w
            Next
            ' The selected header is drawn last, raised and open to its page.
            For Each t In _headers.Keys.Where(Function(k) k IsNot _selected).Concat(_headers.Keys.Where(Function(k) k Is _selected)).ToList()
                Dim r = _headers(t)
                Using b As New SolidBrush(If(t Is _selected, BackColor, SystemColors.ControlLight))
                    g.FillRectangle(b, r)
                End Using
                g.DrawLines(SystemPens.ControlDark, {New Point(r.Left, r.Bottom), New Point(r.Left, r.Top),
                                                     New Point(r.Right, r.Top), New Point(r.Right, r.Bottom)})
                TextRenderer.DrawText(g, t.Text, Font, r, t.Appearance.ForeColor,
                                      TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            Next
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            For Each kv In _headers
                If kv.Value.Contains(e.Location) Then SelectedTab = kv.Key : Exit For
            Next
        End Sub
    End Class

End Namespace
