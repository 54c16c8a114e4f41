''' <summary>
''' Tests Form2's cutting as reached through Form1. Each test saves generated pages into a fresh
''' Desktop folder, drives the dialogs and drags through Cut, then checks the one triming folder
''' that appeared on the Desktop. Before lists the triming folders that already existed when the
''' instance was built, so Cut and Dispose act only on new ones. Dispose removes the pages folder
''' and those new folders.
''' </summary>
Public Class Form2Tests
    Implements IDisposable

    ReadOnly Desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
    ''' <summary>
    ''' The GUID keeps each instance's pages apart; the folder sits on the Desktop because
    ''' OpenFolder picks only among the Desktop's direct children.
    ''' </summary>
    ReadOnly Pages As String = Directory.CreateDirectory(Path.Combine(Desktop, "pages-" & Guid.NewGuid().ToString("N"))).FullName
    ''' <summary>
    ''' Taken when the instance is built, before any cut, so every triming folder made later counts
    ''' as new.
    ''' </summary>
    ReadOnly Before As String() = Made()

    Function Made() As String()
        Return Directory.GetDirectories(Desktop, "triming-*")
    End Function

    'Presses a button of Form1, answers Form2's Load, drags over PictureBox1 and presses Button1;
    'returns the folder made on the Desktop, or Nothing.
    Function Cut(press As Func(Of Form1, Button), drags As Action(Of PictureBox), ParamArray answers As Func(Of Boolean)()) As String
        Dim main = My.Forms.Form1
        main.Show()
        Dim steps = answers.ToList()
        ' The caller's answers run first, in order, and this Form2 step always comes last.
        steps.Add(Function()
                      Dim f2 = Shown(Of Form2)()
                      If f2 Is Nothing Then Return False
                      drags(f2.PictureBox1)
                      f2.Button1.PerformClick()
                      Return True
                  End Function)
        Run(Sub() press(main).PerformClick(), steps.ToArray())
        Assert.False(Directory.Exists(main.TempPath))
        ' Gives Nothing when no new folder appeared, and throws if more than one did.
        Return Made().Except(Before).SingleOrDefault()
    End Function

    'The red box and then the blue box of Page, each with a margin of 10 pixels
    Sub DragBoxes(box As PictureBox)
        ' The red fill spans page pixels 100..300 by 100..250, so with the 10-pixel margin the
        ' drag runs 90..310 by 90..260; OnBox maps these to the zoomed PictureBox.
        Drag(box, OnBox(box, 90, 90), OnBox(box, 310, 260))
        Drag(box, OnBox(box, 390, 290), OnBox(box, 710, 560))
    End Sub

    Sub AssertAreas(red As String, blue As String, gray As String, page As Color)
        Using r As New Bitmap(red), b As New Bitmap(blue), g As New Bitmap(gray)
            ' The ranges allow a few pixels of zoom rounding around 310-90=220 by 260-90=170 for
            ' red and 710-390=320 by 560-290=270 for blue.
            Assert.InRange(r.Width, 216, 224) : Assert.InRange(r.Height, 166, 174)
            Assert.InRange(b.Width, 316, 324) : Assert.InRange(b.Height, 266, 274)
            ' (110,85) plus the area's origin (90,90) is page pixel (200,175), inside the red
            ' fill; (4,4) falls in the margin, so it keeps the page colour.
            Assert.True(Near(r.GetPixel(110, 85), Color.Red) AndAlso Near(r.GetPixel(4, 4), page))
            Assert.True(Near(b.GetPixel(160, 135), Color.Blue) AndAlso Near(b.GetPixel(4, 4), page))
            ' The gray image is the whole page: the centres of both cut areas show gray, while
            ' (50,50), outside them, keeps the page colour.
            Assert.True(Near(g.GetPixel(200, 175), Color.Gray) AndAlso Near(g.GetPixel(550, 425), Color.Gray))
            Assert.True(Near(g.GetPixel(50, 50), page))
        End Using
    End Sub

    <Fact>
    Sub FileModeCutsEachAreaIntoTheDesktopFolder()
        Dim file = Path.Combine(Pages, "page.png")
        Page(Color.White).Save(file, Imaging.ImageFormat.Png)
        Dim folder = Cut(Function(main) main.Button1,
                         Sub(box)
                             DragBoxes(box)
                             'a drag from the margin beside the page is clipped to the page
                             Drag(box, New Point(1, OnBox(box, 0, 90).Y), OnBox(box, 310, 260))
                             'a drag under 2 pixels, drawn up or to the left, or wholly beside the page records no area
                             Drag(box, New Point(1, 100), New Point(5, 200))
                             Drag(box, OnBox(box, 500, 50), OnBox(box, 500, 50) + New Size(1, 1))
                             Drag(box, OnBox(box, 390, 560), OnBox(box, 710, 290))
                             Drag(box, OnBox(box, 710, 290), OnBox(box, 390, 560))
                         End Sub,
                         OpenFile(file))
        ' The four kept areas are the red box, the blue box, the clipped drag and the gray-marked
        ' page as 000; the four rejected drags add nothing.
        Assert.Equal({"000.jpg", "001.jpg", "002.jpg", "003.jpg"}, Directory.GetFileSystemEntries(folder).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
        AssertAreas(Path.Combine(folder, "001.jpg"), Path.Combine(folder, "002.jpg"), Path.Combine(folder, "000.jpg"), Color.White)
        Using m As New Bitmap(Path.Combine(folder, "003.jpg"))
            ' The clipped drag starts at the page's left edge, x=0, so it is about 310 wide rather
            ' than 220.
            Assert.InRange(m.Width, 306, 314)
        End Using
    End Sub

    <Fact>
    Sub FolderModeCutsEachAreaFromEveryPageInNameOrder()
        Dim colours = {Color.Yellow, Color.Lime, Color.Cyan, Color.Magenta, Color.Orange, Color.White}
        Dim formats = {Imaging.ImageFormat.Png, Imaging.ImageFormat.Jpeg, Imaging.ImageFormat.Bmp, Imaging.ImageFormat.Gif, Imaging.ImageFormat.Jpeg, Imaging.ImageFormat.Png}
        Dim names = {"a.png", "b.jpg", "c.bmp", "d.gif", "e.JPG", "f.png"}
        For i = 0 To 5
            Page(colours(i)).Save(Path.Combine(Pages, names(i)), formats(i))
        Next
        ' The text file and the uppercase e.JPG check which files count as pages.
        System.IO.File.WriteAllText(Path.Combine(Pages, "notes.txt"), "not a page")

        ' The two PressOK steps each wait for a message box after the folder is chosen and press
        ' its OK.
        Dim folder = Cut(Function(main) main.Button2, AddressOf DragBoxes, OpenFolder(Pages), PressOK(), PressOK())
        For Each area In {"000", "001", "002"}
            ' Each area gets its own subfolder, and pages are numbered from 0001 in name order
            ' a..f, which the colour check below relies on.
            Assert.Equal({"0001.jpg", "0002.jpg", "0003.jpg", "0004.jpg", "0005.jpg", "0006.jpg"}, Directory.GetFiles(Path.Combine(folder, area)).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
        Next
        For i = 0 To 5
            Dim n = String.Format("{0:D4}.jpg", i + 1)
            AssertAreas(Path.Combine(folder, "001", n), Path.Combine(folder, "002", n), Path.Combine(folder, "000", n), colours(i))
        Next
    End Sub

    <Fact>
    Sub FolderModeWithoutPagesCutsNothing()
        System.IO.File.WriteAllText(Path.Combine(Pages, "notes.txt"), "not a page")
        ' The same two message boxes still appear, but no triming folder may be made.
        Assert.Null(Cut(Function(main) main.Button2, AddressOf DragBoxes, OpenFolder(Pages), PressOK(), PressOK()))
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        My.Forms.Form1 = Nothing
        ' A recursive delete also removes the generated pages and the text file.
        Directory.Delete(Pages, True)
        For Each d In Made().Except(Before)
            Directory.Delete(d, True)
        Next
    End Sub

End Class
