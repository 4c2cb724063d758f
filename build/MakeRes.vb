'=================================================================
' Module      : MakeRes
' Description : Build step of App.vbproj: turns a page's static markup into the Win32 resource
'               file that the compiler embeds. ASP.NET reads the markup of a compiled page from
'               the resource of type 0xEBB and id 101, as UTF-8 bytes.
' Arguments   : markup file, .res file to write
'-----------------------------------------------------------------
Module MakeRes
    Sub Main(ByVal args As String())
        Dim data As Byte() = File.ReadAllBytes(args(0))
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(args(1))))
        Using writer As New BinaryWriter(File.Create(args(1)))
            WriteHeader(writer, 0, 0, 0, 0)
            WriteHeader(writer, data.Length, &HEBB, 101, &H1030)
            writer.Write(data)
            writer.Write(New Byte((4 - data.Length Mod 4) Mod 4 - 1) {})
        End Using
    End Sub

    ' The 32-byte header of one resource: sizes, type and name as ordinals, flags; language,
    ' versions and characteristics stay 0.
    Private Sub WriteHeader(ByVal writer As BinaryWriter, ByVal dataSize As Integer, ByVal type As UShort, ByVal name As UShort, ByVal memoryFlags As UShort)
        writer.Write(dataSize)
        writer.Write(32)
        writer.Write(&HFFFFUS)
        writer.Write(type)
        writer.Write(&HFFFFUS)
        writer.Write(name)
        writer.Write(0)
        writer.Write(memoryFlags)
        writer.Write(0US)
        writer.Write(0)
        writer.Write(0)
    End Sub
End Module
