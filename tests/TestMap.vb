''' <summary>
''' The tests' own small map, laid out as Form1's Open handler reads it: header words at 16, 20
''' and 708, a tag index with a "bitm" and a "scnr" entry, the scenario's BSP block, its
''' collision vertices and two meshes whose blocks are split by the marker word 1920168547.
''' </summary>
Public Module TestMap
    ' Tag pointers are file offsets plus Magic; pointers inside the BSP are offsets from Bsp
    ' plus BspMagic.
    Const Magic As Integer = &H1000
    Const BspMagic As Integer = &H2000
    Const Bsp As Integer = &H480
    Const Marker As Integer = 1920168547
    Public Const CollisionStart As Integer = &H580
    Const Size As Integer = &H900

    ' Three collision vertices. Each is a 16-byte record, x, y, z and a word that the editor
    ' leaves alone.
    Public ReadOnly Collision As Single() = {100.5, 101.5, 102.5, 103.5, 104.5, 105.5, 106.5, 107.5, 108.5}
    Public ReadOnly Vertices As Single()() = {
        New Single() {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12},
        New Single() {-1.5, 2.5, 0.25, 3, -4, 5.5, 6, 7, 8}}
    ' Mesh 0 also has a triangle with a repeated corner and one whose index 4 is past its four
    ' vertices.
    Public ReadOnly Triangles As Short()() = {
        New Short() {0, 1, 2, 0, 2, 3, 1, 1, 2, 0, 1, 4},
        New Short() {0, 1, 2, 2, 1, 0}}
    ReadOnly MeshStart As Integer() = {&H800, &H880}
    Public ReadOnly IndexBlock(1), VertexBlock(1) As Integer

    Function Build() As Byte()
        Dim bytes(Size - 1) As Byte
        Dim w As New BinaryWriter(New MemoryStream(bytes))
        Dim Put = Sub(offset As Integer, value As Object)
                      w.Seek(offset, SeekOrigin.Begin)
                      w.Write(value)
                  End Sub
        Put(16, &H100)
        Put(20, &H20)
        Put(708, &H160)
        Put(&H100, &H120)
        Put(&H104, 1)
        Put(&H108, &H40)
        Put(&H118, 2)
        Put(&H48, &H120 + Magic)
        ' Index entries: class read reversed, ID, pointer, size.
        Put(&H12C, Text.Encoding.ASCII.GetBytes("mtib"))
        Put(&H134, &H1F0 + Magic)
        Put(&H13C, Text.Encoding.ASCII.GetBytes("rncs"))
        Put(&H144, &H200 + Magic)
        Put(&H160, Text.Encoding.ASCII.GetBytes("bitmaps\a" & Chr(0) & "levels\test" & Chr(0)))
        Put(&H200 + 532, &H420 + Magic)
        Put(&H420, Bsp)
        Put(&H428, BspMagic)
        Put(Bsp + 40, &HC0 + BspMagic)
        Put(Bsp + 172, 2)
        Put(Bsp + 176, &H140 + BspMagic)
        Put(Bsp + &HC0 + 56, 3)
        Put(Bsp + &HC0 + 60, CollisionStart - Bsp + BspMagic)
        Dim at As Integer
        Dim Append = Sub(values As Collections.IEnumerable)
                         For Each value In values
                             Put(at, value) : at += Runtime.InteropServices.Marshal.SizeOf(value)
                         Next
                     End Sub
        at = CollisionStart
        Append(CollisionBlock(Collision))
        For m = 0 To 1
            at = MeshStart(m)
            Append({Marker, Marker, Marker})
            IndexBlock(m) = at
            Append(Triangles(m))
            Append({Marker, Marker, Marker, Marker})
            VertexBlock(m) = at
            Append(Vertices(m))
            Put(at, Marker)
            Put(Bsp + &H140 + m * 176 + 40, MeshStart(m))
            Put(Bsp + &H140 + m * 176 + 44, at + 8 - MeshStart(m))
        Next
        Return bytes
    End Function

    ''' <summary>The collision records holding these x, y, z values, and the word after them.</summary>
    Function CollisionBlock(values As Single()) As Single()
        Return values.SelectMany(Function(v, i) If(i Mod 3 = 2, {v, -9.0F}, {v})).Concat({-9.0F}).ToArray()
    End Function
End Module
