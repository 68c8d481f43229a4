Imports System.Drawing
Imports System.Drawing.Imaging
Imports FMod

''' <summary>
''' Graphics support specifically for the feature set offered by this program
''' </summary>
Public Class AbiatharGraphics
    Implements Abiathar.IAbiatharGraphics
    ''' <summary>
    ''' Serves every tile that InfoplaneBmp cannot. It must be set before GetTileImage or Dispose is
    ''' called.
    ''' </summary>
    Public MainGraphics As IAbiatharGraphics
    Public InfoplaneBmp As Bitmap
    Private BitmapRemap As ImageAttributes
    Public Function GetTileImage(Plane As Byte, ID As UInt16) As Bitmap Implements Abiathar.IAbiatharGraphics.GetTileImage
        ' Plane 0 still draws tile 0. Only the other planes blank it.
        If ID = 0 And Plane > 0 Then
            'Invalid cut tile was encountered- replace with transparent tile
            Return New Bitmap(16, 16, PixelFormat.Format32bppPArgb)
        End If
        ' Only plane 2 uses the custom bitmap. An ID outside that bitmap gives Nothing and falls
        ' back to MainGraphics.
        If Plane = 2 And InfoplaneBmp IsNot Nothing Then
            'User has loaded an individual infoplane custom graphics bitmap
            Dim Tile As Bitmap = Nothing
            Tile = BitmapGraphics.GetTileFromMaskedBitmap(InfoplaneBmp, ID, BitmapRemap)
            If Tile Is Nothing Then
                Return MainGraphics.GetTileImage(Plane, ID)
            Else
                Return Tile
            End If
        Else
            'No special graphics loaded, use main graphics system
            Return MainGraphics.GetTileImage(Plane, ID)
        End If
    End Function
    ''' <summary>
    ''' Converts the hex numbers in assorted list of 16 strings into a ImageAttributes for remapping BMPs,
    ''' or translates EGA values for EgaGraphics
    ''' </summary>
    Public Sub SetPalette(Table As List(Of String))
        ' With no table, infoplane tiles keep their colours and MainGraphics is left unchanged.
        If Table Is Nothing Then
            'This check is temporary until all VGAGraph palettes are fully filled out
            BitmapRemap = New ImageAttributes
        ElseIf TypeOf MainGraphics Is BitmapGraphics Then
            BitmapRemap = BitmapGraphics.SetupRemapTable(Table)
            ' The same ImageAttributes instance is shared, so infoplane and main tiles are
            ' recoloured alike.
            CType(MainGraphics, BitmapGraphics).Remap = BitmapRemap
        ElseIf TypeOf MainGraphics Is EgaGraphics Then
            CType(MainGraphics, EgaGraphics).SetupRemap(Table)
        End If
    End Sub
    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Calls after the first do nothing.
        If Not Me.disposedValue Then
            If disposing Then MainGraphics.Dispose()
            If InfoplaneBmp IsNot Nothing Then InfoplaneBmp.Dispose()
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements Abiathar.IAbiatharGraphics.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
''' <summary>
''' Graphics system specifically using Bitmaps for graphics
''' </summary>
Public Class BitmapGraphics
    Implements IAbiatharGraphics
    Public UnmaskedBmp As Bitmap
    ''' <summary> VGAGRAPH.BMP - At minimum, used for Keen 4 mask game graphics </summary>
    Public MaskedBmp As Bitmap
    Public Remap As ImageAttributes
    ''' <summary>
    ''' Converts the hex numbers in assorted list of 16 strings into a ImageAttributes for remapping BMPs.
    ''' </summary>
    Public Shared Function SetupRemapTable(Table As List(Of String)) As ImageAttributes
        Dim l_Remap As New ImageAttributes
        If Table Is Nothing Then Return l_Remap
        'Set up remapping table
        Dim RemapTable(15) As ColorMap
        ' Table needs at least 16 entries, and fewer throws. Entry i replaces default palette
        ' colour i, matched on its first three components only.
        Dim VGAVals As Dictionary(Of Byte, Tuple(Of Byte, Byte, Byte, Byte)) = SixteenColorBitmap.DefaultPalette
        For Ctr As Integer = 0 To 15
            Dim Cmap As New ColorMap
            With VGAVals(CByte(Ctr))
                Cmap.OldColor = Color.FromArgb(.Item1, .Item2, .Item3)
            End With
            ' Entries are hex without "#". For example, "55FF55" becomes "#55FF55", which is RGB
            ' (85, 255, 85).
            Dim LColor As Color = ColorTranslator.FromHtml("#" & Table(Ctr))
            Cmap.NewColor = LColor
            RemapTable(Ctr) = Cmap
        Next
        l_Remap.SetRemapTable(RemapTable)
        l_Remap.SetBrushRemapTable(RemapTable)
        Return l_Remap
    End Function
    Private disposedValue As Boolean
    Public Function GetTileImage(Plane As Byte, ID As UInt16) As Bitmap Implements IAbiatharGraphics.GetTileImage
        ' Plane 0 reads the unmasked bitmap, and every other plane reads the masked one.
        If Plane = 0 Then
            Return GetTileFromUnmaskedBitmap(UnmaskedBmp, ID, Remap)
        Else
            Return GetTileFromMaskedBitmap(MaskedBmp, ID, Remap)
        End If
    End Function
    ''' <summary>
    ''' Remaps a bitmap of tiles specific to Huffman-compressed games
    ''' </summary>
    ''' <param name="Image">The bitmap</param>
    ''' <param name="ID">The 16x16 tile number to return</param>
    Friend Shared Function GetTileFromUnmaskedBitmap(Image As Bitmap, ID As UInt16, Remap As ImageAttributes)
        Dim Bmp As New Bitmap(16, 16, PixelFormat.Format32bppPArgb)
        Dim x, y As Integer
        Select Case Image.Width
            Case = 288
                'Bitmap is padded to multiples of 16 pixels
                y = (ID \ 18) * 16
                x = (ID Mod 18) * 16
            Case = 306
                'Bitmap with internal tile grouting
                y = 1 + (ID \ 18) * 17
                x = (ID Mod 18) * 17
        End Select
        ' An ID past the image bottom gives Nothing instead of throwing.
        If x + 16 > Image.Width Or y + 16 > Image.Height Then Bmp.Dispose() : Return Nothing
        Using G As Graphics = Graphics.FromImage(Bmp)
            G.DrawImage(Image, New Rectangle(0, 0, 16, 16), x, y, 16, 16, GraphicsUnit.Pixel, Remap)
        End Using
        Return Bmp
    End Function
    ''' <summary>
    ''' Remaps a bitmap of tiles specific to RLEW or Modkeen-masked games
    ''' </summary>
    ''' <param name="Image">The bitmap</param>
    ''' <param name="ID">The 16x16 tile number to return</param>
    Friend Shared Function GetTileFromMaskedBitmap(Image As Bitmap, ID As UInt16, Remap As ImageAttributes)
        Dim Bmp As New Bitmap(16, 16, PixelFormat.Format32bppPArgb)
        Dim x, y, maskx As Integer
        Dim ModkeenMask As Boolean = False
        Select Case Image.Width
            Case = 288
                'Bitmap is padded to multiples of 16 pixels
                y = (ID \ 18) * 16
                x = (ID Mod 18) * 16
            Case = 306
                'Bitmap contains internal tile grouting
                y = 1 + (ID \ 18) * 17
                x = (ID Mod 18) * 17
            ' Tiles fill the left 288 pixels, and each mask sits 288 pixels to its right. For ID
            ' 40: x=64 and maskx=352.
            Case = 576
                'Bitmap is in Modkeen format
                y = (ID \ 18) * 16
                x = (ID Mod 18) * 16
                maskx = x + 288
                ModkeenMask = True
        End Select
        If x + 16 > Image.Width Then Bmp.Dispose() : Return Nothing
        If y + 16 > Image.Height Then Bmp.Dispose() : Return Nothing
        ' maskx stays 0 outside Modkeen format, so this check always passes there.
        If maskx + 16 > Image.Width Then Bmp.Dispose() : Return Nothing
        Using G As Graphics = Graphics.FromImage(Bmp)
            G.DrawImage(Image, New Rectangle(0, 0, 16, 16), x, y, 16, 16, GraphicsUnit.Pixel, Remap)
        End Using
        If ModkeenMask Then
            Dim Mask As New Bitmap(16, 16)
            Using G As Graphics = Graphics.FromImage(Mask)
                ' The mask is drawn without Remap, so its black is compared as drawn.
                G.DrawImage(Image, New Rectangle(0, 0, 16, 16), maskx, y, 16, 16, GraphicsUnit.Pixel)
            End Using
            ApplyModkeenMask(Bmp, Mask)
            Mask.Dispose()
        Else
            ' The key colour (204,255,204) is matched after remapping, on the recoloured tile.
            Bmp.MakeTransparent(Color.FromArgb(204, 255, 204))
        End If
        Return Bmp
    End Function
    ''' <summary>
    ''' Translates the Keen 6 modkeen mask bitmap to DIB transparency
    ''' </summary>
    ''' <param name="Image">The bitmap</param>
    ''' <param name="Mask">The mask layer of image</param>
    Private Shared Sub ApplyModkeenMask(Image As Bitmap, Mask As Bitmap)
        For TileY As Integer = 0 To 15
            For TileX As Integer = 0 To 15
                ' A black mask pixel leaves the tile pixel opaque. Otherwise a black tile pixel
                ' becomes fully transparent and any other colour gets alpha 127.
                If Mask.GetPixel(TileX, TileY).ToArgb = Color.Black.ToArgb Then
                    'See-through, skip
                    Continue For
                Else
                    If Image.GetPixel(TileX, TileY).ToArgb = Color.Black.ToArgb Then
                        Image.SetPixel(TileX, TileY, Color.Transparent)
                    Else
                        'Make the raw color ~50% opaque. It will still be unfaithful but close enough.
                        Image.SetPixel(TileX, TileY, Color.FromArgb(127, Image.GetPixel(TileX, TileY)))
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Remap is not disposed here, because AbiatharGraphics may share the same instance.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If UnmaskedBmp IsNot Nothing Then UnmaskedBmp.Dispose()
            If MaskedBmp IsNot Nothing Then MaskedBmp.Dispose()
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IAbiatharGraphics.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
