Imports IO = System.IO

''' <summary>Commons1, CustomContentFolder and FileSearchClass.</summary>
Public Class CommonsTests
    Public Sub New()
        ' Each test instance calls Activate with the shared password before using Commons1.
        Commons1.Activate(LogTests.Password)
    End Sub

    <Fact>
    Public Sub ValXReadsFeetInchesAndFractions()
        Dim feetInch As Boolean
        ' 27 feet and 6 1/2 inches is 27 * 12 + 6 + 0.5 = 330.5 inches. The feet mark sets
        ' feetInch.
        Assert.Equal(330.5, Commons1.ValX("27'-6 1/2""", feetInch))
        Assert.True(feetInch)
        ' The leading minus covers the whole length: -(27 * 12 + 6) = -330.
        Assert.Equal(-330.0, Commons1.ValX("-27'-6"""))
        ' Without marks, a whole number and a fraction add up in one unit: 27 + 0.5.
        Assert.Equal(27.5, Commons1.ValX("27 1/2"))
        Assert.Equal(0.75, Commons1.ValX("3/4"))
        Assert.Equal(12.0, Commons1.ValX("12"""))
        ' feetInch starts False and stays False for a plain number. The spaces around it are
        ' ignored.
        feetInch = False
        Assert.Equal(12.5, Commons1.ValX(" 12.5 ", feetInch))
        Assert.False(feetInch)
        ' 5' is 60 inches. The inch mark is optional (5'6 gives 66), and two single quotes also
        ' count as one (5'6'' gives 66).
        Assert.Equal({60.0, 66.0, 66.0}, {"5'", "5'6", "5'6''"}.Select(Function(length) Commons1.ValX(length)))
    End Sub

    <Fact>
    Public Sub LengthsPrintAsArchitecturalFeetAndInches()
        Dim feet, inches As Double
        ' 330.5 inches splits into 27 feet and 330.5 - 27 * 12 = 6.5 inches.
        Commons1.ExtractFeetInch("330.5", feet, inches)
        Assert.Equal({27.0, 6.5}, {feet, inches})
        Assert.Equal("27'-6.5""", Commons1.LengthToArchitecture(330.5))
        ' A whole number of feet prints without an inch part. A length below one foot prints in
        ' inches only, with its sign.
        Assert.Equal("2'", Commons1.LengthToArchitecture(24))
        Assert.Equal("-6""", Commons1.LengthToArchitecture(-6))
        Assert.Equal("0", Commons1.LengthToArchitecture(0))
        Assert.Equal("30.5""", Commons1.LengthToArchitecture(30.5, all_In_inches:=True))
        ' With precision 16, the 0.3 inch left of 330.3 becomes 0.3 * 16 = 4.8, which rounds to
        ' 5/16. Without the third argument, the text starts with a line feed and has two spaces
        ' before the fraction.
        Assert.Equal(vbLf & "27'-6  5/16""", Commons1.LengthToArchitecture(330.3, True, precision:=16))
        Assert.Equal("27'-6 5/16""", Commons1.LengthToArchitecture(330.3, True, True, 16))
        ' 0.34 * 12 = 4.08 rounds to 4/12, which is reduced to 1/3. With no3x, thirds are avoided
        ' and 3/8 is given instead.
        Assert.Equal("1/3""", Commons1.LengthToArchitecture(0.34, True, True, 12))
        Assert.Equal("3/8""", Commons1.LengthToArchitecture(0.34, True, True, 12, no3x:=True))
        ' 6.99 * 16 = 111.84 rounds to 112/16, which carries to a whole 7 inches.
        Assert.Equal("7""", Commons1.LengthToArchitecture(6.99, True, True, 16))
        ' 35.99 rounds to 36 inches, which prints as 3'. Precision 0 rounds 35.7 to whole inches,
        ' so it also gives 36 and 3'.
        Assert.Equal({"3'", "3'"}, {Commons1.LengthToArchitecture(35.99, True, True, 16), Commons1.LengthToArchitecture(35.7, True, True, 0)})
        Assert.Equal("not a number", Commons1.LengthToArchitecture(Double.NaN))
    End Sub

    <Fact>
    Public Sub TimeToStringShowsHoursMinutesAndSeconds()
        ' 3725 seconds is 1 hour, 2 minutes and 5 seconds. Hours and minutes are left out when
        ' they are zero.
        Assert.Equal("1:2'5""", Commons1.TimeToString(3725))
        Assert.Equal("1'5""", Commons1.TimeToString(65))
        Assert.Equal("5""", Commons1.TimeToString(5))
    End Sub

    <Fact>
    Public Sub FillImageStretchesOverTheCanvas()
        Dim green As New Bitmap(10, 10)
        Graphics.FromImage(green).Clear(Color.Green)
        Dim stretched As Bitmap = CType(Commons1.FillImage(green, 20, 16), Bitmap)
        Assert.Equal(New Size(20, 16), stretched.Size)
        Assert.Equal(Color.Green.ToArgb(), stretched.GetPixel(10, 8).ToArgb())
        ' Drawing the image at 5,5 with size 10 by 10 leaves the rest of the 20 by 16 canvas
        ' transparent, which is why the pixel at 1,1 has alpha 0.
        Dim placed As Bitmap = CType(Commons1.FillImage(green, 20, 16, 5, 5, 10, 10), Bitmap)
        Assert.Equal(Color.Green.ToArgb(), placed.GetPixel(10, 10).ToArgb())
        Assert.Equal(0, placed.GetPixel(1, 1).A)
    End Sub

    <Fact>
    Public Sub ScrollToEndAndTheNoticeBubble()
        Dim box As New TextBox With {.Multiline = True, .Text = "one" & vbCrLf & "two"}
        Commons1.ScrollToEnd(box)
        Assert.Equal(box.Text.Length, box.SelectionStart)
        ' When an existing NotifyIcon is passed in, it is reused and its title and text are
        ' replaced.
        Using notice As NotifyIcon = Commons1.ShowInfoNoticeBubble("Title", "Message", 0)
            Assert.True(notice.Visible)
            Assert.Equal("Message", notice.BalloonTipText)
            Assert.Same(notice, Commons1.ShowInfoNoticeBubble("Again", "Next", 0, notice))
            Assert.Equal("Again", notice.BalloonTipTitle)
        End Using
    End Sub

    Private Shared Sub PressOK(ByVal window As Form)
        ' Clicks the button captioned OK among the window's controls.
        Ui.All(window).OfType(Of Button).First(Function(button) button.Text = "OK").PerformClick()
    End Sub

    <Fact>
    Public Sub BrowseFolderReturnsTheChosenFolderOrNothingOnCancel()
        ' The chosen folder comes back without a trailing separator, so the expected value is
        ' trimmed to match.
        Dim folder As String = IO.Path.GetTempPath().TrimEnd(IO.Path.DirectorySeparatorChar)
        Dim result As String = Nothing
        Assert.Equal({"Browse For Folder"}, Ui.Shown(Sub() result = Commons1.OokiiBrowseFolder(folder, "Pick"), AddressOf PressOK))
        Assert.Equal(folder, result)
        ' If no answer presses OK, no folder is returned.
        Ui.Shown(Sub() result = Commons1.OokiiBrowseFolder(folder))
        Assert.Equal("", result)
        Dim content As New CustomContentFolder("Data", "", folder)
        ' BrowseSettingPath keeps the chosen folder in SettingPath.
        Ui.Shown(Sub() content.BrowseSettingPath("Choose", True), AddressOf PressOK)
        Assert.Equal(folder, content.SettingPath)
    End Sub

    <Fact>
    Public Sub ContentFoldersCombinePathsAndFallBackToTheDefault()
        Dim root As String = IO.Path.GetTempPath()
        Dim content As New CustomContentFolder("Data", root, "/default")
        ' GetPath combines the root with every part it is given.
        Assert.Equal(IO.Path.Combine(root, "In", "a.txt"), content.GetPath("In", "a.txt"))
        Assert.Equal(IO.Path.Combine("/default", "In"), content.GetDefaultPath("In"))
        ' A file missing under the root is looked up under the default folder. With no parts
        ' given, the root itself comes back.
        Assert.Equal(IO.Path.Combine("/default", "missing.txt"), content.GetPath_DefaultSupport("missing.txt"))
        Assert.Equal(root, content.GetPath_DefaultSupport())
        ' A Nothing root makes the default folder the setting path.
        Assert.Equal("/default", New CustomContentFolder("Data", Nothing, "/default").SettingPath)
    End Sub

    <Fact>
    Public Sub FileSearchFollowsMasksRecursionAndCancel()
        Dim root As String = IO.Path.Combine(IO.Path.GetTempPath(), "toolbox-search")
        ' Files left by an earlier run are cleared, so the names found are exactly the five
        ' created below.
        If IO.Directory.Exists(root) Then IO.Directory.Delete(root, True)
        For Each file As String In {"a.txt", "b.log", "sub/c.txt", "sub/deeper/d.txt", "other/e.txt"}
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(IO.Path.Combine(root, file)))
            IO.File.WriteAllText(IO.Path.Combine(root, file), "")
        Next
        Dim names As Func(Of ArrayList, String()) = Function(found) found.Cast(Of IO.FileSystemInfo).Select(Function(info) info.Name).OrderBy(Function(name) name).ToArray()
        Dim search As New FileSearchClass(root)
        ' The search reads MessageBoxX.mProgBar, so a bar must be open; setting CancelClicked on
        ' it later stops the search.
        MessageBoxX.StartProgressionBarX("Search", "", 10)
        Try
            ' Only folders matching "sub*" are entered. That finds c.txt, but not d.txt in
            ' "deeper" or e.txt in "other".
            search.Search(root, "*.txt", "sub*")
            Assert.Equal({"a.txt", "c.txt"}, names(search.Files))
            Assert.Equal({"sub"}, names(search.Directories))
            ' Masks are split on ";" and the empty entries are skipped. False stops the recursion,
            ' yet both folders are still listed.
            search.Search(root, ";*.txt;*.log;", Nothing, False)
            Assert.Equal({"a.txt", "b.log"}, names(search.Files))
            Assert.Equal({"other", "sub"}, names(search.Directories))
            ' Without arguments, the search starts at the root given to the constructor, matches
            ' every file and goes into every folder.
            search.Search()
            Assert.Equal({"a.txt", "b.log", "c.txt", "d.txt", "e.txt"}, names(search.Files))
            MessageBoxX.mProgBar.CancelClicked = True
            search.Search()
            Assert.Empty(search.Files)
        Finally
            ' The bar is closed in Finally, so a failed assertion doesn't leave it open for later
            ' tests.
            MessageBoxX.CloseProgressBar()
        End Try
        ' Without any root, Search throws an ArgumentException.
        Assert.Throws(Of ArgumentException)(Sub() Call New FileSearchClass().Search())
    End Sub
End Class
