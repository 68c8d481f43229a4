' Finds every cell of the current level whose tiles equal the selected tiles on each active plane,
' shows those cells as a multi-point selection overlay and reports how many there are. Clicking a
' cell either writes the selected tiles into it or copies its tiles into the selection, and both
' paths then rerun the search. Plane toggles reach the search through UpdatePlaneState.
Imports Abiathar.Constants
Imports Abiathar.GDI_Extensions

Public Class TileLocatorTool
    Inherits StandardAbiatharLevelTool

    Sub New(ByVal Control As StandardTools)
        MyBase.New(True, False, False, True, False)
        Controller = Control
    End Sub

    'Tool requires at least one key plane active to function properly.
    'If no planes are active, it'll match anything.

    Public Overrides ReadOnly Property CanBeDefault() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Does nothing while StateAcc is unset or another tool is current, so toggling planes never
    ''' triggers a scan for an idle tool.
    ''' </summary>
    Public Sub UpdatePlaneState()
        'A key plane switched state, recalculate matches if this tool is in use.
        If StateAcc Is Nothing = False Then
            If StateAcc.CurTool Is Me = False Then
                Exit Sub
            End If
            Update()
        End If
    End Sub

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        If RightClick = True Then
            'Grab each.
            For I As Integer = 0 To 2
                If Response.PlaneStates(I) = 0 Then
                    ' A plane whose state is 0 is treated as active, so only those planes'
                    ' selected tiles are replaced.
                    Response.SelTiles(I) = CurLevel.Data(X, Y, CByte(I))
                    Response.NotifySelTileChange(CByte(I))
                End If
            Next
            Update()
            Response.ViewState.RerenderSelTiles()
        Else
            ' Each active plane's change is recorded as X, Y, plane, new tile, old tile, so the
            ' whole click undoes as one action.
            Dim Action As New TileUndo(Response.CurLevelID)
            Dim OldData As UShort
            For I As Integer = 0 To 2
                ' The old tile is read for every plane, but it is only used for planes that are
                ' actually written.
                OldData = CurLevel.Data(X, Y, CByte(I))
                If Response.PlaneStates(I) = 0 Then
                    CurLevel.Data(X, Y, CByte(I)) = Response.SelTiles(I)
                    Response.ViewState.MarkTileDirty(Response.CurLevelID, CByte(I), X, Y, Response.SelTiles(I), OldData)
                    Action.ModdedTiles.Add(Tuple.Create(X, Y, CByte(I), Response.SelTiles(I), OldData))
                End If
            Next
            Response.MarkChangesMade()
            Response.PushUndoStack(Action)
            Update()
        End If
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        ' Exits before MyBase.StartUse, so the base setup never runs in this mode.
        If Response.FastMode = True Then
            MsgBox("Tile Instance Locator cannot run in High Speed Mode.", MsgBoxStyle.Exclamation)
            Response.CancelTool()
            Exit Sub
        End If
        MyBase.StartUse(Level, Response)
        ' Must run before Update, which assigns the matches to SelectPlane.
        InitSelectPlane(SelPlaneType.MultiPointSelect, Response)
        Update()
        Response.ViewState.SetContextHelpText("Click to place the selected tiles from all active planes into the level." & vbCrLf & vbCrLf & "Right-click to copy the tiles for each active plane into the selected tile bay." & vbCrLf & vbCrLf & "Changing the state of any plane recalculates matches. Only tiles in active planes must be equal to the selected for the point to be considered a match.")
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolFind
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Tile Instance Locator"
        End Get
    End Property

    Public Sub Update()
        Dim Count As UInt32 = 0
        Dim SearchData() As UShort = StateAcc.SelTiles
        Dim PlaneStates() As Byte = StateAcc.PlaneStates
        Dim FoundPoints As New List(Of Point)

        ' The loops are 1-based, and points are stored 0-based. For example, in a 3 by 2 level the
        ' stored points run from (0,0) to (2,1).
        For Y As Integer = 1 To CurLevel.Height
            For X As Integer = 1 To CurLevel.Width
                Dim Match As Boolean = True
                For I As Integer = 0 To 2
                    ' Inactive planes never clear Match. With planes 0 and 2 active and selected
                    ' tiles 5 and 0, a cell holding 5, 9, 0 still matches. With no active planes,
                    ' every cell matches.
                    If PlaneStates(I) = 0 And CurLevel.Data(CUShort(X - 1), CUShort(Y - 1), CByte(I)) <> SearchData(I) Then
                        Match = False
                    End If
                Next

                If Match Then
                    Count += 1UI
                    FoundPoints.Add(New Point(X - 1, Y - 1))
                End If
            Next
        Next

        SelectPlane.PointSet = FoundPoints
        ShowSelectPlane()
        ' The count always equals FoundPoints.Count.
        StateAcc.ViewState.SetInfoText("Found " & CStr(Count) & " instances")
    End Sub

    Public Overrides ReadOnly Property ShortcutKey() As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.H, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "H"
        End Get
    End Property
End Class
