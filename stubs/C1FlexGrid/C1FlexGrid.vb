' Stand-in for the commercial C1FlexGrid grid control, which no registry here serves: a small grid
' that paints its own cells, with only the members that Form1 uses.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Namespace C1.Win.C1FlexGrid

   Public Enum AutoSearchEnum
      FromCursor = 1
   End Enum

   Public Enum SelectionModeEnum
      Row = 1
   End Enum

   ' Left at 0, numbers are aligned right and text left.
   Public Enum TextAlignEnum
      LeftCenter = 1
   End Enum

   Public Enum TreeStyleFlags
      Leaf = 1
      SimpleLeaf = 2
   End Enum

   Public Class CellStyle
      Public Property BackColor As Color = SystemColors.Window
      Public Property ForeColor As Color = SystemColors.WindowText
      Public Property Font As Font
   End Class

   Public Class CellStyleCollection
      Inherits Dictionary(Of String, CellStyle)

      ' Returns the style of that name, making it the first time.
      Public Overloads Function Add(ByVal name As String) As CellStyle
         If Not ContainsKey(name) Then Me(name) = New CellStyle()
         Return Me(name)
      End Function
   End Class

   Public Class Row
      Public Property IsNode As Boolean
      Public Property Style As CellStyle
      Friend Level As Integer
      Friend Collapsed As Boolean
      Friend ReadOnly Cells As New Dictionary(Of Integer, Object)
   End Class

   Public Class RowCollection
      Inherits List(Of Row)

      Public ReadOnly Property Fixed As Integer = 1
      ' The height of every row, in pixels.
      Public Property DefaultSize As Integer = 20

      Public Shadows Property Count As Integer
         Get
            Return MyBase.Count
         End Get
         Set(ByVal value As Integer)
            If value < MyBase.Count Then RemoveRange(value, MyBase.Count - value)
            While MyBase.Count < value
               Add(New Row())
            End While
         End Set
      End Property

      ' Inserts a node row of that outline level at index; the rows below move down.
      Public Sub InsertNode(ByVal index As Integer, ByVal level As Integer)
         Insert(index, New Row With {.IsNode = True, .Level = level})
      End Sub
   End Class

   Public Class Column
      Public Property TextAlign As TextAlignEnum
      Friend Width As Integer = 60
   End Class

   Public Class ColumnCollection
      Inherits List(Of Column)

      Public Property Fixed As Integer
   End Class

   Public Class GridTree
      Private ReadOnly grid As C1FlexGrid

      Friend Sub New(ByVal grid As C1FlexGrid)
         Me.grid = grid
      End Sub

      ' The column that the outline is drawn in.
      Public Property Column As Integer
      Public Property Style As TreeStyleFlags

      ' Expands the nodes of a level below level and collapses the others.
      Public Sub Show(ByVal level As Integer)
         For Each row In grid.Rows
            row.Collapsed = row.IsNode AndAlso row.Level >= level
         Next
         grid.Invalidate()
      End Sub
   End Class

   Public Class C1FlexGrid
      Inherits ScrollableControl
      Implements ISupportInitialize

      Private Const Indent As Integer = 14
      Private selectedRow, selectedCol As Integer
      Private search As String = ""
      Private lastKey As Date

      Public ReadOnly Property Rows As New RowCollection()
      Public ReadOnly Property Cols As New ColumnCollection()
      Public ReadOnly Property Styles As New CellStyleCollection()
      Public ReadOnly Property Tree As GridTree
      ' Columns are auto-sized when data is bound.
      Public Property AutoResize As Boolean
      Public Property AutoSearch As AutoSearchEnum
      ' Seconds between keys after which the search text begins afresh.
      Public Property AutoSearchDelay As Double
      ' The last column reaches the right edge.
      Public Property ExtendLastCol As Boolean
      Public Property SelectionMode As SelectionModeEnum

      Public Sub New()
         Tree = New GridTree(Me)
         ColumnInfo = "1,1"
         AutoScroll = True
         DoubleBuffered = True
         ResizeRedraw = True
      End Sub

      ' Its first two numbers set the column count and the fixed column count.
      Public WriteOnly Property ColumnInfo As String
         Set(ByVal value As String)
            Dim numbers = value.Split(","c)
            Cols.Clear()
            For c = 1 To CInt(numbers(0))
               Cols.Add(New Column())
            Next
            Cols.Fixed = CInt(numbers(1))
         End Set
      End Property

      ' Named styles, each as Name{Property:Color;...}, such as Normal{BackColor:Window;}.
      Public WriteOnly Property StyleInfo As String
         Set(ByVal value As String)
            For Each named As Match In Regex.Matches(value, "(\w+)\{([^}]*)\}")
               For Each pair As Match In Regex.Matches(named.Groups(2).Value, "(\w+):(\w+)")
                  CallByName(Styles.Add(named.Groups(1).Value), pair.Groups(1).Value, CallType.Let,
                             Color.FromName(pair.Groups(2).Value))
               Next
            Next
         End Set
      End Property

      ' Keeps the fixed columns and adds a column per DataColumn, headed by its name, and a row per
      ' DataRow after the fixed rows.
      Public WriteOnly Property DataSource As Object
         Set(ByVal value As Object)
            Dim table As DataTable = value
            Cols.RemoveRange(Cols.Fixed, Cols.Count - Cols.Fixed)
            Rows.Count = Rows.Fixed
            For Each column As DataColumn In table.Columns
               Cols.Add(New Column())
               Me(0, Cols.Count - 1) = column.ColumnName
            Next
            For Each dataRow As DataRow In table.Rows
               Rows.Add(New Row())
               For c = 0 To table.Columns.Count - 1
                  Me(Rows.Count - 1, Cols.Fixed + c) = dataRow(c)
               Next
            Next
            selectedRow = Rows.Fixed
            selectedCol = Cols.Fixed
            If AutoResize Then AutoSizeCols()
         End Set
      End Property

      Default Public Property Item(ByVal row As Integer, ByVal col As Integer) As Object
         Get
            Dim value As Object = Nothing
            Rows(row).Cells.TryGetValue(col, value)
            Return value
         End Get
         Set(ByVal value As Object)
            Rows(row).Cells(col) = value
            Invalidate()
         End Set
      End Property

      ' The column is found by the name in its header.
      Default Public ReadOnly Property Item(ByVal row As Integer, ByVal colName As String) As Object
         Get
            Return Me(row, Enumerable.Range(0, Cols.Count).First(Function(c) colName.Equals(Me(0, c))))
         End Get
      End Property

      ' Makes every column as wide as its widest text, header and outline indent included.
      Public Sub AutoSizeCols()
         For c = 0 To Cols.Count - 1
            Dim width = 0
            For r = 0 To Rows.Count - 1
               width = Math.Max(width, If(c = Tree.Column, TextIndent(r), 0) +
                  TextRenderer.MeasureText(Convert.ToString(Me(r, c)), If(Rows(r).Style?.Font, Font)).Width)
            Next
            Cols(c).Width = width + 4
         Next
         Invalidate()
      End Sub

      Public Sub BeginInit() Implements ISupportInitialize.BeginInit
      End Sub

      Public Sub EndInit() Implements ISupportInitialize.EndInit
      End Sub

      ' The rows that no collapsed node hides: a collapsed node hides the rows after it up to the
      ' next node of its level or an outer one.
      Private Function VisibleRows() As List(Of Integer)
         Dim shown As New List(Of Integer)
         Dim hidingLevel = -1
         For r = 0 To Rows.Count - 1
            If Rows(r).IsNode AndAlso Rows(r).Level <= hidingLevel Then hidingLevel = -1
            If hidingLevel < 0 Then
               shown.Add(r)
               If Rows(r).Collapsed Then hidingLevel = Rows(r).Level
            End If
         Next
         Return shown
      End Function

      ' Where text starts in the tree column: after a node's box, or under the text of the node above.
      Private Function TextIndent(ByVal r As Integer) As Integer
         For i = r To Rows.Fixed Step -1
            If Rows(i).IsNode Then Return (Rows(i).Level + 1) * Indent
         Next
         Return 0
      End Function

      ' The left edge of each column, in scrolled content, and last the right edge of the grid.
      Private Function ColumnEdges() As Integer()
         Dim edges(Cols.Count) As Integer
         For c = 0 To Cols.Count - 1
            edges(c + 1) = edges(c) + Cols(c).Width
         Next
         If ExtendLastCol Then edges(Cols.Count) = Math.Max(edges(Cols.Count), ClientSize.Width)
         Return edges
      End Function

      Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
         Dim shown = VisibleRows()
         Dim edges = ColumnEdges()
         Dim height = Rows.DefaultSize
         AutoScrollMinSize = New Size(Cols.Sum(Function(col) col.Width), shown.Count * height)
         ' Drawn from the bottom up, so that the fixed rows stay on top of the rows scrolled under them.
         For k = shown.Count - 1 To 0 Step -1
            Dim y = k * height + If(k < Rows.Fixed, 0, AutoScrollPosition.Y)
            For c = 0 To Cols.Count - 1
               DrawCell(e.Graphics, shown(k), c,
                        New Rectangle(edges(c) + AutoScrollPosition.X, y, edges(c + 1) - edges(c), height))
            Next
         Next
      End Sub

      Private Sub DrawCell(ByVal g As Graphics, ByVal r As Integer, ByVal c As Integer, ByVal bounds As Rectangle)
         Dim style = If(r < Rows.Fixed OrElse c < Cols.Fixed, Styles.Add("Fixed"),
            If(r = selectedRow AndAlso (SelectionMode = SelectionModeEnum.Row OrElse c = selectedCol),
               Styles.Add("Highlight"), If(Rows(r).Style, Styles.Add("Normal"))))
         Using back As New SolidBrush(style.BackColor)
            g.FillRectangle(back, bounds)
         End Using
         g.DrawRectangle(SystemPens.ControlDark, bounds)
         If c = Tree.Column Then
            Dim x = bounds.X + TextIndent(r)
            If Rows(r).IsNode Then
               Dim box As New Rectangle(x - Indent + 2, bounds.Y + bounds.Height \ 2 - 4, 8, 8)
               g.DrawRectangle(SystemPens.ControlDarkDark, box)
               g.DrawLine(SystemPens.ControlText, box.X + 2, box.Y + 4, box.Right - 2, box.Y + 4)
               If Rows(r).Collapsed Then g.DrawLine(SystemPens.ControlText, box.X + 4, box.Y + 2, box.X + 4, box.Bottom - 2)
            End If
            bounds = New Rectangle(x, bounds.Y, bounds.Right - x, bounds.Height)
         End If
         Dim flags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix
         Dim code = Convert.GetTypeCode(Me(r, c))
         If Cols(c).TextAlign <> TextAlignEnum.LeftCenter AndAlso code >= TypeCode.SByte AndAlso code <= TypeCode.Decimal Then
            flags = flags Or TextFormatFlags.Right
         End If
         TextRenderer.DrawText(g, Convert.ToString(Me(r, c)), If(style.Font, Font), bounds, style.ForeColor, flags)
      End Sub

      ' A click on a node's box toggles the node; a click elsewhere selects the cell.
      Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
         MyBase.OnMouseDown(e)
         Focus()
         Dim shown = VisibleRows()
         Dim k = (e.Y - AutoScrollPosition.Y) \ Rows.DefaultSize
         Dim x = e.X - AutoScrollPosition.X
         Dim edges = ColumnEdges()
         Dim c = Array.FindLastIndex(edges, Function(edge) edge <= x)
         If e.Y < Rows.Fixed * Rows.DefaultSize OrElse k >= shown.Count OrElse c >= Cols.Count Then Return
         Dim textStart = edges(c) + TextIndent(shown(k))
         If c = Tree.Column AndAlso Rows(shown(k)).IsNode AndAlso x < textStart AndAlso x >= textStart - Indent Then
            Rows(shown(k)).Collapsed = Not Rows(shown(k)).Collapsed
         Else
            selectedRow = shown(k)
            selectedCol = c
         End If
         Invalidate()
      End Sub

      ' Typed characters build the search text; the selection moves to the first shown row, from the
      ' selected one down, whose text in the selected column starts with it, ignoring case.
      Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
         MyBase.OnKeyPress(e)
         If AutoSearch <> AutoSearchEnum.FromCursor OrElse Char.IsControl(e.KeyChar) Then Return
         If (Date.Now - lastKey).TotalSeconds > AutoSearchDelay Then search = ""
         lastKey = Date.Now
         search &= e.KeyChar
         Dim shown = VisibleRows()
         For k = Math.Max(shown.IndexOf(selectedRow), Rows.Fixed) To shown.Count - 1
            If Convert.ToString(Me(shown(k), selectedCol)).StartsWith(search, StringComparison.OrdinalIgnoreCase) Then
               selectedRow = shown(k)
               Dim y = k * Rows.DefaultSize + AutoScrollPosition.Y
               If y < Rows.Fixed * Rows.DefaultSize OrElse y + Rows.DefaultSize > ClientSize.Height Then
                  AutoScrollPosition = New Point(-AutoScrollPosition.X, (k - Rows.Fixed) * Rows.DefaultSize)
               End If
               Invalidate()
               Exit For
            End If
         Next
      End Sub

   End Class

End Namespace
