Imports System.IO

' Build step of src/App.vbproj: writes the page's static markup (a UTF-8 text file) into a .res
' file as the Win32 resource that the page reads: type 0xEBB, name 101, language 0.
Module Program
    Sub Main(args As String())
        Using writer As New BinaryWriter(File.Create(args(1)))
            ' A .res file opens with an empty entry.
            WriteEntry(writer, &HFFFF, &HFFFF, New Byte() {})
            WriteEntry(writer, &HEBBFFFF, &H65FFFF, File.ReadAllBytes(args(0)))
        End Using
    End Sub

    ' Header: data size, header size, type and name (0xFFFF then the number), data version,
    ' memory flags and language, version, characteristics; the data is padded to 4 bytes.
    Private Sub WriteEntry(writer As BinaryWriter, type As Integer, name As Integer, data As Byte())
        writer.Write(data.Length) : writer.Write(32) : writer.Write(type) : writer.Write(name)
        writer.Write(0) : writer.Write(0) : writer.Write(0) : writer.Write(0)
        writer.Write(data) : writer.Write(New Byte((4 - data.Length Mod 4) Mod 4 - 1) {})
    End Sub
End Module
