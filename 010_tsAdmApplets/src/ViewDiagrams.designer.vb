<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewDiagrams
   Inherits System.Windows.Forms.UserControl

   Private components As System.ComponentModel.IContainer
   Private WithEvents Chart As System.Windows.Forms.DataVisualization.Charting.Chart

   <System.Diagnostics.DebuggerNonUserCode()> _
   Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing AndAlso components IsNot Nothing Then
         components.Dispose()
      End If
      MyBase.Dispose(disposing)
   End Sub
   <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
      Dim Title1 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
      Me.Chart = New System.Windows.Forms.DataVisualization.Charting.Chart()
      CType(Me.Chart, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'Chart
      '
      Me.Chart.BorderlineColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
      Me.Chart.BorderlineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
      Me.Chart.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Chart.Location = New System.Drawing.Point(0, 0)
      Me.Chart.Name = "Chart"
      Me.Chart.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.Pastel
      Me.Chart.Size = New System.Drawing.Size(630, 470)
      Me.Chart.SuppressExceptions = True
      Me.Chart.TabIndex = 1
      Title1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
      Title1.Name = "Title1"
      Title1.Text = "Title"
      Me.Chart.Titles.Add(Title1)
      '
      'ViewDiagrams
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.Controls.Add(Me.Chart)
      Me.Name = "ViewDiagrams"
      Me.Size = New System.Drawing.Size(630, 470)
      CType(Me.Chart, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)

   End Sub

End Class
