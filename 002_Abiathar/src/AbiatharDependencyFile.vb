Imports FMod
Imports System.Collections.Generic
Imports Abiathar.Interop
''' <summary>
''' The in-memory interpretation of the AbiatharDependencies.cfg file
''' </summary>
Public Class AbiatharDependencyFile
    ''' <summary>
    ''' Graphics chunk settings plus one BriberiaConfig per string key.
    ''' </summary>
    Public GraphSettings As GalaxyGraphicsChunkSettings
    Public Config As Dictionary(Of String, BriberiaConfig)
End Class
