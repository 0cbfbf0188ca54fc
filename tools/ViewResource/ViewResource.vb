Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

' Builds the page's view (arguments: view, generated class, .res file) into the Win32 resource 0xEBB/101 that the
' generated class reads by offset: the view's slices, split by lines "@@", each padded with spaces before its last
' line break to the size that the generated class reads.
Module ViewResource
    Sub Main(ByVal args() As String)
        Dim sizes = Regex.Matches(File.ReadAllText(args(1)), "(?:CreateResourceBasedLiteralControl|WriteUTF8ResourceString)\((?:__w, )?(\d+), (\d+)").
            OrderBy(Function(m) CInt(m.Groups(1).Value)).Select(Function(m) CInt(m.Groups(2).Value)).ToList()
        Dim slices = File.ReadAllText(args(0)).Replace(vbCrLf, vbLf).Split(vbLf & "@@" & vbLf)
        If slices.Length <> sizes.Count Then Throw New Exception(slices.Length & " slices in the view, " & sizes.Count & " in the page")
        Dim data As New MemoryStream()
        For i = 0 To sizes.Count - 1
            Dim pad = sizes(i) - Encoding.UTF8.GetByteCount(slices(i))
            If pad < 0 Then Throw New Exception("slice " & i & " of the view is " & -pad & " bytes too long")
            data.Write(Encoding.UTF8.GetBytes(slices(i).Insert(Math.Max(0, slices(i).LastIndexOf(vbLf)), New String(" "c, pad))))
        Next
        Using w As New BinaryWriter(File.Create(args(2)))
            w.Write(New Byte() {0, 0, 0, 0, 32, 0, 0, 0, &HFF, &HFF, 0, 0, &HFF, &HFF, 0, 0})
            w.Write(New Byte(15) {})
            w.Write(CInt(data.Length))
            w.Write(32)
            w.Write(New Byte() {&HFF, &HFF, &HBB, &HE, &HFF, &HFF, 101, 0, 0, 0, 0, 0, &H30, 0, 0, 0})
            w.Write(New Byte(7) {})
            w.Write(data.ToArray())
            w.Write(New Byte((4 - data.Length Mod 4) Mod 4 - 1) {})
        End Using
    End Sub
End Module
