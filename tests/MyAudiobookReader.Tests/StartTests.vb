''' <summary>
''' Starts the application with no arguments, lets a one-shot timer close the first open window,
''' then checks that window's type and disposal.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartOpensForm1AsTheMainWindowAndClosesCleanly()
        Dim app = My_Audiobook_Reader.My.MyProject.Application
        Dim mainWindow As Form = Nothing
        Dim closer As New Timer With {.Interval = 300}
        AddHandler closer.Tick, Sub()
                                    ' Stopping first keeps the handler to a single tick.
                                    closer.Stop()
                                    mainWindow = app.OpenForms(0)
                                    mainWindow.Close()
                                End Sub
        closer.Start()
        ' Blocks while the message loop runs, and the timer's Tick is raised on this thread inside
        ' that loop.
        app.Run(New String() {})
        Assert.IsType(Of Form1)(mainWindow)
        Assert.True(mainWindow.IsDisposed)
    End Sub
End Class
