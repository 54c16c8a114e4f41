''' <summary>
''' Clicks each of Form1's two buttons and answers the resulting steps in order through Ui.Run. The
''' file or folder dialog is cancelled while Label2 shows, and then Form2 gets a drag and Button1.
''' After both modes, no temp folder may remain.
''' </summary>
Public Class Form1Tests

    <Fact>
    Sub EachButtonOpensForm2InItsMode()
        Dim main = My.Forms.Form1
        main.Show()
        Try
            For Each mode In {(main.Button1, "Open"), (main.Button2, "Browse For Folder")}
                ' Each step is retried on timer ticks until it returns True, so returning False
                ' only waits for that window to open.
                Run(Sub() mode.Item1.PerformClick(),
                    Function()
                        Dim d = Dialog(mode.Item2)
                        If d Is Nothing Then Return False
                        Assert.True(main.Label2.Visible)
                        Press(d, "Cancel")
                        Return True
                    End Function,
                    Function()
                        Dim f2 = Shown(Of Form2)()
                        If f2 Is Nothing Then Return False
                        Assert.False(main.Label2.Visible)
                        'with no page, a drag and Button1 cut nothing and close Form2
                        Drag(f2.PictureBox1, New Point(100, 100), New Point(300, 200))
                        f2.Button1.PerformClick()
                        Return True
                    End Function)
            Next
            Assert.False(Directory.Exists(main.TempPath))
        Finally
            My.Forms.Form1 = Nothing
        End Try
    End Sub

End Class
