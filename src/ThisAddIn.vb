Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
''' <summary>
''' The class PowerPoint creates when it loads the add-in, handing it its Application.
''' </summary>
Public Class ThisAddIn
    Private WithEvents Application As PowerPoint.Application
    Friend form As Frm_tixing

    Public Sub Startup(ByVal app As PowerPoint.Application)
        Application = app
        Menu_ppt.pptAppl = app
        Menu_ppt.getfiletimenostart()
        Menu_ppt.addright_menu()
        ' The form places itself off screen; its Load registers the hotkeys.
        form = New Frm_tixing
        form.Show()
    End Sub

    Private Sub Application_PresentationOpen(ByVal Pres As PowerPoint.Presentation) Handles Application.PresentationOpen
        Menu_ppt.getfiletime()
    End Sub

    ''' <summary>The first tick of Timer1 loads the settings and starts the countdown.</summary>
    Private Sub Application_SlideShowBegin(ByVal Wn As PowerPoint.SlideShowWindow) Handles Application.SlideShowBegin
        form.Timer1.Enabled = True
    End Sub

    Public Sub Shutdown()
        Menu_ppt.delright_menu()
    End Sub
End Class
