''' <summary>
''' Marks a public one-parameter method of an extension as a handler of the event whose type its parameter has
''' </summary>
<AttributeUsage(AttributeTargets.Method)>
Public Class AbiatharEventBusAttribute
    Inherits Attribute
End Class

''' <summary>
''' An event raised through the event bus
''' </summary>
Public MustInherit Class AbiatharEvent
    Public ReadOnly State As IAbiatharState

    Protected Sub New(State As IAbiatharState)
        Me.State = State
    End Sub
End Class

''' <summary>
''' Raised at start-up: handlers add their tools
''' </summary>
Public Class AbiatharRegisterToolsEvent(Of T As IAbiatharTool)
    Inherits AbiatharEvent
    Public ReadOnly Tools As New List(Of T)

    Public Sub New(State As IAbiatharState)
        MyBase.New(State)
    End Sub
End Class

''' <summary>
''' Raised for each configuration section of a project being opened: the handler that owns Name sets ConfigTemplate to an object to load it into
''' </summary>
Public Class AbiatharLoadFileConfigEvent
    Inherits AbiatharEvent
    Public ReadOnly Name As String
    Public ConfigTemplate As BriberiaConfig

    Public Sub New(State As IAbiatharState, Name As String)
        MyBase.New(State)
        Me.Name = Name
    End Sub
End Class

''' <summary>
''' Raised when a project is created: handlers add their configuration sections to Configs
''' </summary>
Public Class AbiatharRegisterFileConfigEvent
    Inherits AbiatharEvent
    Public ReadOnly Configs As Dictionary(Of String, BriberiaConfig)

    Public Sub New(State As IAbiatharState, Configs As Dictionary(Of String, BriberiaConfig))
        MyBase.New(State)
        Me.Configs = Configs
    End Sub
End Class

Public Class AbiatharPlaneStateChangeEvent
    Inherits AbiatharEvent
    Public Sub New(State As IAbiatharState)
        MyBase.New(State)
    End Sub
End Class

Public Class AbiatharSelTileChangeEvent
    Inherits AbiatharEvent
    Public ReadOnly UpdatedPlane As Byte

    Public Sub New(State As IAbiatharState, UpdatedPlane As Byte)
        MyBase.New(State)
        Me.UpdatedPlane = UpdatedPlane
    End Sub
End Class

Public Class AbiatharClipboardChangeEvent
    Inherits AbiatharEvent
    Public Sub New(State As IAbiatharState)
        MyBase.New(State)
    End Sub
End Class

''' <summary>
''' Raised when the editor closes
''' </summary>
Public Class AbiatharClosingEvent
    Inherits AbiatharEvent
    Public Sub New(State As IAbiatharState)
        MyBase.New(State)
    End Sub
End Class

''' <summary>
''' Raised when a level's view is set up: handlers add their planes
''' </summary>
Public Class AbiatharLevelViewStateInitializeEvent
    Inherits AbiatharEvent
    Public ReadOnly Planes As List(Of ILevelRenderPlane)

    Public Sub New(State As IAbiatharState, Planes As List(Of ILevelRenderPlane))
        MyBase.New(State)
        Me.Planes = Planes
    End Sub
End Class

''' <summary>
''' Raised when a tile palette's view is set up: handlers add their planes
''' </summary>
Public Class AbiatharTileViewStateInitializeEvent
    Inherits AbiatharEvent
    Public ReadOnly Tileset As Tileset
    Public ReadOnly Planes As List(Of ITilesetRenderPlane)

    Public Sub New(State As IAbiatharState, Tileset As Tileset, Planes As List(Of ITilesetRenderPlane))
        MyBase.New(State)
        Me.Tileset = Tileset
        Me.Planes = Planes
    End Sub
End Class
