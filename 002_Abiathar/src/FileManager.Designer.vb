<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileManager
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
        Me.ListFiles = New System.Windows.Forms.ListView()
        Me.ColFilename = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColDesc = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TextPath = New System.Windows.Forms.TextBox()
        Me.ButtonChoose = New System.Windows.Forms.Button()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ListFiles
        '
        Me.ListFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColFilename, Me.ColDesc})
        Me.ListFiles.FullRowSelect = True
        Me.ListFiles.HideSelection = False
        Me.ListFiles.Location = New System.Drawing.Point(12, 12)
        Me.ListFiles.Name = "ListFiles"
        Me.ListFiles.Size = New System.Drawing.Size(452, 243)
        Me.ListFiles.TabIndex = 0
        Me.ListFiles.UseCompatibleStateImageBehavior = False
        Me.ListFiles.View = System.Windows.Forms.View.Details
        '
        'ColFilename
        '
        Me.ColFilename.Text = "File Name"
        Me.ColFilename.Width = 124
        '
        'ColDesc
        '
        Me.ColDesc.Text = "Description"
        Me.ColDesc.Width = 318
        '
        'TextPath
        '
        Me.TextPath.Location = New System.Drawing.Point(12, 263)
        Me.TextPath.Name = "TextPath"
        Me.TextPath.Size = New System.Drawing.Size(224, 20)
        Me.TextPath.TabIndex = 1
        '
        'ButtonChoose
        '
        Me.ButtonChoose.Location = New System.Drawing.Point(242, 261)
        Me.ButtonChoose.Name = "ButtonChoose"
        Me.ButtonChoose.Size = New System.Drawing.Size(37, 23)
        Me.ButtonChoose.TabIndex = 2
        Me.ButtonChoose.Text = "..."
        Me.ButtonChoose.UseVisualStyleBackColor = True
        '
        'ButtonSave
        '
        Me.ButtonSave.Location = New System.Drawing.Point(391, 261)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(73, 23)
        Me.ButtonSave.TabIndex = 3
        Me.ButtonSave.Text = "Emit"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'FileManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(476, 295)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.ButtonChoose)
        Me.Controls.Add(Me.TextPath)
        Me.Controls.Add(Me.ListFiles)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FileManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "File Emitter"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListFiles As System.Windows.Forms.ListView
    Friend WithEvents ColFilename As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColDesc As System.Windows.Forms.ColumnHeader
    Friend WithEvents TextPath As System.Windows.Forms.TextBox
    Friend WithEvents ButtonChoose As System.Windows.Forms.Button
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
End Class
