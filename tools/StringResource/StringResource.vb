''' <summary>
''' Builds the Win32 string resource that ASP.ip_ipadvance_aspx reads its static text from.
''' StringResource PAGE.vb TEXT.html OUT.res [TOTAL]
''' PAGE.vb: the compiled page; its WriteUTF8ResourceString(writer, offset, length, ...) and
''' CreateResourceBasedLiteralControl(offset, length, ...) calls give the slices, which must
''' follow each other from 0 (to TOTAL when given).
''' TEXT.html: the slices in order, each begun by a line that starts with "@@@@" (what is above the
''' first one is a note). The line break before a "@@@@" line is not part of the slice; line
''' breaks are written as CR LF; each slice is padded with spaces to its length at the end of its
''' last full line (or at its end when it has no line break), and must fit. ASCII only.
''' OUT.res: an empty entry, then the resource: type 0xEBB, name 101, flags 0x30, language 0.
''' </summary>
Module StringResource
    Const Separator As String = "@@@@"

    Private Class Slice
        Public Offset As Integer
        Public Length As Integer
        Public CallLine As Integer
        Public Text As String = ""
        Public TextLine As Integer
    End Class

    Function Main(args As String()) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("usage: StringResource PAGE.vb TEXT.html OUT.res [TOTAL]")
            Return 2
        End If
        Try
            Dim slices As List(Of Slice) = ReadSlices(args(0), If(args.Length > 3, CInt(args(3)), -1))
            ReadText(args(1), slices)
            Dim data As Byte() = Pad(args(1), slices)
            WriteRes(args(2), data)
            Dim used As Integer = slices.Sum(Function(s) s.Text.Length)
            Console.WriteLine("StringResource: {0} slices, {1} bytes ({2} of text, {3} of padding) -> {4}",
                              slices.Count, data.Length, used, data.Length - used, args(2))
            Return 0
        Catch ex As BuildError
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try
    End Function

    Private Class BuildError
        Inherits Exception
        Public Sub New(file As String, line As Integer, message As String)
            MyBase.New(String.Format("{0}({1}): error SR0001: {2}", file, line, message))
        End Sub
    End Class

    ''' <summary>The slices the page writes, by offset, checked to follow each other.</summary>
    Private Function ReadSlices(page As String, total As Integer) As List(Of Slice)
        Dim calls As New Regex("(?:WriteUTF8ResourceString\(\s*\w+\s*,|CreateResourceBasedLiteralControl\()\s*(\d+)\s*,\s*(\d+)")
        Dim slices As New List(Of Slice)
        Dim lines As String() = File.ReadAllLines(page)
        For i As Integer = 0 To lines.Length - 1
            If lines(i).TrimStart().StartsWith("'") Then Continue For
            For Each m As Match In calls.Matches(lines(i))
                slices.Add(New Slice With {.Offset = CInt(m.Groups(1).Value), .Length = CInt(m.Groups(2).Value), .CallLine = i + 1})
            Next
        Next
        If slices.Count = 0 Then Throw New BuildError(page, 1, "no resource slices found")
        slices = slices.OrderBy(Function(s) s.Offset).ToList()
        Dim expected As Integer = 0
        For Each s As Slice In slices
            If s.Offset <> expected Then
                Throw New BuildError(page, s.CallLine, String.Format("slice at {0} should start at {1}", s.Offset, expected))
            End If
            expected += s.Length
        Next
        If total >= 0 AndAlso expected <> total Then
            Throw New BuildError(page, slices.Last().CallLine, String.Format("the slices end at {0}, not {1}", expected, total))
        End If
        Return slices
    End Function

    ''' <summary>Gives each slice its text from the text source.</summary>
    Private Sub ReadText(source As String, slices As List(Of Slice))
        Dim lines As String() = File.ReadAllText(source).Replace(vbCrLf, vbLf).Split(vbLf(0))
        Dim sections As New List(Of Slice)
        Dim body As List(Of String) = Nothing
        Dim count As Integer = lines.Length
        If count > 0 AndAlso lines(count - 1) = "" Then count -= 1 ' the file's last line break
        For i As Integer = 0 To count - 1
            If lines(i).StartsWith(Separator) Then
                If body IsNot Nothing Then sections.Last().Text = String.Join(vbCrLf, body)
                sections.Add(New Slice With {.TextLine = i + 1})
                body = New List(Of String)
            ElseIf body IsNot Nothing Then
                For Each c As Char In lines(i)
                    If AscW(c) > 126 OrElse (AscW(c) < 32 AndAlso c <> vbTab) Then
                        Throw New BuildError(source, i + 1, String.Format("character U+{0:X4} is not printable ASCII", AscW(c)))
                    End If
                Next
                body.Add(lines(i))
            End If
        Next
        If body IsNot Nothing Then sections.Last().Text = String.Join(vbCrLf, body)
        If sections.Count <> slices.Count Then
            Throw New BuildError(source, If(sections.Count > 0, sections.Last().TextLine, 1),
                                 String.Format("{0} slices here, but the page writes {1}", sections.Count, slices.Count))
        End If
        For i As Integer = 0 To slices.Count - 1
            slices(i).Text = sections(i).Text
            slices(i).TextLine = sections(i).TextLine
        Next
    End Sub

    ''' <summary>Pads each slice to its length and joins them.</summary>
    Private Function Pad(source As String, slices As List(Of Slice)) As Byte()
        Dim all As New StringBuilder()
        For Each s As Slice In slices
            Dim room As Integer = s.Length - s.Text.Length
            If room < 0 Then
                Throw New BuildError(source, s.TextLine, String.Format("the slice at {0} is {1} bytes, {2} more than its {3}",
                                                                     s.Offset, s.Text.Length, -room, s.Length))
            End If
            Dim at As Integer = s.Text.LastIndexOf(vbCrLf, StringComparison.Ordinal)
            If at < 0 Then at = s.Text.Length
            all.Append(s.Text.Insert(at, New String(" "c, room)))
        Next
        Return Encoding.ASCII.GetBytes(all.ToString())
    End Function

    ''' <summary>A .res file: an empty entry, then the string resource, padded to 4 bytes.</summary>
    Private Sub WriteRes(target As String, data As Byte())
        Using stream As New MemoryStream(), w As New BinaryWriter(stream)
            WriteHeader(w, 0, 0, 0, 0)
            WriteHeader(w, data.Length, &HEBB, 101, &H30)
            w.Write(data)
            While stream.Length Mod 4 <> 0
                w.Write(CByte(0))
            End While
            w.Flush()
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(target)))
            File.WriteAllBytes(target, stream.ToArray())
        End Using
    End Sub

    Private Sub WriteHeader(w As BinaryWriter, size As Integer, type As Integer, name As Integer, flags As Integer)
        w.Write(size)              ' data size
        w.Write(32)                ' header size
        w.Write(&HFFFFUS)          ' type, by number
        w.Write(CUShort(type))
        w.Write(&HFFFFUS)          ' name, by number
        w.Write(CUShort(name))
        w.Write(0)                 ' data version
        w.Write(CUShort(flags))    ' memory flags
        w.Write(0US)               ' language
        w.Write(0)                 ' version
        w.Write(0)                 ' characteristics
    End Sub
End Module
