' Build helper: writes the page's string resource, a UTF-8 text file (the first argument), as a
' Win32 .res file (the second), where TemplateControl.ReadStringResource finds it: type 0xEBB,
' name 101.
Imports System.IO

Module WriteRes
    Sub Main(ByVal args As String())
        Dim data As Byte() = File.ReadAllBytes(args(0))
        Using writer As New BinaryWriter(File.Create(args(1)))
            ' The empty entry that opens a .res file, then the resource's header: DataSize,
            ' HeaderSize, type, name, DataVersion, MemoryFlags 0x30 with LanguageId 0, Version and
            ' Characteristics.
            For Each value As Integer In New Integer() {0, 32, &HFFFF, &HFFFF, 0, 0, 0, 0, data.Length, 32, &HEBBFFFF, &H65FFFF, 0, &H30, 0, 0}
                writer.Write(value)
            Next
            writer.Write(data)
        End Using
    End Sub
End Module
