Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms

Namespace Utility
Public Class UtilityTests

    Private Shared Function NewFolder() As String
        'A new temporary folder for one test
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ''' <summary>
    ''' The condition is polled every 50 ms and checked once more after the loop, so one met right
    ''' at the ten-second limit still counts.
    ''' </summary>
    Private Shared Function WaitFor(ByVal done As Func(Of Boolean)) As Boolean
        'Wait up to ten seconds for a condition
        Dim until As Date = Now.AddSeconds(10)
        Do Until done() OrElse Now > until
            Threading.Thread.Sleep(50)
        Loop
        Return done()
    End Function

    <Fact>
    Public Sub GetMACsListsThisMachinesAddresses()
        Dim macs As String = General.GetMACs()
        ' The whole string is "|" followed by one or more six-pair uppercase hex addresses, each
        ' closed by "|", e.g. "|AA:BB:CC:DD:EE:FF|".
        Assert.Matches("^\|(([0-9A-F]{2}:){5}[0-9A-F]{2}\|)+$", macs)
        ' Each interface listed under /sys/class/net with a non-empty, non-zero address must
        ' appear in the list; an all-zero address is skipped.
        For Each nic As String In Directory.GetDirectories("/sys/class/net")
            Dim mac As String = File.ReadAllText(Path.Combine(nic, "address")).Trim.ToUpper
            If mac.Length > 0 AndAlso mac <> "00:00:00:00:00:00" Then Assert.Contains("|" & mac & "|", macs)
        Next
    End Sub

    <Fact>
    Public Sub InStringsFindsAnExactMatch()
        Assert.True(General.InStrings("b", "a", "b"))
        ' The match is case-sensitive, so "B" is not found among "a" and "b".
        Assert.False(General.InStrings("B", "a", "b"))
    End Sub

    <Fact>
    Public Sub GetRndStringDrawsFromTheSource()
        Dim code As String = General.GetRndString("xyz", 200)
        Assert.Equal(200, code.Length)
        ' Every character must come from the source, and over 200 draws all three of them turn up.
        Assert.Equal("xyz", String.Concat(code.Distinct.OrderBy(Function(c) c)))
        ' A length of zero gives an empty string.
        Assert.Equal("", General.GetRndString("xyz", 0))
    End Sub

    ''' <summary>
    ''' Both databases are built from the same schema; only the language one gets rows, two texts
    ''' for the code "hello", and "en" is passed as the default language.
    ''' </summary>
    Private Shared Function NewOV() As OV
        'Settings and language databases made from the shipped schema
        Dim folder As String = NewFolder()
        Dim schema As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql"))
        Dim ssApp As New Db.SQLiteService(Path.Combine(folder, "settings.db"))
        Dim ssLang As New Db.SQLiteService(Path.Combine(folder, "lang.db"))
        ssApp.Modify(schema)
        ssLang.Modify(schema)
        ssLang.Modify("INSERT INTO langtext VALUES ('en', 'hello', 'Hello'), ('fr', 'hello', 'Bonjour')")
        Return New OV(ssApp, ssLang, "en")
    End Function

    <Fact>
    Public Sub AppSettingIsInsertedThenUpdated()
        Dim settings As OV = NewOV()
        Assert.Equal("", settings.GetAppSetting("folder"))
        settings.SetAppSetting("folder", "/tmp/a")
        ' The second value replaces the first, and its apostrophe checks that the text survives
        ' SQL quoting on the way in and out.
        settings.SetAppSetting("folder", "/tmp/it's")
        Assert.Equal("/tmp/it's", settings.GetAppSetting("folder"))
    End Sub

    <Fact>
    Public Sub LangTextInDefaultOrGivenLanguageElseTheCode()
        Dim texts As OV = NewOV()
        Assert.Equal("Hello", texts.GetLangText("hello"))
        Assert.Equal("Bonjour", texts.GetLangText("hello", "fr"))
        ' A code with no text in the language comes back as the code itself.
        Assert.Equal("bye", texts.GetLangText("bye"))
    End Sub

    <Fact>
    Public Sub EnglishNames()
        ' Day 7 is Saturday and month 12 is December, so both are numbered from 1.
        Assert.Equal("Sat", TDateTime.GetEnglishWeekdayName(7))
        Assert.Equal("Dec", TDateTime.GetEnglishMonthName(12))
    End Sub

    <Fact>
    Public Sub WeekdayOrdinalMarksOnlyTheLast()
        ' Both dates are Sundays, shown as 0; 20 Dec 2026 is the third Sunday, and 27 Dec 2026 is
        ' the fourth and also the last, so "!!12|L|0" is added only for it.
        Assert.Equal("12|3|0", TDateTime.GetWeekdayOrdinal(#12/20/2026#))
        Assert.Equal("12|4|0!!12|L|0", TDateTime.GetWeekdayOrdinal(#12/27/2026#))
    End Sub

    <Fact>
    Public Sub ExecFileFolderRunsAnExecutable()
        Dim folder As String = NewFolder()
        For Each name As String In {"one", "two"}
            ' Each script touches its own marker file, and chmod makes it executable so it can be
            ' run directly.
            File.WriteAllText(Path.Combine(folder, name & ".sh"), "#!/bin/sh" & vbLf & "touch """ & Path.Combine(folder, name & ".mark") & """" & vbLf)
            Process.Start("chmod", "+x """ & Path.Combine(folder, name & ".sh") & """").WaitForExit()
        Next
        ' The markers are polled for below, since a script may still be running when
        ' ExecFileFolder returns.
        TFile.ExecFileFolder(Path.Combine(folder, "one.sh"))
        ' The form with a window style must run the file as well.
        TFile.ExecFileFolder(Path.Combine(folder, "two.sh"), AppWinStyle.NormalFocus)
        Assert.True(WaitFor(Function() File.Exists(Path.Combine(folder, "one.mark"))))
        Assert.True(WaitFor(Function() File.Exists(Path.Combine(folder, "two.mark"))))
    End Sub

    <Fact>
    Public Sub CreateShortcutWritesTargetAndStartFolder()
        Dim folder As String = NewFolder()
        Dim link As String = Path.Combine(folder, "app.desktop")
        ' The shortcut is written as a desktop entry, whose Exec line quotes the target and whose
        ' Path line holds the start folder.
        TFile.CreateShortcut(link, "/usr/bin/app", folder)
        Dim lines() As String = File.ReadAllLines(link)
        Assert.Contains("Exec=""/usr/bin/app""", lines)
        Assert.Contains("Path=" & folder, lines)
    End Sub

    Private Shared Function NewImage(ByVal folder As String, ByVal width As Integer, ByVal height As Integer) As String
        'A white PNG of that size
        Dim file As String = Path.Combine(folder, width & "x" & height & ".png")
        Using bmp As New Bitmap(width, height), g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            bmp.Save(file, ImageFormat.Png)
        End Using
        Return file
    End Function

    <Fact>
    Public Sub FitlyDisplayImageZoomsLargeAndCentresSmall()
        Dim folder As String = NewFolder()
        Using pb As New PictureBox With {.Width = 100, .Height = 100}
            ' A 300 by 50 image is wider than the 100 by 100 box and must be zoomed; a 20 by 20
            ' image fits and is centred.
            TImage.FitlyDisplayImage(pb, NewImage(folder, 300, 50))
            Assert.Equal(PictureBoxSizeMode.Zoom, pb.SizeMode)
            TImage.FitlyDisplayImage(pb, NewImage(folder, 20, 20))
            Assert.Equal(PictureBoxSizeMode.CenterImage, pb.SizeMode)
        End Using
    End Sub

    <Fact>
    Public Sub WatermarkIsPlacedAtEachPosition()
        Dim folder As String = NewFolder()
        Dim original As String = NewImage(folder, 400, 200)
        For Each pos As TImage.WatermarkPosition In [Enum].GetValues(GetType(TImage.WatermarkPosition))
            Dim marked As String = Path.Combine(folder, pos.ToString & ".png")
            TImage.AddWatermarkText(original, marked, ImageFormat.Png, "HELLO", pos, "#FF0000", 255)
            ' The bounds start inverted, so the first non-white pixel found sets all four.
            Dim left As Integer = 400, right As Integer = -1, top As Integer = 200, bottom As Integer = -1
            Using bmp As New Bitmap(marked)
                For x As Integer = 0 To 399
                    For y As Integer = 0 To 199
                        ' Colours are compared as ARGB values, because a colour read from a pixel
                        ' and the named White are not equal as Color structures even with the same
                        ' channels.
                        If bmp.GetPixel(x, y).ToArgb <> Color.White.ToArgb Then
                            left = Math.Min(left, x) : right = Math.Max(right, x)
                            top = Math.Min(top, y) : bottom = Math.Max(bottom, y)
                        End If
                    Next
                Next
            End Using
            Dim centreX As Integer = (left + right) \ 2, centreY As Integer = (top + bottom) \ 2
            Select Case pos
                ' A corner position must leave the text within 20 pixels of the side edge and 40
                ' of the top or bottom.
                Case TImage.WatermarkPosition.LeftTop : Assert.True(left < 20 AndAlso top < 40, pos.ToString)
                Case TImage.WatermarkPosition.LeftBottom : Assert.True(left < 20 AndAlso bottom > 160, pos.ToString)
                Case TImage.WatermarkPosition.RightTop : Assert.True(right > 380 AndAlso top < 40, pos.ToString)
                Case TImage.WatermarkPosition.RightBottom : Assert.True(right > 380 AndAlso bottom > 160, pos.ToString)
                ' Centred text must have its box centre within 20 pixels of (200, 100).
                Case TImage.WatermarkPosition.Center : Assert.True(Math.Abs(centreX - 200) < 20 AndAlso Math.Abs(centreY - 100) < 20, pos.ToString)
            End Select
        Next
        'A bad colour or an unwritable path is reported, and no file is written
        Dim unwritten As String = Path.Combine(folder, "bad.png")
        ' "nocolour" cannot be read as a colour, so the call must throw and leave no output file.
        Assert.ThrowsAny(Of Exception)(Sub() TImage.AddWatermarkText(original, unwritten, ImageFormat.Png, "HELLO", TImage.WatermarkPosition.Center, "nocolour", 255))
        Assert.False(File.Exists(unwritten))
        ' The folder "none" does not exist, so saving there must throw.
        Assert.ThrowsAny(Of Exception)(Sub() TImage.AddWatermarkText(original, Path.Combine(folder, "none", "bad.png"), ImageFormat.Png, "HELLO", TImage.WatermarkPosition.Center, "#FF0000", 255))
    End Sub

    <Fact>
    Public Sub KillProcessEndsAProgramByName()
        ' A random name keeps any other process from matching, and a copy of sleep runs under its
        ' own file name.
        Dim name As String = "brvkill" & New Random().Next(1000, 9999)
        Dim copy As String = Path.Combine(NewFolder(), name)
        File.Copy("/bin/sleep", copy)
        Dim p As Process = Process.Start(copy, "60")
        Try
            ' The kill is not tried until the process can be seen under the copied name.
            Assert.True(WaitFor(Function() Process.GetProcessById(p.Id).ProcessName = name))
            TProcess.KillProcess("N", name)
            Assert.True(p.WaitForExit(10000))
        Finally
            ' The sleeper is ended here if KillProcess failed, so a failed test leaves nothing
            ' running for the remaining 60 seconds.
            If Not p.HasExited Then p.Kill()
        End Try
    End Sub

End Class
End Namespace
