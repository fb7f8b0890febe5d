' Runs a countdown beside a PowerPoint slide show, driven by four WinForms timers and two global
' hotkeys, F2 and F3. On its first tick Timer1 loads the configured total time. After that, each
' tick takes 500 ms off cur_time and accepts overrides written to the registry or to TimeData.db.
' Timer2 watches cur_time and runs the end action chosen by Menu_ppt.EndEvent. Timer6 polls the
' active presentation and the registry settings, and Timer5 reacts to a one-shot pagetime flag.
' State is shared with other code through HKCU registry values, read and written with
' WScript.Shell and mirrored into TimeData.db; hotkeys are registered on Load and released on
' FormClosed.
Imports System.Threading
Imports Microsoft.Office.Interop

Public Class Frm_tixing

    ''' <summary>
    ''' Scratch values, used only while Timer1's first tick clamps Menu_ppt.Time_all.
    ''' </summary>
    Dim Hours, Minutes, Seconds As Integer

    ''' <summary>
    ''' Set once the end message for EndEvent 3 has been shown, or once exitpptpd is found to be 0;
    ''' Timer6 checks it so the message appears only once, until Timer1's load clears it.
    ''' </summary>
    Private EndEventfour As Boolean
    ''' <summary>
    ''' Remaining time in milliseconds; the default 150000 equals Time_all_int's default of 150
    ''' seconds.
    ''' </summary>
    Private cur_time As Int32

    ''' <summary>
    ''' Total countdown length in whole seconds.
    ''' </summary>
    Dim Time_all_int As Integer


    '热键窗体创建时的注册。 
    Public Const WM_HOTKEY As Integer = &H312
    Public Const MOD_ALT As Integer = &H1
    Public Const MOD_CONTROL As Integer = &H2
    Public Const MOD_SHIFT As Integer = &H4
    Public Const GWL_WNDPROC As Integer = (-4)


    '注册 HotKey 
    Declare Auto Function RegisterHotKey Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal id As Integer, ByVal fsModifiers As Integer, ByVal vk As Integer) As Boolean

    '卸载 HotKey 
    Declare Auto Function UnRegisterHotKey Lib "user32.dll" Alias "UnregisterHotKey" (ByVal hwnd As IntPtr, ByVal id As Integer) As Boolean

    '载入窗体时同时注册 HotKey 
    Private Sub Frm_tixing_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A failure anywhere in Load is skipped and execution continues, so one hotkey can fail to
        ' register without the form noticing.
        On Error Resume Next

        Time_all_int = 150
        cur_time = 150000

        EndEventfour = False
        '注册全局F2快捷键F2 
        ' Modifier 0 means the key alone, with no Alt, Ctrl or Shift. The result of the call is
        ' not checked.
        RegisterHotKey(Me.Handle, 0, 0, Keys.F2)
        '注册F3快捷键
        RegisterHotKey(Me.Handle, 1, 0, Keys.F3)

    End Sub

    '关闭窗体时卸载 HotKey 
    Private Sub Frm_tixing_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        '注销全局快捷键 
        UnRegisterHotKey(Me.Handle, 0)
        ' The ids 0 and 1 must match the ones passed to RegisterHotKey in Load.
        UnRegisterHotKey(Me.Handle, 1)
    End Sub

    '--------------热键设置 
    Protected Overrides Sub WndProc(ByRef m As Message)
        '比较 Windows 消息的消息代码，如果等于 WM_HOTKEY，则说明按下热键 
        If m.Msg = WM_HOTKEY Then

            ' For WM_HOTKEY, WParam holds the id given at registration: 0 is F2 and 1 is F3.
            Select Case m.WParam.ToInt32

                Case 0
                    ' From here to the end of WndProc, errors are skipped, so a failed
                    ' CreateObject or registry call still lets MyBase.WndProc run.
                    On Error Resume Next
                    Dim wShell As Object
                    wShell = CreateObject("WSCRIPT.SHELL")
                    ' Reading a missing registry value raises an error, and the Err check below
                    ' turns that into 0.
                    Dim exitpptpd As Integer = wShell.RegRead("HKEY_CURRENT_USER\PPTandtime\exitpptpd")
                    If Err.Number <> 0 Then
                        exitpptpd = 0
                    End If
                    wShell = Nothing
                    ' checkvalue is read as a string of flag characters picked out by position
                    ' with Mid; F2 acts only when exitpptpd is 1 and flag 8 is "1".
                    If exitpptpd = 1 And Mid(Menu_ppt.checkvalue, 8, 1) = "1" Then
                        Dim timerpath As String = Menu_ppt.pathget
                        Dim ssfileinit As String = timerpath + "TimeData.db"
                        ' The pause flag goes both to TimeData.db and to the registry, so a reader
                        ' of either store sees it.
                        iniset.inifile("write", ssfileinit, "timepause", "timerpause", CStr(True))
                        wShell = CreateObject("WSCRIPT.SHELL")
                        wShell.RegWrite("HKEY_CURRENT_USER\PPTandtime\timerpause", True, "REG_SZ")
                        wShell = Nothing
                    End If

                Case 1
                    Menu_ppt.showtime()

            End Select
        End If


        ' Runs for every message, hotkeys included, so default window processing is never skipped.
        MyBase.WndProc(m)
    End Sub
    '载入最后的时间对象
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        On Error Resume Next
        ' The 500 ms interval matches the 500 taken off cur_time in Label_change, so cur_time
        ' stays in milliseconds.
        Timer1.Interval = 500


        ' An empty Label2 means no countdown is loaded; every reset clears Label2, so the next
        ' tick reloads the time instead of counting down.
        If Len(Label2.Text) = 0 Then

            Menu_ppt.getfiletime()
            Dim timerpath As String = Menu_ppt.pathget
            Dim ssfileinit As String = timerpath + "TimeData.db"
            Dim wShell As Object

            ' Flag 1 of checkvalue chooses between starting a countdown and shutting the timer
            ' down.
            If Mid(Menu_ppt.checkvalue, 1, 1) = "1" Then
                If Mid(Menu_ppt.checkvalue, 9, 1) = "0" Then
                    iniset.inifile("write", ssfileinit, "timer", "timershow", CStr(True))
                    wShell = CreateObject("WSCRIPT.SHELL")
                    wShell.RegWrite("HKEY_CURRENT_USER\PPTandtime\timershow", True, "REG_SZ")
                    wShell = Nothing
                End If


                ' When Menu_ppt.aaa is False the time is capped: hours go to 0 and minutes to at
                ' most 2, while seconds are kept. For example, 1:05:30 becomes 0:02:30; with aaa
                ' True it stays 3930 seconds.
                Hours = Hour(Menu_ppt.Time_all)

                If Menu_ppt.aaa = False And Hours > 0 Then
                    Hours = 0
                End If
                Minutes = Minute(Menu_ppt.Time_all)
                If Menu_ppt.aaa = False And Minutes > 2 Then
                    Minutes = 2
                End If
                Seconds = Second(Menu_ppt.Time_all)

                Menu_ppt.Time_all = TimeSerial(Hours, Minutes, Seconds)
                ' 0:02:30 gives 150 seconds, so cur_time becomes 150000 and Label2 shows "150".
                Time_all_int = datatoint(Menu_ppt.Time_all)
                cur_time = Time_all_int * 1000
                Label2.Text = CStr(Time_all_int)
                wShell = CreateObject("WSCRIPT.SHELL")
                ' Removing EndEventclose clears the end marker left by an earlier run before the
                ' new countdown starts.
                wShell.RegDelete("HKEY_CURRENT_USER\PPTandtime\EndEventclose")
                wShell = Nothing
                EndEventfour = False
                ' Timer2 starts checking for the end and Timer6 starts page polling; Label4 is
                ' reset to "0".
                Timer2.Enabled = True

                Timer6.Enabled = True
                Label4.Text = "0"
            Else
                ' The timer is turned off in checkvalue: timershow is recorded as False, counting
                ' stops, and only Timer5 and Timer6 keep running for page tracking.
                iniset.inifile("write", ssfileinit, "timer", "timershow", CStr(False))
                Err.Clear()
                wShell = CreateObject("WSCRIPT.SHELL")
                wShell.RegWrite("HKEY_CURRENT_USER\PPTandtime\timershow", False, "REG_SZ")

                ' With EndEvent 3 the exitpptpd and pptname values are kept; otherwise they are
                ' removed.
                If Menu_ppt.EndEvent <> 3 Then
                    wShell.RegDelete("HKEY_CURRENT_USER\PPTandtime\exitpptpd")
                    wShell.RegDelete("HKEY_CURRENT_USER\PPTandtime\pptname")
                End If


                wShell = Nothing

                Timer1.Enabled = False
                Timer2.Enabled = False
                Timer5.Enabled = True
                Timer6.Enabled = True

                Label2.Text = ""
            End If
        Else
            Label_change()
        End If


    End Sub
    ''' <summary>
    ''' One countdown step. Below 900 ms it only stops Timer1; otherwise it takes off 500 ms and
    ''' reads an override in milliseconds. The registry "time" value is deleted once read, so each
    ''' override is used once. If the value is below 500, including when it is missing and stays 0,
    ''' the "time" section of TimeData.db is read instead and then deleted. Only values above 1000
    ''' replace cur_time, so a registry value from 500 to 1000 is dropped. Example: time = 60000
    ''' leaves 60 seconds.
    ''' </summary>
    Private Sub Label_change()
        On Error Resume Next
        ' Trace: at 1000 the step leaves 500, and the next tick stops Timer1; Timer2 then sees
        ' Int(0.5) = 0.
        If cur_time < 900 Then
            Timer1.Enabled = False
            Exit Sub
        Else
            cur_time = cur_time - 500
            Timer2.Enabled = True
        End If

        Dim timer_time_add As Long
        Dim timerpath As String = Menu_ppt.pathget
        Dim ssfileinit As String = timerpath + "TimeData.db"
        Err.Clear()
        Dim wShell As Object = CreateObject("WSCRIPT.SHELL")
        timer_time_add = wShell.RegRead("HKEY_CURRENT_USER\PPTandtime\time")
        wShell.RegDelete("HKEY_CURRENT_USER\PPTandtime\time")
        wShell = Nothing

        If timer_time_add < 500 Then
            Err.Clear()
            timer_time_add = Val(Trim(iniset.inifile("readpart", ssfileinit, "time", "time", "0")))
            iniset.inifile("delall", ssfileinit, "time", "", "")
        End If

        If timer_time_add > 1000 Then
            cur_time = timer_time_add
        End If

    End Sub

    ''' <summary>
    ''' Checks on each tick whether the countdown should stop, run the forced-exit action, or
    ''' finish.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        On Error Resume Next
        Err.Clear()
        Dim wShell As Object = CreateObject("WSCRIPT.SHELL")
        Dim exitpptpd As Integer = wShell.RegRead("HKEY_CURRENT_USER\PPTandtime\exitpptpd")
        wShell = Nothing
        ' A missing exitpptpd value leaves it at 0, so the countdown stops unless that value
        ' is set to nonzero.
        If exitpptpd = 0 Then

            ' cur_time = 0 makes the Select below reach Case Is <= 0 in this same tick, unless
            ' Time_three is 0, since the first matching Case wins.
            Timer1.Enabled = False
            Timer2.Enabled = False
            Time_all_int = 150
            cur_time = 0
            EndEventfour = True
        End If


        Dim timerpath As String = Menu_ppt.pathget
        ' The countdown continues only while pptclock.exe exists in the pathget folder (Dir
        ' returns "" when it is absent) and IsFileRun reports it running; otherwise everything
        ' resets to defaults.
        If Not (Dir(timerpath + "pptclock.exe") = "") And Menu_ppt.IsFileRun(timerpath + "pptclock.exe") Then
        Else
            Timer1.Enabled = False
            Timer2.Enabled = False

            Timer5.Enabled = False

            Time_all_int = 150
            cur_time = 150000
            Label2.Text = ""

            Exit Sub
        End If

        ' VB "/" divides as floating point, so Int gives whole seconds: cur_time 2500 gives 2.
        Select Case Int(cur_time / 1000)
            ' When the remaining seconds equal Time_three and flags 1, 4 and 5 are all "1",
            ' Time_three_process runs.
            Case Menu_ppt.Time_three
                '强制退出
                If Mid(Menu_ppt.checkvalue, 1, 1) = "1" And _
                Mid(Menu_ppt.checkvalue, 4, 1) = "1" And _
                Mid(Menu_ppt.checkvalue, 5, 1) = "1" Then
                    Menu_ppt.Time_three_process()

                End If

            ' Timers and times are reset first, so each end action starts from the default state.
            Case Is <= 0
                Timer1.Enabled = False
                Timer2.Enabled = False
                Timer5.Enabled = False
                Timer6.Enabled = False

                Time_all_int = 150
                cur_time = 150000
                Label2.Text = ""

                Select Case Menu_ppt.EndEvent
                    ' Flag 20 controls the end message. Case 0 then keeps only page watching
                    ' running, and cases 1 and 2 hand off to timer2_endEvent_two.
                    Case 0
                        If Mid(Menu_ppt.checkvalue, 1, 1) And Mid(Menu_ppt.checkvalue, 20, 1) = "1" Then
                            MsgBox(Menu_ppt.tellShowtext, , Menu_ppt.tellShowtittle)
                        End If
                        Timer5.Enabled = True
                        Timer6.Enabled = True
                    Case 1, 2
                        If Mid(Menu_ppt.checkvalue, 1, 1) And Mid(Menu_ppt.checkvalue, 20, 1) = "1" Then
                            MsgBox(Menu_ppt.tellShowtext, , Menu_ppt.tellShowtittle)
                        End If

                        Menu_ppt.timer2_endEvent_two()

                    Case 3
                        ' Setting EndEventfour and the EndEventclose marker here stops Timer6 from
                        ' showing the same message again.
                        If Mid(Menu_ppt.checkvalue, 1, 1) And Mid(Menu_ppt.checkvalue, 20, 1) = "1" Then
                            MsgBox(Menu_ppt.tellShowtext, , Menu_ppt.tellShowtittle)
                            EndEventfour = True
                            wShell = CreateObject("WSCRIPT.SHELL")
                            wShell.RegWrite("HKEY_CURRENT_USER\PPTandtime\EndEventclose", CStr(True), "REG_SZ")
                        End If
                        Menu_ppt.timer2_endEvent_three()
                        Label2.Text = ""
                        Timer1.Enabled = False
                        Timer2.Enabled = False
                        ' After the 100 ms pause, page watching restarts; Exit Sub skips the
                        ' "time" cleanup below.
                        Thread.Sleep(100)
                        Timer5.Enabled = True
                        Timer6.Enabled = True

                        Exit Sub

                    Case Else
                        ' Any other EndEvent sets 1500 seconds and leaves without clearing stored
                        ' overrides.
                        Time_all_int = 1500
                        cur_time = 1500000
                        Exit Sub
                End Select

                ' For EndEvent 0 to 2, pending "time" overrides are cleared from both stores so a
                ' later countdown does not pick up an old value.
                Dim ssfileinit As String = timerpath + "TimeData.db"
                iniset.inifile("delall", ssfileinit, "time", "", "")
                wShell = CreateObject("WSCRIPT.SHELL")
                wShell.RegDelete("HKEY_CURRENT_USER\PPTandtime\time")
                wShell = Nothing


                Label2.Text = ""
                Timer1.Enabled = False
                Timer2.Enabled = False
        End Select

    End Sub

    ''' <summary>
    ''' Takes in the one-shot pagetime flag: registry first, then TimeData.db if that read fails.
    ''' Both copies are deleted whatever the value, so each set flag acts once. If the flag is set,
    ''' page settings come from the registry, or from the file with defaults such as "000" and 0
    ''' when any of those reads fails.
    ''' </summary>
    Private Sub Timer5_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer5.Tick

        On Error Resume Next

        Dim timerpath As String = Menu_ppt.pathget
        Dim ssfileinit As String = timerpath + "TimeData.db"
        Err.Clear()

        Dim wShell As Object
        Dim pagetime As Boolean = False
        wShell = CreateObject("WSCRIPT.SHELL")
        pagetime = wShell.RegRead("HKEY_CURRENT_USER\PPTandtime\pagetime")
        wShell = Nothing
        If Err.Number <> 0 Then
            Err.Clear()
            ' The stored "True" or "False" text is converted to Boolean.
            pagetime = Trim(iniset.inifile("readpart", ssfileinit, "pagetime", "pagetime", CStr(False)))
        End If
        iniset.inifile("delall", ssfileinit, "pagetime", "", "")
        wShell = CreateObject("WSCRIPT.SHELL")
        wShell.RegDelete("HKEY_CURRENT_USER\PPTandtime\pagetime")
        wShell = Nothing

        Err.Clear()
        If pagetime = True Then
            pagetime = False
            wShell = CreateObject("WSCRIPT.SHELL")
            Dim itemstring As String = wShell.RegRead("HKEY_CURRENT_USER\Software\MDBsettings\pagetitle")
            Dim itemword As String = wShell.RegRead("HKEY_CURRENT_USER\Software\MDBsettings\pageword")
            Dim itemcheck As String = wShell.RegRead("HKEY_CURRENT_USER\Software\MDBsettings\pagecheck")
            Dim itemEndEvent As Integer = wShell.RegRead("HKEY_CURRENT_USER\Software\MDBsettings\pageendevent")
            If Err.Number <> 0 Then

                Err.Clear()
                itemstring = Trim(iniset.inifile("readpart", ssfileinit, "MDBsettings", "pagetitle", "计时时钟"))
                itemword = Trim(iniset.inifile("readpart", ssfileinit, "MDBsettings", "pageword", "时间到"))
                itemcheck = Trim(iniset.inifile("readpart", ssfileinit, "MDBsettings", "pagecheck", "000"))
                itemEndEvent = Val(iniset.inifile("readpart", ssfileinit, "MDBsettings", "pageendevent", 0))
                wShell = Nothing
            End If


            ' Flag 3 of pagecheck shows the message; Timer5 is off during the modal MsgBox so
            ' ticks don't pile up behind it.
            If Mid(itemcheck, 3, 1) = "1" Then
                Timer5.Enabled = False
                MsgBox(Menu_ppt.Showtext_new(itemword), , itemstring)
                Timer5.Enabled = True
            End If
            ' pageendevent 2 moves to the next slide and wraps at the end: on slide 5 of 5 it goes
            ' to slide 1.
            If itemEndEvent = 2 Then
                Dim nowpageposition As Integer = Menu_ppt.pptAppl.ActivePresentation.SlideShowWindow.View.CurrentShowPosition
                Dim slidecount As Integer = Menu_ppt.pptAppl.ActivePresentation.Slides.Count
                If nowpageposition < slidecount Then
                    Menu_ppt.pptAppl.ActivePresentation.SlideShowWindow.View.GotoSlide(nowpageposition + 1, Microsoft.Office.Core.MsoTriState.msoTrue)
                Else
                    Menu_ppt.pptAppl.ActivePresentation.SlideShowWindow.View.GotoSlide(1, Microsoft.Office.Core.MsoTriState.msoTrue)
                End If
            End If

        End If

    End Sub


    ''' <summary>
    ''' Runs on each tick. Timer5 comes back on if it is off while no page is recorded yet (Label3
    ''' is 0). With errors skipped, a missing slide show leaves slidecount and current_page at 0.
    ''' checkvalue, EndEvent and lastpage are reread from the registry, so changes made elsewhere
    ''' apply within one tick.
    ''' </summary>
    Private Sub Timer6_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer6.Tick

        If Timer5.Enabled = False And Val(Label3.Text) = 0 Then
            Timer5.Enabled = True
        End If

        On Error Resume Next

        Dim timerpath As String = Menu_ppt.pathget
        Dim ssfileinit As String = timerpath + "TimeData.db"
        Dim slidecount As Integer = Menu_ppt.pptAppl.ActivePresentation.Slides.Count
        Dim current_page As Integer = Menu_ppt.pptAppl.ActivePresentation.SlideShowWindow.View.CurrentShowPosition
        Dim current_ppt As String = Menu_ppt.pptAppl.ActivePresentation.Name
        Dim wShell As Object = CreateObject("WSCRIPT.SHELL")
        Menu_ppt.checkvalue = wShell.RegRead("HKEY_CURRENT_USER\Software\MDBsettings\checkvalue")
        Menu_ppt.EndEvent = wShell.RegRead("HKEY_CURRENT_USER\Software\MDBsettings\EndEvent")
        Menu_ppt.lastpage = wShell.RegRead("HKEY_CURRENT_USER\Software\MDBsettings\lastpage")
        wShell = Nothing




        ' With the timer off, EndEvent 3 and lastpage reached, the countdown values are reset. The
        ' check that follows also sees flag 1 as "0", so Timer1 ends this tick disabled.
        If Menu_ppt.EndEvent = 3 And Mid(Menu_ppt.checkvalue, 1, 1) = "0" Then
            If Menu_ppt.lastpage = current_page Then
                Label2.Text = ""

                Time_all_int = 150
                cur_time = 150000
                Timer1.Enabled = True
                Timer2.Enabled = False
            End If
        End If
        '强制结束
        If Mid(Menu_ppt.checkvalue, 1, 1) = "0" Then
            Timer1.Enabled = False
            Timer2.Enabled = False

        End If
        '用0值结束，
        If Menu_ppt.EndEvent = 3 And slidecount > 1 And Mid(Menu_ppt.checkvalue, 1, 1) = "1" Then
            ' The end is reached on lastpage, or on the final slide when lastpage is beyond the
            ' slide count: lastpage 12 with 10 slides ends on slide 10.
            If Menu_ppt.lastpage = current_page Or (Menu_ppt.lastpage > slidecount And current_page = slidecount) Then

                Timer1.Enabled = False
                Timer2.Enabled = False

                Timer5.Enabled = False
                Timer6.Enabled = False

                Time_all_int = 150
                cur_time = 150000
                Label2.Text = ""
                Label4.Text = "0"

                wShell = CreateObject("WSCRIPT.SHELL")
                ' secondclockstart is written to both the registry and TimeData.db.
                wShell.RegWrite("HKEY_CURRENT_USER\Software\MDBsettings\secondclockstart", "True", "REG_SZ")
                wShell = Nothing
                iniset.inifile("write", ssfileinit, "MDBsettings", "secondclockstart", "True")

                If Mid(Menu_ppt.checkvalue, 1, 1) = "1" And Mid(Menu_ppt.checkvalue, 20, 1) = "1" And EndEventfour = False Then
                    MsgBox(Menu_ppt.tellShowtext, , Menu_ppt.tellShowtittle)
                    EndEventfour = True
                    wShell = CreateObject("WSCRIPT.SHELL")
                    wShell.RegWrite("HKEY_CURRENT_USER\PPTandtime\EndEventclose", CStr(True), "REG_SZ")
                    iniset.inifile("write", ssfileinit, "MDBsettings", "EndEventclose", "True")
                End If

                ' Label2 is empty, so Timer1's next tick reloads the full time and clears
                ' EndEventfour.
                Timer1.Enabled = True
                Timer5.Enabled = True
                Timer6.Enabled = True
            End If
        End If


        ' On a slide change, Label3 and the currentppt and currentpage values are updated in both
        ' stores. While Timer5 is off, for example during its MsgBox, Label3 stays unchanged, so
        ' the next tick tries again.
        If Val(Label3.Text) <> current_page Then
            If Timer5.Enabled = False Then
                Exit Sub
            End If

            Label3.Text = current_page

            wShell = CreateObject("WSCRIPT.SHELL")
            wShell.RegWrite("HKEY_CURRENT_USER\Software\MDBsettings\currentppt", current_ppt, "REG_SZ")
            wShell.RegWrite("HKEY_CURRENT_USER\Software\MDBsettings\currentpage", current_page, "REG_DWORD")
            wShell = Nothing

            iniset.inifile("write", ssfileinit, "MDBsettings", "currentppt", current_ppt)
            iniset.inifile("write", ssfileinit, "MDBsettings", "currentpage", CStr(current_page))

            Timer5.Enabled = True

        End If
    End Sub

    ''' <summary>
    ''' Seconds since midnight of the time part, ignoring the date: 0:02:30 gives 0*3600 + 2*60 + 30
    ''' = 150.
    ''' </summary>
    Function datatoint(ByVal nowtime As DateTime) As Integer
        Dim hour_time As Integer = Hour(nowtime)
        Dim minute_time As Integer = Minute(nowtime)
        Dim second_time As Integer = Second(nowtime)
        datatoint = hour_time * 3600 + minute_time * 60 + second_time

    End Function
End Class
