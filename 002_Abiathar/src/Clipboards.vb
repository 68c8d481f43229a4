' A modal dialog with nine numbered clipboard slots that either saves the current clipboard into a
' slot or loads a slot back into the clipboard, depending on StoreMode. Callers go through
' PresentDialog, so Prep sets the mode and the banner before the form shows. Load builds the grid
' of label and picture pairs, and Shown fills them in. Picking a slot runs SlotSelected, which
' writes to Main.CopiedBlocks. Main.CopiedBlockViewStates holds one rendering surface per slot,
' built by CreateViewStateForBlock and reused by Shown for the previews.
Imports Abiathar.Interop

Public Class Clipboards
    Dim ClipLabels(8) As Label
    Dim ClipPictures(8) As PictureBox
    Dim StoreMode As Boolean

    Private Sub Clipboards_Load(sender As Object, e As EventArgs) Handles Me.Load
        TableLayout.Controls.Clear()
        For y = 0 To 2
            For x = 0 To 2
                Dim pan As New TableLayoutPanel
                pan.RowCount = 2
                pan.ColumnCount = 1
                ' Rows are numbered so the grid matches a numeric keypad: y=0, x=0 gives (2-0)*3+0
                ' = 6 (Clipboard 7, top left), and y=2, x=0 gives slot 0 (Clipboard 1, bottom
                ' left).
                Dim boardid = (2 - y) * 3 + x
                Dim lab As New Label
                lab.AutoSize = True
                ' boardid is declared inside the loop, so each lambda captures its own slot
                ' number.
                AddHandler lab.Click, Sub() SlotSelected(boardid)
                ClipLabels(boardid) = lab
                pan.Controls.Add(lab, 0, 0)
                pan.RowStyles.Add(New RowStyle(SizeType.AutoSize))
                Dim pic As New PictureBox
                pic.Anchor = AnchorStyles.None
                pic.Dock = DockStyle.Fill
                If Main.GeneralConfig.Colors.Background <> Nothing Then pic.BackColor = Color.FromArgb(Main.GeneralConfig.Colors.Background)
                AddHandler pic.Click, Sub() SlotSelected(boardid)
                ClipPictures(boardid) = pic
                pan.Controls.Add(pic, 0, 1)
                pan.RowStyles.Add(New RowStyle(SizeType.Percent, 90))
                pan.AutoSize = True
                pan.Dock = DockStyle.Fill
                TableLayout.Controls.Add(pan, x, y)
            Next
        Next
    End Sub

    Private Sub Clipboards_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        For i = 0 To 8
            If Main.CopiedBlocks(i) Is Nothing Then
                ClipLabels(i).Text = "Clipboard " & (i + 1) & " is empty"
                ' In store mode an empty slot shows a paste icon as a free target, and in retrieve
                ' mode it shows a no-entry image.
                ClipPictures(i).Image = If(StoreMode, My.Resources.ToolPaste, My.Resources.NoClipboardEntry)
                ClipPictures(i).SizeMode = PictureBoxSizeMode.CenterImage
            Else
                Dim Block = Main.CopiedBlocks(i)
                Dim SizeX, SizeY As Integer
                Dim PlanesS = "{ "
                ' The size comes from the last non-null plane, and the label lists the present
                ' planes; planes 0 and 2 give "{ background infoplane }".
                For k = 0 To 2
                    If Block(k) IsNot Nothing Then
                        SizeX = Block(k).GetLength(0)
                        SizeY = Block(k).GetLength(1)
                        PlanesS &= {"background ", "foreground ", "infoplane "}(k)
                    End If
                Next
                ClipLabels(i).Text = "Clipboard " & (i + 1) & " is " & SizeX & "x" & SizeY & ", contains" & vbNewLine & PlanesS & "}"
                ' View states are built lazily, so a slot stored elsewhere still gets a surface
                ' the first time it is shown.
                If Main.CopiedBlockViewStates(i) Is Nothing Then CreateViewStateForBlock(i, Block)
                If Main.ShowFindHighlight Then Main.CopiedBlockViewStates(i).GetPlaneByName(Of FindRenderPlane)("Abiathar:Find").FullUpdate()
                ' Tiles are drawn at 16 pixels, so a 10x4 block becomes a 160x64 bitmap.
                Dim bmp As New Bitmap(SizeX * 16, SizeY * 16)
                Using g = Graphics.FromImage(bmp)
                    ' Planes above the infoplane code are always drawn. Level planes are drawn
                    ' only when the block holds data for them, and OrElse keeps Block from being
                    ' indexed for those higher codes.
                    Main.RenderLevelInViewer(Nothing, g, Main.CopiedBlockViewStates(i), 16, False, True, Function(Plane As ILevelRenderPlane) (Plane.LevelPlane > LevelPlaneCodes.Infoplane) OrElse (Block(Plane.LevelPlane) IsNot Nothing))
                End Using
                ' The new image is assigned before the old one is disposed, so the picture box
                ' never holds a disposed image.
                Dim OldImage = ClipPictures(i).Image
                ClipPictures(i).Image = bmp
                If OldImage IsNot Nothing Then OldImage.Dispose()
                ' Zoom is used only when the preview is larger than the box in either dimension;
                ' otherwise it is centred at full size.
                ClipPictures(i).SizeMode = If(bmp.Width > ClipPictures(i).Width Or bmp.Height > ClipPictures(i).Height, PictureBoxSizeMode.Zoom, PictureBoxSizeMode.CenterImage)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns False, leaving the mode unchanged, when storing is asked for but the clipboard is
    ''' Nothing or all three of its planes are Nothing.
    ''' </summary>
    Public Function Prep(IsStoring As Boolean) As Boolean
        If IsStoring Then
            If Main.CurrentClipboard Is Nothing Then
                MsgBox("There is nothing on the clipboard to store.", MsgBoxStyle.Exclamation)
                Return False
            End If
            Dim DoStore = False
            For i = 0 To 2
                If Main.CurrentClipboard(i) IsNot Nothing Then DoStore = True
            Next
            If DoStore = False Then
                MsgBox("The clipboard contains no planes.", MsgBoxStyle.Exclamation)
                Return False
            End If
            LabelMode.Text = "Storing - select a number to save the current clipboard in that slot - Ctrl+Alt+Down to retrieve"
            LabelMode.ForeColor = Color.DarkSlateBlue
        Else
            LabelMode.Text = "Retrieving - select a number to put that slot's block in the clipboard - Ctrl+Alt+Up to store"
            LabelMode.ForeColor = Color.DarkGreen
        End If
        StoreMode = IsStoring
        Return True
    End Function

    Public Sub PresentDialog(IsStoring As Boolean)
        If Prep(IsStoring) Then ShowDialog()
    End Sub

    ''' <summary>
    ''' Setting DialogResult closes the modal dialog; retrieving from an empty slot shows a message
    ''' and leaves it open.
    ''' </summary>
    Private Sub SlotSelected(SlotID As Integer)
        If StoreMode Then
            Dim block = Main.WireupStateWrapper.Clipboard
            ' The slot's view state is rebuilt before the block is stored, so the next preview
            ' matches the new contents.
            CreateViewStateForBlock(SlotID, block)
            'Because the dialog is modal, the clipboard shouldn't ever change while it is open.
            Main.CopiedBlocks(SlotID) = block
            DialogResult = DialogResult.OK
        Else
            If Main.CopiedBlocks(SlotID) Is Nothing Then MsgBox("Slot " & SlotID + 1 & " contains nothing.", MsgBoxStyle.Exclamation) : Exit Sub
            Main.WireupStateWrapper.Clipboard = Main.CopiedBlocks(SlotID)
            DialogResult = DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Any existing view state for the slot is destroyed before being replaced. Each present plane
    ''' is copied tile by tile into plane i of a new level sized from the last non-null plane, and
    ''' absent planes keep the level's initial data.
    ''' </summary>
    Public Sub CreateViewStateForBlock(SlotID As Integer, Block As UShort()(,))
        If Main.CopiedBlockViewStates(SlotID) IsNot Nothing Then Main.CopiedBlockViewStates(SlotID).Destroy()
        Dim SizeX = 0, SizeY = 0
        For i = 0 To 2
            If Block(i) IsNot Nothing Then
                SizeX = Block(i).GetLength(0)
                SizeY = Block(i).GetLength(1)
            End If
        Next
        Dim Level As New FMod.GalaxyLevel(SizeX, SizeY)
        Level.Sig = "Clip"
        For i = 0 To 2
            If Block(i) IsNot Nothing Then
                For y = 0 To SizeY - 1
                    For x = 0 To SizeX - 1
                        Level.Data(x, y, i) = Block(i)(x, y)
                    Next
                Next
            End If
        Next
        Main.CopiedBlockViewStates(SlotID) = Main.CreateLevelDrawingSurfaces(New ReadOnlyLevelWrapper(Level, True), 0, 0)
    End Sub

    Private Sub Clipboards_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape falls through the Select below with no match, and setting DialogResult to Cancel
        ' closes the dialog.
        If e.KeyCode = Keys.Escape Then DialogResult = DialogResult.Cancel
        Select Case e.KeyCode
            Case Keys.D1, Keys.NumPad1 : SlotSelected(0)
            Case Keys.D2, Keys.NumPad2 : SlotSelected(1)
            Case Keys.D3, Keys.NumPad3 : SlotSelected(2)
            Case Keys.D4, Keys.NumPad4 : SlotSelected(3)
            Case Keys.D5, Keys.NumPad5 : SlotSelected(4)
            Case Keys.D6, Keys.NumPad6 : SlotSelected(5)
            Case Keys.D7, Keys.NumPad7 : SlotSelected(6)
            Case Keys.D8, Keys.NumPad8 : SlotSelected(7)
            Case Keys.D9, Keys.NumPad9 : SlotSelected(8)
            ' Both statements after Then belong to the single-line If, so the labels are rebuilt
            ' only when the mode switches. The preview refresh runs even when Prep(True) returns
            ' False.
            Case Keys.Down : If StoreMode Then Prep(False) : Clipboards_Shown(Nothing, Nothing)
            Case Keys.Up : If StoreMode = False Then Prep(True) : Clipboards_Shown(Nothing, Nothing)
            Case Keys.Right
            Case Keys.Select
            Case Keys.Print
            Case Keys.Execute
            Case Keys.Snapshot
            Case Keys.Insert
            Case Keys.Delete
            Case Keys.Help
            Case Keys.D0
        End Select
    End Sub
End Class
