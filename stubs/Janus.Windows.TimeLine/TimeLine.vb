' Stand-in for the commercial timeline control library Janus.Windows.TimeLine: a plain GDI+
' timeline with the members that vAudit calls. Items are bars in one row per value of the last
' group's field; a two-tier header shows the time from FirstDate on; a scroll bar moves FirstDate.

Public Enum TimeLineInterval
    Seconds
    Minutes
    Hours
    Days
End Enum

Public Enum GridLines
    Blanked
End Enum

Public Enum AllowItemDrag
    Never
End Enum

Public Class TimeLineField

    Friend ReadOnly Name As String

    Public Sub New(ByVal name As String)
        Me.Name = name
    End Sub
End Class

Public Class TimeLineGroup

    Friend ReadOnly Field As TimeLineField

    Public Sub New(ByVal field As TimeLineField)
        Me.Field = field
    End Sub
End Class

Public Class TimeLineFormatStyle
    Public Property BackColor As Color = Color.LightGray
End Class

Public Class TimeLineItem

    Private ReadOnly values As New Dictionary(Of String, Object)

    Public Property StartTime As Date
    Public Property EndTime As Date
    Public Property Text As String
    Public Property ToolTipText As String
    Public ReadOnly Property ItemBarFomatStyle As New TimeLineFormatStyle

    Public ReadOnly Property Duration As TimeSpan
        Get
            Return EndTime - StartTime
        End Get
    End Property

    Public Sub SetValue(ByVal field As String, ByVal value As Object)
        values(field) = value
    End Sub

    Public Function GetValue(ByVal field As String) As Object
        Dim value As Object = Nothing
        values.TryGetValue(field, value)
        Return value
    End Function
End Class

Public Class TimeLineItemCollection
    Inherits ObjectModel.Collection(Of TimeLineItem)

    Private ReadOnly owner As Control

    Friend Sub New(ByVal owner As Control)
        Me.owner = owner
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As TimeLineItem)
        MyBase.InsertItem(index, item)
        owner.Invalidate()
    End Sub

    Protected Overrides Sub ClearItems()
        MyBase.ClearItems()
        owner.Invalidate()
    End Sub
End Class

Public Class TimeLineTier

    Private ReadOnly owner As Control
    Private intervalValue As TimeLineInterval
    Private countValue As Integer = 1

    Friend Sub New(ByVal owner As Control, ByVal interval As TimeLineInterval)
        Me.owner = owner
        intervalValue = interval
    End Sub

    Public Property Interval As TimeLineInterval
        Get
            Return intervalValue
        End Get
        Set(ByVal value As TimeLineInterval)
            intervalValue = value
            owner.Invalidate()
        End Set
    End Property

    Public Property Count As Integer
        Get
            Return countValue
        End Get
        Set(ByVal value As Integer)
            countValue = value
            owner.Invalidate()
        End Set
    End Property

    ''' <summary>The time one cell of this tier spans.</summary>
    Friend ReadOnly Property Span As TimeSpan
        Get
            Dim unit() As Integer = {1, 60, 3600, 86400}
            Return TimeSpan.FromSeconds(unit(intervalValue) * countValue)
        End Get
    End Property
End Class

Public Class TimeLine
    Inherits Control
    Implements ComponentModel.ISupportInitialize

    Private Const CellWidth As Integer = 40
    Private Shared ReadOnly OneLine As New StringFormat(StringFormatFlags.NoWrap)

    Private firstDateValue As Date = Date.Today
    Private rowHeaderWidthValue As Integer = 120
    Private collapsed As Boolean
    Private scrollOrigin As Date
    Private ReadOnly scroll As New HScrollBar With {.Dock = DockStyle.Bottom}
    Private ReadOnly tip As New ToolTip
    Private shownTip As String
    Private ReadOnly bars As New List(Of KeyValuePair(Of RectangleF, TimeLineItem))

    Public ReadOnly Property Items As TimeLineItemCollection
    Public ReadOnly Property Fields As New List(Of TimeLineField)
    Public ReadOnly Property Groups As New List(Of TimeLineGroup)
    Public ReadOnly Property BottomTier As TimeLineTier
    Public ReadOnly Property MiddleTier As TimeLineTier
    Public ReadOnly Property DropDownCalendar As New MonthCalendar
    Public Property ShowLastGroupAsRowHeader As Boolean
    Public Property GridLines As GridLines
    Public Property HighlightCurrentTime As Boolean
    Public Property AllowEdit As Boolean
    Public Property AllowItemDrag As AllowItemDrag
    Public Property TooltipFont As Font

    Public Sub New()
        Items = New TimeLineItemCollection(Me)
        BottomTier = New TimeLineTier(Me, TimeLineInterval.Hours)
        MiddleTier = New TimeLineTier(Me, TimeLineInterval.Days)
        DoubleBuffered = True
        ResizeRedraw = True
        BackColor = SystemColors.Window
        Controls.Add(scroll)
        AddHandler scroll.Scroll, Sub(sender, e) FirstDate = scrollOrigin.AddTicks(BottomTier.Span.Ticks * e.NewValue)
    End Sub

    Public Property FirstDate As Date
        Get
            Return firstDateValue
        End Get
        Set(ByVal value As Date)
            firstDateValue = value
            Invalidate()
        End Set
    End Property

    Public Property RowHeaderWidth As Integer
        Get
            Return rowHeaderWidthValue
        End Get
        Set(ByVal value As Integer)
            rowHeaderWidthValue = value
            Invalidate()
        End Set
    End Property

    Public Sub CollapseGroups()
        collapsed = True
        Invalidate()
    End Sub

    Public Sub ExpandGroups()
        collapsed = False
        Invalidate()
    End Sub

    Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
    End Sub

    Private ReadOnly Property HeaderWidth As Integer
        Get
            Return If(ShowLastGroupAsRowHeader, RowHeaderWidth, 0)
        End Get
    End Property

    Private Function X(ByVal time As Date) As Single
        Return HeaderWidth + CSng((time - FirstDate).Ticks / BottomTier.Span.Ticks * CellWidth)
    End Function

    ''' <summary>The start of the tier cell that holds the time.</summary>
    Private Shared Function CellStart(ByVal time As Date, ByVal tier As TimeLineTier) As Date
        Return New Date(time.Ticks - time.Ticks Mod tier.Span.Ticks)
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        Dim tierHeight As Integer = Font.Height + 6
        bars.Clear()

        If HighlightCurrentTime Then
            Dim nowCell As Date = CellStart(Now, BottomTier)
            g.FillRectangle(Brushes.LightYellow, X(nowCell), tierHeight, X(nowCell + BottomTier.Span) - X(nowCell), Height)
            g.DrawLine(Pens.Red, X(Now), tierHeight, X(Now), Height)
        End If
        DrawTier(g, MiddleTier, 0, tierHeight)
        DrawTier(g, BottomTier, tierHeight, tierHeight)

        Dim field As String = If(Groups.Count > 0, Groups(Groups.Count - 1).Field.Name, "")
        Dim rows = Items.GroupBy(Function(item) Convert.ToString(item.GetValue(field))).OrderBy(Function(row) row.Key).ToList()
        Dim top As Integer = 2 * tierHeight
        Dim rowHeight As Integer = If(collapsed, tierHeight, 2 * tierHeight)
        For Each row In rows
            If Not collapsed Then
                For Each item As TimeLineItem In row
                    Dim bar As New RectangleF(X(item.StartTime), top + 3, Math.Max(1, X(item.EndTime) - X(item.StartTime)), rowHeight - 6)
                    Dim back As Color = item.ItemBarFomatStyle.BackColor
                    Using fill As New SolidBrush(back)
                        g.FillRectangle(fill, bar)
                    End Using
                    g.DrawRectangle(Pens.DimGray, bar.X, bar.Y, bar.Width, bar.Height)
                    Dim dark As Boolean = back.R * 299 + back.G * 587 + back.B * 114 < 128000
                    g.DrawString(item.Text, Font, If(dark, Brushes.White, Brushes.Black), bar, OneLine)
                    bars.Add(New KeyValuePair(Of RectangleF, TimeLineItem)(bar, item))
                Next
            End If
            g.DrawLine(Pens.LightGray, 0, top + rowHeight, Width, top + rowHeight)
            top += rowHeight
        Next

        If HeaderWidth > 0 Then
            g.FillRectangle(SystemBrushes.Control, 0, 0, HeaderWidth, Height)
            g.DrawLine(Pens.Gray, HeaderWidth - 1, 0, HeaderWidth - 1, Height)
            For i As Integer = 0 To rows.Count - 1
                g.DrawString(rows(i).Key, Font, Brushes.Black, New RectangleF(2, 2 * tierHeight + i * rowHeight + 3, HeaderWidth - 4, rowHeight - 6))
            Next
        End If
        UpdateScrollBar()
    End Sub

    Private Sub DrawTier(ByVal g As Graphics, ByVal tier As TimeLineTier, ByVal top As Integer, ByVal height As Integer)
        Dim time As Date = CellStart(FirstDate, tier)
        Do While X(time) < Width
            Dim left As Single = Math.Max(X(time), HeaderWidth)
            Dim cell As New RectangleF(left, top, X(time + tier.Span) - left, height)
            g.DrawRectangle(Pens.Gray, cell.X, cell.Y, cell.Width, cell.Height)
            g.DrawString(If(tier.Interval >= TimeLineInterval.Days, time.ToShortDateString, time.ToShortTimeString), Font, Brushes.Black, cell)
            time += tier.Span
        Loop
    End Sub

    ''' <summary>The scroll bar counts bottom-tier cells over the span of the items, now and FirstDate.</summary>
    Private Sub UpdateScrollBar()
        Dim first As Date = If(FirstDate < Now, FirstDate, Now)
        Dim last As Date = If(FirstDate > Now, FirstDate, Now)
        For Each item As TimeLineItem In Items
            If item.StartTime < first Then first = item.StartTime
            If item.EndTime > last Then last = item.EndTime
        Next
        scrollOrigin = first
        scroll.LargeChange = Math.Max(1, (Width - HeaderWidth) \ CellWidth)
        scroll.Maximum = CInt((last - first).Ticks \ BottomTier.Span.Ticks) + scroll.LargeChange
        scroll.Value = CInt((FirstDate - first).Ticks \ BottomTier.Span.Ticks)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim text As String = bars.Where(Function(bar) bar.Key.Contains(e.Location)).Select(Function(bar) bar.Value.ToolTipText).LastOrDefault()
        If text = shownTip Then Return
        shownTip = text
        If text Is Nothing Then tip.Hide(Me) Else tip.Show(text, Me, e.X, e.Y + 20)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        shownTip = Nothing
        tip.Hide(Me)
    End Sub
End Class
