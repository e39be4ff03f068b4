''' <summary>
''' Drives the editor's value-editing buttons through the Window harness on a freshly built test
''' map, then checks both the list text and the singles saved back into the file. Button1 sets every
''' listed value, Button2 the selected ones, and Buttons 3 to 5 only the selected x, y or z entries.
''' Saving writes the shown list over the block it came from.
''' </summary>
Public Class EditingTests
    <Fact>
    Sub ModelEditsKeepTheirAxisAndAreSavedOverTheMesh()
        Using w As New Window
            w.OpenMap()
            ' With no mesh selected, Save list writes nothing.
            w.Click("SaveListToolStripMenuItem")
            Assert.Equal(TestMap.Build(), File.ReadAllBytes(w.Map))
            w.List("ListBox1").SelectedIndex = 0
            Dim list = w.List("ListBox2"), box = w.Form.Controls("TextBox1")
            box.Text = "0.5" : w.Click("Button1")
            Assert.All(list.Items.Cast(Of String), Sub(i) Assert.EndsWith(" = 0.5", i))
            ' Items 0, 1 and 5 are x and y of vertex 0 and z of vertex 1, one per axis, so each
            ' axis button below changes exactly one of them.
            For Each i In {0, 1, 5} : list.SetSelected(i, True) : Next
            box.Text = "1.5" : w.Click("Button3")
            box.Text = "2.5" : w.Click("Button4")
            box.Text = "3.5" : w.Click("Button5")
            Assert.Equal({"x = 1.5", "y = 2.5", "z = 0.5", "x = 0.5", "y = 0.5", "z = 3.5"}, list.Items.Cast(Of String).Take(6))
            list.SetSelected(0, False)
            ' With item 0 dropped, Button2 writes 4.5 to items 1 and 5 whatever their axis, while
            ' item 0 keeps 1.5.
            box.Text = "4.5" : w.Click("Button2")
            w.Click("SaveListToolStripMenuItem")
            Assert.Equal({1.5F, 4.5F, 0.5F, 0.5F, 0.5F, 4.5F, 0.5F, 0.5F, 0.5F, 0.5F, 0.5F, 0.5F}, w.Singles(TestMap.VertexBlock(0), 12))
            Assert.Equal(TestMap.Vertices(1), w.Singles(TestMap.VertexBlock(1), 9))
        End Using
    End Sub

    <Fact>
    Sub CollisionViewEditsAndSavesTheCollisionVertices()
        Using w As New Window
            w.OpenMap()
            w.Click("VerticesToolStripMenuItem")
            Assert.Contains("Collision offset = " & TestMap.CollisionStart, w.Form.Text)
            Dim list = w.List("ListBox3"), box = w.Form.Controls("TextBox1")
            box.Text = "0.5" : w.Click("Button1")
            For Each i In {0, 4, 8, 6} : list.SetSelected(i, True) : Next
            box.Text = "7" : w.Click("Button2")
            ' Item 6 is an x entry, so deselecting it keeps its 7 when Button3 later sets x to -1.
            list.SetSelected(6, False)
            box.Text = "2.50" : w.Click("Button4")
            box.Text = "-1" : w.Click("Button3")
            box.Text = "3" : w.Click("Button5")
            w.Click("SaveListToolStripMenuItem")
            Dim expected = Enumerable.Repeat(0.5F, 9).ToArray()
            expected(0) = -1 : expected(4) = 2.5 : expected(8) = 3 : expected(6) = 7
            Assert.Equal(TestMap.CollisionBlock(expected), w.Singles(TestMap.CollisionStart, 13))
            Assert.Equal({"x = -1", "y = 0.5", "z = 0.5", "x = 0.5", "y = 2.5"}, list.Items.Cast(Of String).Take(5))

            w.Click("ModelToolStripMenuItem")
            Assert.True(w.Form.Controls("ListBox1").Visible And w.Form.Controls("Button7").Visible And w.Form.Controls("Button9").Visible)
            Assert.False(list.Visible Or w.Form.Controls("Button8").Visible)
        End Using
    End Sub

    <Fact>
    Sub FindInCollisionSelectsTheFirstItemStartingWithTheText()
        Using w As New Window
            w.OpenMap()
            w.Click("VerticesToolStripMenuItem")
            w.Item("texty").Text = "z = 1"
            w.Click("FindInCollisionToolStripMenuItem")
            ' The first item starting with "z = 1" is index 2, "z = 102.5"; index 0, "x = 100.5",
            ' holds the digits but not the prefix.
            Assert.Equal(2, w.List("ListBox3").SelectedIndex)
        End Using
    End Sub
End Class
