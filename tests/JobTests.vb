''' <summary>
''' One test for each of DateReader's jobs, then the input rules they rest on. They run in this
''' order, each from the state the one before left, and most begin with ClearAll.
''' </summary>
Module JobTests

    ''' <summary>
    ''' Written and Shown both count minutes from this midnight, so a test can state its samples and
    ''' its expected window as plain minute offsets.
    ''' </summary>
    ReadOnly Day0 As Date = #3/1/2020#
    ''' <summary>
    ''' Gauge and well files are written comma-separated, while precip and excised files and every
    ''' export use tabs.
    ''' </summary>
    Const Tab As String = vbTab

    ''' <summary>
    ''' A time on 1 March 2020 as written in a data file.
    ''' </summary>
    Private Function Written(ByVal minutes As Integer) As String
        ' The format here matches the literal lines the other tests write; for example,
        ' Written(90) gives "03/01/2020 01:30".
        Return Day0.AddMinutes(minutes).ToString("MM/dd/yyyy HH:mm")
    End Function

    ''' <summary>
    ''' A window on 1 March 2020 as lblRange shows it.
    ''' </summary>
    Private Function Shown(ByVal fromMinutes As Integer, ByVal toMinutes As Integer) As String
        ' Joining a Date to a String goes through VB's date conversion under the en-US culture
        ' that Main sets, and that conversion leaves out a midnight time. So Shown(0, 120) is
        ' "3/1/2020 to 3/1/2020 2:00:00 AM".
        Return Day0.AddMinutes(fromMinutes) & " to " & Day0.AddMinutes(toMinutes)
    End Function

    ''' <summary>
    ''' Gauge data whose full view is one minute per pixel, with a sample at 60 minutes.
    ''' </summary>
    Private Function OpenMinutePerPixelGage() As Integer
        ' The tests treat x = 25 as the plot's first minute and x = 5 as margin. Taking 50 pixels
        ' off the width leaves the drawn span, and data lasting that many minutes maps one minute
        ' to each pixel.
        Dim span As Integer = MainForm.pnlPlot.Width - 50
        ' The samples sit at 0, 60 and span. The middle one at minute 60 lies under x = 85, where
        ' the zoom and readout tests look.
        ClickWithFile(MainForm.memOpenGage, DataFile(Written(0) & ",1", Written(60) & ",2", Written(span) & ",3"))
        ' Callers compare the full-view range against Shown(0, span).
        Return span
    End Function

    ''' <summary>
    ''' This test runs first and does not call ClearAll, because it reads the startup state.
    ''' RunTests orders the tests by metadata token, which follows their order in this module, so
    ''' Captions still holds the Instructions box that Load raised.
    ''' </summary>
    Public Sub StartOpensTheMainFormWithInstructions()
        Check("start: frmDataReader is the main form", MainForm IsNot Nothing)
        Check("start: the Instructions box comes first", Captions.Count > 0 AndAlso Captions(0) = "Instructions")
        Check("start: the plot is hidden", Not MainForm.pnlPlot.Visible AndAlso Not MainForm.lblRange.Visible)
    End Sub

    Public Sub OpenGageData()
        ClearAll()
        Dim path As String = DataFile("03/01/2020 00:00,1", "03/01/2020 01:00,2", "03/01/2020 02:00,3")
        ClickWithFile(MainForm.memOpenGage, path)
        Check("open gage: path shown", MainForm.lblGage.Text = path)
        Check("open gage: range", MainForm.lblRange.Text = Shown(0, 120))
        ' Available is checked rather than Visible. A ToolStripItem reports Visible as False while
        ' its menu is closed, even when the item is switched on.
        Check("open gage: plot and hydro export shown", MainForm.pnlPlot.Visible AndAlso MainForm.menFileExportDisplayHydroData.Available)
    End Sub

    Public Sub OpenPrecipData()
        ClearAll()
        ClickWithFile(MainForm.memOpenPrecip, DataFile("03/01/2020 00:00" & Tab & "0.1", "03/01/2020 01:00" & Tab & "0.2"))
        Check("open precip: range", MainForm.lblRange.Text = Shown(0, 60))
        Check("open precip: precip export shown", MainForm.menFileExportDisplayPrecipData.Available)
    End Sub

    Public Sub OpenGageAndPrecipDataDropsEachColumnAlone()
        ClearAll()
        ' Each line holds date, gauge and precip. The gauge series runs from 00:30 to 02:00 and
        ' the precip series from 00:00 to 02:00 without 01:00, so the shared window is 30 to 120
        ' minutes.
        ClickWithFile(MainForm.menOpenGageAndPrecip, DataFile("03/01/2020 00:00,,5", "03/01/2020 00:30,1,6", "03/01/2020 01:00,2,", "03/01/2020 02:00,3,7"))
        Check("gage and precip: the empty gauge field is dropped", MainForm.lblRange.Text = Shown(30, 120))
        Dim gauge As String() = Export(MainForm.menFileExportDisplayHydroData)
        Dim precip As String() = Export(MainForm.menFileExportDisplayPrecipData)
        ' The four lines are the header plus 00:30, 01:00 and 02:00.
        Check("gage and precip: gauge keeps the line with no precip", gauge.Length = 4)
        ' The 01:00 line drops out for lacking precip. The 00:00 line drops out because it lies
        ' before the shared window that the export covers.
        Check("gage and precip, export precip: precip drops that line", precip.SequenceEqual({"Date and Time" & Tab & "Precip", "3/1/2020 12:30:00 AM" & Tab & "6", "3/1/2020 2:00:00 AM" & Tab & "7"}))
    End Sub

    Public Sub OpenObservationWellData()
        ClearAll()
        ClickWithFile(MainForm.menOpenWell, DataFile("03/01/2020 00:30,10", "03/01/2020 01:30,11"))
        Check("open well: range", MainForm.lblRange.Text = Shown(30, 90))
        Check("open well: hydro export shown", MainForm.menFileExportDisplayHydroData.Available)
    End Sub

    Public Sub OpenExcisedPrecipDataSkipsItsHeader()
        ClearAll()
        ClickWithFile(MainForm.menOpenExcisedPrecipData, DataFile("Date and Time" & Tab & "Precip", "3/1/2020 1:00:00 AM" & Tab & "0.5", "3/1/2020 2:00:00 AM" & Tab & "0.25"))
        ' No box means the header line was read as a header and not as a bad date.
        Check("open excised precip: no input error", Captions.Count = 0)
        Check("open excised precip: range", MainForm.lblRange.Text = Shown(60, 120))
    End Sub

    Public Sub OpenExcisedHydroDataPlotsEachHeaderLayout()
        ClearAll()
        ClickWithFile(MainForm.memOpenGage, DataFile("03/01/2020 00:00,1", "03/01/2020 01:00,2"))
        ClearAll()
        ClickWithFile(MainForm.menOpenExcisedHydroData, DataFile("Date and Time" & Tab & "Gauge Height" & Tab & "Piezometric Level", "3/1/2020 11:00:00 PM" & Tab & "0" & Tab & "-9999.9", "3/2/2020" & Tab & "1" & Tab & "10", "3/2/2020 1:00:00 AM" & Tab & "2" & Tab & "20"))
        ' With the -9999.9 well value dropped, the well starts at midnight on 2 March. The full
        ' view therefore begins at midnight, the first time both columns hold a kept value.
        Check("excised hydro, gauge and well: range, less the -9999.9 row", MainForm.lblRange.Text = "3/2/2020 to 3/2/2020 1:00:00 AM")
        ' x = 25 is the left edge of the full view, so the readout shows the window's first
        ' sample.
        Mouse(MainForm.pnlPlot, "OnMouseMove", MouseButtons.None, 25)
        Check("excised hydro, gauge and well: both filled", MainForm.lblGagePosition.Text = "gauge: 1" AndAlso MainForm.lblWellPosition.Text = "well: 10")

        ClearAll()
        ClickWithFile(MainForm.menOpenExcisedHydroData, DataFile("Date and Time" & Tab & "Gauge Height", "3/3/2020" & Tab & "5", "3/3/2020 1:00:00 AM" & Tab & "6"))
        Check("excised hydro, gauge only: range", MainForm.lblRange.Text = "3/3/2020 to 3/3/2020 1:00:00 AM")
        Mouse(MainForm.pnlPlot, "OnMouseMove", MouseButtons.None, 25)
        Check("excised hydro, gauge only: gauge filled", MainForm.lblGagePosition.Text = "gauge: 5" AndAlso MainForm.lblWellPosition.Text = "")

        ClearAll()
        ClickWithFile(MainForm.menOpenExcisedHydroData, DataFile("Date and Time" & Tab & "Piezometric Level", "3/4/2020" & Tab & "7", "3/4/2020 1:00:00 AM" & Tab & "8"))
        Check("excised hydro, other header: range", MainForm.lblRange.Text = "3/4/2020 to 3/4/2020 1:00:00 AM")
        Mouse(MainForm.pnlPlot, "OnMouseMove", MouseButtons.None, 25)
        Check("excised hydro, other header: well filled", MainForm.lblGagePosition.Text = "" AndAlso MainForm.lblWellPosition.Text = "well: 7")
    End Sub

    Public Sub ExportDisplayHydroDataLayouts()
        ' The gauge and well layout is checked in the interpolation test, gauge only in the zoom
        ' test.
        ClearAll()
        ClickWithFile(MainForm.menOpenWell, DataFile("03/01/2020 00:00,10", "03/01/2020 01:00,11"))
        Dim well As String() = Export(MainForm.menFileExportDisplayHydroData)
        Check("export hydro: success box", Captions.SequenceEqual({"Output Successful!"}))
        ' The midnight row is written as "3/1/2020" with no time, in the same form Shown produces.
        Check("export hydro, well only", well.SequenceEqual({"Date and Time" & Tab & "Piezometric Level", "3/1/2020" & Tab & "10", "3/1/2020 1:00:00 AM" & Tab & "11"}))
    End Sub

    Public Sub ExportDisplayHydroDataInterpolatesEveryWellInterval()
        ClearAll()
        ' The gauge times, at 0, 15, 90, 150 and 180 minutes, are the rows the export writes. The
        ' well readings at 0, 60, 120 and 180 must be interpolated onto them.
        ClickWithFile(MainForm.memOpenGage, DataFile("03/01/2020 00:00,1", "03/01/2020 00:15,1", "03/01/2020 01:30,1", "03/01/2020 02:30,1", "03/01/2020 03:00,1"))
        ClickWithFile(MainForm.menOpenWell, DataFile("03/01/2020 00:00,10", "03/01/2020 01:00,12", "03/01/2020 02:00,20", "03/01/2020 03:00,21"))
        Dim lines As String() = Export(MainForm.menFileExportDisplayHydroData)
        Check("interpolation: three-column header", lines(0) = "Date and Time" & Tab & "Gauge Height" & Tab & "Piezometric Level")
        Dim levels As Double() = lines.Skip(1).Select(Function(l) CDbl(l.Split(vbTab)(2))).ToArray()
        ' Taking the straight line between the well samples on each side gives: 15 → 10 + 15/60·2
        ' = 10.5; 90 → 12 + 30/60·8 = 16; 150 → 20 + 30/60·1 = 20.5.
        Dim expected As Double() = {10, 10.5, 16, 20.5, 21}
        ' The check's name carries the levels that were read, so a failure prints them.
        Check("interpolation: " & String.Join(" ", levels), levels.Length = 5 AndAlso Enumerable.Range(0, 5).All(Function(i) Math.Abs(levels(i) - expected(i)) < 0.000001))
    End Sub

    Public Sub ClearAllDataEmptiesEverySeries()
        ClearAll()
        ClickWithFile(MainForm.memOpenGage, DataFile("03/01/2020 00:00,1", "03/01/2020 01:00,2"))
        ClickWithFile(MainForm.memOpenPrecip, DataFile("03/01/2020 00:00,1", "03/01/2020 01:00,2"))
        ' Moving the mouse first fills the position labels, which makes the check for blank labels
        ' meaningful.
        Mouse(MainForm.pnlPlot, "OnMouseMove", MouseButtons.None, 25)
        MainForm.memClearAllData.PerformClick()
        Check("clear: plot and range hidden", Not MainForm.pnlPlot.Visible AndAlso Not MainForm.lblRange.Visible)
        Check("clear: exports hidden", Not MainForm.menFileExportDisplayHydroData.Available AndAlso Not MainForm.menFileExportDisplayPrecipData.Available)
        Check("clear: position labels blank", MainForm.lblGagePosition.Text = "" AndAlso MainForm.lblWellPosition.Text = "")
        ClickWithFile(MainForm.menOpenWell, DataFile("03/05/2020 00:00,1", "03/05/2020 01:00,2"))
        ' The well opens on 5 March with no overlap box. That shows no earlier series was left to
        ' intersect with it.
        Check("clear: next data shown on its own span", MainForm.lblRange.Text = "3/5/2020 to 3/5/2020 1:00:00 AM" AndAlso Captions.Count = 0)
    End Sub

    Public Sub ZoomWithTwoLeftClicksAndResetWithRightClick()
        ClearAll()
        Dim span As Integer = OpenMinutePerPixelGage()
        ' The clicks fall at minutes 90 and then 30. Clicking in reverse order still gives the
        ' window 30 to 90.
        Mouse(MainForm.pnlPlot, "OnMouseClick", MouseButtons.Left, 25 + 90)
        Mouse(MainForm.pnlPlot, "OnMouseClick", MouseButtons.Left, 25 + 30)
        Check("zoom: window between the clicks", MainForm.lblRange.Text = Shown(30, 90))
        Dim lines As String() = Export(MainForm.menFileExportDisplayHydroData)
        ' Only the sample at minute 60 lies inside the zoomed window.
        Check("zoom: export holds the window only", lines.SequenceEqual({"Date and Time" & Tab & "Gauge Height", "3/1/2020 1:00:00 AM" & Tab & "2"}))
        Mouse(MainForm.pnlPlot, "OnMouseClick", MouseButtons.Right, 0)
        Check("zoom: right click shows the full span", MainForm.lblRange.Text = Shown(0, span))
    End Sub

    Public Sub MouseWheelMovesAZoomedWindow()
        ClearAll()
        Dim span As Integer = OpenMinutePerPixelGage()
        ' The wheel is raised on the form itself, not on pnlPlot.
        Mouse(MainForm, "OnMouseWheel", MouseButtons.None, 0, 120)
        Check("wheel: nothing at full view", MainForm.lblRange.Text = Shown(0, span))
        Mouse(MainForm.pnlPlot, "OnMouseClick", MouseButtons.Left, 25 + 30)
        Mouse(MainForm.pnlPlot, "OnMouseClick", MouseButtons.Left, 25 + 90)
        ' The zoomed window is 30 to 90, 60 minutes wide. A negative delta moves it later by that
        ' width, to 90 to 150.
        Mouse(MainForm, "OnMouseWheel", MouseButtons.None, 0, -120)
        Check("wheel: backward moves by the window's width", MainForm.lblRange.Text = Shown(90, 150))
        Mouse(MainForm, "OnMouseWheel", MouseButtons.None, 0, 120)
        ' Two forward steps would take 90–150 to 30–90 and then to −30–30. The window stops at the
        ' data's start and keeps its 60-minute width, so it ends at 0 to 60.
        Mouse(MainForm, "OnMouseWheel", MouseButtons.None, 0, 120)
        Check("wheel: forward stops at the data's start", MainForm.lblRange.Text = Shown(0, 60))
    End Sub

    Public Sub MousePositionReadout()
        ClearAll()
        Dim span As Integer = OpenMinutePerPixelGage()
        ClickWithFile(MainForm.menOpenWell, DataFile(Written(0) & ",10", Written(60) & ",20", Written(span) & ",30"))
        ' x = 85 is minute 60, where both series have a sample, so the readout needs no
        ' interpolation.
        Mouse(MainForm.pnlPlot, "OnMouseMove", MouseButtons.None, 25 + 60)
        Check("readout: date under the cursor", MainForm.lblMousePosition.Text = CStr(Day0.AddMinutes(60)))
        Check("readout: gauge and well values", MainForm.lblGagePosition.Text = "gauge: 2" AndAlso MainForm.lblWellPosition.Text = "well: 20")
        Mouse(MainForm.pnlPlot, "OnMouseMove", MouseButtons.None, 5)
        Check("readout: blank in the margin", MainForm.lblMousePosition.Text = "" AndAlso MainForm.lblGagePosition.Text = "" AndAlso MainForm.lblWellPosition.Text = "")
    End Sub

    Public Sub SeveralSeriesShareTheirOverlap()
        ClearAll()
        ClickWithFile(MainForm.memOpenGage, DataFile("03/01/2020 00:00,1", "03/01/2020 01:00,2", "03/01/2020 02:00,3"))
        ClickWithFile(MainForm.menOpenWell, DataFile("03/01/2020 01:00,1", "03/01/2020 02:00,2", "03/01/2020 03:00,3"))
        ' The gauge runs 0 to 120 and the well 60 to 180, so the full view is 60 to 120.
        Check("several series: full view is the overlap", MainForm.lblRange.Text = Shown(60, 120))
        ClickWithFile(MainForm.memOpenPrecip, DataFile("03/05/2020 00:00,1", "03/05/2020 01:00,2"))
        Check("several series: no overlap box", Captions.SequenceEqual({"Data don't overlap!"}))
        ' Both checks show that the gauge and well series went too, not only the precip that
        ' failed to overlap.
        Check("several series: no overlap clears all data", Not MainForm.lblRange.Visible AndAlso Not MainForm.menFileExportDisplayHydroData.Available)
    End Sub

    Public Sub InputChecks()
        ClearAll()
        ' The file has no final newline. Two lines raise boxes: the bad date and "x". The empty,
        ' -999.99 and 999.99 values are dropped without a box.
        ClickWithFile(MainForm.memOpenGage, DataFile(False, "bad date,2", "03/01/2020 00:00,1", "03/01/2020 00:20,x", "03/01/2020 00:30,", "03/01/2020 00:40,-999.99", "03/01/2020 00:50,999.99", "03/01/2020 01:00,4"))
        Check("input: a box for the bad date and the non-number only", Captions.SequenceEqual({"Input error with date bad date at line #1", "x at line #2 is not a number.  Please correct input data."}))
        ' The range ends at 01:00, which comes from the unterminated last line.
        Check("input: the bad date's line is dropped, the last line without a newline kept", MainForm.lblRange.Text = Shown(0, 60))
        Dim lines As String() = Export(MainForm.menFileExportDisplayHydroData)
        ' The three lines are the header, 00:00 and 01:00.
        Check("input: missing values are dropped", lines.Length = 3)
        ' Only the captions are reset here, not the data, so the next count covers that load
        ' alone.
        Captions.Clear()
        ClickWithFile(MainForm.memOpenGage, DataFile("03/01/2020 00:00,a", "03/01/2020 00:01,b", "03/01/2020 00:02,c", "03/01/2020 00:03,d", "03/01/2020 00:10,1", "03/01/2020 00:20,2"))
        ' Four non-numbers in one load raise four boxes and still plot the two good samples.
        Check("input: errors count per load", Captions.Count = 4 AndAlso MainForm.lblRange.Text = Shown(10, 20))

        ClearAll()
        ' The good 01:00 sample comes first, followed by six non-numbers.
        ClickWithFile(MainForm.memOpenGage, DataFile("03/01/2020 01:00,4", "03/01/2020 00:00,a", "03/01/2020 00:01,b", "03/01/2020 00:02,c", "03/01/2020 00:03,d", "03/01/2020 00:04,e", "03/01/2020 00:05,f"))
        Check("input: six errors end the load unplotted", Captions.Count = 6 AndAlso Not MainForm.pnlPlot.Visible)
        ClickWithFile(MainForm.menOpenWell, DataFile("03/01/2020 00:00,1", "03/01/2020 00:30,2"))
        ' The well alone sets the range, and no further box appears, so the ended load kept no
        ' gauge series.
        Check("input: the ended load leaves nothing behind", MainForm.lblRange.Text = Shown(0, 30) AndAlso Captions.Count = 6)
    End Sub

End Module
