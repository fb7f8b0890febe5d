' Keeps the timer add-in's settings as shared public fields and holds the routines that use them.
' The routines load those settings, add a slide-show menu button, start pptclock.exe, and act on
' slide-show windows when time runs out. Settings come first from HKCU\Software\MDBsettings and,
' if that read fails, from the ini-style TimeData.db in the folder pathget returns. Launcher flags
' live under HKCU\PPTandtime. getfiletime or getfiletimenostart fills the fields that showtime and
' the timer2, timer5 and Time_three routines read, and pptAppl must be set before any menu or
' slide routine runs, since none of them checks it.
Imports Office = Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports System.Threading
Module Menu_ppt
Public Time_all As Date
    Public Time_three As Integer
    ''' <summary>
    ''' A string of flag digits. showtime reads only its first character: "1" lets the clock be
    ''' shown and "0" shows a short notice and returns.
    ''' </summary>
    Public checkvalue As String
    ''' <summary>
    ''' Time_three_process treats 3 as "go to the next-to-last slide" and any other value as "go to
    ''' the last slide".
    ''' </summary>
    Public EndEvent As Integer
    Public tellShowtittle As String
    Public tellShowtext As String
    ''' <summary>
    ''' Target slide for timer2_endEvent_three; 0 or less makes that routine do nothing.
    ''' </summary>
    Public lastpage As Integer
    ''' <summary>
    ''' Filled from the "register" value. In timer2_endEvent_two, False makes every slide show exit.
    ''' It shares its name with a label in showtime.
    ''' </summary>
    Public aaa As Boolean

    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Public Const SW_SHOWNORMAL As Integer = 1
    ''' <summary>
    ''' MessageBoxTimeoutA takes dwTimeout in milliseconds, so showtime's 1200 closes its notice
    ''' after 1.2 seconds.
    ''' </summary>
    Public Declare Function MsgBoxEx Lib "user32" Alias "MessageBoxTimeoutA" (ByVal hwnd As Integer, ByVal lpText As String, ByVal lpCaption As String, ByVal wType As MsgBoxStyle, ByVal wLanguageId As Integer, ByVal dwTimeout As Integer) As Integer

    Public pptAppl As PowerPoint.Application

    Public ButtonEvent As cbEvents
    Public NewButton As Office.CommandBarButton

    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const OPEN_EXISTING As Integer = 3
    Private Const FILE_ATTRIBUTE_NORMAL As Integer = &H80
    Private Const INVALID_HANDLE_VALUE As Integer = -1
    Private Const ERROR_SHARING_VIOLATION As Integer = 32

    Public Declare Function CreateFile Lib "kernel32" Alias "CreateFileA" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As String, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As Integer
    Public Declare Function CloseHandle Lib "kernel32" Alias "CloseHandle" (ByVal hObject As Integer) As Integer

''' <summary>
''' Returns True only when an exclusive read/write open fails with a sharing violation, meaning
''' another process holds the file. A successful open yields a handle that is closed straight away,
''' so the probe does not keep the file locked.
''' </summary>
Public Function IsFileRun(ByVal pFile As String) As Boolean
    Dim accessMode As Integer = GENERIC_READ Or GENERIC_WRITE
    Dim shareMode As Integer = 0
    Dim isRunning As Boolean
    Dim hFile As Long
    Dim secAttr As String = vbNullString
    hFile = CreateFile(pFile, accessMode, shareMode, secAttr, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, 0)
    ' Opening with share mode 0 fails with a sharing violation while another process holds the file
    ' open, as a running exe does. Any other failure, such as access denied, is not a running exe.
    isRunning = hFile = INVALID_HANDLE_VALUE And Err.LastDllError = ERROR_SHARING_VIOLATION
    CloseHandle(CInt(hFile))
    Return isRunning
End Function

''' <summary>
''' If pptclock.exe exists and is locked, the clock counts as running. Otherwise the exitpptpd flag
''' is removed. When the clock is running and flag "1" is set, timershow is written to both the ini
''' file and the registry so the clock shows itself. In the other cases the routine either shows a
''' notice or tries to relaunch the exe.
''' </summary>
Sub showtime()
    Dim result As Boolean
    Dim ppt_path As String, Mdbpath As String, num As Integer
    ppt_path = pathget()
    Mdbpath = ppt_path & "TimeData.db"
    ' From here on, errors are ignored, so deleting a registry value that does not exist, or any
    ' other failed call, just moves on to the next line.
    On Error Resume Next
    result = False
    If (Dir(ppt_path & "pptclock.exe", vbNormal) <> "") And IsFileRun(ppt_path & "pptclock.exe") Then
        result = True
    Else

        Dim wshshell As Object
        wshshell = CreateObject("WSCRIPT.SHELL")
        wshshell.RegDelete("HKEY_CURRENT_USER\PPTandtime\exitpptpd")
        wshshell = Nothing
    End If
    If result And Mid(checkvalue, 1, 1) = "1" Then
        Mdbpath = ppt_path & "TimeData.db"

        result = inifile("write", Mdbpath, "timer", "timershow", True) '设置写入才能看见时钟

        Dim wshshell As Object
        wshshell = CreateObject("WSCRIPT.SHELL")
        wshshell.RegWrite("HKEY_CURRENT_USER\PPTandtime\timershow", True, "REG_SZ")
        wshshell = Nothing
    Else
        If Mid(checkvalue, 1, 1) = "0" Then
            MsgBoxEx(0, "未启用计时", "提示", vbOKOnly, 1, 1200)
            Exit Sub
        End If
        ' Reached when the first flag is neither "0" nor "1", or when the clock is not running. A
        ' running clock skips the warning and the relaunch.
        If (Dir(ppt_path & "pptclock.exe", vbNormal) <> "") And (IsFileRun(ppt_path & "pptclock.exe") = True) Then
            GoTo aaa
        End If

        Dim t As String

            t = "工具属性，需计时程序随PPT程序一并运行" & vbCr & vbCr & "pptclock.exe未运行或被杀毒软件禁用" & vbCr & vbCr & "请退出放映打开时钟设置程序运行程序修复命令，，再进行幻灯片演示" & vbCr & vbCr & "还不显示时钟，请重新安装程序" & vbCr & vbCr & "并在杀毒软件对pptclock.exe程序设置为白名单或添加信任"
            MsgBox(t, vbOKOnly, "提示")


        Dim mpath As String, filesize As Integer, filesize1 As Integer
        mpath = ppt_path & "pptclock.exe"
        filesize1 = FileLen(mpath)
        ' The exe is launched only when its size equals the value getfilesize("left") derives. On
        ' a mismatch the warning has been shown but nothing starts.
        If filesize1 = getfilesize("left") Then
            num = ShellExecute(0, "Open", ppt_path & "pptclock.exe", "", "", SW_SHOWNORMAL)
            ' ShellExecute returns 32 or less on failure, so Shell is tried as a second way to
            ' start the same file.
            If num <= 32 Then
                Shell(ppt_path & "pptclock.exe", vbNormalNoFocus)
            End If
        End If
    End If
aaa: result = False
End Sub

''' <summary>
''' Tries command bars 1 to 95. Resume Next skips bars that lack the control or indexes past the end
''' of the collection.
''' </summary>
Sub delright_menu() '删除右键菜单栏的计时按键
    On Error Resume Next
    Dim ii As Integer
    For ii = 1 To 95
        pptAppl.CommandBars(ii).Controls("显示计时时钟").Delete()
    Next ii
End Sub

Sub addright_menu()
    On Error Resume Next
    delright_menu() 'earse menu
    delright_menu()
    Dim ppt_path As String, filesize, filesize1, i As Integer, namemenu As String, thispptmenu As Integer, num As Integer
    ButtonEvent = New cbEvents
    ' Every bar named "Slide Show" among the first 95 gets a button at position 1, and
    ' ButtonEvent.Button ends up holding the last one added.
    For i = 1 To 95 'find menu
        namemenu = pptAppl.CommandBars(i).Name
        Select Case (namemenu)
            Case "Slide Show"
                thispptmenu = i
                NewButton = pptAppl.CommandBars(thispptmenu).Controls.Add(Office.MsoControlType.msoControlButton, , , 1) ' 添加按钮
                With NewButton
                    .Caption = "显示计时时钟"
                    .FaceId = 33
                    .Visible = True
                    .Parameter = "showtime"
                    .Tag = "PPT计时时钟"
                End With
                ButtonEvent.Button = NewButton
        End Select
    Next
    ppt_path = pathget()
    Dim mpath As String
    mpath = ppt_path & "pptclock.exe"
    filesize1 = FileLen(mpath)
    ' Clears any FileLen error, such as a missing exe, so it does not linger in Err for later
    ' code.
    Err.Clear()
    If filesize1 = getfilesize("left") Then
        num = ShellExecute(0, "Open", ppt_path & "pptclock.exe", "", "", SW_SHOWNORMAL)
        If num <= 32 Then
            Shell(ppt_path & "pptclock.exe", vbNormalNoFocus)
        End If
    End If
End Sub

''' <summary>
''' Reads all eight fields from the registry. The first RegRead that throws sends control to the
''' Catch block, which reloads every field from the ini file, overwriting any values already read.
''' The ini defaults apply when keys are absent.
''' </summary>
Sub getfiletime() 'on open
    Dim Mdbpath As String, ppt_path As String, my_time_find As Object
    ppt_path = pathget()
    Mdbpath = ppt_path & "TimeData.db"
    my_time_find = CreateObject("WSCRIPT.SHELL")
    Try
        Time_all = my_time_find.RegRead("HKEY_CURRENT_USER\Software\MDBsettings\Time_all")
        Time_three = my_time_find.RegRead("HKEY_CURRENT_USER\Software\MDBsettings\Time_three")
        checkvalue = my_time_find.RegRead("HKEY_CURRENT_USER\Software\MDBsettings\checkvalue")
        EndEvent = my_time_find.RegRead("HKEY_CURRENT_USER\Software\MDBsettings\EndEvent")
        tellShowtittle = my_time_find.RegRead("HKEY_CURRENT_USER\Software\MDBsettings\tellShowtittle")
        tellShowtext = my_time_find.RegRead("HKEY_CURRENT_USER\Software\MDBsettings\tellShowtext")
        lastpage = my_time_find.RegRead("HKEY_CURRENT_USER\Software\MDBsettings\lastpage")
        aaa = my_time_find.RegRead("HKEY_CURRENT_USER\Software\MDBsettings\register")
    Catch ex As Exception
        ' Time_all is a Date, so the trimmed ini string is converted to a time. The default is the
        ' "00:02:35" time written as a string.
        Time_all = Trim(inifile("readpart", Mdbpath, "MDBsettings", "Time_all", CStr(#00:02:35#)))
        Time_three = Val(inifile("readpart", Mdbpath, "MDBsettings", "Time_three", "5"))
        checkvalue = Trim(inifile("readpart", Mdbpath, "MDBsettings", "checkvalue", "0111111000101110111111111"))
        EndEvent = Val(inifile("readpart", Mdbpath, "MDBsettings", "EndEvent", "1"))
        tellShowtittle = Trim(inifile("readpart", Mdbpath, "MDBsettings", "tellShowtittle", "计时时钟"))
        tellShowtext = Trim(inifile("readpart", Mdbpath, "MDBsettings", "tellShowtext", "时间到!"))
        lastpage = Val(inifile("readpart", Mdbpath, "MDBsettings", "lastpage", "0"))
        aaa = Trim(inifile("readpart", Mdbpath, "Serial", "register", "false"))
    End Try
    my_time_find = Nothing
End Sub

''' <summary>
''' Sets fixed defaults for every field except aaa. Note that EndEvent is 0 here, while
''' getfiletime's ini default is 1.
''' </summary>
Sub getfiletimenostart() 'on newapp
    On Error Resume Next
    Dim Mdbpath As String, ppt_path As String, my_time_find As Object
    ppt_path = pathget()
    Mdbpath = ppt_path & "TimeData.db"
    Time_all = #00:02:35#
    Time_three = 5
    checkvalue = "0111111000101110111111111"
    EndEvent = 0
    tellShowtittle = "计时时钟"
    tellShowtext = "时间到!"
    lastpage = 0
    ' Clearing here means the Err.Number test below reflects only CreateObject and RegRead.
    Err.Clear()
    my_time_find = CreateObject("WSCRIPT.SHELL")
    aaa = my_time_find.RegRead("HKEY_CURRENT_USER\Software\MDBsettings\register")
    my_time_find = Nothing
    If Err.Number <> 0 Then
        aaa = Trim(inifile("readpart", Mdbpath, "Serial", "register", "false"))
    End If
End Sub

''' <summary>
''' Shows a registration notice containing the machine code. The code comes from the registry, or
''' from the ini file when the registry value is shorter than two characters, which includes a
''' failed read that leaves it empty.
''' </summary>
Public Sub gameProcess() '注册模块
    On Error Resume Next
    Dim serial As String, Mdbpath As String, path1 As String, msgs As String
    path1 = pathget()
    Mdbpath = path1 & "TimeData.db"
    Dim WshShell
    WshShell = CreateObject("WSCRIPT.SHELL")
    serial = WshShell.RegRead("HKEY_CURRENT_USER\PPTandtime\Serial")
    WshShell = Nothing
    If Len(serial) < 2 Then
        serial = Trim(inifile("readpart", Mdbpath, "Serial", "Serial", ""))
    End If
    msgs = "有注册U盘请插入，单机版请注册" & Chr(13) & Chr(13) & "单机机器码：" & serial & Chr(13) & Chr(13) & "作    者：jalmeno " & Chr(13) & Chr(13) _
           & "电话：010-55501234" & Chr(13) & Chr(13) _
           & "邮箱：author@mail.example" & Chr(13) & Chr(13) _
           & "单机版40元/个，仅一台电脑使用" & Chr(13) & Chr(13) _
           & "U盘版120元/个，插入U盘可在任意电脑上使用" & Chr(13) & Chr(13) _
           & "企业版400元/个，可在任意授权电脑上同时使用" & Chr(13) & Chr(13) _
           & "非注册版本演示超3分钟自动退出"
    MsgBox(msgs, 0, "注册提醒")

End Sub

''' <summary>
''' Prefers the explicit pathget registry value. Otherwise it derives the folder from the add-in
''' manifest value by dropping its first 8 and last 16 characters. For example, a 40-character value
''' gives Mid(s, 9, 16). The second RegRead has no handler, so its exception reaches the caller.
''' </summary>
Public Function pathget() As String
    Dim ppt_path As String, shell As Object
    shell = CreateObject("WSCRIPT.SHELL")
    Try
        ppt_path = shell.RegRead("HKEY_CURRENT_USER\PPTandtime\pathget")
    Catch ex As Exception
        ppt_path = shell.RegRead("HKEY_CURRENT_USER\Software\Microsoft\Office\PowerPoint\Addins\PPTTimer64\Manifest")
        ppt_path = Mid(ppt_path, 9, Len(ppt_path) - 8 - 16)
    End Try
    Dim lastcom As String
    lastcom = Right(ppt_path, 1)
    ' Guarantees a trailing backslash so callers can append file names directly.
    If lastcom <> "\" Then
        ppt_path = ppt_path & "\"
    End If
    shell = Nothing
    Return ppt_path
End Function

''' <summary>
''' Reads the Serial/filename key from the ini file. If it is below 100 (including the "0" default),
''' the same name is read from HKCU\PPTandtime instead. The result is then divided by 3 and offset:
''' a stored 300 gives 100 + 511237 = 511337. Assigning the division to an Integer rounds it.
''' </summary>
Function getfilesize(ByVal filename As String) As Integer
    On Error Resume Next
    Dim Mdbpath As String, ppt_path As String
    ppt_path = pathget()
    Mdbpath = ppt_path & "TimeData.db"
    getfilesize = inifile("readpart", Mdbpath, "Serial", filename, "0")
    If getfilesize < 100 Then
        Dim wshshell As Object
        wshshell = CreateObject("WSCRIPT.SHELL")
        getfilesize = wshshell.RegRead("HKEY_CURRENT_USER\PPTandtime\" & filename)
        wshshell = Nothing
    End If
    getfilesize = (getfilesize / 3) + 511237
End Function

''' <summary>
''' Checks the required files one at a time and stops at the first missing one with the same
''' message. The result is True only after every check passes.
''' </summary>
Function dllexist() As Boolean
    dllexist = False
    Dim ppt_path As String, isthere As Boolean
    ppt_path = pathget()
    isthere = Dir(ppt_path & "pptclock.exe", vbNormal) = ""
    If isthere Then
        MsgBox("请保持程序的完整")
        Exit Function
    End If

    isthere = Dir(ppt_path & "scrrun.dll", vbNormal) = ""
    If isthere Then
        MsgBox("请保持程序的完整")
        Exit Function
    End If

    isthere = Dir(ppt_path & "testData.db", vbNormal) = ""
    If isthere Then
        MsgBox("请保持程序的完整")
        Exit Function
    End If

    isthere = Dir(ppt_path & "pptclock.exe", vbNormal) = ""
    If isthere Then
        MsgBox("请保持程序的完整")
        Exit Function
    End If
    isthere = Dir(ppt_path & "TimeData.db", vbNormal) = ""
    If isthere Then
        MsgBox("请保持程序的完整")
        Exit Function
    End If
    isthere = Dir(ppt_path & "PPT时钟设置.exe", vbNormal) = ""
    If isthere Then
        MsgBox("请保持程序的完整")
        Exit Function
    End If
    dllexist = True
End Function
''' <summary>
''' Keeps a comma-separated list of names under section "flieall", key "file". "write" appends
''' without checking for duplicates. "del" rebuilds the list without any matching entry, so "a,b,a"
''' minus "a" becomes "b". "read" returns True if any entry matches.
''' </summary>
Function getTimeData(ByVal write_read_del As String, ByVal newfile As String) As Boolean
    getTimeData = False
    On Error Resume Next
    Dim myfileall As String, myfile As Object, Mdbpath As String, delFilename As String
    delFilename = ""
    Mdbpath = pathget()
    Mdbpath = Mdbpath & "TimeData.db"
   
    Select Case write_read_del
        Case "write"
            myfileall = Trim(inifile("readpart", Mdbpath, "flieall", "file", ""))
            If myfileall = "" Then
                newfile = newfile
            Else
                newfile = myfileall & "," & newfile
            End If
            myfileall = inifile("write", Mdbpath, "flieall", "file", newfile)
        Case "del"
            myfileall = Trim(inifile("readpart", Mdbpath, "flieall", "file", ""))
            If myfileall = "" Then
                delFilename = ""
            Else
                myfile = Split(myfileall, ",")
                Dim i As Integer
                For i = 0 To UBound(myfile)
                    If myfile(i) = newfile Then
                        delFilename = delFilename
                    Else
                        ' A nonzero Len counts as True, so only the first kept entry goes in
                        ' without a leading comma.
                        delFilename = IIf(Len(delFilename), delFilename & "," & myfile(i), myfile(i))
                    End If
                Next
            End If
            myfileall = inifile("write", Mdbpath, "flieall", "file", delFilename)
        Case "read"
            myfileall = Trim(inifile("readpart", Mdbpath, "flieall", "file", ""))
            myfile = Split(myfileall, ",")
            Dim i As Integer
            For i = 0 To UBound(myfile)
                If newfile = myfile(i) Then
                    getTimeData = True
                End If
            Next
    End Select



End Function
''' <summary>
''' Returns the registry value, or 0 when the value is missing or unreadable.
''' </summary>
Function handmode() As Integer
    On Error Resume Next
    Err.Clear()
    handmode = 0
    Dim wshshell As Object
    wshshell = CreateObject("WSCRIPT.SHELL")
    handmode = wshshell.RegRead("HKEY_CURRENT_USER\PPTandtime\handmode")
    wshshell = Nothing
    If Err.Number <> 0 Then
        Err.Clear()
        handmode = 0
    End If
End Function

''' <summary>
''' Pads texts shorter than 6 characters with two spaces on each side, then adds a leading blank
''' line and margins. For example, "ab" becomes "  " &amp; vbCr &amp; "    ab      ".
''' </summary>
Function Showtext_new(ByVal Showtext As String) As String
    If Len(Showtext) < 6 Then '文字大于6防止第二行不间距
        Showtext_new = "  " & Showtext & "  "
    Else
        Showtext_new = Showtext
    End If
    Showtext_new = "  " & vbCr & "  " & Showtext_new & "    " '用于上下左右间隔
End Function

''' <summary>
''' With EndEvent 3 and a single slide, nothing happens. For any other EndEvent value the show jumps
''' to its last slide.
''' </summary>
Sub Time_three_process() 'EndEvent = 3
    Dim slideCount As Integer
    If EndEvent = 3 Then
        slideCount = pptAppl.ActivePresentation.Slides.Count
        If slideCount > 1 Then
            pptAppl.ActivePresentation.SlideShowWindow.View.GotoSlide(slideCount - 1, Office.MsoTriState.msoTrue)
        End If
    Else
        pptAppl.ActivePresentation.SlideShowWindow.View.Last()
    End If
End Sub

''' <summary>
''' When meeting is 0, or could not be read and stays 0, every slide show is exited. Otherwise an
''' unregistered copy exits every show, and a registered copy keeps only shows whose presentation
''' name equals meetname.
''' </summary>
Sub timer2_endEvent_two() 'process in time 0 and time over
    On Error Resume Next
    Err.Clear()
    Dim showCount As Integer, meeting As Integer, i As Integer, meetname As String
    Dim wshshell As Object
    wshshell = CreateObject("WSCRIPT.SHELL")
    meeting = wshshell.RegRead("HKEY_CURRENT_USER\PPTandtime\meeting")
    wshshell = Nothing
    If meeting = 0 Then
        showCount = pptAppl.SlideShowWindows.Count
        ' Goes from the highest index down, because exiting a show removes its window and shifts
        ' the indexes of later ones.
        For i = showCount To 1 Step -1
            pptAppl.SlideShowWindows(i).View.Exit()
        Next
    Else
        Err.Clear()
        wshshell = CreateObject("WSCRIPT.SHELL")
        meetname = wshshell.RegRead("HKEY_CURRENT_USER\PPTandtime\meetname")
        wshshell = Nothing
        showCount = pptAppl.SlideShowWindows.Count
        For i = showCount To 1 Step -1
            If aaa = False Then
                pptAppl.SlideShowWindows(i).View.Exit()
            ElseIf pptAppl.SlideShowWindows(i).Presentation.Name <> meetname Then
                pptAppl.SlideShowWindows(i).View.Exit()
            End If
        Next
    End If
End Sub

''' <summary>
''' Moves to lastpage, clamped to the slide count. For example, a lastpage of 12 in a 10-slide deck
''' goes to slide 10.
''' </summary>
Sub timer2_endEvent_three() 'lastpage
    Dim lastpage_all As Integer, currentpage As Integer
    If lastpage > 0 Then
        lastpage_all = pptAppl.ActivePresentation.Slides.Count
        currentpage = pptAppl.ActivePresentation.SlideShowWindow.View.CurrentShowPosition
        If lastpage < lastpage_all Then
            pptAppl.ActivePresentation.SlideShowWindow.View.GotoSlide(lastpage, Office.MsoTriState.msoTrue)
        End If
        If lastpage >= lastpage_all Then 'if last page bigger.
            pptAppl.ActivePresentation.SlideShowWindow.View.GotoSlide(lastpage_all, Office.MsoTriState.msoTrue)
        End If
    End If
End Sub

''' <summary>
''' Advances one slide and wraps to slide 1 after the last one, which gives a looping automatic page
''' turn.
''' </summary>
Sub timer5_process() 'auto page

    Dim page As Integer, pagesum As Integer
    page = pptAppl.ActivePresentation.SlideShowWindow.View.CurrentShowPosition
    pagesum = pptAppl.ActivePresentation.Slides.Count
    If page < pagesum Then
        pptAppl.ActivePresentation.SlideShowWindow.View.GotoSlide(page + 1, Office.MsoTriState.msoTrue)
    Else
        pptAppl.ActivePresentation.SlideShowWindow.View.GotoSlide(1, Office.MsoTriState.msoTrue)
    End If
End Sub

''' <summary>
''' Removes the clockopen flag and gets a PowerPoint.Application from a fixed COM class id. It then
''' closes the most recently opened presentation, quits both application references and ends the
''' WinForms message loop. Resume Next lets each step run even if an earlier one failed.
''' </summary>
Sub ppt_exit()
    On Error Resume Next
    Dim objshell As Object
    objshell = CreateObject("WSCRIPT.SHELL")
    objshell.RegDelete("HKEY_CURRENT_USER\PPTandtime\clockopen")
    objshell = Nothing
    Dim pp As PowerPoint.Application, obj As System.Guid
    obj = New System.Guid("{91493441-5A91-11CF-8700-00AA0060263B}")
    pp = CType(Activator.CreateInstance(Type.GetTypeFromCLSID(obj)), PowerPoint.Application)
    pp.Presentations(pp.Presentations.Count).Close()
    pp.Quit()
    pptAppl.Quit()
    pp = Nothing
    System.Windows.Forms.Application.Exit()
End Sub

End Module
