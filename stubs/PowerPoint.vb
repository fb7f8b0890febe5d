' Stand-in for PowerPoint's object model (Microsoft.Office.Interop.PowerPoint), the host program that
' loads the add-in. There is no PowerPoint here: only the members the add-in and the example call. A
' .pptx is opened as the zip it is and its slides are counted; a slide show is a current slide number.
' Each change of a show's slide and each end of a show prints one line on standard output.
Namespace Microsoft.Office.Interop.PowerPoint
    Public Class Application
        Public Event PresentationOpen(ByVal Pres As Presentation)
        Public Event SlideShowBegin(ByVal Wn As SlideShowWindow)
        Public Event SlideShowEnd(ByVal Pres As Presentation)

        Public ReadOnly Property CommandBars As New Core.CommandBars("Standard", "Formatting", "Slide Show", "Notes")
        Public Property ActivePresentation As Presentation
        Public ReadOnly Property Presentations As New Presentations(Me)
        Public ReadOnly Property SlideShowWindows As New SlideShowWindows

        ''' <summary>Closes every presentation, ending its show.</summary>
        Public Sub Quit()
            ' Only the presentations are closed in this stub; PowerPoint's Quit also shuts the
            ' application down.
            For i = Presentations.Count To 1 Step -1
                Presentations(i).Close()
            Next
        End Sub

        Friend Sub Opened(ByVal Pres As Presentation)
            ActivePresentation = Pres
            RaiseEvent PresentationOpen(Pres)
        End Sub

        Friend Function BeginShow(ByVal Pres As Presentation) As SlideShowWindow
            Dim Wn As New SlideShowWindow With {.Presentation = Pres}
            Pres.SlideShowWindow = Wn
            SlideShowWindows.items.Add(Wn)
            Wn.View.GotoSlide(1)
            RaiseEvent SlideShowBegin(Wn)
            Return Wn
        End Function

        Friend Sub EndShow(ByVal Wn As SlideShowWindow)
            If Not SlideShowWindows.items.Remove(Wn) Then Return
            Wn.Presentation.SlideShowWindow = Nothing
            Console.WriteLine("slide show of {0} ended", Wn.Presentation.Name)
            RaiseEvent SlideShowEnd(Wn.Presentation)
        End Sub
    End Class

    Public Class Presentations
        Private ReadOnly app As Application
        Friend ReadOnly items As New List(Of Presentation)

        Friend Sub New(ByVal app As Application)
            Me.app = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Presentation
            Get
                Return items(Index - 1)
            End Get
        End Property

        ''' <summary>Opens a .pptx, counting its ppt/slides/slideN.xml entries, and makes it active.</summary>
        Public Function Open(ByVal FileName As String) As Presentation
            Dim Pres As New Presentation With {.app = app, .Name = IO.Path.GetFileName(FileName)}
            Using zip = IO.Compression.ZipFile.OpenRead(FileName)
                Pres.Slides.Count = zip.Entries.Where(Function(entry) Text.RegularExpressions.Regex.IsMatch(entry.FullName, "^ppt/slides/slide\d+\.xml$")).Count()
            End Using
            items.Add(Pres)
            app.Opened(Pres)
            Return Pres
        End Function
    End Class

    Public Class Presentation
        Friend app As Application
        Public Property Name As String
        Public ReadOnly Property Slides As New Slides
        Public Property SlideShowWindow As SlideShowWindow

        Public ReadOnly Property SlideShowSettings As SlideShowSettings
            Get
                Return New SlideShowSettings With {.Presentation = Me}
            End Get
        End Property

        Public Sub Close()
            If SlideShowWindow IsNot Nothing Then SlideShowWindow.View.Exit()
            app.Presentations.items.Remove(Me)
            If app.ActivePresentation Is Me Then app.ActivePresentation = app.Presentations.items.LastOrDefault()
        End Sub
    End Class

    Public Class Slides
        ''' <summary>
        ''' Count can be set in this stub, while PowerPoint's Slides.Count is read-only.
        ''' </summary>
        Public Property Count As Integer
    End Class

    Public Class SlideShowSettings
        Friend Presentation As Presentation

        ''' <summary>Starts the show at slide 1.</summary>
        Public Function Run() As SlideShowWindow
            Return Presentation.app.BeginShow(Presentation)
        End Function
    End Class

    Public Class SlideShowWindows
        Friend ReadOnly items As New List(Of SlideShowWindow)

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As SlideShowWindow
            Get
                Return items(Index - 1)
            End Get
        End Property
    End Class

    Public Class SlideShowWindow
        Public Property Presentation As Presentation
        Public ReadOnly Property View As SlideShowView

        Public Sub New()
            View = New SlideShowView With {.Window = Me}
        End Sub
    End Class

    Public Class SlideShowView
        Friend Window As SlideShowWindow
        ''' <summary>
        ''' Settable in this stub, unlike PowerPoint's read-only CurrentShowPosition.
        ''' </summary>
        Public Property CurrentShowPosition As Integer

        Public Sub GotoSlide(ByVal Index As Integer, Optional ByVal ResetSlide As Core.MsoTriState = Core.MsoTriState.msoTrue)
            ' ResetSlide is ignored, and asking for the slide already shown does nothing in this
            ' stub, while PowerPoint goes to it again and resets its animations.
            If Index = CurrentShowPosition Then Return
            CurrentShowPosition = Index
            Console.WriteLine("slide {0} of {1}", Index, Window.Presentation.Slides.Count)
        End Sub

        Public Sub Last()
            GotoSlide(Window.Presentation.Slides.Count)
        End Sub

        ''' <summary>Goes to the next slide; past the last one the show ends.</summary>
        Public Sub [Next]()
            ' Past the last slide the show ends at once in this stub; PowerPoint by default first
            ' shows a black end-of-show slide.
            If CurrentShowPosition < Window.Presentation.Slides.Count Then
                GotoSlide(CurrentShowPosition + 1)
            Else
                [Exit]()
            End If
        End Sub

        Public Sub [Exit]()
            Window.Presentation.app.EndShow(Window)
        End Sub
    End Class
End Namespace
