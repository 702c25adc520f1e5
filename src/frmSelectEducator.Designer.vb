<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectEducator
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
        Me.lvwEducators = New System.Windows.Forms.ListView()
        Me.colIDNumber = New System.Windows.Forms.ColumnHeader()
        Me.colSurname = New System.Windows.Forms.ColumnHeader()
        Me.colInitials = New System.Windows.Forms.ColumnHeader()
        Me.cmdEdit = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtIDNumber = New System.Windows.Forms.TextBox()
        Me.cmdNew = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lvwEducators
        '
        Me.lvwEducators.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colIDNumber, Me.colSurname, Me.colInitials})
        Me.lvwEducators.FullRowSelect = True
        Me.lvwEducators.HideSelection = False
        Me.lvwEducators.Location = New System.Drawing.Point(12, 12)
        Me.lvwEducators.MultiSelect = False
        Me.lvwEducators.Name = "lvwEducators"
        Me.lvwEducators.Size = New System.Drawing.Size(420, 300)
        Me.lvwEducators.TabIndex = 0
        Me.lvwEducators.View = System.Windows.Forms.View.Details
        '
        'colIDNumber
        '
        Me.colIDNumber.Text = "ID number"
        Me.colIDNumber.Width = 160
        '
        'colSurname
        '
        Me.colSurname.Text = "Surname"
        Me.colSurname.Width = 170
        '
        'colInitials
        '
        Me.colInitials.Text = "Initials"
        Me.colInitials.Width = 70
        '
        'cmdEdit
        '
        Me.cmdEdit.Location = New System.Drawing.Point(12, 318)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(420, 26)
        Me.cmdEdit.TabIndex = 1
        Me.cmdEdit.Text = "Edit the chosen educator"
        Me.cmdEdit.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 362)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(150, 23)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "New educator's ID number"
        '
        'txtIDNumber
        '
        Me.txtIDNumber.Location = New System.Drawing.Point(168, 359)
        Me.txtIDNumber.Name = "txtIDNumber"
        Me.txtIDNumber.Size = New System.Drawing.Size(150, 20)
        Me.txtIDNumber.TabIndex = 3
        '
        'cmdNew
        '
        Me.cmdNew.Location = New System.Drawing.Point(324, 357)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Size = New System.Drawing.Size(108, 26)
        Me.cmdNew.TabIndex = 4
        Me.cmdNew.Text = "New educator"
        Me.cmdNew.UseVisualStyleBackColor = True
        '
        'frmSelectEducator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(444, 395)
        Me.Controls.Add(Me.lvwEducators)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtIDNumber)
        Me.Controls.Add(Me.cmdNew)
        Me.Name = "frmSelectEducator"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Educators"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvwEducators As System.Windows.Forms.ListView
    Friend WithEvents colIDNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSurname As System.Windows.Forms.ColumnHeader
    Friend WithEvents colInitials As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtIDNumber As System.Windows.Forms.TextBox
    Friend WithEvents cmdNew As System.Windows.Forms.Button
End Class
