' Stand-in for Crownwood.DotNetMagic.Common (VisualStyle, ResourceHelper) of the DotNetMagic library (outside
' library, not served by any registry).
Imports System.Reflection

Namespace Crownwood.DotNetMagic.Common

    ''' <summary>The look a DotNetMagic control draws itself in.</summary>
    Public Enum VisualStyle
        IDE
    End Enum

    Public NotInheritable Class ResourceHelper

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Cuts the bitmap embedded in type's assembly under name (relative to type's namespace, or a full
        ''' resource name) into images of imageSize, left to right. The colour of the pixel at transparentPixel
        ''' becomes transparent.
        ''' </summary>
        Public Shared Function LoadBitmapStrip(ByVal type As Type, ByVal name As String, ByVal imageSize As Size, ByVal transparentPixel As Point) As ImageList
            Dim asm As [Assembly] = type.Assembly
            Dim stream As IO.Stream = asm.GetManifestResourceStream(type, name)
            If stream Is Nothing Then stream = asm.GetManifestResourceStream(name)
            If stream Is Nothing Then Throw New ArgumentException("No embedded resource " & name & " in " & asm.GetName().Name, "name")
            Dim images As New ImageList()
            images.ImageSize = imageSize
            images.ColorDepth = ColorDepth.Depth32Bit
            Using stream
                Using strip As New Bitmap(stream)
                    images.TransparentColor = strip.GetPixel(transparentPixel.X, transparentPixel.Y)
                    images.Images.AddStrip(strip)
                End Using
            End Using
            Return images
        End Function

    End Class

End Namespace
