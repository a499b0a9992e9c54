' Shows a fixed student table as a grouped tree in a FlexGrid when the form loads. Form1_Load
' binds the data with BindGrid, sets up the tree, then calls GroupBy once per level, which inserts
' node rows into the bound grid. Each pass skips the node rows left by earlier passes, so each
' later level's nodes sit just above the data rows, below the earlier levels' nodes.
Imports C1.Win.C1FlexGrid


Public Class Form1

   Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

      BindGrid(Me.flexConsulta)
      Me.flexConsulta.Tree.Column = 1
      Me.flexConsulta.Tree.Style = TreeStyleFlags.SimpleLeaf
      Me.flexConsulta.Tree.Show(1)
      Me.flexConsulta.Cols(4).TextAlign = TextAlignEnum.LeftCenter
      ' Grouping must come after binding because it inserts nodes among the bound rows. ID, Name
      ' and Course become levels 0, 1 and 2.
      GroupBy(Me.flexConsulta, "ID", 0)
      GroupBy(Me.flexConsulta, "Name", 1)
      GroupBy(Me.flexConsulta, "Course", 2)

   End Sub

   ''' <summary>
   ''' Adds a node of the given level above each data row whose columnName value differs from the
   ''' previous data row's value, so only adjacent runs share a node.
   ''' </summary>
   Private Sub GroupBy(ByVal grid As C1FlexGrid, ByVal columnName As String, ByVal level As Integer)
      Dim lastValue As Object = Nothing
      Dim groupStyle0 As CellStyle = grid.Styles.Add("Group0")

      groupStyle0.BackColor = Color.Gray
      groupStyle0.ForeColor = Color.White
      groupStyle0.Font = New Font(grid.Font, FontStyle.Bold)

      Dim groupStyle1 As CellStyle = grid.Styles.Add("Group1")

      groupStyle1.BackColor = Color.LightGray
      groupStyle1.ForeColor = Color.Black

      ' The row count is read on every pass, since each inserted node adds a row.
      Dim r As Integer = grid.Rows.Fixed
      Do While r < grid.Rows.Count
         ' Skipped node rows don't reset lastValue, so two adjacent data rows with the same Course
         ' still share one Course node even with other nodes between them.
         If Not grid.Rows(r).IsNode Then
            Dim currentValue As Object = grid.Item(r, columnName)
            If Not Object.Equals(currentValue, lastValue) Then
               ' The data row shifts to r + 1, so the increment below revisits it. It now matches
               ' lastValue, so no second node is added.
               grid.Rows.InsertNode(r, level)
               ' Level 2 and deeper nodes keep the default style.
               If level = 0 Then
                  grid.Rows(r).Style = groupStyle0
               ElseIf level = 1 Then
                  grid.Rows(r).Style = groupStyle1
               End If
               grid(r, grid.Cols.Fixed) = currentValue

               lastValue = currentValue
            End If
         End If
         r += 1
      Loop

      grid.AutoSizeCols()

   End Sub

   Public Sub BindGrid(ByVal grid As C1FlexGrid)

      Dim dt As New DataTable()

      dt.Columns.Add("ID", GetType(String))
      dt.Columns.Add("Name", GetType(String))
      dt.Columns.Add("Course", GetType(String))
      dt.Columns.Add("Score", GetType(Integer))
      dt.Columns.Add("Attendance", GetType(Integer))
      dt.Columns.Add("Country", GetType(String))

      dt.Rows.Add(New Object() {1, "Laura Fenwick", "ComputerScience", 79, 84, "Spain"})
      dt.Rows.Add(New Object() {2, "Clara Dominguez", "Biology", 78, 87, "Mexico"})
      dt.Rows.Add(New Object() {3, "Rafael Ortega", "Aeronautics", 71, 70, "Spain"})
      dt.Rows.Add(New Object() {4, "Marco Bellini", "Biology", 74, 63, "Spain"})
      dt.Rows.Add(New Object() {5, "Susan Carter", "ComputerScience", 80, 93, "Mexico"})
      dt.Rows.Add(New Object() {6, "Diego Salazar", "Biology", 61, 48, "Spain"})
      dt.Rows.Add(New Object() {7, "Nadia Fuentes", "Aeronautics", 85, 78, "Mexico"})
      dt.Rows.Add(New Object() {8, "Sophie Lambert", "Aeronautics", 67, 81, "Spain"})
      dt.Rows.Add(New Object() {9, "Pablo Herrera", "ComputerScience", 62, 58, "Mexico"})
      dt.Rows.Add(New Object() {10, "George Whitman", "Aeronautics", 94, 92, "Mexico"})
      dt.Rows.Add(New Object() {11, "Lucas Navarro", "Aeronautics", 46, 52, "Spain"})
      dt.Rows.Add(New Object() {12, "Elena Vasquez", "ComputerScience", 85, 73, "Spain"})


      ' GroupBy compares neighbouring rows in this row order.
      grid.DataSource = dt

   End Sub

End Class
