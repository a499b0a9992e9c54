<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
   Inherits System.Windows.Forms.Form

   'Form overrides dispose to clean up the component list.
   <System.Diagnostics.DebuggerNonUserCode()> _
   Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      Try
         If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
         End If
      Finally
         MyBase.Dispose(disposing)
      End Try
   End Sub

   'Required by the Windows Form Designer
   Private components As System.ComponentModel.IContainer

   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer.  
   'Do not modify it using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.flexConsulta = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.flexConsulta, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'flexConsulta
        '
        Me.flexConsulta.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flexConsulta.AutoResize = True
        Me.flexConsulta.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.flexConsulta.AutoSearchDelay = 2.0R
        Me.flexConsulta.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.flexConsulta.ColumnInfo = "1,1,0,0,0,95,Columns:"
        Me.flexConsulta.ExtendLastCol = True
        Me.flexConsulta.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.flexConsulta.Location = New System.Drawing.Point(12, 12)
        Me.flexConsulta.Name = "flexConsulta"
        Me.flexConsulta.Rows.Count = 1
        Me.flexConsulta.Rows.DefaultSize = 19
        Me.flexConsulta.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.flexConsulta.Size = New System.Drawing.Size(776, 426)
        Me.flexConsulta.StyleInfo = resources.GetString("flexConsulta.StyleInfo")
        Me.flexConsulta.TabIndex = 4
        Me.flexConsulta.Tree.Column = 0
        Me.flexConsulta.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Leaf
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.flexConsulta)
        Me.Name = "Form1"
        Me.Text = "Form1"
        CType(Me.flexConsulta, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

   End Sub
   Friend WithEvents flexConsulta As C1.Win.C1FlexGrid.C1FlexGrid
End Class
