Imports System.Threading
Imports System.Windows.Forms
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
''' <summary>
''' Does PowerPoint's part for the add-in: PowerPointHost FILE.pptx loads the add-in, opens FILE, runs
''' its slide show and the message loop until the show ends. Standard input takes a presenter's
''' actions, one a line: next (next slide), click (clicks 显示计时时钟), end (ends the show).
''' </summary>
Module PowerPointHost
    Sub Main(ByVal args As String())
        Dim app As New PowerPoint.Application
        Dim addIn As New PPT计时时钟.ThisAddIn
        addIn.Startup(app)
        Dim pres = app.Presentations.Open(IO.Path.GetFullPath(args(0)))
        AddHandler app.SlideShowEnd, Sub(p) Application.ExitThread()
        ' The add-in's form made this thread's context; the actions are carried out through it.
        Dim ui = SynchronizationContext.Current
        Dim reader As New Thread(
            Sub()
                Dim line = Console.ReadLine()
                While line IsNot Nothing
                    Dim action = line.Trim()
                    ui.Post(Sub(state) Act(app, action), Nothing)
                    line = Console.ReadLine()
                End While
            End Sub) With {.IsBackground = True}
        reader.Start()
        pres.SlideShowSettings.Run()
        Application.Run()
        addIn.Shutdown()
    End Sub

    Private Sub Act(ByVal app As PowerPoint.Application, ByVal action As String)
        If app.SlideShowWindows.Count = 0 Then Return
        Dim view = app.SlideShowWindows(1).View
        Select Case action
            Case "next"
                view.Next()
            Case "click"
                app.CommandBars("Slide Show").Controls("显示计时时钟").Execute()
            Case "end"
                view.Exit()
        End Select
    End Sub
End Module
