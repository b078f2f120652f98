' Stand-in for gen3d.exe, the 3D viewer file generator: gen3d "<dir\frame>" <count> "<out.JWL>"
' Writes the header in the Var3D shape (name and copyright as 50-char texts, version, frames,
' FramesH, FramesV as Int32), then each frame prefix1.jpg.. as Int32 length + JPEG bytes.
' Stops at the first missing frame.
Imports System.IO
Friend Module Gen3D
   Function Main(args As String()) As Integer
      If args.Length < 3 Then Console.Error.WriteLine("usage: gen3d <frame prefix> <count> <out.JWL>") : Return 2
      Dim prefix = args(0).Replace("\"c, "/"c), outFile = args(2).Replace("\"c, "/"c)
      Dim frames As New List(Of Byte())
      For i = 1 To CInt(args(1))
         Dim f = prefix & i & ".jpg"
         If Not File.Exists(f) Then Exit For
         frames.Add(File.ReadAllBytes(f))
      Next
      Using w As New BinaryWriter(File.Create(outFile))
         w.Write(Fixed(Path.GetFileName(outFile)))
         w.Write(Fixed("VJControl stand-in"))
         w.Write(1) : w.Write(frames.Count) : w.Write(frames.Count) : w.Write(1)
         For Each b In frames
            w.Write(b.Length) : w.Write(b)
         Next
      End Using
      Return 0
   End Function
   Private Function Fixed(s As String) As Byte()
      Return Text.Encoding.ASCII.GetBytes(Left(s, 50).PadRight(50))
   End Function
End Module
