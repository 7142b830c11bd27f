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
        Me.components = New System.ComponentModel.Container()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.copyMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.recycleMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.deleteMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tagListBox = New System.Windows.Forms.ListBox()
        Me.searchLabel = New System.Windows.Forms.Label()
        Me.searchTextBox = New System.Windows.Forms.TextBox()
        Me.descLabel = New System.Windows.Forms.Label()
        Me.descTextBox = New System.Windows.Forms.TextBox()
        Me.actionComboBox = New System.Windows.Forms.ComboBox()
        Me.actionDatePicker = New System.Windows.Forms.DateTimePicker()
        Me.saveButton = New System.Windows.Forms.Button()
        Me.tagLabel = New System.Windows.Forms.Label()
        Me.tagTextBox = New System.Windows.Forms.TextBox()
        Me.addTagButton = New System.Windows.Forms.Button()
        Me.removeTagButton = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(168, 38)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(720, 380)
        Me.ListView1.TabIndex = 2
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.copyMenuItem, Me.cutMenuItem, Me.recycleMenuItem, Me.deleteMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(120, 92)
        '
        'copyMenuItem
        '
        Me.copyMenuItem.Name = "copyMenuItem"
        Me.copyMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.copyMenuItem.Text = "Copy"
        '
        'cutMenuItem
        '
        Me.cutMenuItem.Name = "cutMenuItem"
        Me.cutMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.cutMenuItem.Text = "Cut"
        '
        'recycleMenuItem
        '
        Me.recycleMenuItem.Name = "recycleMenuItem"
        Me.recycleMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.recycleMenuItem.Text = "Recycle"
        '
        'deleteMenuItem
        '
        Me.deleteMenuItem.Name = "deleteMenuItem"
        Me.deleteMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.deleteMenuItem.Text = "Delete"
        '
        'tagListBox
        '
        Me.tagListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tagListBox.IntegralHeight = False
        Me.tagListBox.Location = New System.Drawing.Point(12, 12)
        Me.tagListBox.Name = "tagListBox"
        Me.tagListBox.Size = New System.Drawing.Size(150, 466)
        Me.tagListBox.TabIndex = 0
        '
        'searchLabel
        '
        Me.searchLabel.AutoSize = True
        Me.searchLabel.Location = New System.Drawing.Point(168, 15)
        Me.searchLabel.Name = "searchLabel"
        Me.searchLabel.Text = "Search:"
        '
        'searchTextBox
        '
        Me.searchTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.searchTextBox.Location = New System.Drawing.Point(245, 12)
        Me.searchTextBox.Name = "searchTextBox"
        Me.searchTextBox.Size = New System.Drawing.Size(643, 20)
        Me.searchTextBox.TabIndex = 1
        '
        'descLabel
        '
        Me.descLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.descLabel.AutoSize = True
        Me.descLabel.Location = New System.Drawing.Point(168, 431)
        Me.descLabel.Name = "descLabel"
        Me.descLabel.Text = "Description:"
        '
        'descTextBox
        '
        Me.descTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.descTextBox.Location = New System.Drawing.Point(245, 428)
        Me.descTextBox.Name = "descTextBox"
        Me.descTextBox.Size = New System.Drawing.Size(300, 20)
        Me.descTextBox.TabIndex = 3
        '
        'actionComboBox
        '
        Me.actionComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.actionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.actionComboBox.Items.AddRange(New Object() {"Remind", "RecycleBin", "Delete"})
        Me.actionComboBox.Location = New System.Drawing.Point(551, 428)
        Me.actionComboBox.Name = "actionComboBox"
        Me.actionComboBox.Size = New System.Drawing.Size(100, 21)
        Me.actionComboBox.TabIndex = 4
        '
        'actionDatePicker
        '
        Me.actionDatePicker.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.actionDatePicker.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.actionDatePicker.Location = New System.Drawing.Point(657, 428)
        Me.actionDatePicker.Name = "actionDatePicker"
        Me.actionDatePicker.Size = New System.Drawing.Size(150, 20)
        Me.actionDatePicker.TabIndex = 5
        '
        'saveButton
        '
        Me.saveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.saveButton.Location = New System.Drawing.Point(813, 427)
        Me.saveButton.Name = "saveButton"
        Me.saveButton.Size = New System.Drawing.Size(75, 23)
        Me.saveButton.TabIndex = 6
        Me.saveButton.Text = "Save"
        Me.saveButton.UseVisualStyleBackColor = True
        '
        'tagLabel
        '
        Me.tagLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tagLabel.AutoSize = True
        Me.tagLabel.Location = New System.Drawing.Point(168, 459)
        Me.tagLabel.Name = "tagLabel"
        Me.tagLabel.Text = "Tag:"
        '
        'tagTextBox
        '
        Me.tagTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tagTextBox.Location = New System.Drawing.Point(245, 456)
        Me.tagTextBox.Name = "tagTextBox"
        Me.tagTextBox.Size = New System.Drawing.Size(150, 20)
        Me.tagTextBox.TabIndex = 7
        '
        'addTagButton
        '
        Me.addTagButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.addTagButton.Location = New System.Drawing.Point(401, 455)
        Me.addTagButton.Name = "addTagButton"
        Me.addTagButton.Size = New System.Drawing.Size(80, 23)
        Me.addTagButton.TabIndex = 8
        Me.addTagButton.Text = "Add Tag"
        Me.addTagButton.UseVisualStyleBackColor = True
        '
        'removeTagButton
        '
        Me.removeTagButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.removeTagButton.Location = New System.Drawing.Point(487, 455)
        Me.removeTagButton.Name = "removeTagButton"
        Me.removeTagButton.Size = New System.Drawing.Size(90, 23)
        Me.removeTagButton.TabIndex = 9
        Me.removeTagButton.Text = "Remove Tag"
        Me.removeTagButton.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(900, 490)
        Me.Controls.Add(Me.removeTagButton)
        Me.Controls.Add(Me.addTagButton)
        Me.Controls.Add(Me.tagTextBox)
        Me.Controls.Add(Me.tagLabel)
        Me.Controls.Add(Me.saveButton)
        Me.Controls.Add(Me.actionDatePicker)
        Me.Controls.Add(Me.actionComboBox)
        Me.Controls.Add(Me.descTextBox)
        Me.Controls.Add(Me.descLabel)
        Me.Controls.Add(Me.searchTextBox)
        Me.Controls.Add(Me.searchLabel)
        Me.Controls.Add(Me.tagListBox)
        Me.Controls.Add(Me.ListView1)
        Me.Name = "Form1"
        Me.Text = "Download Secretary"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents copyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cutMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents recycleMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents deleteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tagListBox As System.Windows.Forms.ListBox
    Friend WithEvents searchLabel As System.Windows.Forms.Label
    Friend WithEvents searchTextBox As System.Windows.Forms.TextBox
    Friend WithEvents descLabel As System.Windows.Forms.Label
    Friend WithEvents descTextBox As System.Windows.Forms.TextBox
    Friend WithEvents actionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents actionDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents saveButton As System.Windows.Forms.Button
    Friend WithEvents tagLabel As System.Windows.Forms.Label
    Friend WithEvents tagTextBox As System.Windows.Forms.TextBox
    Friend WithEvents addTagButton As System.Windows.Forms.Button
    Friend WithEvents removeTagButton As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

End Class
