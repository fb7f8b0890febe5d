Imports System.Windows.Forms

''' <summary>
''' What the add-in does, through ThisAddIn on the stand-in PowerPoint. The time-up notice (flag 20) stays
''' off, and the register value is never set: each countdown runs behind the registration cap.
''' </summary>
Public Class AddInTests
    Inherits InFolder

    Private ReadOnly Property Ended As Boolean
        Get
            ' EndShow in the stub drops the window from SlideShowWindows, so zero windows means
            ' the show ended, either through the add-in or by Next past the last slide.
            Return app.SlideShowWindows.Count = 0
        End Get
    End Property

    <Fact>
    Public Sub Load_adds_one_button_and_unload_removes_it()
        Open("")
        Dim bar = app.CommandBars("Slide Show")
        ' Startup already called addright_menu, so this second call must still leave one button:
        ' Controls(2) then throws in the stub.
        Menu_ppt.addright_menu()
        Assert.Equal("显示计时时钟", bar.Controls(1).Caption)
        Assert.ThrowsAny(Of Exception)(Function() bar.Controls(2))
        addIn.Shutdown()
        Assert.ThrowsAny(Of Exception)(Function() bar.Controls("显示计时时钟"))
    End Sub

    <Fact>
    Public Sub Clicking_the_button_shows_the_clock()
        Open("checkvalue=" & Flags(1))
        ' Execute raises the button's Click as a user's click would; timershow is then expected in
        ' both TimeData.db and the registry file.
        app.CommandBars("Slide Show").Controls("显示计时时钟").Execute()
        Assert.Equal("True", Ini("timer", "timershow"))
        Assert.Equal("True", Reg("HKEY_CURRENT_USER\PPTandtime\timershow"))
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub EndEvent_1_ends_the_show_at_0(ByVal meetingWritten As Boolean)
        Open("Time_all=0:00:02;EndEvent=1;checkvalue=" & Flags(1))
        ' Without the meeting value, the stub's RegRead throws; the two-second show must end
        ' either way.
        If Not meetingWritten Then registry.RegDelete("HKEY_CURRENT_USER\PPTandtime\meeting")
        app.ActivePresentation.SlideShowSettings.Run()
        Assert.True(WaitFor(Function() Ended))
    End Sub

    <Theory>
    <InlineData(3, 3)>
    <InlineData(9, 6)>
    Public Sub EndEvent_3_goes_to_lastpage_at_0(ByVal lastpage As Integer, ByVal slide As Integer)
        Open("Time_all=0:00:02;EndEvent=3;lastpage=" & lastpage & ";checkvalue=" & Flags(1))
        app.ActivePresentation.SlideShowSettings.Run()
        ' Open's .pptx has 6 slides: lastpage 3 is expected as given, and lastpage 9 is expected
        ' to land on slide 6.
        Assert.True(WaitFor(Function() View.CurrentShowPosition = slide))
    End Sub

    <Theory>
    <InlineData(1, 6)>
    <InlineData(3, 5)>
    Public Sub Time_three_jumps_near_the_end(ByVal endEvent As Integer, ByVal slide As Integer)
        Open("Time_all=0:00:06;Time_three=5;EndEvent=" & endEvent & ";checkvalue=" & Flags(1, 4, 5))
        app.ActivePresentation.SlideShowSettings.Run()
        ' With a 6-second count and Time_three 5, the jump is expected within 4 seconds: to slide
        ' 6 under EndEvent 1, and to slide 5 under EndEvent 3.
        Assert.True(WaitFor(Function() View.CurrentShowPosition = slide, 4))
    End Sub

    <Fact>
    Public Sub Unregistered_count_is_capped_below_3_minutes()
        Open("Time_all=1:45:10;checkvalue=" & Flags(1))
        app.ActivePresentation.SlideShowSettings.Run()
        ' 1:45:10 is 6310 seconds, yet the first label text is expected to be 130, set by the cap.
        Assert.True(WaitFor(Function() addIn.form.Label2.Text <> ""))
        Assert.Equal("130", addIn.form.Label2.Text)
    End Sub

    <Fact>
    Public Sub Registry_time_replaces_the_count_once()
        Open("Time_all=0:02:00;EndEvent=1;checkvalue=" & Flags(1))
        ' Though Time_all is two minutes, this value is expected to end the show within WaitFor's
        ' 10 seconds and then be gone, which Reg reports as none.
        registry.RegWrite("HKEY_CURRENT_USER\PPTandtime\time", 2000)
        app.ActivePresentation.SlideShowSettings.Run()
        Assert.True(WaitFor(Function() Ended))
        Assert.Equal("none", Reg("HKEY_CURRENT_USER\PPTandtime\time"))
    End Sub

    <Theory>
    <InlineData(2, 3)>
    <InlineData(6, 1)>
    Public Sub Pagetime_request_moves_to_the_next_slide(ByVal fromSlide As Integer, ByVal slide As Integer)
        Open("Time_all=0:02:00;pageendevent=2;checkvalue=" & Flags(1))
        app.ActivePresentation.SlideShowSettings.Run()
        View.GotoSlide(fromSlide)
        ' From slide 2 the next is 3; from slide 6 of 6 the move is expected to wrap to slide 1.
        registry.RegWrite("HKEY_CURRENT_USER\PPTandtime\pagetime", True)
        Assert.True(WaitFor(Function() View.CurrentShowPosition = slide))
    End Sub

    <Fact>
    Public Sub Going_to_a_slide_records_the_page()
        Open("Time_all=0:02:00;checkvalue=" & Flags(1))
        app.ActivePresentation.SlideShowSettings.Run()
        ' The stub raises no event on GotoSlide, so the test pumps messages until currentpage
        ' appears in TimeData.db.
        View.GotoSlide(3)
        Assert.True(WaitFor(Function() Ini("MDBsettings", "currentpage") = "3"))
        Assert.Equal("talk.pptx", Ini("MDBsettings", "currentppt"))
        Assert.Equal("3", Reg("HKEY_CURRENT_USER\Software\MDBsettings\currentpage"))
        Assert.Equal("talk.pptx", Reg("HKEY_CURRENT_USER\Software\MDBsettings\currentppt"))
    End Sub

    <Theory>
    <InlineData(True, "True")>
    <InlineData(False, "none")>
    Public Sub F2_asks_for_a_pause_when_flag_8_is_on(ByVal flag8 As Boolean, ByVal written As String)
        Open("checkvalue=" & If(flag8, Flags(1, 8), Flags(1)))
        ' Windows delivers the hotkey; here the message is handed to the form's window procedure.
        Dim hotkey As Object() = {Message.Create(addIn.form.Handle, Frm_tixing.WM_HOTKEY, IntPtr.Zero, IntPtr.Zero)}
        ' WndProc is protected, so reflection hands it the WM_HOTKEY message; without flag 8 both
        ' stores are expected to lack timerpause and read back as none.
        GetType(Frm_tixing).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(addIn.form, hotkey)
        Assert.Equal(written, Ini("timepause", "timerpause"))
        Assert.Equal(written, Reg("HKEY_CURRENT_USER\PPTandtime\timerpause"))
    End Sub
End Class
