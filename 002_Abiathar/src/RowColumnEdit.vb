Imports Abiathar.Interop

Partial Public Class RowInserterTool
    ''' <summary>
    ''' A click inserts rows above the clicked one; a right-click deletes rows from the clicked one down
    ''' </summary>
    Public Sub InLevelClick(X As UShort, Y As UShort, RightClick As Boolean, Response As IAbiatharState) Implements IAbiatharLevelTool.InLevelClick
        CurLevel = RowColumnEdit.Edit(Response, Control, CurLevel, Y, True, RightClick)
    End Sub
End Class

Partial Public Class ColumnInserterTool
    ''' <summary>
    ''' A click inserts columns left of the clicked one; a right-click deletes columns from the clicked one rightwards
    ''' </summary>
    Public Sub InLevelClick(X As UShort, Y As UShort, RightClick As Boolean, Response As IAbiatharState) Implements IAbiatharLevelTool.InLevelClick
        CurLevel = RowColumnEdit.Edit(Response, Control, CurLevel, X, False, RightClick)
    End Sub
End Class

''' <summary>
''' Inserts or deletes whole rows or columns of the current level, as many as the controller's RowColAffect says
''' </summary>
Friend Module RowColumnEdit
    ''' <summary>
    ''' Replaces the current level with an edited copy (undoably) and returns the copy. Links in the infoplane
    ''' (X * 256 + Y) that point past the edit are moved with it, as the controller's RowColUpdateLinks says.
    ''' </summary>
    Function Edit(Response As IAbiatharState, Control As StandardTools, Level As IAbiatharLevelWrapper, At As Integer, Rows As Boolean, Delete As Boolean) As IAbiatharLevelWrapper
        Dim Size As Integer = If(Rows, Level.Height, Level.Width)
        Dim Count As Integer = Control.RowColAffect
        ' At least one row or column stays
        If Delete Then Count = Math.Min(Count, Math.Min(Size - At, Size - 1))
        If Count <= 0 Then Return Level
        Dim Change As Integer = If(Delete, -Count, Count)
        Dim NewLevel As IAbiatharLevelWrapper = Response.LevelGen.NewFromMetadata(If(Rows, Level.Width, Level.Width + Change), If(Rows, Level.Height + Change, Level.Height), Level)
        ' Where a row or column of the new level comes from, or -1 for an inserted one
        Dim Source = Function(Index As Integer) As Integer
                         If Index < At Then Return Index
                         If Delete Then Return Index + Count
                         Return If(Index < At + Count, -1, Index - Count)
                     End Function
        Dim Config As AbiatharFileConfig = Help.Config(Response)
        For Plane As Byte = 0 To 2
            For NX = 0 To NewLevel.Width - 1
                For NY = 0 To NewLevel.Height - 1
                    Dim SX As Integer = If(Rows, NX, Source(NX)), SY As Integer = If(Rows, Source(NY), NY)
                    If SX < 0 Or SY < 0 Then Continue For
                    Dim Tile As UShort = Level.Data(SX, SY, Plane)
                    If Plane = 2 AndAlso IsLink(Response, Control, Config, Level, SX, SY, Tile) Then
                        Dim Target As Integer = If(Rows, Tile Mod 256, Tile \ 256)
                        If Target >= At + If(Delete, Count, 0) Then
                            Target += Change
                            If Target >= 0 And Target <= 255 Then Tile = If(Rows, (Tile \ 256) * 256 + Target, Target * 256 + Tile Mod 256)
                        End If
                    End If
                    NewLevel.Data(NX, NY, Plane) = Tile
                Next
            Next
        Next
        Dim Undo As New LevelReplaceUndo(Response.CurLevelID) With {.OldLevel = Level, .NewLevel = NewLevel,
            .Desc = If(Delete, "Delete ", "Insert ") & Count & If(Rows, " row", " column") & If(Count = 1, "", "s")}
        Response.ReplaceLevel(Response.CurLevelID, NewLevel)
        Response.PushUndoStack(Undo)
        Response.MarkChangesMade()
        Response.ViewState.RerenderViewer()
        Return NewLevel
    End Function

    ''' <summary>
    ''' Whether an infoplane value is a link to update: never; by the legacy rule, any value that is not a known
    ''' icon and points inside the level; or, checking tile info, only on a switch or gem holder
    ''' </summary>
    Private Function IsLink(Response As IAbiatharState, Control As StandardTools, Config As AbiatharFileConfig, Level As IAbiatharLevelWrapper, X As Integer, Y As Integer, Value As UShort) As Boolean
        If Control.RowColUpdateLinks = StandardTools.UpdateLinksOption.Never Then Return False
        If Value <= Config.InfoplaneTileCount OrElse Value \ 256 >= Level.Width OrElse Value Mod 256 >= Level.Height Then Return False
        If Control.RowColUpdateLinks = StandardTools.UpdateLinksOption.Legacy Then Return True
        Dim Props As ULong = Response.TileinfoAccessor.ForegroundTileProp(Level.Data(X, Y, 1))
        Dim Special As Byte = TileinfoHelper.SpecialEffect(Props)
        Return (Special >= FMod.GalaxyTileProps.InfoplaneSwitchInvisible And Special <= FMod.GalaxyTileProps.MetalDoor) OrElse
            Special = FMod.GalaxyTileProps.ForegroundSwitch OrElse TileinfoHelper.TopProperty(Props) = 33 OrElse TileinfoHelper.BottomProperty(Props) = 33
    End Function
End Module
