''' <summary>
''' Adapts FMod.GalaxyLevel objects and level sets to the plugin-facing interop interfaces by
''' forwarding every read and write to the wrapped objects, so edits made through a wrapper change
''' the real level. ReadOnlyLevelWrapper keeps reads but rejects tile writes. LevelSetWrapper
''' exposes a level collection keyed by Byte ID. It unwraps incoming interface values by casting
''' them to LevelWrapper, so only LevelWrapper instances or subclasses can be stored. Extra
''' per-level data is not held here; it is routed through Main.LevelFormat, which must be set before
''' ExtraData is used.
''' </summary>
Public Class LevelWrapper
    Implements Interop.IAbiatharLevelWrapper

    ''' <summary>
    ''' The wrapped level, shared with whoever supplied it; the wrapper never copies it.
    ''' </summary>
    Private Level As FMod.GalaxyLevel
    Public Sub New(WrapLevel As FMod.GalaxyLevel)
        Me.New(WrapLevel, False)
    End Sub
    ''' <summary>
    ''' IsTemporary is only stored and reported back through Temporary; nothing in this class acts
    ''' on it.
    ''' </summary>
    Public Sub New(WrapLevel As FMod.GalaxyLevel, IsTemporary As Boolean)
        Level = WrapLevel
        Me.IsTemporary = IsTemporary
    End Sub
    ''' <summary>
    ''' Overridable so ReadOnlyLevelWrapper can block writes. Coordinates and plane pass straight to
    ''' the level without range checks here.
    ''' </summary>
    Public Overridable Property Data(X As UInt16, Y As UInt16, Plane As Byte) As UInt16 Implements Interop.IAbiatharLevelWrapper.Data
        Get
            Return Level.Data(X, Y, Plane)
        End Get
        Set(value As UInt16)
            Level.Data(X, Y, Plane) = value
        End Set
    End Property
    Public ReadOnly Property Height As UInt16 Implements Interop.IAbiatharLevelWrapper.Height
        Get
            Return Level.Height
        End Get
    End Property
    Public ReadOnly Property Width As UInt16 Implements Interop.IAbiatharLevelWrapper.Width
        Get
            Return Level.Width
        End Get
    End Property
    Friend ReadOnly Property GalaxyLevel As FMod.GalaxyLevel
        Get
            Return Level
        End Get
    End Property
    ''' <summary>
    ''' Builds an independent deep copy: a new level of the same size gets the name, signature and
    ''' every tile of planes 0 to 2. Reads go through Data, so a read-only source still copies. The
    ''' result is a writable, non-temporary LevelWrapper. ExtraData held by the level format is not
    ''' copied by this loop.
    ''' </summary>
    Public Function Clone() As Interop.IAbiatharLevelWrapper Implements Interop.IAbiatharLevelWrapper.Clone
        Dim newLevel As New FMod.GalaxyLevel(Width, Height)
        newLevel.Name = Level.Name
        newLevel.Sig = Level.Sig
        For Plane = 0 To 2
            For XX = 0 To Width - 1
                For YY = 0 To Height - 1
                    newLevel.Data(XX, YY, Plane) = Data(XX, YY, Plane)
                Next
            Next
        Next

        Return New LevelWrapper(newLevel)
    End Function
    Public Property Name As String Implements Interop.IAbiatharLevelWrapper.Name
        Get
            Return Level.Name
        End Get
        Set(value As String)
            Level.Name = value
        End Set
    End Property
    Public Property Signature As String Implements Interop.IAbiatharLevelWrapper.Signature
        Get
            Return Level.Sig
        End Get
        Set(value As String)
            Level.Sig = value
        End Set
    End Property

    ''' <summary>
    ''' Extra data lives in the active level format rather than in the level object. Both get and
    ''' set throw InvalidOperationException when no format is loaded.
    ''' </summary>
    Public Property ExtraData(Item As String) As Object Implements Interop.IAbiatharLevelWrapper.ExtraData
        Get
            If Main.LevelFormat Is Nothing Then
                Throw New InvalidOperationException
            Else
                Return Main.LevelFormat.GetLevelExtraData(Level, Item)
            End If
        End Get
        Set(value As Object)
            If Main.LevelFormat Is Nothing Then
                Throw New InvalidOperationException
            Else
                Main.LevelFormat.SetLevelExtraData(Level, Item, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigned only by the constructor, so a wrapper's temporary status never changes after
    ''' creation.
    ''' </summary>
    Dim IsTemporary As Boolean = False
    Public ReadOnly Property Temporary As Boolean Implements Interop.IAbiatharLevelWrapper.Temporary
        Get
            Return IsTemporary
        End Get
    End Property
End Class

''' <summary>
''' Blocks only tile writes through Data; Name, Signature and ExtraData setters are inherited
''' unchanged and still modify the level.
''' </summary>
Public Class ReadOnlyLevelWrapper
    Inherits LevelWrapper
    Public Sub New(Level As FMod.GalaxyLevel, Temporary As Boolean)
        MyBase.New(Level, Temporary)
    End Sub

    Public Overrides Property Data(X As UInt16, Y As UInt16, Plane As Byte) As UInt16
        Get
            Return MyBase.Data(X, Y, Plane)
        End Get
        Set(value As UInt16)
            Throw New InvalidOperationException("This level wrapper is read-only")
        End Set
    End Property
End Class

Public Class LevelSetWrapper
    Implements Interop.IAbiatharLevelSetWrapper

    Private LevelSet As FMod.INextGenLevelSet
    Public Sub New(WrapLevels As FMod.INextGenLevelSet)
        LevelSet = WrapLevels
    End Sub

    Public Sub Add(ID As Byte, Level As Interop.IAbiatharLevelWrapper) Implements Interop.IAbiatharLevelSetWrapper.Add
        ' The cast throws InvalidCastException for any IAbiatharLevelWrapper that is not a
        ' LevelWrapper. The raw GalaxyLevel is stored, not the wrapper.
        LevelSet.Levels.Add(ID, CType(Level, LevelWrapper).GalaxyLevel)
    End Sub
    Public Property At(ID As Byte) As Interop.IAbiatharLevelWrapper Implements Interop.IAbiatharLevelSetWrapper.At
        Get
            ' Each read creates a new, writable, non-temporary wrapper over the stored level. Two
            ' reads of the same ID give different wrapper objects that share one level.
            Return New LevelWrapper(LevelSet.Levels(ID))
        End Get
        Set(value As Interop.IAbiatharLevelWrapper)
            LevelSet.Levels(ID) = CType(value, LevelWrapper).GalaxyLevel
        End Set
    End Property
    Public Sub Clear() Implements Interop.IAbiatharLevelSetWrapper.Clear
        LevelSet.Levels.Clear()
    End Sub
    Public ReadOnly Property Count As Integer Implements Interop.IAbiatharLevelSetWrapper.Count
        Get
            Return LevelSet.Levels.Count
        End Get
    End Property
    Public Sub Delete(ID As Byte) Implements Interop.IAbiatharLevelSetWrapper.Delete
        LevelSet.Levels.Remove(ID)
    End Sub
    Public Function List() As List(Of Byte) Implements Interop.IAbiatharLevelSetWrapper.List
        Return LevelSet.Levels.Keys.ToList
    End Function
    Public Function Create(Width As UInt16, Height As UInt16) As Interop.IAbiatharLevelWrapper Implements Interop.IAbiatharLevelSetWrapper.Create
        ' The new level is not added to the set; the caller must pass it to Add or At to store it.
        Return New LevelWrapper(Main.NewLevelObject(Width, Height))
    End Function

    Public Function Exists(ID As Byte) As Boolean Implements Interop.IAbiatharLevelSetWrapper.Exists
        Return LevelSet.Levels.ContainsKey(ID)
    End Function
End Class
