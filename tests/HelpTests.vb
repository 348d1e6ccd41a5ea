''' <summary>
''' Moves UserGuide.pdf away from beside the assembly, clicks the help menu item, expects one
''' message naming it, and moves the file back in Finally.
''' </summary>
Public Class HelpTests
    <Fact>
    Sub Help_SaysWhenItsDocumentIsMissing()
        Dim document As String = Path.Combine(Path.GetDirectoryName(GetType(MainForm).Assembly.Location), "UserGuide.pdf")
        IO.File.Move(document, document & ".away")
        Try
            Gui.WithMainForm(Sub(form) Gui.Click(form.UserGuideToolStripMenuItem))
        Finally
            IO.File.Move(document & ".away", document)
        End Try
        Assert.Equal(New String() {"Can't open the help document UserGuide.pdf"}, Gui.Messages.ToArray())
    End Sub
End Class
