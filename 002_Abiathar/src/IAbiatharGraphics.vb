''' <summary>
''' Disposable source that renders one tile ID from a given plane as a bitmap.
''' </summary>
Public Interface IAbiatharGraphics
    Inherits IDisposable

    Function GetTileImage(Plane As Byte, ID As UInt16) As Bitmap
End Interface
