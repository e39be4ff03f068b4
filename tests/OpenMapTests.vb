''' <summary>
''' Checks what opening the test map puts in the lists and how the Display Indicies item switches
''' ListBox1 between vertex and index blocks. It also checks the form's hex conversion helpers.
''' </summary>
Public Class OpenMapTests
    ''' <summary>
    ''' Labels values x, y, z in turn, so {100.5, 101.5, 102.5} becomes "x = 100.5", "y = 101.5", "z
    ''' = 102.5".
    ''' </summary>
    Shared Function Listed(values As Single()) As String()
        Return values.Select(Function(v, i) "xyz"(i Mod 3) & " = " & v).ToArray()
    End Function

    <Fact>
    Sub OpenListsEachMeshAndTheCollisionVertices()
        Using w As New Window
            w.OpenMap()
            Assert.Equal({"root vertice - " & TestMap.VertexBlock(0), "root vertice - " & TestMap.VertexBlock(1)}, w.List("ListBox1").Items.Cast(Of String))
            Assert.Equal(Listed(TestMap.Collision), w.List("ListBox3").Items.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Sub SelectingAMeshListsItsVertices()
        Using w As New Window
            w.OpenMap()
            w.List("ListBox1").SelectedIndex = 1
            Assert.Equal(Listed(TestMap.Vertices(1)), w.List("ListBox2").Items.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Sub DisplayIndiciesSwitchesTheListBetweenBlocks()
        Using w As New Window
            Dim menu = w.Item("DisplayIndiciesToolStripMenuItem")
            ' Before any map is open the click changes neither the caption nor the empty list.
            w.Click(menu.Name)
            Assert.Equal("Display Indicies", menu.Text)
            Assert.Empty(w.List("ListBox1").Items)

            w.OpenMap()
            w.Click(menu.Name)
            Assert.Equal("Display Vertices", menu.Text)
            Assert.Equal({"root indicie - " & TestMap.IndexBlock(0), "root indicie - " & TestMap.IndexBlock(1)}, w.List("ListBox1").Items.Cast(Of String))
            w.Click(menu.Name)
            Assert.Equal("Display Indicies", menu.Text)
            Assert.Equal("root vertice - " & TestMap.VertexBlock(0), w.List("ListBox1").Items(0))
        End Using
    End Sub

    <Fact>
    Sub ConversionsReadAndWriteHex()
        Dim form As New bsp_editor.Form1
        ' ConvertToFloat gives the single's bits as eight hex digits.
        Assert.Equal("41480000", form.ConvertToFloat("12.5"))
        Assert.Equal(31.0, form.HexToDec2("1F"))
        ' G is no hex digit, so HexToDec2 returns 0.
        Assert.Equal(0.0, form.HexToDec2("1G"))
    End Sub
End Class
