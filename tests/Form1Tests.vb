Imports C1.Win.C1FlexGrid
Imports Xunit

''' <summary>
''' Checks Form1 through its grid: BindGrid must fill a bare grid from its data, and showing the
''' form must build a grouped outline in the flexConsulta grid, verified by row counts, node styles
''' and cell text.
''' </summary>
Public Class Form1Tests

   <Fact>
   Public Sub BindGridFillsTheGrid()
      Dim grid As New C1FlexGrid()
      Using form As New Form1()
         form.BindGrid(grid)
      End Using
      ' One fixed header row plus twelve data rows.
      Assert.Equal(13, grid.Rows.Count)
      Assert.Equal(7, grid.Cols.Count)
      ' The string overload finds the column whose row-0 header equals the name, and throws if
      ' none does.
      Assert.Equal("1", grid(1, "ID"))
      Assert.Equal("Laura Fenwick", grid(1, "Name"))
   End Sub

   <Fact>
   Public Sub LoadGroupsEveryStudentByIdNameAndCourse()
      Using form As New Form1()
         form.Show()
         Dim grid = CType(form.Controls("flexConsulta"), C1FlexGrid)
         Assert.Equal(47, grid.Rows.Count)
         Dim nodes = Enumerable.Range(1, 46).Where(Function(r) grid.Rows(r).IsNode).ToList()
         ' Students 8 and 11 share the course of the student before them, so they get no Course node.
         Assert.Equal(34, nodes.Count)
         Assert.Equal(12, nodes.Where(Function(r) grid.Rows(r).Style Is grid.Styles("Group0")).Count())
         Assert.Equal(12, nodes.Where(Function(r) grid.Rows(r).Style Is grid.Styles("Group1")).Count())
         ' Rows 1 and 43 start the first and last groups: ID node, Name node, Course node, then a
         ' plain data row.
         For Each first In {1, 43}
            Dim student = If(first = 1, {"1", "Laura Fenwick"}, {"12", "Elena Vasquez"})
            Assert.Equal({student(0), student(1), "ComputerScience"}, {grid(first, 1), grid(first + 1, 1), grid(first + 2, 1)})
            Assert.Same(grid.Styles("Group0"), grid.Rows(first).Style)
            Assert.Same(grid.Styles("Group1"), grid.Rows(first + 1).Style)
            Assert.Null(grid.Rows(first + 2).Style)
            Assert.False(grid.Rows(first + 3).IsNode)
            Assert.Equal(student(0), grid(first + 3, "ID"))
         Next
      End Using
   End Sub

End Class
