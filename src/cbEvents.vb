Imports Office = Microsoft.Office.Core
''' <summary>
''' Holds the 显示计时时钟 button of the Slide Show bar, so that its click shows the clock.
''' </summary>
Public Class cbEvents
    Public WithEvents Button As Office.CommandBarButton

    Private Sub Button_Click(ByVal Ctrl As Office.CommandBarButton, ByRef CancelDefault As Boolean) Handles Button.Click
        showtime()
    End Sub
End Class
