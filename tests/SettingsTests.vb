''' <summary>The rules the settings rest on: TimeData.db, the registry and the install folder.</summary>
Public Class SettingsTests
    Inherits InFolder

    <Fact>
    Public Sub Inifile_reads_writes_and_deletes_sections()
        ' No TimeData.db exists yet in the new folder, so readpart gives back the default 5; the
        ' write after it creates the file with its section.
        Assert.Equal("5", iniset.inifile("readpart", db, "MDBsettings", "Time_three", "5"))
        Assert.True(iniset.inifile("write", db, "MDBsettings", "Time_three", "7"))
        iniset.inifile("write", db, "timer", "timershow", "True")
        ' Lowercase section and key names match case-insensitively: EndEvent goes in after the
        ' section's last key, ahead of [timer], and the next write replaces Time_three's 7 with 9
        ' in place.
        iniset.inifile("write", db, "mdbsettings", "EndEvent", "3")
        iniset.inifile("write", db, "MDBsettings", "time_three", "9")
        Assert.Equal("9", Ini("MDBsettings", "Time_three"))
        Assert.Equal("3", Ini("MDBsettings", "EndEvent"))
        ' delall removes [MDBsettings] from its header through its last key line, leaving [timer].
        iniset.inifile("delall", db, "MDBsettings", "", "")
        Assert.Equal("none", Ini("MDBsettings", "Time_three"))
        Assert.Equal("True", Ini("timer", "timershow"))
    End Sub

    <Fact>
    Public Sub Getfiletime_takes_the_registry_then_TimeData_db_then_defaults()
        ' With no TimeData.db and no Software\MDBsettings values yet, these are the defaults.
        Menu_ppt.getfiletime()
        Assert.Equal(#00:02:35#, Menu_ppt.Time_all)
        Assert.Equal("0111111000101110111111111", Menu_ppt.checkvalue)
        Assert.Equal(1, Menu_ppt.EndEvent)
        Assert.False(Menu_ppt.aaa)

        IO.File.WriteAllText(db, "[MDBsettings]" & vbLf & "Time_all=0:00:40" & vbLf & "EndEvent=3" & vbLf)
        Menu_ppt.getfiletime()
        Assert.Equal(#00:00:40#, Menu_ppt.Time_all)
        Assert.Equal(3, Menu_ppt.EndEvent)
        Assert.Equal(5, Menu_ppt.Time_three)

        ' Values under Software\MDBsettings are then expected to win over the file: Time_all 1:00
        ' and EndEvent 2 replace 0:40 and 3.
        For Each setting In {"Time_all=0:01:00", "Time_three=9", "checkvalue=1", "EndEvent=2", "tellShowtittle=t", "tellShowtext=x", "lastpage=4", "register=False"}
            Dim parts = setting.Split("="c)
            registry.RegWrite("HKEY_CURRENT_USER\Software\MDBsettings\" & parts(0), parts(1))
        Next
        Menu_ppt.getfiletime()
        Assert.Equal(#00:01:00#, Menu_ppt.Time_all)
        Assert.Equal(2, Menu_ppt.EndEvent)
        Assert.Equal(4, Menu_ppt.lastpage)
        Assert.False(Menu_ppt.aaa)
    End Sub

    <Fact>
    Public Sub Pathget_ends_with_a_backslash_and_falls_back_to_the_manifest()
        ' pathget was written without a trailing backslash, so one is expected to be added; a
        ' value already ending in one stays as is.
        Assert.Equal(folder & "\", Menu_ppt.pathget())
        registry.RegWrite("HKEY_CURRENT_USER\PPTandtime\pathget", "C:\Clock\")
        Assert.Equal("C:\Clock\", Menu_ppt.pathget())
        registry.RegDelete("HKEY_CURRENT_USER\PPTandtime\pathget")
        registry.RegWrite("HKEY_CURRENT_USER\Software\Microsoft\Office\PowerPoint\Addins\PPTTimer64\Manifest", "file:///C:\Clock/PPTTimer64.vsto")
        Assert.Equal("C:\Clock\", Menu_ppt.pathget())
    End Sub

    <Fact>
    Public Sub GetTimeData_keeps_the_flieall_list()
        For Each name In {"a", "b", "a"}
            Menu_ppt.getTimeData("write", name)
        Next
        Assert.Equal("a,b,a", Ini("flieall", "file"))
        Assert.True(Menu_ppt.getTimeData("read", "b"))
        Assert.False(Menu_ppt.getTimeData("read", "c"))
        ' Duplicates are kept in the list; deleting "a" is expected to remove both entries,
        ' leaving "b".
        Menu_ppt.getTimeData("del", "a")
        Assert.Equal("b", Ini("flieall", "file"))
        Assert.False(Menu_ppt.getTimeData("read", "a"))
    End Sub
End Class
