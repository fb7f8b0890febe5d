Imports System.IO
Imports System.IO.Compression
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

' The add-in keeps its settings in module state, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test in a folder of its own, which registry.txt's pathget names as the install folder, and
''' loads the add-in there as PowerPoint does.
''' </summary>
Public MustInherit Class InFolder
    Implements IDisposable
    Protected ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Protected ReadOnly db As String = Path.Combine(folder, "TimeData.db")
    Protected ReadOnly registry As New WshShell
    Protected app As PowerPoint.Application
    Protected addIn As ThisAddIn
    Private ReadOnly before As String = Environment.CurrentDirectory

    Public Sub New()
        Directory.CreateDirectory(folder)
        Environment.CurrentDirectory = folder
        registry.RegWrite("HKEY_CURRENT_USER\PPTandtime\pathget", folder)
        registry.RegWrite("HKEY_CURRENT_USER\PPTandtime\exitpptpd", 1)
        registry.RegWrite("HKEY_CURRENT_USER\PPTandtime\meeting", 0)
    End Sub

    ''' <summary>A checkvalue of 25 flags with the given ones "1".</summary>
    Protected Shared Function Flags(ByVal ParamArray onFlags As Integer()) As String
        Dim value As Char() = New String("0"c, 25).ToCharArray()
        For Each flag In onFlags
            value(flag - 1) = "1"c
        Next
        Return New String(value)
    End Function

    ''' <summary>Writes TimeData.db's [MDBsettings], loads the add-in and opens a .pptx of the given slides.</summary>
    Protected Sub Open(ByVal settings As String, Optional ByVal slides As Integer = 6)
        File.WriteAllText(db, "[MDBsettings]" & vbLf & settings.Replace(";", vbLf) & vbLf)
        app = New PowerPoint.Application
        addIn = New ThisAddIn
        addIn.Startup(app)
        Dim pptx As String = Path.Combine(folder, "talk.pptx")
        Using zip = ZipFile.Open(pptx, ZipArchiveMode.Create)
            For i = 1 To slides
                zip.CreateEntry("ppt/slides/slide" & i & ".xml")
            Next
        End Using
        app.Presentations.Open(pptx)
    End Sub

    Protected ReadOnly Property View As PowerPoint.SlideShowView
        Get
            Return app.ActivePresentation.SlideShowWindow.View
        End Get
    End Property

    ''' <summary>Pumps the form's timers until the condition holds or the seconds pass.</summary>
    Protected Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 10) As Boolean
        Dim deadline = DateTime.Now.AddSeconds(seconds)
        Do Until condition() OrElse DateTime.Now > deadline
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return condition()
    End Function

    Protected Function Ini(ByVal section As String, ByVal key As String) As String
        Return iniset.inifile("readpart", db, section, key, "none")
    End Function

    Protected Function Reg(ByVal name As String) As String
        Try
            Return registry.RegRead(name)
        Catch ex As ArgumentException
            Return "none"
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If addIn IsNot Nothing Then addIn.form.Dispose()
        Environment.CurrentDirectory = before
        Directory.Delete(folder, True)
    End Sub
End Class
