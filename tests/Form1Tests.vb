Public Class Form1Tests

    <Fact>
    Sub EachButtonOpensForm2InItsMode()
        Dim main = My.Forms.Form1
        main.Show()
        Try
            For Each mode In {(main.Button1, "Open"), (main.Button2, "Browse For Folder")}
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
                        f2.Close()
                        Return True
                    End Function)
            Next
            Assert.False(Directory.Exists(main.TempPath))
        Finally
            My.Forms.Form1 = Nothing
        End Try
    End Sub

End Class
