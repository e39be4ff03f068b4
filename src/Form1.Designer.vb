<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResignToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewCollisionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerticesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisplayIndiciesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindInCollisionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.texty = New System.Windows.Forms.ToolStripTextBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ListBox3 = New System.Windows.Forms.ListBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.ObjFixerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FilesToolStripMenuItem, Me.ViewCollisionToolStripMenuItem, Me.DisplayIndiciesToolStripMenuItem, Me.SaveListToolStripMenuItem, Me.FindInCollisionToolStripMenuItem, Me.texty, Me.ObjFixerToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(792, 25)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FilesToolStripMenuItem
        '
        Me.FilesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.ResignToolStripMenuItem})
        Me.FilesToolStripMenuItem.Name = "FilesToolStripMenuItem"
        Me.FilesToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FilesToolStripMenuItem.Text = "File"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(117, 22)
        Me.OpenToolStripMenuItem.Text = "Open"
        '
        'ResignToolStripMenuItem
        '
        Me.ResignToolStripMenuItem.Name = "ResignToolStripMenuItem"
        Me.ResignToolStripMenuItem.Size = New System.Drawing.Size(117, 22)
        Me.ResignToolStripMenuItem.Text = "Resign"
        '
        'ViewCollisionToolStripMenuItem
        '
        Me.ViewCollisionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VerticesToolStripMenuItem, Me.ModelToolStripMenuItem})
        Me.ViewCollisionToolStripMenuItem.Name = "ViewCollisionToolStripMenuItem"
        Me.ViewCollisionToolStripMenuItem.Size = New System.Drawing.Size(41, 20)
        Me.ViewCollisionToolStripMenuItem.Text = "View"
        '
        'VerticesToolStripMenuItem
        '
        Me.VerticesToolStripMenuItem.Name = "VerticesToolStripMenuItem"
        Me.VerticesToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.VerticesToolStripMenuItem.Text = "Collision"
        '
        'ModelToolStripMenuItem
        '
        Me.ModelToolStripMenuItem.Name = "ModelToolStripMenuItem"
        Me.ModelToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.ModelToolStripMenuItem.Text = "Model"
        '
        'DisplayIndiciesToolStripMenuItem
        '
        Me.DisplayIndiciesToolStripMenuItem.Name = "DisplayIndiciesToolStripMenuItem"
        Me.DisplayIndiciesToolStripMenuItem.Size = New System.Drawing.Size(92, 20)
        Me.DisplayIndiciesToolStripMenuItem.Text = "Display Indicies"
        '
        'SaveListToolStripMenuItem
        '
        Me.SaveListToolStripMenuItem.Name = "SaveListToolStripMenuItem"
        Me.SaveListToolStripMenuItem.Size = New System.Drawing.Size(59, 20)
        Me.SaveListToolStripMenuItem.Text = "Save list"
        '
        'FindInCollisionToolStripMenuItem
        '
        Me.FindInCollisionToolStripMenuItem.Name = "FindInCollisionToolStripMenuItem"
        Me.FindInCollisionToolStripMenuItem.Size = New System.Drawing.Size(89, 21)
        Me.FindInCollisionToolStripMenuItem.Text = "Find in collision"
        Me.FindInCollisionToolStripMenuItem.Visible = False
        '
        'texty
        '
        Me.texty.Name = "texty"
        Me.texty.Size = New System.Drawing.Size(100, 21)
        Me.texty.Visible = False
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(12, 27)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(185, 225)
        Me.ListBox1.TabIndex = 1
        '
        'ListBox2
        '
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.Location = New System.Drawing.Point(203, 25)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBox2.Size = New System.Drawing.Size(220, 225)
        Me.ListBox2.TabIndex = 2
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(12, 258)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(297, 20)
        Me.TextBox1.TabIndex = 3
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(315, 256)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(108, 23)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "Change Selected(s)"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'ListBox3
        '
        Me.ListBox3.FormattingEnabled = True
        Me.ListBox3.Location = New System.Drawing.Point(12, 27)
        Me.ListBox3.Name = "ListBox3"
        Me.ListBox3.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBox3.Size = New System.Drawing.Size(185, 225)
        Me.ListBox3.TabIndex = 6
        Me.ListBox3.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(342, 285)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(81, 23)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Change All"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(12, 284)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(104, 23)
        Me.Button3.TabIndex = 8
        Me.Button3.Text = "Change selected x"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(122, 284)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(104, 23)
        Me.Button4.TabIndex = 9
        Me.Button4.Text = "Change selected y"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(232, 284)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(104, 23)
        Me.Button5.TabIndex = 10
        Me.Button5.Text = "Change selected z"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(429, 27)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(81, 26)
        Me.Button6.TabIndex = 11
        Me.Button6.Text = "Flatten Map"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(429, 59)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(64, 17)
        Me.CheckBox1.TabIndex = 12
        Me.CheckBox1.Text = "Collision"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(429, 82)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(81, 26)
        Me.Button7.TabIndex = 13
        Me.Button7.Text = "Extract Model"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(429, 146)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(81, 26)
        Me.Button8.TabIndex = 14
        Me.Button8.Text = "Extract Coll"
        Me.Button8.UseVisualStyleBackColor = True
        Me.Button8.Visible = False
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(429, 114)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(81, 26)
        Me.Button9.TabIndex = 15
        Me.Button9.Text = "Inject Model"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(429, 178)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(81, 26)
        Me.Button10.TabIndex = 16
        Me.Button10.Text = "Remove Bsp"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'ObjFixerToolStripMenuItem
        '
        Me.ObjFixerToolStripMenuItem.Name = "ObjFixerToolStripMenuItem"
        Me.ObjFixerToolStripMenuItem.Size = New System.Drawing.Size(63, 21)
        Me.ObjFixerToolStripMenuItem.Text = "Obj Fixer"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 566)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.ListBox2)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.ListBox3)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.Text = "Sbsp Editor - By Talravex"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents DisplayIndiciesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResignToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewCollisionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerticesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListBox3 As System.Windows.Forms.ListBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents FindInCollisionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents texty As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents ObjFixerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
