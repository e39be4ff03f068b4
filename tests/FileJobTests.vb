''' <summary>
''' Runs the editor's whole-file jobs against the test map and reads the results back from the map
''' or the files they write. The jobs are flattening, BSP removal, OBJ export and import, OBJ
''' filtering and resigning. Each click passes answers for the dialogs it opens, so the answer lists
''' also pin down which prompts a job raises and in what order.
''' </summary>
Public Class FileJobTests
    ''' <summary>
    ''' Reads count vertices of three singles from at and keeps every third, the z values; for count
    ''' 4 that is indices 2, 5, 8 and 11.
    ''' </summary>
    Shared Function Heights(w As Window, at As Integer, count As Integer) As Single()
        Return w.Singles(at, count * 3).Where(Function(v, i) i Mod 3 = 2).ToArray()
    End Function

    <Fact>
    Sub FlattenSetsModelHeightsAndCollisionOnlyWhenTicked()
        Using w As New Window
            w.OpenMap()
            Dim before = File.ReadAllBytes(w.Map), box = w.Form.Controls("TextBox1")
            ' Answering No to the confirmation leaves the map byte for byte unchanged.
            w.Click("Button6", "No")
            Assert.Equal(before, File.ReadAllBytes(w.Map))

            box.Text = "6.5"
            w.Click("Button6", "Yes", "OK")
            Assert.Equal({6.5F, 6.5F, 6.5F, 6.5F}, Heights(w, TestMap.VertexBlock(0), 4))
            Assert.Equal({6.5F, 6.5F, 6.5F}, Heights(w, TestMap.VertexBlock(1), 3))
            Assert.Equal(TestMap.CollisionBlock(TestMap.Collision), w.Singles(TestMap.CollisionStart, 13))

            box.Text = "-2"
            DirectCast(w.Form.Controls("CheckBox1"), CheckBox).Checked = True
            w.Click("Button6", "Yes", "OK")
            ' After -2 is entered the box reads 1, and 1 is the height written to the meshes and,
            ' with CheckBox1 ticked, to the collision z values.
            Assert.Equal("1", box.Text)
            Assert.Equal({1.0F, 1.0F, 1.0F}, Heights(w, TestMap.VertexBlock(1), 3))
            Assert.Equal(TestMap.CollisionBlock(TestMap.Collision.Select(Function(v, i) If(i Mod 3 = 2, 1.0F, v)).ToArray()), w.Singles(TestMap.CollisionStart, 13))
            ' The single 16 bytes into mesh 1 is vertex 1's y, -4, which flattening does not
            ' touch.
            Assert.Equal(-4.0F, w.Singles(TestMap.VertexBlock(1) + 16, 1)(0))
        End Using
    End Sub

    <Fact>
    Sub RemoveBspZeroesModelAndCollision()
        Using w As New Window
            w.OpenMap()
            w.Click("Button10", "Yes", "OK")
            For m = 0 To 1
                Assert.All(w.Singles(TestMap.VertexBlock(m), TestMap.Vertices(m).Length), Sub(v) Assert.Equal(0.0F, v))
            Next
            ' Nine zeros fill the three collision records' x, y and z, while each record's fourth
            ' word keeps its -9.
            Assert.Equal(TestMap.CollisionBlock(New Single(8) {}), w.Singles(TestMap.CollisionStart, 13))
        End Using
    End Sub

    <Fact>
    Sub ExtractModelWritesAnObjPerMesh()
        Using w As New Window
            w.OpenMap()
            w.Click("Button7", Path.Combine(w.Folder, "map"), "OK")
            ' Faces count from 1, and mesh 0's triangles 1 1 2 and 0 1 4 are left out: one repeats
            ' a corner and one names vertex 4 of four.
            Assert.Equal({"v 1 2 3", "v 4 5 6", "v 7 8 9", "v 10 11 12", "f 1 2 3", "f 1 3 4"}, File.ReadAllLines(Path.Combine(w.Folder, "map0.obj")))
            Assert.Equal({"v -1.5 2.5 0.25", "v 3 -4 5.5", "v 6 7 8", "f 1 2 3", "f 3 2 1"}, File.ReadAllLines(Path.Combine(w.Folder, "map1.obj")))
        End Using
    End Sub

    <Fact>
    Sub ExtractCollWritesTheCollisionVertices()
        Using w As New Window
            w.OpenMap()
            w.Click("VerticesToolStripMenuItem")
            w.Click("Button8", Path.Combine(w.Folder, "coll"))
            Assert.Equal({"v 100.5 101.5 102.5", "v 103.5 104.5 105.5", "v 106.5 107.5 108.5"},
                         File.ReadAllLines(Path.Combine(w.Folder, "coll.obj")))
        End Using
    End Sub

    <Fact>
    Sub InjectModelReadsTheObjOfEveryMesh()
        Using w As New Window
            w.OpenMap()
            File.WriteAllLines(Path.Combine(w.Folder, "map0.obj"), {"v 0.5 1.5 2.5", "v 3 4 5", "v 6 7 8", "v 9 10 11"})
            File.WriteAllLines(Path.Combine(w.Folder, "map1.obj"), {"v -1 -2 -3", "v 0 0 0", "v 1 2 3"})
            ' Only map0.obj is chosen, yet mesh 1 takes map1.obj's values, so each mesh's file is
            ' found beside it by its number.
            w.Click("Button9", Path.Combine(w.Folder, "map0.obj"), "OK")
            Assert.Equal({0.5F, 1.5F, 2.5F, 3, 4, 5, 6, 7, 8, 9, 10, 11}, w.Singles(TestMap.VertexBlock(0), 12))
            Assert.Equal({-1.0F, -2, -3, 0, 0, 0, 1, 2, 3}, w.Singles(TestMap.VertexBlock(1), 9))
        End Using
    End Sub

    <Fact>
    Sub ObjFixerKeepsOnlyVertexLines()
        Using w As New Window
            Dim source = Path.Combine(w.Folder, "in.obj"), fixedObj = Path.Combine(w.Folder, "out.obj")
            File.WriteAllLines(source, {"# by hand", "v 1 2 3", "vt 0 1", "vn 0 0 1", "", "f 1 2 3", "v 4 5 6"})
            w.Click("ObjFixerToolStripMenuItem", source, fixedObj)
            ' vt and vn lines are dropped though they start with v.
            Assert.Equal({"v 1 2 3", "v 4 5 6"}, File.ReadAllLines(fixedObj))
        End Using
    End Sub

    <Fact>
    Sub ResignWritesTheXorOfTheWordsFrom800()
        Using w As New Window
            w.OpenMap()
            w.Click("ResignToolStripMenuItem", "OK")
            Dim bytes = File.ReadAllBytes(w.Map), signature = 0
            For at = &H800 To bytes.Length - 4 Step 4
                signature = signature Xor BitConverter.ToInt32(bytes, at)
            Next
            ' The word at &H2D0 is zero in the built map and lies below &H800, so a non-zero XOR
            ' shows the job really wrote it.
            Assert.NotEqual(0, signature)
            Assert.Equal(signature, BitConverter.ToInt32(bytes, &H2D0))
            Assert.Equal({"Done. New signature is " & Hex(signature)}, w.Messages)
        End Using
    End Sub
End Class
