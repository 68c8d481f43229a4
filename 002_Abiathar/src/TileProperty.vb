' Edits one tile's packed property value in a dialog. LoadPropertyLists must run before Setup: it
' fills the four option lists from the file config, or from the built-in defaults where the config
' has none. Setup unpacks a raw value into dropdowns, checkboxes and numeric fields, and Final
' packs the current control state back into a raw value. Foreground values carry top, bottom,
' special and side properties plus animation, while background values carry only animation delay
' and offset. Each dropdown keeps its last real selection in Tag, so picking the "<Custom>" item
' can prompt for an ID and revert on cancel.
Imports Abiathar.Interop

Partial Public Class TileProperty
    ''' <summary>
    ''' Set at the end of Setup and read by Final to choose between foreground and background
    ''' assembly.
    ''' </summary>
    Private EditFore As Boolean
    ''' <summary>
    ''' Assigned only by LoadPropertyLists; Setup closes the form and returns early if any of them
    ''' is still Nothing.
    ''' </summary>
    Private PropsTop, PropsSpecial, PropsBottom, PropsSide As List(Of PropertyEntry)
    ''' <summary>
    ''' Default top-edge options, used when the file config supplies no Top list; hex IDs are
    ''' ordinary byte values, so &amp;H21 is 33.
    ''' </summary>
    Friend Shared GenericTopProps As List(Of PropertyEntry) = {
        New PropertyEntry("Nothing", 0),
        New PropertyEntry("Flat", 1),
        New PropertyEntry("Slope: top→middle", 2),
        New PropertyEntry("Slope: middle→bottom", 3),
        New PropertyEntry("Slope: top→bottom", 4),
        New PropertyEntry("Slope: middle→top", 5),
        New PropertyEntry("Slope: bottom→middle", 6),
        New PropertyEntry("Slope: bottom→top", 7),
        New PropertyEntry("Kill", 9),
        New PropertyEntry("Flat with pole", 17),
        New PropertyEntry("Big switch (on)", &H21),
        New PropertyEntry("Conveyor belt", &H29),
        New PropertyEntry("Fuse", &H39)
    }.ToList
    ''' <summary>
    ''' Default bottom-edge options; the same IDs as the top list name different slope directions
    ''' here, for example 2 is bottom→middle rather than top→middle.
    ''' </summary>
    Friend Shared GenericBottomProps As List(Of PropertyEntry) = {
        New PropertyEntry("Nothing", 0),
        New PropertyEntry("Flat", 1),
        New PropertyEntry("Slope: bottom→middle", 2),
        New PropertyEntry("Slope: middle→top", 3),
        New PropertyEntry("Slope: bottom→top", 4),
        New PropertyEntry("Slope: middle→bottom", 5),
        New PropertyEntry("Slope: top→middle", 6),
        New PropertyEntry("Slope: top→bottom", 7),
        New PropertyEntry("Flat with pole", 17),
        New PropertyEntry("Big switch (off)", &H21)
    }.ToList
    ''' <summary>
    ''' Default side options; 0 and 1 are also the only values the checkbox mode produces in Final.
    ''' </summary>
    Friend Shared GenericSideProps As List(Of PropertyEntry) = {
        New PropertyEntry("Blank", 0),
        New PropertyEntry("Solid", 1)
    }.ToList
    ''' <summary>
    ''' Default special-effect options; all IDs stay within the 127 maximum that HandleDropdownPick
    ''' allows for this box.
    ''' </summary>
    Friend Shared GenericSpecialProps As List(Of PropertyEntry) = {
        New PropertyEntry("Nothing", 0),
        New PropertyEntry("Pole", 1),
        New PropertyEntry("Door", 2),
        New PropertyEntry("Kill", 3),
        New PropertyEntry("1/100 life", 4),
        New PropertyEntry("Infoplane switch (off)", 5),
        New PropertyEntry("Infoplane switch (on)", 6),
        New PropertyEntry("Red gem holder", 7),
        New PropertyEntry("Yellow gem holder", 8),
        New PropertyEntry("Blue gem holder", 9),
        New PropertyEntry("Green gem holder", 10),
        New PropertyEntry("Enter water from top", 11),
        New PropertyEntry("Enter water from right", 12),
        New PropertyEntry("Enter water from bottom", 13),
        New PropertyEntry("Enter water from left", 14),
        New PropertyEntry("Bridge switch", 15),
        New PropertyEntry("Moon floor", 16),
        New PropertyEntry("Nothing (pathing arrow icon)", 17),
        New PropertyEntry("Nothing (bridge tile)", 18),
        New PropertyEntry("Switchable zapper top (on)", 19),
        New PropertyEntry("Teleporter entrance", 20),
        New PropertyEntry("Points: 100", 21),
        New PropertyEntry("Points: 200", 22),
        New PropertyEntry("Points: 500", 23),
        New PropertyEntry("Points: 1000", 24),
        New PropertyEntry("Points: 2000", 25),
        New PropertyEntry("Points: 5000", 26),
        New PropertyEntry("Extra life", 27),
        New PropertyEntry("Ammo", 28),
        New PropertyEntry("Switchable zapper top (off)", 30),
        New PropertyEntry("Ampton console", 31),
        New PropertyEntry("Security door", 32),
        New PropertyEntry("Map elevator (left side)", 33),
        New PropertyEntry("Map elevator (right side)", 34)
    }.ToList

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Selects the entry whose ID matches. If no entry matches, it adds a "&lt;Custom&gt;" entry
    ''' flagged IsUnknownRaw that carries the raw ID, so an unlisted value survives the round trip
    ''' through Final. For example, top ID 8 is missing from the generic top list and so shows as
    ''' "8: &lt;Custom&gt;".
    ''' </summary>
    Private Shared Sub SetPropDropdown(ByVal Box As ComboBox, ByVal PropList As IEnumerable(Of PropertyEntry), ByVal ID As Byte)
        If (PropList.Any(Function(p) p.ID = ID)) Then
            Box.SelectedItem = PropList.First(Function(p) p.ID = ID)
        Else
            Dim CustomProp As New PropertyEntry("<Custom>", ID, True)
            Box.Items.Add(CustomProp)
            Box.SelectedItem = CustomProp
        End If
        ' Tag must hold a PropertyEntry, because HandleDropdownPick reads its ID as the prompt
        ' default and restores it on cancel.
        Box.Tag = Box.SelectedItem
    End Sub
    ''' <summary>
    ''' The trailing item is a plain String, not a PropertyEntry, so HandleDropdownPick can
    ''' recognise the user picking it by its type.
    ''' </summary>
    Private Shared Sub PopulatePropertyChoices(ByVal Box As ComboBox, ByVal PropList As IEnumerable(Of PropertyEntry))
        Box.Items.Clear()
        For Each PropEntry In PropList
            Box.Items.Add(PropEntry)
        Next
        Box.Items.Add("<Custom>")
    End Sub
    Public Sub Setup(ByVal Raw As ULong, ByVal Foreground As Boolean)
        If (PropsTop Is Nothing) Or (PropsSpecial Is Nothing) Or (PropsBottom Is Nothing) Or (PropsSide Is Nothing) Then
            If Me.Visible Then
                Me.Close()
            End If
            Return
        End If
        ' Repopulating also discards any custom entries left over from the previously edited tile.
        PopulatePropertyChoices(BoxTopProps, PropsTop)
        PopulatePropertyChoices(BoxBottomProps, PropsBottom)
        PopulatePropertyChoices(BoxSpecial, PropsSpecial)
        PopulatePropertyChoices(BoxLeftSide, PropsSide)
        PopulatePropertyChoices(BoxRightSide, PropsSide)
        BoxProps.Enabled = Foreground
        BoxAnimate.Enabled = True
        ButtonCancel.Enabled = True
        LabelSelVeto.Visible = False

        If (Foreground) Then
            CheckFore.Checked = TileinfoHelper.IsForeground(Raw)
            Dim LeftSide As Byte = TileinfoHelper.LeftProperty(Raw)
            Dim RightSide As Byte = TileinfoHelper.RightProperty(Raw)
            ' Checkboxes can only express 0 or 1, so any side value above 1 forces the dropdowns.
            ' For example, left 0 and right 2 gives dropdowns, and the config setting can force
            ' them too.
            Dim AutoUseAdvancedSideProps As Boolean = (LeftSide > 1) Or (RightSide > 1) Or Main.GeneralConfig.AdvancedSideTileinfo
            CheckSolidLeft.Visible = Not AutoUseAdvancedSideProps
            CheckSolidRight.Visible = Not AutoUseAdvancedSideProps
            BoxLeftSide.Visible = AutoUseAdvancedSideProps
            BoxRightSide.Visible = AutoUseAdvancedSideProps
            If AutoUseAdvancedSideProps Then
                SetPropDropdown(BoxLeftSide, PropsSide, LeftSide)
                SetPropDropdown(BoxRightSide, PropsSide, RightSide)
            Else
                CheckSolidLeft.Checked = (LeftSide = 1)
                CheckSolidRight.Checked = (RightSide = 1)
            End If
            SetPropDropdown(BoxBottomProps, PropsBottom, TileinfoHelper.BottomProperty(Raw))
            SetPropDropdown(BoxTopProps, PropsTop, TileinfoHelper.TopProperty(Raw))
            SetPropDropdown(BoxSpecial, PropsSpecial, TileinfoHelper.SpecialEffect(Raw))
            NumDelay.Value = TileinfoHelper.AnimTime(Raw)
            NumOffset.Value = TileinfoHelper.AnimOffset(Raw)
        Else
            NumDelay.Value = BackgroundAnimHelper.AnimTime(CUShort(Raw))
            NumOffset.Value = BackgroundAnimHelper.AnimOffset(CUShort(Raw))
            CheckFore.Checked = False
            CheckSolidLeft.Checked = False
            CheckSolidRight.Checked = False
        End If
        ' Set last, after the controls are filled, so Final assembles the same kind of value that
        ' Setup loaded.
        EditFore = Foreground
    End Sub
    ''' <summary>
    ''' Missing parts of the config are filled with the shared default lists and written back into
    ''' DepsFile, so the config holds them afterwards.
    ''' </summary>
    Public Sub LoadPropertyLists(ByVal DepsFile As AbiatharFileConfig)
        If DepsFile.TilePropertyValues Is Nothing Then
            DepsFile.TilePropertyValues = New AbiatharFileConfig.TileinfoConfig
        End If
        If DepsFile.TilePropertyValues.Top Is Nothing Then
            DepsFile.TilePropertyValues.Top = GenericTopProps
        End If
        If DepsFile.TilePropertyValues.Special Is Nothing Then
            DepsFile.TilePropertyValues.Special = GenericSpecialProps
        End If
        If DepsFile.TilePropertyValues.Bottom Is Nothing Then
            DepsFile.TilePropertyValues.Bottom = GenericBottomProps
        End If
        If DepsFile.TilePropertyValues.Side Is Nothing Then
            DepsFile.TilePropertyValues.Side = GenericSideProps
        End If
        PropsTop = DepsFile.TilePropertyValues.Top
        PropsSpecial = DepsFile.TilePropertyValues.Special
        PropsBottom = DepsFile.TilePropertyValues.Bottom
        PropsSide = DepsFile.TilePropertyValues.Side
    End Sub
    ''' <summary>
    ''' Side IDs are passed right before left. Offset is converted as a signed byte and delay as an
    ''' unsigned byte.
    ''' </summary>
    Public Function Final() As ULong
        If EditFore Then
            ' BoxLeftSide's visibility records whether Setup chose dropdown (advanced) side mode.
            If BoxLeftSide.Visible Then
                Return PropertyAssemblyHelper.AssembleForegroundProperty(
                    DirectCast(BoxRightSide.SelectedItem, PropertyEntry).ID,
                    DirectCast(BoxLeftSide.SelectedItem, PropertyEntry).ID,
                    DirectCast(BoxTopProps.SelectedItem, PropertyEntry).ID,
                    DirectCast(BoxBottomProps.SelectedItem, PropertyEntry).ID,
                    DirectCast(BoxSpecial.SelectedItem, PropertyEntry).ID,
                    CheckFore.Checked,
                    CSByte(NumOffset.Value),
                    CByte(NumDelay.Value))
            End If
            ' Checkbox side mode maps solid to 1 and not solid to 0.
            Return PropertyAssemblyHelper.AssembleForegroundProperty(
                CByte(If(CheckSolidRight.Checked, 1, 0)),
                CByte(If(CheckSolidLeft.Checked, 1, 0)),
                DirectCast(BoxTopProps.SelectedItem, PropertyEntry).ID,
                DirectCast(BoxBottomProps.SelectedItem, PropertyEntry).ID,
                DirectCast(BoxSpecial.SelectedItem, PropertyEntry).ID,
                CheckFore.Checked,
                CSByte(NumOffset.Value),
                CByte(NumDelay.Value))
        End If
        ' Background values take only the animation fields, so the property controls are ignored.
        Return PropertyAssemblyHelper.AssembleBackgroundProperty(
            CSByte(NumOffset.Value),
            CByte(NumDelay.Value))
    End Function
    ''' <summary>
    ''' Runs on every selection change. Only the String "&lt;Custom&gt;" item triggers the ID
    ''' prompt; every other change just records the new selection in Tag.
    ''' </summary>
    Private Sub HandleDropdownPick(ByVal Sender As ComboBox, ByVal E As EventArgs) Handles BoxLeftSide.SelectedIndexChanged, BoxRightSide.SelectedIndexChanged, BoxBottomProps.SelectedIndexChanged, BoxTopProps.SelectedIndexChanged, BoxSpecial.SelectedIndexChanged
        If TypeOf Sender.SelectedItem Is String Then
            ' The special box accepts IDs up to 127 and the others up to 255; the prompt is
            ' prefilled with the last real selection's ID.
            SetTileID.NumValue.Maximum = If(Sender Is BoxSpecial, 127, 255)
            SetTileID.NumValue.Value = DirectCast(Sender.Tag, PropertyEntry).ID
            ' TopMost is dropped while the modal prompt is shown and restored afterwards.
            Me.TopMost = False
            If SetTileID.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim NewSelection As PropertyEntry = Nothing
                Dim HasPick As Boolean
                ' OfType skips the String "<Custom>" item, so only real entries are compared.
                For Each ListItem As PropertyEntry In Sender.Items.OfType(Of PropertyEntry)()
                    If ListItem.ID = SetTileID.NumValue.Value Then
                        NewSelection = ListItem
                        HasPick = True
                        Exit For
                    End If
                Next
                ' If the typed ID matches a listed entry, that entry is selected instead of adding
                ' a duplicate custom one.
                If Not HasPick Then
                    ' Earlier custom entries are removed first, so the box holds at most one entry
                    ' flagged IsUnknownRaw.
                    Cleanup(Sender)
                    Dim CustomProp As New PropertyEntry("<Custom>", CByte(SetTileID.NumValue.Value), True)
                    Sender.Items.Add(CustomProp)
                    Sender.SelectedItem = CustomProp
                Else
                    Sender.SelectedItem = NewSelection
                End If

            Else
                ' Cancelling puts back the selection held before "<Custom>" was picked.
                Sender.SelectedItem = Sender.Tag
            End If
            ' The shared prompt's maximum is put back to 65535 after use.
            SetTileID.NumValue.Maximum = 65535
            Me.TopMost = True
        End If
        ' The SelectedItem assignments above re-enter this handler with a PropertyEntry, which
        ' only updates Tag, so Tag always ends on a real entry.
        Sender.Tag = Sender.SelectedItem
    End Sub
    ''' <summary>
    ''' Matching entries are collected first and removed afterwards, because changing Items while
    ''' enumerating it would throw.
    ''' </summary>
    Public Shared Sub Cleanup(ByVal Box As ComboBox)
        Dim Removals As New List(Of PropertyEntry)
        For Each ListItem As PropertyEntry In Box.Items.OfType(Of PropertyEntry)()
            If ListItem.IsUnknownRaw Then
                Removals.Add(ListItem)
            End If
        Next
        Removals.ForEach(Sub(d) Box.Items.Remove(d))
    End Sub
    ''' <summary>
    ''' Controller is cleared before notifying it, so a re-entrant close sees Nothing and does not
    ''' notify a second time.
    ''' </summary>
    Private Sub TileProperty_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Me.Controller IsNot Nothing Then
            Dim Saved As TliModifyTlstool = Me.Controller
            Me.Controller = Nothing
            Saved.FormClosed()
        End If
    End Sub
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        ' Cancel is handed to the controller, which resets the form.
        Me.Controller.ResetForm()
    End Sub
    ''' <summary>
    ''' Disables editing and clears the top, bottom and special lists; the side boxes and checkboxes
    ''' keep their contents.
    ''' </summary>
    Public Sub Disable()
        BoxProps.Enabled = False
        BoxAnimate.Enabled = False
        BoxBottomProps.Items.Clear()
        BoxTopProps.Items.Clear()
        BoxSpecial.Items.Clear()
        ButtonCancel.Enabled = False
        NumDelay.Value = 0
        NumOffset.Value = 0
    End Sub
    ''' <summary>
    ''' One named option: ToString shows it as "ID: Name" in the dropdowns, and IsUnknownRaw marks
    ''' entries created for IDs not found in the list.
    ''' </summary>
    <BriberiaConfHostAttribute()>
    Public Class PropertyEntry
        Inherits BriberiaConfig
        Public Name As String
        Public ID As Byte
        <BriberiaConfLoadOnly()>
        Public IsUnknownRaw As Boolean
        Public Sub New(ByVal ShowName As String, ByVal TechID As Byte, Optional ByVal Raw As Boolean = False)
            Me.Name = ShowName
            Me.ID = TechID
            Me.IsUnknownRaw = Raw
        End Sub
        Public Sub New()
        End Sub
        Public Overrides Function ToString() As String
            Return Me.ID & ": " & Me.Name
        End Function
    End Class

End Class
