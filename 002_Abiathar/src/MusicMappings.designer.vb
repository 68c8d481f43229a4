<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MusicMappings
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
        Me.LsvLevels = New System.Windows.Forms.ListView()
        Me.chLSong = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.LsvMusic = New System.Windows.Forms.ListView()
        Me.chMChunk = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chMName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ButtonSetSong = New System.Windows.Forms.Button()
        Me.ButtonClearSong = New System.Windows.Forms.Button()
        Me.ButtonLevelListLength = New System.Windows.Forms.Button()
        Me.ButtonEditSong = New System.Windows.Forms.Button()
        Me.ButtonDeleteSong = New System.Windows.Forms.Button()
        Me.ButtonAddSong = New System.Windows.Forms.Button()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonRenameSong = New System.Windows.Forms.Button()
        Dim colID As System.Windows.Forms.ColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Dim colName As System.Windows.Forms.ColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout()
        '
        'colID
        '
        colID.Text = "ID"
        colID.Width = 30
        '
        'colName
        '
        colName.Text = "Name"
        colName.Width = 90
        '
        'LsvLevels
        '
        Me.LsvLevels.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {colID, colName, Me.chLSong})
        Me.LsvLevels.FullRowSelect = True
        Me.LsvLevels.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LsvLevels.HideSelection = False
        Me.LsvLevels.Location = New System.Drawing.Point(12, 12)
        Me.LsvLevels.MultiSelect = False
        Me.LsvLevels.Name = "LsvLevels"
        Me.LsvLevels.Size = New System.Drawing.Size(217, 283)
        Me.LsvLevels.TabIndex = 0
        Me.LsvLevels.UseCompatibleStateImageBehavior = False
        Me.LsvLevels.View = System.Windows.Forms.View.Details
        '
        'chLSong
        '
        Me.chLSong.Text = "Song"
        Me.chLSong.Width = 90
        '
        'LsvMusic
        '
        Me.LsvMusic.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chMChunk, Me.chMName})
        Me.LsvMusic.FullRowSelect = True
        Me.LsvMusic.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LsvMusic.HideSelection = False
        Me.LsvMusic.Location = New System.Drawing.Point(329, 12)
        Me.LsvMusic.MultiSelect = False
        Me.LsvMusic.Name = "LsvMusic"
        Me.LsvMusic.Size = New System.Drawing.Size(269, 283)
        Me.LsvMusic.TabIndex = 1
        Me.LsvMusic.UseCompatibleStateImageBehavior = False
        Me.LsvMusic.View = System.Windows.Forms.View.Details
        '
        'chMChunk
        '
        Me.chMChunk.Text = "Chunk ID"
        '
        'chMName
        '
        Me.chMName.Text = "Song Title"
        Me.chMName.Width = 200
        '
        'ButtonSetSong
        '
        Me.ButtonSetSong.Location = New System.Drawing.Point(235, 134)
        Me.ButtonSetSong.Name = "ButtonSetSong"
        Me.ButtonSetSong.Size = New System.Drawing.Size(88, 23)
        Me.ButtonSetSong.TabIndex = 2
        Me.ButtonSetSong.Text = "Set Song"
        Me.ButtonSetSong.UseVisualStyleBackColor = True
        '
        'ButtonClearSong
        '
        Me.ButtonClearSong.Location = New System.Drawing.Point(12, 301)
        Me.ButtonClearSong.Name = "ButtonClearSong"
        Me.ButtonClearSong.Size = New System.Drawing.Size(94, 23)
        Me.ButtonClearSong.TabIndex = 3
        Me.ButtonClearSong.Text = "Clear Song"
        Me.ButtonClearSong.UseVisualStyleBackColor = True
        '
        'ButtonLevelListLength
        '
        Me.ButtonLevelListLength.Location = New System.Drawing.Point(112, 301)
        Me.ButtonLevelListLength.Name = "ButtonLevelListLength"
        Me.ButtonLevelListLength.Size = New System.Drawing.Size(117, 23)
        Me.ButtonLevelListLength.TabIndex = 3
        Me.ButtonLevelListLength.Text = "Set List Length"
        Me.ButtonLevelListLength.UseVisualStyleBackColor = True
        '
        'ButtonEditSong
        '
        Me.ButtonEditSong.Location = New System.Drawing.Point(406, 301)
        Me.ButtonEditSong.Name = "ButtonEditSong"
        Me.ButtonEditSong.Size = New System.Drawing.Size(67, 23)
        Me.ButtonEditSong.TabIndex = 4
        Me.ButtonEditSong.Text = "Replace"
        Me.ButtonEditSong.UseVisualStyleBackColor = True
        '
        'ButtonDeleteSong
        '
        Me.ButtonDeleteSong.Location = New System.Drawing.Point(545, 300)
        Me.ButtonDeleteSong.Name = "ButtonDeleteSong"
        Me.ButtonDeleteSong.Size = New System.Drawing.Size(53, 23)
        Me.ButtonDeleteSong.TabIndex = 4
        Me.ButtonDeleteSong.Text = "Delete"
        Me.ButtonDeleteSong.UseVisualStyleBackColor = True
        '
        'ButtonAddSong
        '
        Me.ButtonAddSong.Location = New System.Drawing.Point(329, 301)
        Me.ButtonAddSong.Name = "ButtonAddSong"
        Me.ButtonAddSong.Size = New System.Drawing.Size(71, 23)
        Me.ButtonAddSong.TabIndex = 4
        Me.ButtonAddSong.Text = "Import IMF"
        Me.ButtonAddSong.UseVisualStyleBackColor = True
        '
        'ButtonSave
        '
        Me.ButtonSave.Location = New System.Drawing.Point(235, 272)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(88, 23)
        Me.ButtonSave.TabIndex = 2
        Me.ButtonSave.Text = "Save"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(243, 243)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(72, 23)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonRenameSong
        '
        Me.ButtonRenameSong.Location = New System.Drawing.Point(479, 300)
        Me.ButtonRenameSong.Name = "ButtonRenameSong"
        Me.ButtonRenameSong.Size = New System.Drawing.Size(60, 23)
        Me.ButtonRenameSong.TabIndex = 5
        Me.ButtonRenameSong.Text = "Rename"
        Me.ButtonRenameSong.UseVisualStyleBackColor = True
        '
        'MusicMappings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(610, 335)
        Me.Controls.Add(Me.ButtonRenameSong)
        Me.Controls.Add(Me.ButtonAddSong)
        Me.Controls.Add(Me.ButtonDeleteSong)
        Me.Controls.Add(Me.ButtonEditSong)
        Me.Controls.Add(Me.ButtonLevelListLength)
        Me.Controls.Add(Me.ButtonClearSong)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.ButtonSetSong)
        Me.Controls.Add(Me.LsvMusic)
        Me.Controls.Add(Me.LsvLevels)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MusicMappings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Music Mappings"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LsvLevels As System.Windows.Forms.ListView
    Friend WithEvents LsvMusic As System.Windows.Forms.ListView
    Friend WithEvents chLSong As System.Windows.Forms.ColumnHeader
    Friend WithEvents chMChunk As System.Windows.Forms.ColumnHeader
    Friend WithEvents chMName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ButtonSetSong As System.Windows.Forms.Button
    Friend WithEvents ButtonClearSong As System.Windows.Forms.Button
    Friend WithEvents ButtonLevelListLength As System.Windows.Forms.Button
    Friend WithEvents ButtonEditSong As System.Windows.Forms.Button
    Friend WithEvents ButtonDeleteSong As System.Windows.Forms.Button
    Friend WithEvents ButtonAddSong As System.Windows.Forms.Button
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonRenameSong As System.Windows.Forms.Button
End Class
