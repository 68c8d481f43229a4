' Declares the main editor form's process-wide state as Shared fields, so any part of the program
' reads and writes one copy of the level data, graphics, view settings, tools, undo history and
' clipboards without holding a form instance. It also declares designer control fields, four
' private Integer phase counters, and an ANSI SendMessage import from user32.
Imports System.Threading

Imports Abi = Abiathar
Imports FMod
Imports Abiathar.Interop
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Main
    Inherits Form

#Region "Public Variables"
    ''' <summary>
    ''' None of these Shared fields is given an initializer, so each starts as Nothing, False or
    ''' zero until other code assigns it.
    ''' </summary>
    Public Shared AbiatharPath As String
    Public Shared AbiatharFile As AbiatharDependencyFile
    Public Shared Graphics As AbiatharGraphics
    Public Shared Levels As INextGenLevelSet
    Public Shared LevelViewStates As Dictionary(Of Byte, LevelViewSettings)
    Public Shared TileViewStates As Dictionary(Of Interop.Tileset, TilesetViewSettings)
    Public Shared TileInfo As GalaxyTiles
    ''' <summary>
    ''' An array of caches, each mapping a UShort key to a Bitmap; the array itself is Nothing until
    ''' some code allocates it.
    ''' </summary>
    Public Shared TileCache() As Dictionary(Of UShort, Bitmap)
    Public Shared VariableTilesetWidth As Boolean
    Public Shared CombineInfoplane As Boolean
    Public Shared ShowingTileset As Boolean
    Public Shared LastKnownInfoplane As UShort
    Public Shared ChangesMade As Boolean
    Public Shared ToolsNoPersist As Boolean
    Public Shared DisableUndo As Boolean
    Public Shared HasDetachedTileset As Boolean
    Public Shared SinglePlane As Boolean
    Public Shared CurTool As IAbiatharLevelTool
    Public Shared CurTileTool As IAbiatharTilesetTool
    ''' <summary>
    ''' Both stacks are last-in, first-out, so Pop returns the most recently pushed action together
    ''' with the DateTime paired with it in the Tuple.
    ''' </summary>
    Public Shared UndoStack As Stack(Of Tuple(Of DateTime, IUndoableAction))
    Public Shared RedoStack As Stack(Of Tuple(Of DateTime, IUndoableAction))
    Public Shared GeneralConfig As AbiatharCoreConfig
    Public Shared FocusTileset As Boolean
    Public Shared LevelToolData As String
    Public Shared TileToolData As String
    Public Shared CoreExtension As StandardTools
    Public Shared StartPath As String
    Public Shared LoadedDefaults As Boolean
    Public Shared RenderCrash As Boolean
    Public Shared OpenedLocation As String
    ''' <summary>
    ''' Nullable Point: Nothing means no value is set, so readers must check HasValue before using
    ''' Value.
    ''' </summary>
    Public Shared MiddleDragging As Point?
    Public Shared OriginalDrag As Point?
    Public Shared VeriMapsCert As VeriMapsCertificate
    Public Shared LevelContextHelp As String
    Public Shared TileContextHelp As String
    Public Shared IsPEOS As Boolean
    Public Shared InstalledPEOS As Boolean
    Public Shared LastMinipalPlane As Integer
    Public Shared DragClickMode As ClickDragTranslationMode
    Public Shared DragClickTileMode As ClickDragTranslationMode
    Public Shared LevelMouseDown As MouseButtons
    Public Shared TileMouseDown As MouseButtons
    Public Shared TranslatingClick As Boolean
    Public Shared LevelMouseLocHilite As Boolean
    Public Shared TileMouseLocHilite As Boolean
    Public Shared LevelMouseLastPlace As Point?
    Public Shared TileMouseLastPlace As Point?
    Public Shared ScreenRepainted As Boolean
    Public Shared ZoomLabel As ToolStripStatusLabel
    Public Shared ShowFindHighlight As Boolean
    Public Shared FindToolStatusItem As ToolStripControlHost
    Public Shared FindToolCheckBox As CheckBox
    Public Shared SizeRestrictions As LevelSizeRestrictions
    Public Shared LevelFormat As Interop.ILevelFormat
    Public Shared TourExtension As Tour
    ''' <summary>
    ''' Jagged array whose elements are two-dimensional UShort grids; CopiedBlocks adds one more
    ''' jagged level, and CopiedBlockViewStates is a separate array of view settings.
    ''' </summary>
    Public Shared CurrentClipboard()(,) As UShort
    Public Shared CopiedBlocks()()(,) As UShort
    Public Shared CopiedBlockViewStates() As LevelViewSettings
#End Region

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this class attach to these controls' events through Handles
    ''' clauses.
    ''' </summary>
    Friend WithEvents PanelTour As System.Windows.Forms.Panel
    Friend WithEvents LinkEndTour As System.Windows.Forms.LinkLabel
    Friend WithEvents FlowTour As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents LabelTourGuidance As System.Windows.Forms.Label
    Friend WithEvents ButtonContinueTour As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ClipboardsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RetrieveClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' The % suffix types these as Integer, and Dim at class level makes them Private, so each
    ''' starts at zero.
    ''' </summary>
    Dim _viewRefreshPhase%
    Dim _viewRedrawPhase%
    Dim _toolStatePhase%
    Dim _viewLockPhase%

#Region "Private Methods"
    ''' <summary>
    ''' ExactSpelling binds to SendMessageA by that exact name, matching CharSet.Ansi, and
    ''' SetLastError lets callers read the Win32 error through Marshal.GetLastWin32Error; the
    ''' Boolean WParam is marshalled as a four-byte BOOL.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendMessageA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> Private Shared Function SendMessage( _
        ByVal WindowHandle As IntPtr, _
        ByVal Message As Int32, _
        ByVal WParam As Boolean, _
        ByVal LParam As Int32) As Int32
    End Function

#End Region

End Class
