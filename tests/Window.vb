<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Form1 shown on a fresh copy of the test map. Controls are reached by name and clicked as a
''' user would; the dialogs that a click opens are answered in turn by a timer.
''' </summary>
Public Class Window
    Implements IDisposable

    Public ReadOnly Form As New bsp_editor.Form1
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Public ReadOnly Map As String = Path.Combine(Folder, "test.map")
    ' The text of each message box that was answered.
    Public ReadOnly Messages As New List(Of String)

    Sub New()
        Directory.CreateDirectory(Folder)
        File.WriteAllBytes(Map, TestMap.Build())
        Form.Show()
    End Sub

    Function List(name As String) As ListBox
        Return Form.Controls(name)
    End Function

    Function Item(name As String) As ToolStripItem
        Dim strip As MenuStrip = Form.Controls("MenuStrip1")
        Dim items = strip.Items.Cast(Of ToolStripItem)
        Return items.Concat(items.OfType(Of ToolStripMenuItem).SelectMany(Function(m) m.DropDownItems.Cast(Of ToolStripItem))).First(Function(i) i.Name = name)
    End Function

    Sub OpenMap()
        Click("OpenToolStripMenuItem", Map)
    End Sub

    ''' <summary>
    ''' Clicks a button or menu item. Each answer goes to the next dialog: the message box button
    ''' of that text is pressed, or else the answer is typed as the file name and accepted.
    ''' </summary>
    Sub Click(name As String, ParamArray answers() As String)
        Dim pending As New Queue(Of String)(answers)
        Dim answered As New List(Of Form)
        Dim timer As New Timer With {.Interval = 50}
        Dim ticks = 0
        AddHandler timer.Tick,
            Sub()
                ticks += 1
                For Each dialog As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If dialog Is Form OrElse answered.Contains(dialog) OrElse Not dialog.Visible Then Continue For
                    answered.Add(dialog)
                    ' A dialog left over past its answers, or open for ten seconds, is closed.
                    If pending.Count = 0 OrElse ticks > 200 Then dialog.Close() : Continue For
                    Dim answer = pending.Dequeue()
                    Dim button = dialog.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = answer)
                    If button IsNot Nothing Then
                        Messages.Add(dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(dialog))
                        button.PerformClick()
                    Else
                        dialog.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = answer
                        dialog.AcceptButton.PerformClick()
                    End If
                Next
            End Sub
        timer.Start()
        Try
            Dim control = Form.Controls(name)
            If control IsNot Nothing Then DirectCast(control, Button).PerformClick() Else Item(name).PerformClick()
        Finally
            timer.Dispose()
        End Try
        Assert.Empty(pending)
    End Sub

    ''' <summary>The singles stored in the map file from offset at on.</summary>
    Function Singles(at As Integer, count As Integer) As Single()
        Using reader As New BinaryReader(File.OpenRead(Map))
            reader.BaseStream.Seek(at, SeekOrigin.Begin)
            Return Enumerable.Range(0, count).Select(Function(i) reader.ReadSingle()).ToArray()
        End Using
    End Function

    Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
        Directory.Delete(Folder, True)
    End Sub
End Class
