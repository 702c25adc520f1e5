<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectSchool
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtEmisNumber = New System.Windows.Forms.TextBox()
        Me.cmdLearnerInfo2 = New System.Windows.Forms.Button()
        Me.cmdLearnerInfo2_1 = New System.Windows.Forms.Button()
        Me.cmdLearnerInfo3 = New System.Windows.Forms.Button()
        Me.cmdLearnerInfo4 = New System.Windows.Forms.Button()
        Me.cmdLearnerInfo6 = New System.Windows.Forms.Button()
        Me.cmdLearnerInfo7 = New System.Windows.Forms.Button()
        Me.cmdAnnexure4 = New System.Windows.Forms.Button()
        Me.cmdEducators = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "EMIS Number"
        '
        'txtEmisNumber
        '
        Me.txtEmisNumber.Location = New System.Drawing.Point(118, 15)
        Me.txtEmisNumber.Name = "txtEmisNumber"
        Me.txtEmisNumber.Size = New System.Drawing.Size(194, 20)
        Me.txtEmisNumber.TabIndex = 1
        '
        'cmdLearnerInfo2
        '
        Me.cmdLearnerInfo2.Location = New System.Drawing.Point(12, 60)
        Me.cmdLearnerInfo2.Name = "cmdLearnerInfo2"
        Me.cmdLearnerInfo2.Size = New System.Drawing.Size(300, 26)
        Me.cmdLearnerInfo2.TabIndex = 2
        Me.cmdLearnerInfo2.Text = "2.3 / 2.4 Learner enrolment and citizenship"
        Me.cmdLearnerInfo2.UseVisualStyleBackColor = True
        '
        'cmdLearnerInfo2_1
        '
        Me.cmdLearnerInfo2_1.Location = New System.Drawing.Point(12, 92)
        Me.cmdLearnerInfo2_1.Name = "cmdLearnerInfo2_1"
        Me.cmdLearnerInfo2_1.Size = New System.Drawing.Size(300, 26)
        Me.cmdLearnerInfo2_1.TabIndex = 3
        Me.cmdLearnerInfo2_1.Text = "3.1 Learners by population group"
        Me.cmdLearnerInfo2_1.UseVisualStyleBackColor = True
        '
        'cmdLearnerInfo3
        '
        Me.cmdLearnerInfo3.Location = New System.Drawing.Point(12, 124)
        Me.cmdLearnerInfo3.Name = "cmdLearnerInfo3"
        Me.cmdLearnerInfo3.Size = New System.Drawing.Size(300, 26)
        Me.cmdLearnerInfo3.TabIndex = 4
        Me.cmdLearnerInfo3.Text = "3.2.1 Learners by age: males"
        Me.cmdLearnerInfo3.UseVisualStyleBackColor = True
        '
        'cmdLearnerInfo4
        '
        Me.cmdLearnerInfo4.Location = New System.Drawing.Point(12, 156)
        Me.cmdLearnerInfo4.Name = "cmdLearnerInfo4"
        Me.cmdLearnerInfo4.Size = New System.Drawing.Size(300, 26)
        Me.cmdLearnerInfo4.TabIndex = 5
        Me.cmdLearnerInfo4.Text = "3.2.2 Learners by age: females"
        Me.cmdLearnerInfo4.UseVisualStyleBackColor = True
        '
        'cmdLearnerInfo6
        '
        Me.cmdLearnerInfo6.Location = New System.Drawing.Point(12, 188)
        Me.cmdLearnerInfo6.Name = "cmdLearnerInfo6"
        Me.cmdLearnerInfo6.Size = New System.Drawing.Size(300, 26)
        Me.cmdLearnerInfo6.TabIndex = 6
        Me.cmdLearnerInfo6.Text = "Home language and LOLT"
        Me.cmdLearnerInfo6.UseVisualStyleBackColor = True
        '
        'cmdLearnerInfo7
        '
        Me.cmdLearnerInfo7.Location = New System.Drawing.Point(12, 220)
        Me.cmdLearnerInfo7.Name = "cmdLearnerInfo7"
        Me.cmdLearnerInfo7.Size = New System.Drawing.Size(300, 26)
        Me.cmdLearnerInfo7.TabIndex = 7
        Me.cmdLearnerInfo7.Text = "Learning programmes"
        Me.cmdLearnerInfo7.UseVisualStyleBackColor = True
        '
        'cmdAnnexure4
        '
        Me.cmdAnnexure4.Location = New System.Drawing.Point(12, 252)
        Me.cmdAnnexure4.Name = "cmdAnnexure4"
        Me.cmdAnnexure4.Size = New System.Drawing.Size(300, 26)
        Me.cmdAnnexure4.TabIndex = 8
        Me.cmdAnnexure4.Text = "Annexure A (ZIM - ZZZ)"
        Me.cmdAnnexure4.UseVisualStyleBackColor = True
        '
        'cmdEducators
        '
        Me.cmdEducators.Location = New System.Drawing.Point(12, 284)
        Me.cmdEducators.Name = "cmdEducators"
        Me.cmdEducators.Size = New System.Drawing.Size(300, 26)
        Me.cmdEducators.TabIndex = 9
        Me.cmdEducators.Text = "Educator details"
        Me.cmdEducators.UseVisualStyleBackColor = True
        '
        'frmSelectSchool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(324, 324)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtEmisNumber)
        Me.Controls.Add(Me.cmdLearnerInfo2)
        Me.Controls.Add(Me.cmdLearnerInfo2_1)
        Me.Controls.Add(Me.cmdLearnerInfo3)
        Me.Controls.Add(Me.cmdLearnerInfo4)
        Me.Controls.Add(Me.cmdLearnerInfo6)
        Me.Controls.Add(Me.cmdLearnerInfo7)
        Me.Controls.Add(Me.cmdAnnexure4)
        Me.Controls.Add(Me.cmdEducators)
        Me.Name = "frmSelectSchool"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CLCs Annual Survey - Main Menu"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtEmisNumber As System.Windows.Forms.TextBox
    Friend WithEvents cmdLearnerInfo2 As System.Windows.Forms.Button
    Friend WithEvents cmdLearnerInfo2_1 As System.Windows.Forms.Button
    Friend WithEvents cmdLearnerInfo3 As System.Windows.Forms.Button
    Friend WithEvents cmdLearnerInfo4 As System.Windows.Forms.Button
    Friend WithEvents cmdLearnerInfo6 As System.Windows.Forms.Button
    Friend WithEvents cmdLearnerInfo7 As System.Windows.Forms.Button
    Friend WithEvents cmdAnnexure4 As System.Windows.Forms.Button
    Friend WithEvents cmdEducators As System.Windows.Forms.Button
End Class
