Imports System.Drawing
Imports System.IO

Public Class clsGeneralFunctions
    ' Writes the image in bytes to path, scaled to maxWidth pixels wide with its aspect ratio kept.
    Public Sub ResizeFromStream(path As String, maxWidth As Integer, bytes As Byte())
        Using original As Image = Image.FromStream(New MemoryStream(bytes))
            Dim height As Integer = Math.Max(1, CInt(original.Height * maxWidth / original.Width))
            Using resized As New Bitmap(original, maxWidth, height)
                resized.Save(path, original.RawFormat)
            End Using
        End Using
    End Sub
End Class
