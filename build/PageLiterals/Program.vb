'
' Builds the Win32 resource file that App.dll carries for its precompiled pages (ASP/*.vb): their
' static markup is read from resource 101 as UTF-8 text at fixed offsets. The source is a text
' file where each block starts with a line "@@ <page> <offset> <size>"; a block is padded with
' spaces to its size, and its last line may end in trailing spaces that count.
' Usage: PageLiterals <source.txt> <output.res>
'
Module Program
    Function Main(ByVal args() As String) As Integer
        Dim blob(20491) As Byte
        For i As Integer = 0 To blob.Length - 1
            blob(i) = 32
        Next
        Dim lines() As String = File.ReadAllLines(args(0))
        Dim start As Integer = 0
        While start < lines.Length
            Dim head() As String = lines(start).Split(" "c)
            Dim stop_ As Integer = start + 1
            While stop_ < lines.Length AndAlso Not lines(stop_).StartsWith("@@ ")
                stop_ += 1
            End While
            If head(0) = "@@" Then
                Dim offset As Integer = CInt(head(2)), size As Integer = CInt(head(3))
                ' The padding goes at the end of the block's first line, so that a block may end
                ' in the middle of a line that the page goes on writing
                Dim first() As Byte = Text.Encoding.UTF8.GetBytes(lines(start + 1))
                Dim rest() As Byte = Text.Encoding.UTF8.GetBytes(vbCrLf & String.Join(vbCrLf, lines, start + 2, stop_ - start - 2))
                If first.Length + rest.Length > size Then
                    Console.Error.WriteLine(args(0) & ": block """ & lines(start) & """ is " & (first.Length + rest.Length) & " bytes")
                    Return 1
                End If
                Dim bytes(size - 1) As Byte
                For i As Integer = 0 To size - 1
                    bytes(i) = 32
                Next
                Array.Copy(first, bytes, first.Length)
                Array.Copy(rest, 0, bytes, size - rest.Length, rest.Length)
                If offset + size > blob.Length Then ReDim Preserve blob(offset + size - 1)
                Array.Copy(bytes, 0, blob, offset, bytes.Length)
            End If
            start = stop_
        End While
        Using w As New BinaryWriter(File.Create(args(1)))
            ' Empty first entry, then resource type 0xEBB, name 101, memory flags 0x30, language 0
            w.Write(0) : w.Write(32) : w.Write(&HFFFF) : w.Write(&HFFFF) : w.Write(New Byte(15) {})
            w.Write(blob.Length) : w.Write(32) : w.Write(&HEBBFFFF) : w.Write(&H65FFFF)
            w.Write(0) : w.Write(CShort(&H30)) : w.Write(CShort(0)) : w.Write(0) : w.Write(0)
            w.Write(blob)
            w.Write(New Byte((4 - blob.Length Mod 4) Mod 4 - 1) {})
        End Using
        Return 0
    End Function
End Module
