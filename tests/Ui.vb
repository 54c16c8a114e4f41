<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's forms as a user would: the modal dialogs and forms that a button opens are
''' answered from a Windows Forms timer, one step a tick, until each step returns True.
''' </summary>
Module Ui

    Function OpenForms() As List(Of Form)
        Return Application.OpenForms.Cast(Of Form)().ToList()
    End Function

    Function Shown(Of T As Form)() As T
        Return OpenForms().OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
    End Function

    Function Find(Of T As Control)(parent As Control) As List(Of T)
        Dim found = parent.Controls.OfType(Of T)().ToList()
        For Each c As Control In parent.Controls
            found.AddRange(Find(Of T)(c))
        Next
        Return found
    End Function

    'Mono's common dialogs and message boxes are forms; they are found by title or type
    Function Dialog(title As String) As Form
        Return OpenForms().FirstOrDefault(Function(f) f.Visible AndAlso (f.Text = title OrElse f.GetType().Name = title))
    End Function

    Sub Press(f As Form, text As String)
        Find(Of Button)(f).First(Function(b) b.Text = text).PerformClick()
    End Sub

    Function OpenFile(path As String) As Func(Of Boolean)
        Return Function()
                   Dim d = Dialog("Open")
                   If d Is Nothing Then Return False
                   Find(Of ComboBox)(d).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                   Press(d, "Open")
                   Return True
               End Function
    End Function

    'The folder is picked among those on the Desktop, the top of Mono's folder tree
    Function OpenFolder(path As String) As Func(Of Boolean)
        Return Function()
                   Dim d = Dialog("Browse For Folder")
                   If d Is Nothing Then Return False
                   Dim tree = Find(Of TreeView)(d).First()
                   tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = IO.Path.GetFileName(path))
                   Press(d, "OK")
                   Return True
               End Function
    End Function

    Function PressOK() As Func(Of Boolean)
        Return Function()
                   Dim d = Dialog("MessageBoxForm")
                   If d IsNot Nothing Then Press(d, "OK")
                   Return d IsNot Nothing
               End Function
    End Function

    Sub Run(start As Action, ParamArray steps As Func(Of Boolean)())
        Dim done = 0, ticks = 0
        Dim failure As Exception = Nothing
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   If done = steps.Length Then Return
                                   Try
                                       ticks += 1
                                       If ticks > 400 Then Throw New TimeoutException("step " & done & " never came")
                                       If steps(done)() Then done += 1
                                   Catch ex As Exception
                                       failure = ex
                                       done = steps.Length
                                       For Each f In OpenForms().Skip(1).Reverse()
                                           f.Close()
                                       Next
                                   End Try
                               End Sub
            t.Start()
            Try
                start()
            Catch When failure IsNot Nothing 'the step's failure is the cause
            End Try
        End Using
        If failure IsNot Nothing Then Throw failure
        Assert.Equal(steps.Length, done)
    End Sub

    'A drag with the left button, through PictureBox1's own mouse events
    Sub Drag(box As Control, from As Point, [to] As Point)
        Mouse(box, "OnMouseDown", from)
        Mouse(box, "OnMouseMove", [to])
        Mouse(box, "OnMouseUp", [to])
    End Sub

    Sub Mouse(box As Control, handler As String, p As Point)
        GetType(Control).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)})
    End Sub

    'Where a pixel of an 800x600 page shows in a PictureBox that zooms it
    Function OnBox(box As Control, x As Integer, y As Integer) As Point
        Dim s = Math.Min(box.Width / 800, box.Height / 600)
        Return New Point(CInt((box.Width - 800 * s) / 2 + x * s), CInt((box.Height - 600 * s) / 2 + y * s))
    End Function

    'A page of 800x600 in one colour, with a red box at (100,100)-(300,250) and a blue one at (400,300)-(700,550)
    Function Page(background As Color) As Bitmap
        Dim bmp As New Bitmap(800, 600)
        Using g = Graphics.FromImage(bmp)
            g.Clear(background)
            g.FillRectangle(Brushes.Red, 100, 100, 200, 150)
            g.FillRectangle(Brushes.Blue, 400, 300, 300, 250)
        End Using
        Return bmp
    End Function

    Function Near(c As Color, expected As Color) As Boolean
        Return Math.Abs(CInt(c.R) - expected.R) < 40 AndAlso Math.Abs(CInt(c.G) - expected.G) < 40 AndAlso Math.Abs(CInt(c.B) - expected.B) < 40
    End Function

End Module
