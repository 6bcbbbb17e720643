' Stand-in for DockPanelSuite's theme packages (ThemeVS2005, ThemeVS2015, ...), which are not served here.
' A plain theme for DockPanelSuite 3.1.1: flat rectangular tabs, a text caption, no gradients, no animation.
' Use: dockPanel.Theme = New DockThemeStandIn.PlainTheme()
Option Strict On
Option Explicit On
Option Infer On

Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports WeifenLuo.WinFormsUI.Docking
Imports WeifenLuo.WinFormsUI.Docking.DockPanelExtender

Namespace DockThemeStandIn

    ''' <summary>A plain DockPanelSuite theme. Set it before any content is shown:
    ''' <c>dockPanel.Theme = New DockThemeStandIn.PlainTheme()</c>.</summary>
    Public Class PlainTheme
        Inherits ThemeBase
        Implements IDockWindowFactory, IDockPaneCaptionFactory, IDockPaneStripFactory,
                   IAutoHideStripFactory, IAutoHideWindowFactory, IDockPaneSplitterControlFactory,
                   IWindowSplitterControlFactory, IPaneIndicatorFactory, IPanelIndicatorFactory,
                   IDockOutlineFactory, IDockIndicatorFactory

        Private Const Pad As Integer = 6
        Private Const GlyphSize As Integer = 10

        Private Shared ReadOnly TextFormat As New StringFormat(StringFormatFlags.NoWrap) With {
            .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter}

        Public Sub New()
            Skin = New DockPanelSkin()
            ColorPalette = New DockPanelColorPalette(New PlainPalette())
            ImageService = New PlainImages()
            PaintingService = New PlainPainting()
            With Extender
                ' DockPanelSuite's own defaults (its getters create them on first use).
                .DockPaneFactory = .DockPaneFactory
                .FloatWindowFactory = .FloatWindowFactory
                ' The factories below are this class; where DockPanelSuite has a public default
                ' (pane splitter, dock indicator) they just hand it out.
                .DockWindowFactory = Me
                .DockPaneCaptionFactory = Me
                .DockPaneStripFactory = Me
                .AutoHideStripFactory = Me
                .AutoHideWindowFactory = Me
                .DockPaneSplitterControlFactory = Me
                .WindowSplitterControlFactory = Me
                .PaneIndicatorFactory = Me
                .PanelIndicatorFactory = Me
                .DockOutlineFactory = Me
                .DockIndicatorFactory = Me
            End With
        End Sub

        Public Overrides Sub CleanUp(dockPanel As DockPanel)
            MyBase.CleanUp(dockPanel)
            PaintingService.CleanUp()
        End Sub

#Region "Factories"

        Private Function CreateDockWindow(panel As DockPanel, state As DockState) As DockWindow Implements IDockWindowFactory.CreateDockWindow
            Return New PlainDockWindow(panel, state)
        End Function

        Private Function CreateDockPaneCaption(pane As DockPane) As DockPaneCaptionBase Implements IDockPaneCaptionFactory.CreateDockPaneCaption
            Return New PlainCaption(pane, Me)
        End Function

        Private Function CreateDockPaneStrip(pane As DockPane) As DockPaneStripBase Implements IDockPaneStripFactory.CreateDockPaneStrip
            Return New PlainStrip(pane, Me)
        End Function

        Private Function CreateAutoHideStrip(panel As DockPanel) As AutoHideStripBase Implements IAutoHideStripFactory.CreateAutoHideStrip
            Return New PlainAutoHideStrip(panel, Me)
        End Function

        Private Function CreateAutoHideWindow(panel As DockPanel) As DockPanel.AutoHideWindowControl Implements IAutoHideWindowFactory.CreateAutoHideWindow
            Return New PlainAutoHideWindow(panel)
        End Function

        Private Function CreatePaneSplitter(pane As DockPane) As DockPane.SplitterControlBase Implements IDockPaneSplitterControlFactory.CreateSplitterControl
            Return New DockPane.SplitterControlBase(pane)
        End Function

        Private Function CreateWindowSplitter(host As ISplitterHost) As SplitterBase Implements IWindowSplitterControlFactory.CreateSplitterControl
            Return New PlainWindowSplitter(host, Me)
        End Function

        Private Function CreatePaneIndicator(theme As ThemeBase) As DockPanel.IPaneIndicator Implements IPaneIndicatorFactory.CreatePaneIndicator
            Return New PlainIndicator(DockStyle.None, theme)
        End Function

        Private Function CreatePanelIndicator(style As DockStyle, theme As ThemeBase) As DockPanel.IPanelIndicator Implements IPanelIndicatorFactory.CreatePanelIndicator
            Return New PlainIndicator(style, theme)
        End Function

        Private Function CreateDockOutline() As DockOutlineBase Implements IDockOutlineFactory.CreateDockOutline
            Return New PlainOutline(ColorPalette.DockTarget.GlyphBackground)
        End Function

        Private Function CreateDockIndicator(handler As DockPanel.DockDragHandler) As DockPanel.DockDragHandler.DockIndicator Implements IDockIndicatorFactory.CreateDockIndicator
            Return New DockPanel.DockDragHandler.DockIndicator(handler)
        End Function

#End Region

        Private Shared Sub DrawCross(g As Graphics, r As Rectangle, p As Pen)
            g.DrawLine(p, r.Left + 1, r.Top + 1, r.Right - 2, r.Bottom - 2)
            g.DrawLine(p, r.Left + 1, r.Bottom - 2, r.Right - 2, r.Top + 1)
        End Sub

        Private Shared Function CloseBox(tab As Rectangle) As Rectangle
            Return New Rectangle(tab.Right - Pad - GlyphSize, tab.Top + (tab.Height - GlyphSize) \ 2, GlyphSize, GlyphSize)
        End Function

        ''' <summary>Document and tool-window tabs: one rectangle per tab with its text, shrunk to fit;
        ''' a click activates, the cross (or a middle click) closes when CloseButtonVisible.</summary>
        Private Class PlainStrip
            Inherits DockPaneStripBase

            Private ReadOnly m_theme As ThemeBase

            Public Sub New(pane As DockPane, theme As ThemeBase)
                MyBase.New(pane)
                m_theme = theme
                SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
            End Sub

            Private ReadOnly Property TextFont As Font
                Get
                    Return If(m_theme.Skin.DockPaneStripSkin.TextFont, Font)
                End Get
            End Property

            Private ReadOnly Property IsToolWindow As Boolean
                Get
                    Return Appearance = WeifenLuo.WinFormsUI.Docking.DockPane.AppearanceStyle.ToolWindow
                End Get
            End Property

            Protected Overrides Function MeasureHeight() As Integer
                If IsToolWindow AndAlso (Tabs.Count <= 1 OrElse DockPane.IsAutoHide) Then Return 0
                Return TextFont.Height + 10
            End Function

            Protected Overrides Sub EnsureTabVisible(content As IDockContent)
                Invalidate() ' tabs shrink to fit, so every tab is always on show
            End Sub

            Private Function TabRects() As Rectangle()
                Dim n = Tabs.Count
                Dim rects(n - 1) As Rectangle
                Dim widths(n - 1) As Integer
                Dim total = 0
                For i = 0 To n - 1
                    Dim h = Tabs(i).Content.DockHandler
                    widths(i) = TextRenderer.MeasureText(h.TabText, TextFont).Width + 2 * Pad + If(h.CloseButtonVisible, GlyphSize + Pad, 0)
                    total += widths(i) + 1
                Next
                ' When the tabs' total width exceeds the room, each width is scaled by room/total,
                ' with a floor of 24 px, so tabs never scroll or overflow into a list. For
                ' example, widths 100 and 200 with room 150 give a total of 302, so the tabs
                ' become 49 and 99.
                Dim room = Width - 4
                Dim x = 2
                Dim top = If(IsToolWindow, 0, 3)
                For i = 0 To n - 1
                    Dim w = If(total > room, Math.Max(24, widths(i) * room \ total), widths(i))
                    rects(i) = New Rectangle(x, top, w, Height - 3)
                    x += w + 1
                Next
                Return rects
            End Function

            Protected Overrides Function HitTest(pt As Point) As Integer
                Dim rects = TabRects()
                For i = 0 To rects.Length - 1
                    If rects(i).Contains(pt) Then Return i
                Next
                Return -1
            End Function

            Protected Overrides Function GetTabBounds(t As Tab) As Rectangle
                Dim i = Tabs.IndexOf(t)
                Return If(i < 0, Rectangle.Empty, TabRects()(i))
            End Function

            Public Overrides Function GetOutline(index As Integer) As GraphicsPath
                Dim path As New GraphicsPath()
                path.AddRectangle(RectangleToScreen(TabRects()(index)))
                path.AddRectangle(DockPane.RectangleToScreen(DockPane.DisplayingRectangle))
                Return path
            End Function

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                Dim pal = m_theme.ColorPalette
                Dim ps = m_theme.PaintingService
                Dim g = e.Graphics
                Dim border = ps.GetPen(pal.ToolWindowBorder, 1)
                g.FillRectangle(ps.GetBrush(pal.TabUnselected.Background), ClientRectangle)
                Dim lit = If(IsToolWindow, DockPane.IsActivated, DockPane.IsActiveDocumentPane)
                Dim rects = TabRects()
                For i = 0 To rects.Length - 1
                    Dim content = Tabs(i).Content
                    Dim h = content.DockHandler
                    Dim r = rects(i)
                    Dim back = pal.TabUnselected.Background, fore = pal.TabUnselected.Text
                    If content Is DockPane.ActiveContent Then
                        Dim sel = If(lit, pal.TabSelectedActive, pal.TabSelectedInactive)
                        back = sel.Background
                        fore = sel.Text
                    End If
                    g.FillRectangle(ps.GetBrush(back), r)
                    g.DrawRectangle(border, r.X, r.Y, r.Width - 1, r.Height - 1)
                    Dim textRight = If(h.CloseButtonVisible, CloseBox(r).Left - 2, r.Right - Pad)
                    g.DrawString(h.TabText, TextFont, ps.GetBrush(fore), Rectangle.FromLTRB(r.Left + Pad, r.Top, textRight, r.Bottom), TextFormat)
                    If h.CloseButtonVisible Then DrawCross(g, CloseBox(r), ps.GetPen(If(h.CloseButton, fore, SystemColors.GrayText), 2))
                Next
                Dim edge = If(IsToolWindow, 0, Height - 1)
                g.DrawLine(border, 0, edge, Width, edge)
            End Sub

            Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
                Dim i = HitTest(e.Location)
                If i >= 0 Then
                    Dim h = Tabs(i).Content.DockHandler
                    If e.Button = MouseButtons.Middle AndAlso Not h.CloseButtonVisible Then Return
                    If e.Button = MouseButtons.Left AndAlso h.CloseButtonVisible AndAlso CloseBox(TabRects()(i)).Contains(e.Location) Then
                        TryCloseTab(i) ' DockPanelSuite itself honours CloseButton = False here
                        Return
                    End If
                End If
                MyBase.OnMouseDown(e) ' activates the tab; middle button closes it
            End Sub

            Protected Overrides Sub OnRefreshChanges()
                Invalidate()
            End Sub
        End Class

        ''' <summary>Tool-window caption: the pane's text, and a cross when the active content shows its close button.</summary>
        Private Class PlainCaption
            Inherits DockPaneCaptionBase

            Private ReadOnly m_theme As ThemeBase

            Public Sub New(pane As DockPane, theme As ThemeBase)
                MyBase.New(pane)
                m_theme = theme
            End Sub

            Private ReadOnly Property TextFont As Font
                Get
                    Return If(m_theme.Skin.DockPaneStripSkin.TextFont, Font)
                End Get
            End Property

            Private ReadOnly Property CloseButtonBox As Rectangle
                Get
                    Dim c = DockPane.ActiveContent
                    If c Is Nothing OrElse Not c.DockHandler.CloseButtonVisible Then Return Rectangle.Empty
                    Return CloseBox(New Rectangle(0, 0, Width, Height))
                End Get
            End Property

            Protected Overrides Function MeasureHeight() As Integer
                Return TextFont.Height + 8
            End Function

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                Dim pal = If(DockPane.IsActivated, m_theme.ColorPalette.ToolWindowCaptionActive, m_theme.ColorPalette.ToolWindowCaptionInactive)
                Dim ps = m_theme.PaintingService
                e.Graphics.FillRectangle(ps.GetBrush(pal.Background), ClientRectangle)
                Dim box = CloseButtonBox
                Dim textRight = If(box.IsEmpty, Width - Pad, box.Left - 2)
                e.Graphics.DrawString(DockPane.CaptionText, TextFont, ps.GetBrush(pal.Text), Rectangle.FromLTRB(Pad, 0, textRight, Height), TextFormat)
                If Not box.IsEmpty Then DrawCross(e.Graphics, box, ps.GetPen(pal.Button, 2))
            End Sub

            Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
                If e.Button = MouseButtons.Left AndAlso CloseButtonBox.Contains(e.Location) Then
                    DockPane.CloseActiveContent()
                    Return
                End If
                MyBase.OnMouseDown(e)
            End Sub

            Protected Overrides Sub OnRefreshChanges()
                Invalidate()
            End Sub
        End Class

        ''' <summary>The tabs of auto-hidden windows along the panel's edges; hover or click shows one.</summary>
        Private Class PlainAutoHideStrip
            Inherits AutoHideStripBase

            Private Shared ReadOnly Sides As DockState() = {DockState.DockTopAutoHide, DockState.DockBottomAutoHide, DockState.DockLeftAutoHide, DockState.DockRightAutoHide}
            Private ReadOnly m_theme As ThemeBase

            Public Sub New(panel As DockPanel, theme As ThemeBase)
                MyBase.New(panel)
                m_theme = theme
                SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
            End Sub

            Private ReadOnly Property TextFont As Font
                Get
                    Return If(m_theme.Skin.AutoHideStripSkin.TextFont, Font)
                End Get
            End Property

            Protected Overrides Function MeasureHeight() As Integer
                Return TextFont.Height + 8
            End Function

            ' Each tab with its rectangle and whether it runs down a side.
            Private Iterator Function TabLayout() As IEnumerable(Of Tuple(Of Tab, Rectangle, Boolean))
                For Each side In Sides
                    Dim strip = GetTabStripRectangle(side)
                    If strip.IsEmpty Then Continue For
                    Dim vertical = side = DockState.DockLeftAutoHide OrElse side = DockState.DockRightAutoHide
                    Dim pos = 0
                    Dim panes = GetPanes(side)
                    For p = 0 To panes.Count - 1
                        Dim paneTabs = panes(p).AutoHideTabs
                        For i = 0 To paneTabs.Count - 1
                            Dim t = paneTabs(i)
                            Dim length = TextRenderer.MeasureText(t.Content.DockHandler.TabText, TextFont).Width + 2 * Pad
                            Dim r = If(vertical, New Rectangle(strip.X, strip.Y + pos, strip.Width, length), New Rectangle(strip.X + pos, strip.Y, length, strip.Height))
                            Yield Tuple.Create(t, r, vertical)
                            pos += length + 2
                        Next
                        pos += 2 * Pad
                    Next
                Next
            End Function

            Protected Overrides Function HitTest(pt As Point) As IDockContent
                For Each item In TabLayout()
                    If item.Item2.Contains(pt) Then Return item.Item1.Content
                Next
                Return Nothing
            End Function

            Protected Overrides Function GetTabBounds(t As Tab) As Rectangle
                For Each item In TabLayout()
                    If item.Item1 Is t Then Return item.Item2
                Next
                Return Rectangle.Empty
            End Function

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                Dim pal = m_theme.ColorPalette
                Dim ps = m_theme.PaintingService
                e.Graphics.FillRectangle(ps.GetBrush(pal.AutoHideStripDefault.Background), ClientRectangle)
                For Each item In TabLayout()
                    Dim r = item.Item2
                    If item.Item1.Content Is DockPanel.ActiveAutoHideContent Then e.Graphics.FillRectangle(ps.GetBrush(pal.TabSelectedActive.Background), r)
                    e.Graphics.DrawRectangle(ps.GetPen(pal.AutoHideStripDefault.Border, 1), r.X, r.Y, r.Width - 1, r.Height - 1)
                    Dim text = item.Item1.Content.DockHandler.TabText
                    Dim brush = ps.GetBrush(pal.AutoHideStripDefault.Text)
                    If item.Item3 Then
                        ' Turned a quarter clockwise (Mono's GDI+ ignores StringFormatFlags.DirectionVertical).
                        Dim saved = e.Graphics.Save()
                        e.Graphics.TranslateTransform(r.Right, r.Top)
                        e.Graphics.RotateTransform(90)
                        e.Graphics.DrawString(text, TextFont, brush, New RectangleF(Pad, 0, r.Height - 2 * Pad, r.Width), TextFormat)
                        e.Graphics.Restore(saved)
                    Else
                        e.Graphics.DrawString(text, TextFont, brush, Rectangle.Inflate(r, -Pad, 0), TextFormat)
                    End If
                Next
            End Sub

            Protected Overrides Sub OnRefreshChanges()
                Invalidate()
            End Sub
        End Class

        ''' <summary>The pop-out window of an auto-hidden pane: the pane fills it, the splitter sits on its inner edge.</summary>
        Private Class PlainAutoHideWindow
            Inherits DockPanel.AutoHideWindowControl

            Public Sub New(panel As DockPanel)
                MyBase.New(panel)
            End Sub

            Protected Overrides Sub OnLayout(e As LayoutEventArgs)
                Select Case DockState
                    Case DockState.DockLeftAutoHide : m_splitter.Dock = DockStyle.Right
                    Case DockState.DockRightAutoHide : m_splitter.Dock = DockStyle.Left
                    Case DockState.DockTopAutoHide : m_splitter.Dock = DockStyle.Bottom
                    Case DockState.DockBottomAutoHide : m_splitter.Dock = DockStyle.Top
                End Select
                Dim shown = DisplayingRectangle
                For Each c As Control In Controls
                    Dim pane = TryCast(c, DockPane)
                    If pane Is Nothing Then Continue For
                    pane.Bounds = If(pane Is ActivePane, shown, New Rectangle(-shown.Width, shown.Y, shown.Width, shown.Height))
                Next
                MyBase.OnLayout(e)
            End Sub
        End Class

        Private Class PlainDockWindow
            Inherits DockWindow

            Public Sub New(panel As DockPanel, state As DockState)
                MyBase.New(panel, state)
            End Sub
        End Class

        ''' <summary>The splitter between dock windows (DockPanelSuite's SplitterBase has size 0 and no drag).</summary>
        Private Class PlainWindowSplitter
            Inherits SplitterBase

            Private ReadOnly m_host As ISplitterHost
            Private ReadOnly m_theme As ThemeBase

            Public Sub New(host As ISplitterHost, theme As ThemeBase)
                m_host = host
                m_theme = theme
            End Sub

            Protected Overrides ReadOnly Property SplitterSize As Integer
                Get
                    If TypeOf m_host Is DockPanel.AutoHideWindowControl Then Return m_theme.Measures.AutoHideSplitterSize
                    Return m_theme.Measures.SplitterSize
                End Get
            End Property

            Protected Overrides Sub StartDrag()
                m_host.DockPanel.BeginDrag(m_host, DirectCast(m_host, Control).RectangleToScreen(Bounds))
            End Sub
        End Class

        ''' <summary>Drag-and-drop targets: with DockStyle.None the five-square cross shown over a pane,
        ''' otherwise one square at an edge of the panel.</summary>
        Private Class PlainIndicator
            Inherits Control
            Implements DockPanel.IPaneIndicator, DockPanel.IPanelIndicator

            Private Const Cell As Integer = 32
            Private ReadOnly m_style As DockStyle
            Private ReadOnly m_theme As ThemeBase
            Private ReadOnly m_path As New GraphicsPath()
            Private m_status As DockStyle = DockStyle.None

            Public Sub New(style As DockStyle, theme As ThemeBase)
                m_style = style
                m_theme = theme
                SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
                For Each s In Spots()
                    m_path.AddRectangle(CellRect(s))
                Next
                Dim b = Rectangle.Round(m_path.GetBounds())
                Size = New Size(b.Right, b.Bottom)
                If m_style = DockStyle.None Then Region = New Region(m_path)
            End Sub

            Private Function Spots() As DockStyle()
                If m_style <> DockStyle.None Then Return {m_style}
                Return {DockStyle.Top, DockStyle.Left, DockStyle.Fill, DockStyle.Right, DockStyle.Bottom}
            End Function

            Private Function CellRect(s As DockStyle) As Rectangle
                If m_style <> DockStyle.None Then Return New Rectangle(0, 0, Cell, Cell)
                Select Case s
                    Case DockStyle.Top : Return New Rectangle(Cell, 0, Cell, Cell)
                    Case DockStyle.Left : Return New Rectangle(0, Cell, Cell, Cell)
                    Case DockStyle.Right : Return New Rectangle(2 * Cell, Cell, Cell, Cell)
                    Case DockStyle.Bottom : Return New Rectangle(Cell, 2 * Cell, Cell, Cell)
                    Case Else : Return New Rectangle(Cell, Cell, Cell, Cell)
                End Select
            End Function

            Private Function HitTest(pt As Point) As DockStyle Implements DockPanel.IHitTest.HitTest
                If Not Visible Then Return DockStyle.None
                Dim p = PointToClient(pt)
                For Each s In Spots()
                    If CellRect(s).Contains(p) Then Return s
                Next
                Return DockStyle.None
            End Function

            Private Property Status As DockStyle Implements DockPanel.IHitTest.Status
                Get
                    Return m_status
                End Get
                Set(value As DockStyle)
                    m_status = value
                    Invalidate()
                End Set
            End Property

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                Dim t = m_theme.ColorPalette.DockTarget
                Dim ps = m_theme.PaintingService
                For Each s In Spots()
                    Dim r = CellRect(s)
                    e.Graphics.FillRectangle(ps.GetBrush(If(s = m_status, t.GlyphBackground, t.ButtonBackground)), r)
                    e.Graphics.DrawRectangle(ps.GetPen(t.ButtonBorder, 1), r.X, r.Y, r.Width - 1, r.Height - 1)
                    Dim inner = Rectangle.Inflate(r, -7, -7)
                    Dim part = inner ' the share of the target the window would take
                    Select Case s
                        Case DockStyle.Top : part.Height \= 2
                        Case DockStyle.Bottom : part.Y += part.Height \ 2 : part.Height -= part.Height \ 2
                        Case DockStyle.Left : part.Width \= 2
                        Case DockStyle.Right : part.X += part.Width \ 2 : part.Width -= part.Width \ 2
                    End Select
                    e.Graphics.FillRectangle(ps.GetBrush(t.GlyphArrow), part)
                    e.Graphics.DrawRectangle(ps.GetPen(t.GlyphBorder, 1), inner)
                Next
            End Sub

            Private ReadOnly Property DisplayingGraphicsPath As GraphicsPath Implements DockPanel.IPaneIndicator.DisplayingGraphicsPath
                Get
                    Return m_path
                End Get
            End Property

            ' Control members, mapped onto the two interfaces.
            Private Property IndicatorLocation As Point Implements DockPanel.IPaneIndicator.Location, DockPanel.IPanelIndicator.Location
                Get
                    Return Location
                End Get
                Set(value As Point)
                    Location = value
                End Set
            End Property

            Private Property IndicatorVisible As Boolean Implements DockPanel.IPaneIndicator.Visible, DockPanel.IPanelIndicator.Visible
                Get
                    Return Visible
                End Get
                Set(value As Boolean)
                    Visible = value
                End Set
            End Property

            Private ReadOnly Property IndicatorLeft As Integer Implements DockPanel.IPaneIndicator.Left
                Get
                    Return Left
                End Get
            End Property

            Private ReadOnly Property IndicatorTop As Integer Implements DockPanel.IPaneIndicator.Top
                Get
                    Return Top
                End Get
            End Property

            Private ReadOnly Property IndicatorRight As Integer Implements DockPanel.IPaneIndicator.Right
                Get
                    Return Right
                End Get
            End Property

            Private ReadOnly Property IndicatorBottom As Integer Implements DockPanel.IPaneIndicator.Bottom
                Get
                    Return Bottom
                End Get
            End Property

            Private ReadOnly Property IndicatorClientRectangle As Rectangle Implements DockPanel.IPaneIndicator.ClientRectangle
                Get
                    Return ClientRectangle
                End Get
            End Property

            Private ReadOnly Property IndicatorBounds As Rectangle Implements DockPanel.IPanelIndicator.Bounds
                Get
                    Return Bounds
                End Get
            End Property

            Private ReadOnly Property IndicatorWidth As Integer Implements DockPanel.IPaneIndicator.Width, DockPanel.IPanelIndicator.Width
                Get
                    Return Width
                End Get
            End Property

            Private ReadOnly Property IndicatorHeight As Integer Implements DockPanel.IPaneIndicator.Height, DockPanel.IPanelIndicator.Height
                Get
                    Return Height
                End Get
            End Property

            Protected Overrides Sub Dispose(disposing As Boolean)
                If disposing Then m_path.Dispose()
                MyBase.Dispose(disposing)
            End Sub
        End Class

        ''' <summary>Half-transparent rectangle showing where a dragged window would land.</summary>
        Private Class PlainOutline
            Inherits DockOutlineBase

            Private ReadOnly m_form As New DragForm()

            Public Sub New(color As Color)
                m_form.BackColor = color
                m_form.Opacity = 0.5
                Place(Rectangle.Empty)
                m_form.Show(False)
            End Sub

            Protected Overrides Sub OnShow()
                Place(Target())
            End Sub

            Protected Overrides Sub OnClose()
                m_form.Close()
            End Sub

            Private Function Target() As Rectangle
                If Not FloatWindowBounds.IsEmpty Then Return FloatWindowBounds
                Dim panel = TryCast(DockTo, DockPanel)
                If panel IsNot Nothing Then
                    ' DockPanelSuite passes "full panel edge" as a non-zero ContentIndex here.
                    Dim r = panel.RectangleToScreen(If(Dock <> DockStyle.Fill AndAlso ContentIndex <> 0, panel.DockArea, panel.DocumentWindowBounds))
                    Select Case Dock
                        Case DockStyle.Top
                            r.Height = panel.GetDockWindowSize(DockState.DockTop)
                        Case DockStyle.Bottom
                            Dim size = panel.GetDockWindowSize(DockState.DockBottom)
                            r = New Rectangle(r.X, r.Bottom - size, r.Width, size)
                        Case DockStyle.Left
                            r.Width = panel.GetDockWindowSize(DockState.DockLeft)
                        Case DockStyle.Right
                            Dim size = panel.GetDockWindowSize(DockState.DockRight)
                            r = New Rectangle(r.Right - size, r.Y, size, r.Height)
                    End Select
                    Return r
                End If
                Dim pane = TryCast(DockTo, DockPane)
                If pane Is Nothing Then Return Rectangle.Empty
                Dim rect = pane.RectangleToScreen(pane.DisplayingRectangle)
                Select Case Dock
                    Case DockStyle.Top : rect.Height \= 2
                    Case DockStyle.Bottom : rect.Y += rect.Height \ 2 : rect.Height -= rect.Height \ 2
                    Case DockStyle.Left : rect.Width \= 2
                    Case DockStyle.Right : rect.X += rect.Width \ 2 : rect.Width -= rect.Width \ 2
                End Select
                Return rect
            End Function

            Private Sub Place(r As Rectangle)
                Dim old = m_form.Region
                m_form.Bounds = r
                m_form.Region = If(r.IsEmpty, New Region(Rectangle.Empty), Nothing)
                If old IsNot Nothing Then old.Dispose()
            End Sub
        End Class

        ''' <summary>System colours for everything the plain controls draw.</summary>
        Private Class PlainPalette
            Implements IPaletteFactory

            Private Sub Initialize(p As DockPanelColorPalette) Implements IPaletteFactory.Initialize
                p.MainWindowActive.Background = SystemColors.AppWorkspace
                p.ToolWindowBorder = SystemColors.ControlDark
                p.TabSelectedActive.Background = SystemColors.Window
                p.TabSelectedActive.Text = SystemColors.WindowText
                p.TabSelectedActive.Button = SystemColors.WindowText
                p.TabSelectedInactive.Background = SystemColors.ControlLight
                p.TabSelectedInactive.Text = SystemColors.ControlText
                p.TabSelectedInactive.Button = SystemColors.ControlText
                p.TabUnselected.Background = SystemColors.Control
                p.TabUnselected.Text = SystemColors.ControlText
                p.ToolWindowCaptionActive.Background = SystemColors.ActiveCaption
                p.ToolWindowCaptionActive.Text = SystemColors.ActiveCaptionText
                p.ToolWindowCaptionActive.Button = SystemColors.ActiveCaptionText
                p.ToolWindowCaptionInactive.Background = SystemColors.InactiveCaption
                p.ToolWindowCaptionInactive.Text = SystemColors.InactiveCaptionText
                p.ToolWindowCaptionInactive.Button = SystemColors.InactiveCaptionText
                p.AutoHideStripDefault.Background = SystemColors.Control
                p.AutoHideStripDefault.Border = SystemColors.ControlDark
                p.AutoHideStripDefault.Text = SystemColors.ControlText
                p.DockTarget.Background = SystemColors.Control
                p.DockTarget.Border = SystemColors.ControlDark
                p.DockTarget.ButtonBackground = SystemColors.ControlLightLight
                p.DockTarget.ButtonBorder = SystemColors.ControlDark
                p.DockTarget.GlyphBackground = SystemColors.Highlight
                p.DockTarget.GlyphArrow = SystemColors.ControlDark
                p.DockTarget.GlyphBorder = SystemColors.ControlDarkDark
            End Sub
        End Class

        ''' <summary>Pens and brushes, cached by colour.</summary>
        Private Class PlainPainting
            Implements IPaintingService

            Private ReadOnly m_pens As New Dictionary(Of Tuple(Of Color, Integer), Pen)
            Private ReadOnly m_brushes As New Dictionary(Of Color, SolidBrush)

            Public Function GetPen(color As Color, Optional thickness As Integer = 1) As Pen Implements IPaintingService.GetPen
                Dim key = Tuple.Create(color, thickness)
                Dim result As Pen = Nothing
                If Not m_pens.TryGetValue(key, result) Then
                    result = New Pen(color, thickness)
                    m_pens(key) = result
                End If
                Return result
            End Function

            Public Function GetBrush(color As Color) As SolidBrush Implements IPaintingService.GetBrush
                Dim result As SolidBrush = Nothing
                If Not m_brushes.TryGetValue(color, result) Then
                    result = New SolidBrush(color)
                    m_brushes(color) = result
                End If
                Return result
            End Function

            Public Sub CleanUp() Implements IPaintingService.CleanUp
                For Each p In m_pens.Values
                    p.Dispose()
                Next
                For Each b In m_brushes.Values
                    b.Dispose()
                Next
                m_pens.Clear()
                m_brushes.Clear()
            End Sub
        End Class

        ''' <summary>Images other themes take from their resources: a cross for the close buttons, blank elsewhere
        ''' (the plain controls draw their own glyphs; DockPanelSuite itself reads none of these).</summary>
        Private Class PlainImages
            Implements IImageService

            Private Shared ReadOnly Blank As New Bitmap(16, 16)
            Private Shared ReadOnly Cross As Bitmap = MakeCross()

            Private Shared Function MakeCross() As Bitmap
                Dim b As New Bitmap(16, 16)
                Using g = Graphics.FromImage(b), p As New Pen(Color.Black, 2)
                    DrawCross(g, New Rectangle(3, 3, GlyphSize, GlyphSize), p)
                End Using
                Return b
            End Function

            Public ReadOnly Property Dockindicator_PaneDiamond As Bitmap = Blank Implements IImageService.Dockindicator_PaneDiamond
            Public ReadOnly Property Dockindicator_PaneDiamond_Fill As Bitmap = Blank Implements IImageService.Dockindicator_PaneDiamond_Fill
            Public ReadOnly Property Dockindicator_PaneDiamond_Hotspot As Bitmap = Blank Implements IImageService.Dockindicator_PaneDiamond_Hotspot
            Public ReadOnly Property DockIndicator_PaneDiamond_HotspotIndex As Bitmap = Blank Implements IImageService.DockIndicator_PaneDiamond_HotspotIndex
            Public ReadOnly Property DockIndicator_PanelBottom As Image = Blank Implements IImageService.DockIndicator_PanelBottom
            Public ReadOnly Property DockIndicator_PanelFill As Image = Blank Implements IImageService.DockIndicator_PanelFill
            Public ReadOnly Property DockIndicator_PanelLeft As Image = Blank Implements IImageService.DockIndicator_PanelLeft
            Public ReadOnly Property DockIndicator_PanelRight As Image = Blank Implements IImageService.DockIndicator_PanelRight
            Public ReadOnly Property DockIndicator_PanelTop As Image = Blank Implements IImageService.DockIndicator_PanelTop
            Public ReadOnly Property DockPane_Close As Bitmap = Cross Implements IImageService.DockPane_Close
            Public ReadOnly Property DockPane_List As Bitmap = Blank Implements IImageService.DockPane_List
            Public ReadOnly Property DockPane_Dock As Bitmap = Blank Implements IImageService.DockPane_Dock
            Public ReadOnly Property DockPaneActive_AutoHide As Bitmap = Blank Implements IImageService.DockPaneActive_AutoHide
            Public ReadOnly Property DockPane_Option As Bitmap = Blank Implements IImageService.DockPane_Option
            Public ReadOnly Property DockPane_OptionOverflow As Bitmap = Blank Implements IImageService.DockPane_OptionOverflow
            Public ReadOnly Property DockPaneActive_Close As Bitmap = Cross Implements IImageService.DockPaneActive_Close
            Public ReadOnly Property DockPaneActive_Dock As Bitmap = Blank Implements IImageService.DockPaneActive_Dock
            Public ReadOnly Property DockPaneActive_Option As Bitmap = Blank Implements IImageService.DockPaneActive_Option
            Public ReadOnly Property DockPaneHover_Close As Bitmap = Cross Implements IImageService.DockPaneHover_Close
            Public ReadOnly Property DockPaneHover_List As Bitmap = Blank Implements IImageService.DockPaneHover_List
            Public ReadOnly Property DockPaneHover_Dock As Bitmap = Blank Implements IImageService.DockPaneHover_Dock
            Public ReadOnly Property DockPaneActiveHover_AutoHide As Bitmap = Blank Implements IImageService.DockPaneActiveHover_AutoHide
            Public ReadOnly Property DockPaneHover_Option As Bitmap = Blank Implements IImageService.DockPaneHover_Option
            Public ReadOnly Property DockPaneHover_OptionOverflow As Bitmap = Blank Implements IImageService.DockPaneHover_OptionOverflow
            Public ReadOnly Property DockPanePress_Close As Bitmap = Cross Implements IImageService.DockPanePress_Close
            Public ReadOnly Property DockPanePress_List As Bitmap = Blank Implements IImageService.DockPanePress_List
            Public ReadOnly Property DockPanePress_Dock As Bitmap = Blank Implements IImageService.DockPanePress_Dock
            Public ReadOnly Property DockPanePress_AutoHide As Bitmap = Blank Implements IImageService.DockPanePress_AutoHide
            Public ReadOnly Property DockPanePress_Option As Bitmap = Blank Implements IImageService.DockPanePress_Option
            Public ReadOnly Property DockPanePress_OptionOverflow As Bitmap = Blank Implements IImageService.DockPanePress_OptionOverflow
            Public ReadOnly Property DockPaneActiveHover_Close As Bitmap = Cross Implements IImageService.DockPaneActiveHover_Close
            Public ReadOnly Property DockPaneActiveHover_Dock As Bitmap = Blank Implements IImageService.DockPaneActiveHover_Dock
            Public ReadOnly Property DockPaneActiveHover_Option As Bitmap = Blank Implements IImageService.DockPaneActiveHover_Option
            Public ReadOnly Property TabActive_Close As Image = Cross Implements IImageService.TabActive_Close
            Public ReadOnly Property TabInactive_Close As Image = Cross Implements IImageService.TabInactive_Close
            Public ReadOnly Property TabLostFocus_Close As Image = Cross Implements IImageService.TabLostFocus_Close
            Public ReadOnly Property TabHoverActive_Close As Image = Cross Implements IImageService.TabHoverActive_Close
            Public ReadOnly Property TabHoverInactive_Close As Image = Cross Implements IImageService.TabHoverInactive_Close
            Public ReadOnly Property TabHoverLostFocus_Close As Image = Cross Implements IImageService.TabHoverLostFocus_Close
            Public ReadOnly Property TabPressActive_Close As Image = Cross Implements IImageService.TabPressActive_Close
            Public ReadOnly Property TabPressInactive_Close As Image = Cross Implements IImageService.TabPressInactive_Close
            Public ReadOnly Property TabPressLostFocus_Close As Image = Cross Implements IImageService.TabPressLostFocus_Close
        End Class

    End Class

End Namespace
