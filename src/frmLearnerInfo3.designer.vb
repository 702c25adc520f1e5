<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLearnerInfo3
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public cd1Print As System.Windows.Forms.PrintDialog
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLearnerInfo3))
		Me.cd1Print = New System.Windows.Forms.PrintDialog
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.cmdPrintPage = New System.Windows.Forms.Button
		Me.cmdMenu = New System.Windows.Forms.Button
		Me.cmdPrevious = New System.Windows.Forms.Button
		Me.cmdNext = New System.Windows.Forms.Button
		Me.cmdSave = New System.Windows.Forms.Button
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.gridAge = New AxFPSpread.AxvaSpread
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		CType(Me.gridAge, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.GroupBox1.Controls.Add(Me.Label3)
		Me.GroupBox1.Controls.Add(Me.Label2)
		Me.GroupBox1.Controls.Add(Me.Label1)
		Me.GroupBox1.Controls.Add(Me.cmdPrintPage)
		Me.GroupBox1.Controls.Add(Me.cmdMenu)
		Me.GroupBox1.Controls.Add(Me.cmdPrevious)
		Me.GroupBox1.Controls.Add(Me.cmdNext)
		Me.GroupBox1.Controls.Add(Me.cmdSave)
		Me.GroupBox1.Location = New System.Drawing.Point(919, 15)
		Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.GroupBox1.Size = New System.Drawing.Size(181, 718)
		Me.GroupBox1.TabIndex = 0
		Me.GroupBox1.TabStop = False
		Me.Label3.Location = New System.Drawing.Point(29, 528)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(133, 54)
		Me.Label3.TabIndex = 7
		Me.Label3.Text = "SCROLL down for more ages or use down arrow key"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.Label2.Location = New System.Drawing.Point(33, 442)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(129, 55)
		Me.Label2.TabIndex = 6
		Me.Label2.Text = "ENTER to move between cells on grids"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.Label1.Location = New System.Drawing.Point(33, 347)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(129, 53)
		Me.Label1.TabIndex = 5
		Me.Label1.Text = "TAB button to move between controls"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.cmdPrintPage.Location = New System.Drawing.Point(9, 215)
		Me.cmdPrintPage.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.cmdPrintPage.Name = "cmdPrintPage"
		Me.cmdPrintPage.Size = New System.Drawing.Size(164, 28)
		Me.cmdPrintPage.TabIndex = 4
		Me.cmdPrintPage.Text = "Print Page"
		Me.cmdPrintPage.UseVisualStyleBackColor = True
		Me.cmdMenu.Location = New System.Drawing.Point(9, 167)
		Me.cmdMenu.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.cmdMenu.Name = "cmdMenu"
		Me.cmdMenu.Size = New System.Drawing.Size(164, 28)
		Me.cmdMenu.TabIndex = 3
		Me.cmdMenu.Text = "Menu"
		Me.cmdMenu.UseVisualStyleBackColor = True
		Me.cmdPrevious.Location = New System.Drawing.Point(9, 121)
		Me.cmdPrevious.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.cmdPrevious.Name = "cmdPrevious"
		Me.cmdPrevious.Size = New System.Drawing.Size(164, 28)
		Me.cmdPrevious.TabIndex = 2
		Me.cmdPrevious.Text = "Previous Page"
		Me.cmdPrevious.UseVisualStyleBackColor = True
		Me.cmdNext.Location = New System.Drawing.Point(9, 73)
		Me.cmdNext.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.cmdNext.Name = "cmdNext"
		Me.cmdNext.Size = New System.Drawing.Size(164, 28)
		Me.cmdNext.TabIndex = 1
		Me.cmdNext.Text = "Next Page"
		Me.cmdNext.UseVisualStyleBackColor = True
		Me.cmdSave.Location = New System.Drawing.Point(9, 25)
		Me.cmdSave.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.cmdSave.Name = "cmdSave"
		Me.cmdSave.Size = New System.Drawing.Size(164, 28)
		Me.cmdSave.TabIndex = 0
		Me.cmdSave.Text = "Save"
		Me.cmdSave.UseVisualStyleBackColor = True
		Me.GroupBox2.Controls.Add(Me.Label4)
		Me.GroupBox2.Controls.Add(Me.gridAge)
		Me.GroupBox2.Location = New System.Drawing.Point(16, 15)
		Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.GroupBox2.Size = New System.Drawing.Size(895, 718)
		Me.GroupBox2.TabIndex = 1
		Me.GroupBox2.TabStop = False
		Me.Label4.AutoSize = True
		Me.Label4.Location = New System.Drawing.Point(8, 657)
		Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(721, 51)
		Me.Label4.TabIndex = 1
		Me.Label4.Text = resources.GetString("Label4.Text")
		Me.gridAge.Location = New System.Drawing.Point(7, 20)
		Me.gridAge.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.gridAge.Name = "gridAge"
		Me.gridAge.OcxState = CType(resources.GetObject("gridAge.OcxState"), System.Windows.Forms.AxHost.State)
		Me.gridAge.Design = resources.GetString("gridAge.Design")
		Me.gridAge.Size = New System.Drawing.Size(819, 626)
		Me.gridAge.TabIndex = 0
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(1112, 737)
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.GroupBox1)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Name = "frmLearnerInfo3"
		Me.Text = "Learner Information"
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox2.PerformLayout()
		CType(Me.gridAge, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents cmdPrintPage As System.Windows.Forms.Button
	Friend WithEvents cmdMenu As System.Windows.Forms.Button
	Friend WithEvents cmdPrevious As System.Windows.Forms.Button
	Friend WithEvents cmdNext As System.Windows.Forms.Button
	Friend WithEvents cmdSave As System.Windows.Forms.Button
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents gridAge As AxFPSpread.AxvaSpread
	Friend WithEvents Label4 As System.Windows.Forms.Label
#End Region
End Class
