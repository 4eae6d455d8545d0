''' <summary>
''' Loads time series of gauge height, precipitation and piezometric (well) level from delimited
''' text files. It plots them on a panel over the span where all loaded series overlap, and exports
''' the displayed span back to tab-separated text. Each open handler clears only its own series,
''' reads date and value fields through the shared Getdate and GetNumber readers into growing
''' arrays, trims the spare slot and calls PlotIt. PlotIt calls calculatescale, which sets the
''' shared time window, the pixel scales and the PlotGage, PlotPrecip and PlotWell flags; the mouse
''' handlers and exports then read these. Left clicks narrow the window and set clipped so later
''' redraws keep it. The wheel pans within the bounds recorded on the last unclipped redraw, and a
''' right click restores the full overlap.
''' </summary>
Public Class frmDataReader

    Dim InputFile As System.IO.FileInfo
    ''' <summary>
    ''' Shared reader for the file being loaded. The open handlers open it, Getdate and GetNumber
    ''' consume it one character at a time, and the handler closes it after the read loop or when it
    ''' gives up on errors.
    ''' </summary>
    Dim InputString As System.IO.StreamReader
    ''' <summary>
    ''' Set by Getdate or GetNumber once Peek reports no more characters. The load loops stop on it,
    ''' so each handler resets it to False before reading.
    ''' </summary>
    Dim EndofFile As Boolean = False
    Dim Missing As Boolean  'carria return or double comma
    Dim DateMissing As Boolean  'empty or unparseable date on the current line
    ''' <summary>
    ''' True once the last load produced at least one record; PlotIt, the mouse move readout and the
    ''' wheel do nothing while it is False. Each load resets it, so it reflects only the most recent
    ''' file even when other series remain loaded.
    ''' </summary>
    Dim DataProcessed As Boolean
    ''' <summary>
    ''' These three flags are recomputed by calculatescale on each redraw. A series is flagged only
    ''' if it has at least two samples and one of them falls at or after DateMin. The exports and
    ''' mouse readouts rely on them.
    ''' </summary>
    Dim PlotGage As Boolean
    Dim PlotPrecip As Boolean
    Dim PlotWell As Boolean
    ''' <summary>
    ''' Value arrays run parallel to the matching Date and SerialDate arrays, index for index. While
    ''' a file is read, each keeps one spare trailing slot. After trimming, an array of length 1
    ''' holds either no data or a single record, which is why later code tests Length &gt; 1 for a
    ''' plottable series.
    ''' </summary>
    Dim Gage(0) As Double
    Dim Precip(0) As Double
    Dim Well(0) As Double
    Dim GageDate(0) As Date
    Dim PrecipDate(0) As Date
    Dim WellDate(0) As Date
    ''' <summary>
    ''' Times as fractional days since Date.MinValue, so a reading six hours after another is 0.25
    ''' greater. All window, scale and search arithmetic uses these. The early loop exits and
    ''' FindDate assume rows in ascending time.
    ''' </summary>
    Dim GageSerialDate(0) As Double
    Dim PrecipSerialDate(0) As Double
    Dim WellSerialDate(0) As Double
    ''' <summary>
    ''' Value extremes of each series within the current window, found by calculatescale and passed
    ''' to WorldToPoint as the lower bound of the vertical mapping.
    ''' </summary>
    Dim GageMax As Double
    Dim GageMin As Double
    ''' <summary>
    ''' Value scales are pixels per data unit; DateScale is pixels per day.
    ''' </summary>
    Dim GageScale As Double
    Dim WellMax As Double
    Dim WellMin As Double
    Dim WellScale As Double
    Dim PrecipMax As Double
    Dim PrecipMin As Double
    Dim PrecipScale As Double
    ''' <summary>
    ''' The time window currently drawn, in serial days. Unclipped redraws set it to the overlap of
    ''' all loaded series; clicks and the wheel move it.
    ''' </summary>
    Dim DateMax As Double
    Dim DateMin As Double
    Dim DateScale As Double
    ''' <summary>
    ''' Ends of a left-click selection, clamped to the window when taken.
    ''' </summary>
    Dim BeginAtTime As Double
    Dim EndAtTime As Double
    ''' <summary>
    ''' Bounds of the full overlap, recorded only on unclipped redraws; the wheel keeps a panned
    ''' window inside them.
    ''' </summary>
    Dim GlobalBeginAtTime As Double
    Dim GlobalEndAtTime As Double
    ''' <summary>
    ''' Blank border in pixels on each side of the plot area. Both pixel-to-time conversions
    ''' subtract it and WorldToPoint adds it.
    ''' </summary>
    Dim PanelMargin As Integer = 25
    ''' <summary>
    ''' True between the first and second left click of a selection.
    ''' </summary>
    Dim StartClicked As Boolean = False
    ''' <summary>
    ''' When True, calculatescale keeps the current DateMin and DateMax instead of resetting them to
    ''' the full overlap.
    ''' </summary>
    Dim clipped As Boolean = False
    ''' <summary>
    ''' Count of parse failures in the current load. Getdate and GetNumber increment it, and the
    ''' load loops abort once it passes five.
    ''' </summary>
    Dim ErrorsThrown As Integer = 0


    ''' <summary>
    ''' Redraws because drawing done through CreateGraphics is not kept by the panel. Resizing also
    ''' changes the pixel scales that calculatescale derives from the panel size.
    ''' </summary>
    Private Sub frmDataReader_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Call PlotIt()

    End Sub

    ''' <summary>
    ''' Redraws whenever the form regains focus, repainting a plot that an overlapping window
    ''' erased.
    ''' </summary>
    Private Sub frmDataReader_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        Call PlotIt()

    End Sub

    ''' <summary>
    ''' Loads a date, gauge height file. Only the gauge arrays are reset, so precipitation or well
    ''' series already loaded stay, and calculatescale later limits the plot to their common span.
    ''' The arrays are emptied before the dialog opens, so cancelling it still discards the previous
    ''' gauge series.
    ''' </summary>
    Private Sub memOpenGage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles memOpenGage.Click

        ReDim GageDate(0)
        ReDim Gage(0)
        ReDim GageSerialDate(0)

        Dim file As New OpenFileDialog
        Dim n As Double
        Dim d As Date

        ' Each load starts with fresh end, error and result state; DataProcessed stays False
        ' unless this file yields a record.
        EndofFile = False
        ErrorsThrown = 0
        DataProcessed = False

        file.RestoreDirectory = True

        'display dialog box for file open

        If file.ShowDialog() = DialogResult.OK Then

            InputFile = New System.IO.FileInfo(file.FileName)

            ' OpenText reads the file as UTF-8 text.
            InputString = InputFile.OpenText

            lblGage.Text = file.FileName
            lblGage.Show()

            ' Each pass reads one date field, then one value field. Getdate skips leading
            ' delimiters, so the line feed left after a value and any blank lines are passed over.
            Do
                d = Getdate()
                ' More than five parse errors (each already shown in a message box) end the load
                ' at this point. The series is emptied and DataProcessed stays False, so nothing is
                ' plotted.
                If ErrorsThrown > 5 Then
                    InputString.Close()
                    ReDim GageDate(0), Gage(0), GageSerialDate(0)
                    ErrorsThrown = 0
                    Exit Sub
                End If
                n = GetNumber()

                ' Appends by writing into the spare last slot and then growing the array by one.
                ' After three kept rows, GageDate has length 4 with the last slot unused.
                If Not Missing Then
                    GageDate(GageDate.Length - 1) = d
                    ReDim Preserve GageDate(GageDate.Length)
                    ' Duration makes the span positive; since a parsed date is never earlier than
                    ' Date.MinValue, it equals the plain difference.
                    GageSerialDate(GageSerialDate.Length - 1) = d.Subtract(Date.MinValue).Duration.TotalDays
                    ReDim Preserve GageSerialDate(GageSerialDate.Length)

                    Gage(Gage.Length - 1) = n
                    ReDim Preserve Gage(Gage.Length)

                End If

            Loop Until EndofFile

            InputString.Close()

            ' At least one kept row leaves Length above 1. The trim then sets the upper bound to
            ' Length - 2, removing the spare slot, so length 4 becomes 3.
            DataProcessed = (GageDate.Length - 1) > 0
            If GageDate.Length > 1 Then
                ReDim Preserve GageDate(GageDate.Length - 2)
                ReDim Preserve GageSerialDate(GageSerialDate.Length - 2)
                ReDim Preserve Gage(Gage.Length - 2)
            End If

            ' The plot and export controls are shown only when the file had usable rows.
            If DataProcessed Then
                pnlPlot.Visible = True
                lblRange.Visible = True
                menFileExportDisplayHydroData.Visible = True
                lblMousePosition.Visible = True
            End If

            'display plot of gage height
            PlotIt()

        End If

    End Sub

    ''' <summary>
    ''' Loads a date, precipitation file with the same append and trim steps as the gauge load,
    ''' leaving the other series in place. The result enables the precipitation export menu.
    ''' </summary>
    Private Sub memOpenPrecip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles memOpenPrecip.Click

        ReDim PrecipDate(0)
        ReDim Precip(0)
        ReDim PrecipSerialDate(0)

        Dim file As New OpenFileDialog
        Dim n As Double
        Dim d As Date

        EndofFile = False
        ErrorsThrown = 0
        DataProcessed = False

        file.RestoreDirectory = True

        'display dialog box for file open

        If file.ShowDialog() = DialogResult.OK Then

            InputFile = New System.IO.FileInfo(file.FileName)

            InputString = InputFile.OpenText

            ' The file name goes into the same label for every kind of load.
            lblGage.Text = file.FileName
            lblGage.Show()

            Do
                d = Getdate()
                n = GetNumber()
                ' Here the error limit is checked after both fields of a row are read.
                If ErrorsThrown > 5 Then
                    InputString.Close()
                    ReDim PrecipDate(0), Precip(0), PrecipSerialDate(0)
                    ErrorsThrown = 0
                    Exit Sub
                End If

                If Not Missing Then
                    PrecipDate(PrecipDate.Length - 1) = d
                    ReDim Preserve PrecipDate(PrecipDate.Length)
                    PrecipSerialDate(PrecipSerialDate.Length - 1) = d.Subtract(Date.MinValue).Duration.TotalDays
                    ReDim Preserve PrecipSerialDate(PrecipSerialDate.Length)

                    Precip(Precip.Length - 1) = n
                    ReDim Preserve Precip(Precip.Length)

                End If

            Loop Until EndofFile

            InputString.Close()

            DataProcessed = (PrecipDate.Length - 1) > 0
            If PrecipDate.Length > 1 Then
                ReDim Preserve PrecipDate(PrecipDate.Length - 2)
                ReDim Preserve PrecipSerialDate(PrecipSerialDate.Length - 2)
                ReDim Preserve Precip(Precip.Length - 2)
            End If

            If DataProcessed Then
                pnlPlot.Visible = True
                lblRange.Visible = True
                menFileExportDisplayPrecipData.Visible = True
                lblMousePosition.Visible = True
            End If

            'display plot of gage height
            PlotIt()

        End If

    End Sub

    ''' <summary>
    ''' Loads a three-column file of date, gauge height and precipitation. Both series take each
    ''' row's date, but each value is kept or dropped on its own Missing flag, so the two arrays can
    ''' end up with different lengths.
    ''' </summary>
    Private Sub menOpenGageAndPrecip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menOpenGageAndPrecip.Click

        ReDim GageDate(0)
        ReDim Gage(0)
        ReDim GageSerialDate(0)
        ReDim PrecipDate(0)
        ReDim Precip(0)
        ReDim PrecipSerialDate(0)

        Dim file As New OpenFileDialog
        Dim n As Double
        Dim d As Date
        Dim n1 As Double
        EndofFile = False
        ErrorsThrown = 0
        DataProcessed = False

        file.RestoreDirectory = True

        'display dialog box for file open

        If file.ShowDialog() = DialogResult.OK Then

            InputFile = New System.IO.FileInfo(file.FileName)

            InputString = InputFile.OpenText

            lblGage.Text = file.FileName
            lblGage.Show()

            Do
                d = Getdate()
                n = GetNumber()
                ' Missing must be copied before the second GetNumber overwrites it; m belongs to
                ' the gauge value and m1 to the precipitation value.
                Dim m As Boolean = Missing
                n1 = GetNumber()
                If ErrorsThrown > 5 Then
                    InputString.Close()
                    ReDim GageDate(0), Gage(0), GageSerialDate(0), PrecipDate(0), Precip(0), PrecipSerialDate(0)
                    ErrorsThrown = 0
                    Exit Sub
                End If
                Dim m1 As Boolean = Missing

                If Not m Then
                    GageDate(GageDate.Length - 1) = d
                    ReDim Preserve GageDate(GageDate.Length)
                    GageSerialDate(GageSerialDate.Length - 1) = d.Subtract(Date.MinValue).Duration.TotalDays
                    ReDim Preserve GageSerialDate(GageSerialDate.Length)

                    Gage(Gage.Length - 1) = n
                    ReDim Preserve Gage(Gage.Length)
                End If

                If Not m1 Then
                    PrecipDate(PrecipDate.Length - 1) = d
                    ReDim Preserve PrecipDate(PrecipDate.Length)
                    PrecipSerialDate(PrecipSerialDate.Length - 1) = d.Subtract(Date.MinValue).Duration.TotalDays
                    ReDim Preserve PrecipSerialDate(PrecipSerialDate.Length)

                    Precip(Precip.Length - 1) = n1
                    ReDim Preserve Precip(Precip.Length)

                End If

            Loop Until EndofFile

            InputString.Close()

            ' Only gauge rows decide DataProcessed, so a file with precipitation values but no
            ' gauge values produces no plot.
            DataProcessed = (GageDate.Length - 1) > 0
            If GageDate.Length > 1 Then
                ReDim Preserve GageDate(GageDate.Length - 2)
                ReDim Preserve GageSerialDate(GageSerialDate.Length - 2)
                ReDim Preserve Gage(Gage.Length - 2)
            End If


            ' Precipitation is trimmed on its own test because its length may differ from the
            ' gauge arrays.
            If PrecipDate.Length > 1 Then
                ReDim Preserve PrecipDate(PrecipDate.Length - 2)
                ReDim Preserve PrecipSerialDate(PrecipSerialDate.Length - 2)
                ReDim Preserve Precip(Precip.Length - 2)
            End If

            If DataProcessed Then
                pnlPlot.Visible = True
                lblRange.Visible = True
                menFileExportDisplayHydroData.Visible = True
                lblMousePosition.Visible = True
            End If

            'display plot of gage height
            PlotIt()

        End If

    End Sub

    ''' <summary>
    ''' Loads a date, piezometric level file into the well arrays, using the same per-row steps as
    ''' the gauge load and leaving other series in place.
    ''' </summary>
    Private Sub menOpenWell_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menOpenWell.Click

        ReDim WellDate(0)
        ReDim Well(0)
        ReDim WellSerialDate(0)

        Dim file As New OpenFileDialog
        Dim n As Double
        Dim d As Date

        EndofFile = False
        ErrorsThrown = 0
        DataProcessed = False

        file.RestoreDirectory = True

        'display dialog box for file open

        If file.ShowDialog() = DialogResult.OK Then

            InputFile = New System.IO.FileInfo(file.FileName)

            InputString = InputFile.OpenText

            lblGage.Text = file.FileName
            lblGage.Show()

            Do
                d = Getdate()
                n = GetNumber()
                If ErrorsThrown > 5 Then
                    InputString.Close()
                    ReDim WellDate(0), Well(0), WellSerialDate(0)
                    ErrorsThrown = 0
                    Exit Sub
                End If

                If Not Missing Then
                    WellDate(WellDate.Length - 1) = d
                    ReDim Preserve WellDate(WellDate.Length)
                    WellSerialDate(WellSerialDate.Length - 1) = d.Subtract(Date.MinValue).Duration.TotalDays
                    ReDim Preserve WellSerialDate(WellSerialDate.Length)

                    Well(Well.Length - 1) = n
                    ReDim Preserve Well(Well.Length)

                End If

            Loop Until EndofFile

            InputString.Close()

            DataProcessed = (WellDate.Length - 1) > 0
            If WellDate.Length > 1 Then
                ReDim Preserve WellDate(WellDate.Length - 2)
                ReDim Preserve WellSerialDate(WellSerialDate.Length - 2)
                ReDim Preserve Well(Well.Length - 2)
            End If

            If DataProcessed Then
                pnlPlot.Visible = True
                lblRange.Visible = True
                menFileExportDisplayHydroData.Visible = True
                lblMousePosition.Visible = True
            End If

            'display plot of gage height
            PlotIt()

        End If

    End Sub

    ''' <summary>
    ''' Writes the displayed window as tab-separated text. The branch is chosen by PlotGage and
    ''' PlotWell, which calculatescale sets on the last redraw, so the export follows what is
    ''' currently drawn rather than merely what is loaded.
    ''' </summary>
    Private Sub menFileExportDisplayHydroData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menFileExportDisplayHydroData.Click
        Dim file As SaveFileDialog
        Dim s As String
        Dim i As Long
        Dim n As Double
        Dim w As Long
        Dim fs As System.IO.FileStream
        Dim sw As System.IO.StreamWriter
        Dim fn As String

        If PlotGage And PlotWell Then

            If Gage.Length > 1 Then

                file = New SaveFileDialog

                file.RestoreDirectory = True

                file.FileName = "DataReaderHydroOutput.txt"

                If file.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    fn = file.FileName
                    s = "Date and Time" & vbTab & "Gauge Height" & vbTab & "Piezometric Level" & vbCrLf
                    ' w indexes the well series and only moves forward across rows, which depends
                    ' on both series being in ascending time.
                    w = 0
                    ' Gauge rows before DateMin are skipped, and the loop stops at the first row
                    ' past DateMax.
                    For i = 0 To Gage.Length - 1
                        If GageSerialDate(i) > DateMax Then Exit For
                        If GageSerialDate(i) >= DateMin Then
                            ' A gauge time before the first well sample cannot be interpolated and
                            ' is written as -9999.9, the value GetNumber later reads back as
                            ' missing.
                            If GageSerialDate(i) < WellSerialDate(0) Or Not PlotWell Then
                                n = -9999.9
                            Else
                                ' The pair searched runs from (0, 1) to (Well.Length - 2,
                                ' Well.Length - 1). With fewer than two well samples there is no
                                ' pair, and the row gets -9999.9.
                                If w < Well.Length - 1 Then
                                    ' Advances w to the first well sample at or after the gauge
                                    ' time, or to the last sample, then interpolates on the line
                                    ' through samples w - 1 and w. With well times 0, 1, 2 days
                                    ' holding 10, 20, 30 and a gauge time of 1.5, w stops at 2 and
                                    ' n = (30 - 20) / (2 - 1) * (1.5 - 1) + 20 = 25. A gauge time
                                    ' after the last well sample lands on the extension of the
                                    ' last pair.
                                    Do
                                        w = w + 1
                                    Loop Until w >= Well.Length - 1 Or WellSerialDate(w) >= GageSerialDate(i)
                                    n = (Well(w) - Well(w - 1)) / (WellSerialDate(w) - WellSerialDate(w - 1)) * (GageSerialDate(i) - WellSerialDate(w - 1)) + Well(w - 1)
                                    ' Stepping w back by one makes the next row's search start
                                    ' from the pair just used, which may also bracket the next
                                    ' gauge time.
                                    w = w - 1
                                Else
                                    n = -9999.9
                                End If
                            End If
                            ' Dates and numbers are turned into text with the current culture's
                            ' formatting, and the whole file is assembled in memory before
                            ' writing.
                            s = s & GageDate(i) & vbTab & Gage(i) & vbTab & n & vbCrLf
                        End If
                    Next
                    ' FileMode.Create replaces any existing file of that name.
                    fs = New System.IO.FileStream(fn, IO.FileMode.Create, IO.FileAccess.Write)
                    sw = New System.IO.StreamWriter(fs)
                    sw.Write(s)
                    sw.Close()
                    Windows.Forms.MessageBox.Show("Gauge and intepolated piezometric data successfully output.", "Output Successful!", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If

        ElseIf PlotGage Then

            ' Gauge-only export: same window filter, two columns.
            If Gage.Length > 1 Then

                file = New SaveFileDialog

                file.RestoreDirectory = True

                file.FileName = "DataReaderHydroOutput.txt"

                If file.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    fn = file.FileName
                    s = "Date and Time" & vbTab & "Gauge Height" & vbCrLf
                    For i = 0 To Gage.Length - 1
                        If GageSerialDate(i) > DateMax Then Exit For
                        If GageSerialDate(i) >= DateMin Then
                            s = s & GageDate(i) & vbTab & Gage(i) & vbCrLf
                        End If
                    Next
                    fs = New System.IO.FileStream(fn, IO.FileMode.Create, IO.FileAccess.Write)
                    sw = New System.IO.StreamWriter(fs)
                    sw.Write(s)
                    sw.Close()
                    Windows.Forms.MessageBox.Show("Gauge data successfully output.", "Output Successful!", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If

        ElseIf PlotWell Then

            ' Well-only export. Its header matches neither header that the excised hydro loader
            ' looks for, so that loader reads it in its well branch.
            If Well.Length > 1 Then
                file = New SaveFileDialog

                file.RestoreDirectory = True

                file.FileName = "DataReaderHydroOutput.txt"

                If file.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    fn = file.FileName
                    s = "Date and Time" & vbTab & "Piezometric Level" & vbCrLf
                    For i = 0 To Well.Length - 1
                        If WellSerialDate(i) > DateMax Then Exit For
                        If WellSerialDate(i) >= DateMin Then
                            s = s & WellDate(i) & vbTab & Well(i) & vbCrLf
                        End If
                    Next
                    fs = New System.IO.FileStream(fn, IO.FileMode.Create, IO.FileAccess.Write)
                    sw = New System.IO.StreamWriter(fs)
                    sw.Write(s)
                    sw.Close()
                    Windows.Forms.MessageBox.Show("Piezometric data successfully output.", "Output Successful!", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
        Else
            ' Also reached when data is loaded but no redraw has flagged a series, since the flags
            ' come only from calculatescale.
            Windows.Forms.MessageBox.Show("Gauge or Well or both data much be entered before it can be output.", "No data to output!", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End If

    End Sub

    ''' <summary>
    ''' Returns the form to its empty state: all series and flags reset, plot and export controls
    ''' hidden. calculatescale also triggers it through PerformClick when the loaded series do not
    ''' overlap in time.
    ''' </summary>
    Private Sub memClearAllData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles memClearAllData.Click

        DataProcessed = False
        PlotGage = False
        PlotPrecip = False
        PlotWell = False

        ReDim Gage(0)
        ReDim Precip(0)
        ReDim Well(0)
        ReDim GageDate(0)
        ReDim PrecipDate(0)
        ReDim WellDate(0)
        ReDim GageSerialDate(0)
        ReDim PrecipSerialDate(0)
        ReDim WellSerialDate(0)

        pnlPlot.Visible = False
        lblRange.Visible = False
        menFileExportDisplayHydroData.Visible = False
        menFileExportDisplayPrecipData.Visible = False
        lblMousePosition.Visible = False
        clipped = False
        lblGage.Hide()
        ErrorsThrown = 0
        lblGagePosition.Text = ""
        lblWellPosition.Text = ""

    End Sub

    ''' <summary>
    ''' A right click ends zoom and restores the full overlap. Left clicks come in pairs: the first
    ''' marks a start time with a red line, and the second sets the other end and redraws that span.
    ''' </summary>
    Private Sub pnlPlot_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlPlot.MouseClick
        Dim g As Graphics
        If e.Button = Windows.Forms.MouseButtons.Right Then
            clipped = False
            Call PlotIt()
            StartClicked = False

        Else
            ' clipped is set on either left click, so a redraw between the two clicks, such as
            ' from a resize, keeps the current window.
            clipped = True
            If StartClicked Then
                StartClicked = False
                ' Converts the pixel column back to serial days and clamps it to the window. With
                ' a 450 pixel wide panel, margin 25 and a 10 day window, DateScale is 40 pixels
                ' per day, so a click at x = 125 lands 100 / 40 = 2.5 days after DateMin.
                EndAtTime = Math.Min(DateMax, Math.Max(DateMin, (e.X - PanelMargin) / DateScale + DateMin))
                ' Swapping lets the selection be made right to left.
                If BeginAtTime > EndAtTime Then
                    Dim t As Double
                    t = EndAtTime
                    EndAtTime = BeginAtTime
                    BeginAtTime = t
                End If
                ' Two clicks at the same time would give a zero-width window and an infinite
                ' DateScale, so the pair is dropped with the window unchanged.
                If BeginAtTime = EndAtTime Then
                    Exit Sub
                Else
                    DateMin = BeginAtTime
                    DateMax = EndAtTime
                    Call PlotIt()
                End If
            Else
                StartClicked = True
                BeginAtTime = Math.Min(DateMax, Math.Max(DateMin, (e.X - PanelMargin) / DateScale + DateMin))
                g = pnlPlot.CreateGraphics
                ' The marker is drawn straight onto the panel and is not kept; the next PlotIt
                ' clears it. Only the X of WorldToPoint is used, so its vertical arguments have no
                ' effect here.
                g.DrawLine(System.Drawing.Pens.Red, New Point(WorldToPoint(BeginAtTime, 0, PanelMargin, DateMax, DateMin, 1, 0, DateScale, 1).X, 0), New Point(WorldToPoint(BeginAtTime, 0, PanelMargin, DateMax, DateMin, 1, 0, DateScale, 1).X, pnlPlot.Height))
                g.Dispose()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the date under the cursor and, for each flagged series, the value of the sample
    ''' FindDate returns for that time. Outside the horizontal plot area, or with no data, the
    ''' labels are cleared.
    ''' </summary>
    Private Sub pnlPlot_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlPlot.MouseMove

        Dim GageIndex As Integer
        Dim WellIndex As Integer

        If DataProcessed And e.X >= PanelMargin And e.X <= (pnlPlot.Width - PanelMargin) Then
            Dim x As Double

            ' Inverse of the X mapping in WorldToPoint.
            x = ((e.X - PanelMargin) / DateScale) + DateMin
            With lblMousePosition
                .Text = Date.MinValue.AddDays(x)
            End With

            If PlotGage Then

                GageIndex = FindDate(x, GageSerialDate)
                ' FindDate returns -9999 when the time lies outside the series, which this test
                ' catches.
                If GageIndex > -1 Then
                    lblGagePosition.Text = "gauge: " & Gage(GageIndex)
                Else
                    lblGagePosition.Text = ""
                End If

            End If

            If PlotWell Then

                WellIndex = FindDate(x, WellSerialDate)
                If WellIndex > -1 Then
                    lblWellPosition.Text = "well: " & Well(WellIndex)
                Else
                    lblWellPosition.Text = ""
                End If

            End If
        Else
            lblMousePosition.Text = ""
            lblGagePosition.Text = ""
            lblWellPosition.Text = ""
        End If


    End Sub

    ''' <summary>
    ''' Pans the zoomed window by its own width per wheel event, held inside the overlap bounds.
    ''' Only the sign of Delta is used, not its size.
    ''' </summary>
    Private Sub frmDataReader_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel

        Dim T As Double

        'Rotating mouse forward (toward screen) reduces DateMin by DeltaDent
        'Rotating mouse backward (toward user) increases DateMin by DeltaDent
        'Therfore, positive DeltaDent increases DateMax
        'Likewise, negative DeltaDent decreases DateMax

        If Not DataProcessed Then Exit Sub

        T = DateMax - DateMin

        ' A window that already covers the full overlap has nowhere to pan.
        If T >= GlobalEndAtTime - GlobalBeginAtTime Then Exit Sub

        ' Panning cancels a half-made click selection.
        StartClicked = False

        ' Example: overlap 0 to 100 days, window 40 to 60, so T = 20. One forward step gives 20 to
        ' 40. The next finds 20 - 20 <= 0 and pins the window to 0 to 20.
        If e.Delta > 0 Then
            'Decrease DateMax
            If DateMin - T <= GlobalBeginAtTime Then
                DateMin = GlobalBeginAtTime
                DateMax = GlobalBeginAtTime + T
            Else
                DateMax = DateMin
                DateMin = DateMax - T
            End If

        Else
            'Increase DateMax
            If DateMax + T > GlobalEndAtTime Then
                ' Mirror of the forward case: with the window at 80 to 100, a backward step finds
                ' 100 + 20 > 100 and keeps it pinned at 80 to 100.
                DateMin = GlobalEndAtTime - T
                DateMax = GlobalEndAtTime
            Else
                DateMin = DateMax
                DateMax = DateMin + T
            End If
        End If

        ' PlotIt fills the readouts from the cursor, but they are blanked here and stay so until
        ' the mouse next moves.
        PlotIt()
        lblMousePosition.Text = ""
        lblGagePosition.Text = ""
        lblWellPosition.Text = ""

    End Sub

    ''' <summary>
    ''' Derives the drawing state from the loaded arrays. It sets the time window (unless clipped)
    ''' and DateScale, plus each series' flag, value extremes and vertical scale. PlotIt calls it at
    ''' the start of every redraw.
    ''' </summary>
    Private Sub calculatescale()
        Dim i As Integer

        If DataProcessed Then

            If Not clipped Then
                ' Seeds the window with the first series that has at least two samples, then
                ' narrows it to the intersection with every such series. Gauge at 10 to 50 days
                ' and well at 30 to 80 give a window of 30 to 50.
                If Gage.Length > 1 Then
                    DateMin = GageSerialDate(0)
                    DateMax = GageSerialDate(GageSerialDate.Length - 1)
                ElseIf Precip.Length > 1 Then
                    DateMin = PrecipSerialDate(0)
                    DateMax = PrecipSerialDate(PrecipSerialDate.Length - 1)
                ElseIf Well.Length > 1 Then
                    DateMin = WellSerialDate(0)
                    DateMax = WellSerialDate(WellSerialDate.Length - 1)
                End If
                If Gage.Length > 1 Then
                    DateMin = Math.Max(DateMin, GageSerialDate(0))
                    DateMax = Math.Min(DateMax, GageSerialDate(GageSerialDate.Length - 1))
                End If
                If Precip.Length > 1 Then
                    DateMin = Math.Max(DateMin, PrecipSerialDate(0))
                    DateMax = Math.Min(DateMax, PrecipSerialDate(PrecipSerialDate.Length - 1))
                End If
                If Well.Length > 1 Then
                    DateMin = Math.Max(DateMin, WellSerialDate(0))
                    DateMax = Math.Min(DateMax, WellSerialDate(WellSerialDate.Length - 1))
                End If

                ' These bounds are recorded only here, so after zooming, the wheel still pans
                ' within the full overlap.
                GlobalBeginAtTime = DateMin
                GlobalEndAtTime = DateMax

                ' An empty intersection clears every series through the menu handler before
                ' warning.
                If DateMin > DateMax Then
                    memClearAllData.PerformClick()
                    Windows.Forms.MessageBox.Show("No temporal overlap of datasets.", "Data don't overlap!", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                    Exit Sub
                End If
            End If

            ' Pixels per day across the panel width less both margins; 400 usable pixels over 10
            ' days gives 40.
            DateScale = (pnlPlot.Width - 2 * PanelMargin) / (DateMax - DateMin)

            PlotGage = False
            If Gage.Length > 1 Then

                GageMin = 1.0E+10
                GageMax = -1.0E+10

                ' Extremes come from samples at or after DateMin. Because the exit test follows
                ' the update, the first sample past DateMax is counted too. A flat series, or one
                ' with no sample in range, gets a scale of 1.
                For i = 0 To Gage.Length - 1
                    If GageSerialDate(i) >= DateMin Then
                        PlotGage = True
                        GageMin = Math.Min(GageMin, Gage(i))
                        GageMax = Math.Max(GageMax, Gage(i))
                    End If
                    If GageSerialDate(i) > DateMax Then
                        Exit For
                    End If
                Next

                Dim GageRange As Double = (GageMax - GageMin)

                If GageRange = 0 Or Not PlotGage Then
                    GageScale = 1
                Else
                    ' The gauge range fills 40% of the usable height: 400 usable pixels and a 2
                    ' unit range give 80 pixels per unit.
                    GageScale = 0.4 * (pnlPlot.Height - 2 * PanelMargin) / GageRange
                End If

            End If

            PlotPrecip = False
            If Precip.Length > 1 Then

                PrecipMin = 1.0E+10
                PrecipMax = -1.0E+10

                For i = 0 To Precip.Length - 1
                    If PrecipSerialDate(i) >= DateMin Then
                        PlotPrecip = True
                        PrecipMin = Math.Min(PrecipMin, Precip(i))
                        PrecipMax = Math.Max(PrecipMax, Precip(i))
                    End If
                    If PrecipSerialDate(i) > DateMax Then
                        Exit For
                    End If
                Next

                Dim PrecipRange As Double = PrecipMax - PrecipMin

                If PrecipRange = 0 Or Not PlotPrecip Then
                    PrecipScale = 1
                Else
                    ' Precipitation bars get 20% of the usable height.
                    PrecipScale = 0.2 * (pnlPlot.Height - 2 * PanelMargin) / PrecipRange
                End If

            End If

            ' The well extremes are reset here even when no well series is loaded, unlike the
            ' other two.
            PlotWell = False
            WellMin = 1.0E+10
            WellMax = -1.0E+10

            If Well.Length > 1 Then

                For i = 0 To Well.Length - 1
                    If WellSerialDate(i) >= DateMin Then
                        PlotWell = True
                        WellMin = Math.Min(WellMin, Well(i))
                        WellMax = Math.Max(WellMax, Well(i))
                    End If
                    If WellSerialDate(i) > DateMax Then
                        Exit For
                    End If
                Next

                Dim WellRange As Double = WellMax - WellMin

                If WellRange = 0 Or Not PlotWell Then
                    WellScale = 1
                Else
                    WellScale = 0.4 * (pnlPlot.Height - 2 * PanelMargin) / WellRange
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Binary search over an ascending serial-date array. It returns the index of one of the two
    ''' samples bracketing the time, or -9999 if the time lies outside the array. The result is not
    ''' necessarily the nearer sample.
    ''' </summary>
    Private Function FindDate(ByVal DateToFind As Double, ByVal SerialDateVector() As Double) As Integer
        Dim lowerbound As Integer = 0
        Dim Higherbound As Integer = SerialDateVector.GetUpperBound(0)
        Dim middle As Integer

        If DateToFind < SerialDateVector(0) Or DateToFind > SerialDateVector(Higherbound) Then
            Return -9999
        End If

        ' The halfway value is rounded to Integer with banker's rounding, so 1.5 and 2.5 both
        ' become 2. With times 0, 1, 2, 3 and a search for 2.5, middle is 2; 2.5 is not below time
        ' 2, so lowerbound becomes 2 and the loop ends. The returned middle is whichever bound was
        ' set last. For arrays of one or two elements the loop never runs and 0 is returned.
        Do Until Higherbound - lowerbound <= 1
            middle = (lowerbound + Higherbound) / 2.0
            If DateToFind < SerialDateVector(middle) Then
                Higherbound = middle
            Else
                lowerbound = middle
            End If
        Loop
        'Return number found
        Return middle

    End Function

    ''' <summary>
    ''' Reads one date field and sets DateMissing, and sets Missing on failure. Delimiters before
    ''' any text are skipped, so line ends and blank lines between rows are consumed here. Spaces
    ''' are kept, so a date with a time of day stays one field.
    ''' </summary>
    Private Function Getdate() As Date

        Dim Number As Integer
        Dim Delimiter As Boolean
        Dim DateString As String = ""

        'Read file character by character, buiding DateString until EOL or EOF character or format delimiter (line feed, comma, tab, or carriage return)
        Do
            If InputString.Peek < 0 Then
                EndofFile = True
            Else
                Number = InputString.Read
                ' Tab, line feed, comma and carriage return end the field; Chr builds the text one
                ' code at a time.
                Delimiter = Number = 9 Or Number = 10 Or Number = 44 Or Number = 13
                If Not Delimiter Then DateString = DateString & Chr(Number)
            End If

            ' Leaves on a delimiter only after some text has been read, or at end of file.
            If Delimiter And DateString.Length > 0 Or EndofFile Then Exit Do
        Loop

        ' Reaching end of file with nothing read is how the final pass of each load loop ends. The
        ' fixed date returned is never stored, because Missing is set.
        If DateString.Length = 0 Then
            Missing = True
            DateMissing = True
            Return #9/9/0009#
        Else
            Try
                ' A trial conversion so a bad field can be reported; CDate follows the current
                ' culture's date formats.
                Dim DumDate As Date = CDate(DateString)
            Catch ex As Exception
                ErrorsThrown = ErrorsThrown + 1
                Windows.Forms.MessageBox.Show(ex.Message, "Input error with date " & DateString & " at line #" & GageDate.Length, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                Missing = True
                DateMissing = True
                Return #9/9/0009#
            End Try
            DateMissing = False
            ' DateMissing is cleared here, but Missing is left for GetNumber to set.
            Return CDate(DateString)
        End If

    End Function

    ''' <summary>
    ''' Reads one value field. Unlike Getdate, it also stops on a space, and it stops at the first
    ''' delimiter even when nothing was read. So two commas in a row, or a line that ends right
    ''' after the date, give an empty, missing value.
    ''' </summary>
    Private Function GetNumber() As Double

        Dim Number As Integer
        Dim Delimiter As Boolean
        Dim NumberString As String = ""

        'Read file character by character, buiding NumberString until EOL or EOF character or format delimiter (line feed, space, comma, tab, or carriage return)
        Do
            If InputString.Peek < 0 Then
                EndofFile = True
            Else
                Number = InputString.Read
                ' Tab, line feed, space, comma and carriage return end the field.
                Delimiter = Number = 9 Or Number = 10 Or Number = 32 Or Number = 44 Or Number = 13
                If Not Delimiter Then NumberString = NumberString & Chr(Number)
            End If

            If Delimiter Or EndofFile Then Exit Do
        Loop

        ' Only these exact strings, and the -9999.9 the hydro export writes, mark a missing value,
        ' so "-999.990" would be parsed as a number. Missing values come back as -9999.9.
        If NumberString.Length = 0 Or NumberString = "-999.99" Or NumberString = "999.99" Or NumberString = "-9999.9" Then
            Missing = True
            Return -9999.9
        Else
            Try
                ' CDbl follows the current culture. Because a comma always ends a field, a value
                ' written with a comma decimal separator is split in two.
                Dim DumDouble As Double = CDbl(NumberString)
            Catch ex As Exception
                ErrorsThrown = ErrorsThrown + 1
                Windows.Forms.MessageBox.Show(ex.Message, NumberString & " at line #" & GageDate.Length & " is not a number." & "  Please correct input data.", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                Missing = True
                Return -9999.9
            End Try
            ' Missing is written on every path of GetNumber, so after a date and number pair the
            ' flag describes the number, and a number after a missing date is missing too.
            Missing = DateMissing
            Return CDbl(NumberString)
        End If

    End Function

    ''' <summary>
    ''' Maps a world point to panel pixels: X runs right from the left margin and Y runs up from the
    ''' bottom margin. Take margin 25, DateScale 40, XMin 100, a panel 450 high, YScale 80 and YMin
    ''' 1. The point (102.5, 1.5) then maps to X = 40 * 2.5 + 25 = 125 and Y = 450 - 80 * 0.5 - 25 =
    ''' 385.
    ''' </summary>
    Private Function WorldToPoint(ByVal X As Double, ByVal Y As Double, ByVal Margin As Integer, ByVal XMax As Double, ByVal XMin As Double, ByVal YMax As Double, ByVal YMin As Double, ByVal XScale As Double, ByVal YScale As Double) As Point
        WorldToPoint = New Point(XScale * (X - XMin) + Margin, pnlPlot.Height - YScale * (Y - YMin) - Margin)
    End Function

    ''' <summary>
    ''' Redraws the panel from scratch. It recomputes the scales, clears the panel, draws gauge,
    ''' precipitation and well in that order, and refreshes the cursor readouts. Drawing goes
    ''' through CreateGraphics, so nothing persists between calls.
    ''' </summary>
    Private Sub PlotIt()

        If DataProcessed Then

            Call calculatescale()

            Dim i As Long
            Dim g As Graphics
            Dim yoffset As Double
            Dim P0 As Point
            Dim P1 As Point
            Dim Beg0 As Point
            Dim Beg1 As Point
            Dim PM As Point
            Dim End0 As Point
            Dim End1 As Point
            Dim x As Double
            Dim GageIndex As Integer
            Dim WellIndex As Integer

            With lblRange
                .Text = Date.MinValue.AddDays(DateMin) & " to " & Date.MinValue.AddDays(DateMax)
            End With


            pnlPlot.Show()

            g = pnlPlot.CreateGraphics


            g.Clear(pnlPlot.BackColor)


            If Gage.Length > 1 And PlotGage Then

                ' The gauge curve is lifted by 40% of the usable height, placing it in the band
                ' above the well curve, which keeps the bottom 40%.
                yoffset = 0.4 * (pnlPlot.Height - 2 * PanelMargin)

                For i = 0 To GageDate.Length - 1

                    ' Each segment joins sample i to i - 1, so the first sample starts no segment
                    ' and the earlier end may lie left of DateMin.
                    If GageSerialDate(i) >= DateMin And i > 0 And GageSerialDate(i) <= DateMax Then

                        ' Consecutive samples 2 hours or more apart (2/24 day) are not joined,
                        ' leaving a visible gap.
                        If GageSerialDate(i) - GageSerialDate(i - 1) < (2 / 24) Then

                            P0 = WorldToPoint(GageSerialDate(i - 1), Gage(i - 1), PanelMargin, DateMax, DateMin, GageMax, GageMin, DateScale, GageScale)

                            P1 = WorldToPoint(GageSerialDate(i), Gage(i), PanelMargin, DateMax, DateMin, GageMax, GageMin, DateScale, GageScale)

                            ' Point coordinates are Integer, so the shifted Y is rounded.
                            P0.Y = P0.Y - yoffset

                            P1.Y = P1.Y - yoffset

                            g.DrawLine(System.Drawing.Pens.DarkGreen, P0, P1)

                        End If

                    End If

                    If GageSerialDate(i) > DateMax Then Exit For

                Next

            End If

            If Precip.Length > 1 And PlotPrecip Then

                For i = 0 To PrecipDate.Length - 1

                    If PrecipSerialDate(i) >= DateMin And i > 0 And PrecipSerialDate(i) <= DateMax Then

                        ' Precipitation uses a 2 day gap limit instead.
                        If PrecipSerialDate(i) - PrecipSerialDate(i - 1) < 2 Then

                            ' Baseline points at value 0, plus the value point. Both draws flip Y
                            ' with pnlPlot.Height - Y, so bars hang down from the top margin. With
                            ' PrecipMin 0 and PrecipScale 40, a value of 1 draws from y = 25 down
                            ' to y = 65.
                            Beg0 = WorldToPoint(PrecipSerialDate(i - 1), 0, PanelMargin, DateMax, DateMin, PrecipMax, PrecipMin, DateScale, PrecipScale)
                            Beg1 = WorldToPoint(PrecipSerialDate(i), 0, PanelMargin, DateMax, DateMin, PrecipMax, PrecipMin, DateScale, PrecipScale)

                            PM = WorldToPoint(PrecipSerialDate(i), Precip(i), PanelMargin, DateMax, DateMin, PrecipMax, PrecipMin, DateScale, PrecipScale)

                            ' Horizontal baseline from the previous sample's time to this one.
                            g.DrawLine(System.Drawing.Pens.Blue, Beg0.X, pnlPlot.Height - Beg0.Y, PM.X, pnlPlot.Height - Beg1.Y)

                            ' Vertical bar at this sample's time.
                            g.DrawLine(System.Drawing.Pens.Blue, PM.X, pnlPlot.Height - Beg1.Y, PM.X, pnlPlot.Height - PM.Y)

                        End If
                    End If

                    If PrecipSerialDate(i) > DateMax Then Exit For
                Next

            End If

            If Well.Length > 1 And PlotWell Then

                For i = 0 To WellDate.Length - 1
                    If WellSerialDate(i) >= DateMin And i > 0 And WellSerialDate(i) <= DateMax Then

                        ' The well curve uses the same 2 hour gap as the gauge curve, and no
                        ' offset.
                        If WellSerialDate(i) - WellSerialDate(i - 1) < (2 / 24) Then

                            End0 = WorldToPoint(WellSerialDate(i - 1), Well(i - 1), PanelMargin, DateMax, DateMin, WellMax, WellMin, DateScale, WellScale)
                            End1 = WorldToPoint(WellSerialDate(i), Well(i), PanelMargin, DateMax, DateMin, WellMax, WellMin, DateScale, WellScale)

                            g.DrawLine(System.Drawing.Pens.Brown, End0, End1)

                        End If
                    End If

                    If WellSerialDate(i) > DateMax Then Exit For

                Next

            End If

            ' The graphics object is released before the readouts are updated.
            g.Dispose()

            ' Same readout logic as pnlPlot_MouseMove, using the current cursor position so the
            ' labels match the redrawn window.
            If DataProcessed And pnlPlot.PointToClient(MousePosition).X >= PanelMargin And pnlPlot.PointToClient(MousePosition).X <= (pnlPlot.Width - PanelMargin) Then
                x = ((pnlPlot.PointToClient(MousePosition).X - PanelMargin) / DateScale) + DateMin

                With lblMousePosition
                    .Text = Date.MinValue.AddDays(x)
                End With

                If PlotGage Then

                    GageIndex = FindDate(x, GageSerialDate)
                    If GageIndex > -1 Then
                        lblGagePosition.Text = "gauge: " & Gage(GageIndex)
                    Else
                        lblGagePosition.Text = ""
                    End If

                End If

                If PlotWell Then

                    WellIndex = FindDate(x, WellSerialDate)
                    If WellIndex > -1 Then
                        lblWellPosition.Text = "well: " & Well(WellIndex)
                    Else
                        lblWellPosition.Text = ""
                    End If

                End If

            Else

                lblMousePosition.Text = ""
                lblGagePosition.Text = ""
                lblWellPosition.Text = ""

            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows usage instructions, then hides the plot and readouts until a load produces data.
    ''' </summary>
    Private Sub DataReader_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Windows.Forms.MessageBox.Show("Datasets may be either precipitation, gauge height, piezometric level, or gauge height and precipitation combined." &
            "  Data should be arranged with date/time in the first collomium followed by the data value. Each bservation should be on its own line.  This is most easily done in Excel or some" &
            " other spreadsheeting program.  Save the dataset in a text file." _
            & vbCrLf & vbCrLf & " - Pull down File>Open and navigate to the datafile you've prepared." _
            & vbCrLf & vbCrLf & " - If there are no errors in the dataset, a plot of the data is displayed." _
            & vbCrLf & vbCrLf & " - The date corresponding to the mouse position is displayed on right." _
            & vbCrLf & vbCrLf & " - Left click at start and end points of plot section to be excised." _
            & vbCrLf & vbCrLf & " - Rotating mouse wheel moves plot window forwards and backwards." _
            & vbCrLf & vbCrLf & " - Pull down File>Export Display Data to write plot data to a file." _
            & vbCrLf & vbCrLf & " - Right click to return to display of complete dataset" _
            & vbCrLf & vbCrLf & "NOTE: DATA MAY NOT DISPLAY OR ONLY DISPLAY MEMONTARILY WHEN THE DATASET IS OPENED.  IF THIS OCCURS, CLICK THE RIGHT MOUSE BUTTON TO REDISPLAY THE PLOT", "Instructions", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
        pnlPlot.Visible = False
        lblMousePosition.Visible = False
        lblRange.Visible = False
        menFileExportDisplayHydroData.Visible = False
        lblGagePosition.Text = ""
        lblWellPosition.Text = ""

    End Sub

    ''' <summary>
    ''' Reads a precipitation file in the export layout. The first line is skipped as a header, then
    ''' rows are read as in the plain precipitation load.
    ''' </summary>
    Private Sub menOpenExcisedPrecipData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menOpenExcisedPrecipData.Click

        ReDim PrecipDate(0)
        ReDim Precip(0)
        ReDim PrecipSerialDate(0)

        Dim file As New OpenFileDialog
        Dim n As Double
        Dim d As Date
        Dim HeaderString As String = ""
        Dim Carriage As Boolean
        Dim Number As Integer

        EndofFile = False
        ErrorsThrown = 0
        DataProcessed = False

        file.RestoreDirectory = True

        'display dialog box for file open

        If file.ShowDialog() = DialogResult.OK Then

            InputFile = New System.IO.FileInfo(file.FileName)

            InputString = InputFile.OpenText

            lblGage.Text = file.FileName
            lblGage.Show()

            ' Consumes characters up to the first carriage return; the line feed after it is
            ' skipped by Getdate. The header text is collected here but never compared.
            Do
                If InputString.Peek < 0 Then
                    EndofFile = True
                Else
                    Number = InputString.Read
                    Carriage = Number = 13
                    If Not Carriage Then HeaderString = HeaderString & Chr(Number)
                End If
            Loop Until Carriage Or EndofFile

            Do
                d = Getdate()
                n = GetNumber()
                If ErrorsThrown > 5 Then
                    InputString.Close()
                    ReDim PrecipDate(0), Precip(0), PrecipSerialDate(0)
                    ErrorsThrown = 0
                    Exit Sub
                End If

                If Not Missing Then
                    PrecipDate(PrecipDate.Length - 1) = d
                    ReDim Preserve PrecipDate(PrecipDate.Length)
                    PrecipSerialDate(PrecipSerialDate.Length - 1) = d.Subtract(Date.MinValue).Duration.TotalDays
                    ReDim Preserve PrecipSerialDate(PrecipSerialDate.Length)

                    Precip(Precip.Length - 1) = n
                    ReDim Preserve Precip(Precip.Length)

                End If

            Loop Until EndofFile

            InputString.Close()

            DataProcessed = (PrecipDate.Length - 1) > 0
            If PrecipDate.Length > 1 Then
                ReDim Preserve PrecipDate(PrecipDate.Length - 2)
                ReDim Preserve PrecipSerialDate(PrecipSerialDate.Length - 2)
                ReDim Preserve Precip(Precip.Length - 2)
            End If

            If DataProcessed Then
                pnlPlot.Visible = True
                lblRange.Visible = True
                menFileExportDisplayPrecipData.Visible = True
                lblMousePosition.Visible = True
            End If

            'display plot of gage height
            PlotIt()

        End If

    End Sub

    ''' <summary>
    ''' Writes the precipitation samples in the current window as two tab-separated columns, in the
    ''' layout the excised precipitation loader reads back. Nothing happens unless the last redraw
    ''' flagged precipitation.
    ''' </summary>
    Private Sub menFileExportDisplayPrecipData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menFileExportDisplayPrecipData.Click
        Dim file As SaveFileDialog
        Dim s As String
        Dim i As Long
        Dim fs As System.IO.FileStream
        Dim sw As System.IO.StreamWriter
        Dim fn As String

        If PlotPrecip Then
            If Precip.Length > 1 Then
                file = New SaveFileDialog

                file.RestoreDirectory = True

                file.FileName = "DataPrecipOutput.txt"

                If file.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    fn = file.FileName
                    s = "Date and Time" & vbTab & "Precip" & vbCrLf
                    For i = 0 To Precip.Length - 1
                        ' Same window filter as the hydro export.
                        If PrecipSerialDate(i) > DateMax Then Exit For
                        If PrecipSerialDate(i) >= DateMin Then
                            s = s & PrecipDate(i) & vbTab & Precip(i) & vbCrLf
                        End If
                    Next
                    fs = New System.IO.FileStream(fn, IO.FileMode.Create, IO.FileAccess.Write)
                    sw = New System.IO.StreamWriter(fs)
                    sw.Write(s)
                    sw.Close()
                    Windows.Forms.MessageBox.Show("Precip data successfully output.", "Output Successful!", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads a file in the hydro export layout and picks which series to fill from its exact header
    ''' line.
    ''' </summary>
    Private Sub menOpenExcisedHydroData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menOpenExcisedHydroData.Click

        Dim file As New OpenFileDialog
        Dim n As Double
        Dim n1 As Double
        Dim d As Date
        Dim HeaderString As String = ""
        Dim Carriage As Boolean
        Dim Number As Integer

        EndofFile = False
        ErrorsThrown = 0
        DataProcessed = False

        file.RestoreDirectory = True

        'display dialog box for file open

        If file.ShowDialog() = DialogResult.OK Then

            InputFile = New System.IO.FileInfo(file.FileName)

            InputString = InputFile.OpenText

            lblGage.Text = file.FileName
            lblGage.Show()

            ' The header is read up to the carriage return, and the first line is consumed
            ' whichever branch follows.
            Do
                If InputString.Peek < 0 Then
                    EndofFile = True
                Else
                    Number = InputString.Read
                    Carriage = Number = 13
                    If Not Carriage Then HeaderString = HeaderString & Chr(Number)
                End If
            Loop Until Carriage Or EndofFile

            ' The three-column header from the combined export fills the gauge and well arrays
            ' side by side from each row's date.
            If HeaderString = "Date and Time" & vbTab & "Gauge Height" & vbTab & "Piezometric Level" Then

                ReDim GageDate(0)
                ReDim Gage(0)
                ReDim GageSerialDate(0)
                ReDim WellDate(0)
                ReDim Well(0)
                ReDim WellSerialDate(0)

                Do
                    d = Getdate()
                    If ErrorsThrown > 5 Then
                        InputString.Close()
                        ReDim GageDate(0), Gage(0), GageSerialDate(0), WellDate(0), Well(0), WellSerialDate(0)
                        ErrorsThrown = 0
                        Exit Sub
                    End If
                    n = GetNumber()
                    n1 = GetNumber()

                    ' The keep test uses the flag left by the second GetNumber, so each row is
                    ' kept or dropped as a whole on its date and piezometric column. Rows the
                    ' export wrote with -9999.9 are dropped along with their gauge value.
                    If Not Missing Then
                        GageDate(GageDate.Length - 1) = d
                        ' Indexing the well array by the gauge length works because both arrays
                        ' grow in step.
                        WellDate(GageDate.Length - 1) = d
                        ReDim Preserve GageDate(GageDate.Length)
                        ReDim Preserve WellDate(WellDate.Length)
                        GageSerialDate(GageSerialDate.Length - 1) = d.Subtract(Date.MinValue).Duration.TotalDays
                        WellSerialDate(WellSerialDate.Length - 1) = d.Subtract(Date.MinValue).Duration.TotalDays
                        ReDim Preserve GageSerialDate(GageSerialDate.Length)
                        ReDim Preserve WellSerialDate(WellSerialDate.Length)

                        Gage(Gage.Length - 1) = n
                        Well(Well.Length - 1) = n1

                        ReDim Preserve Gage(Gage.Length)
                        ReDim Preserve Well(Well.Length)

                    End If

                Loop Until EndofFile

                InputString.Close()

                ' DataProcessed and the trim test follow the gauge arrays; the well arrays have
                ' the same length here.
                DataProcessed = (GageDate.Length - 1) > 0
                If GageDate.Length > 1 Then
                    ReDim Preserve GageDate(GageDate.Length - 2)
                    ReDim Preserve GageSerialDate(GageSerialDate.Length - 2)
                    ReDim Preserve Gage(Gage.Length - 2)
                    ReDim Preserve WellDate(WellDate.Length - 2)
                    ReDim Preserve WellSerialDate(WellSerialDate.Length - 2)
                    ReDim Preserve Well(Well.Length - 2)
                End If

                If DataProcessed Then
                    pnlPlot.Visible = True
                    lblRange.Visible = True
                    menFileExportDisplayHydroData.Visible = True
                    lblMousePosition.Visible = True
                End If

            ElseIf HeaderString = "Date and Time" & vbTab & "Gauge Height" Then

                ' The gauge-only export header fills just the gauge series.
                ReDim GageDate(0)
                ReDim Gage(0)
                ReDim GageSerialDate(0)

                Do
                    d = Getdate()
                    If ErrorsThrown > 5 Then
                        InputString.Close()
                        ReDim GageDate(0), Gage(0), GageSerialDate(0)
                        ErrorsThrown = 0
                        Exit Sub
                    End If
                    n = GetNumber()

                    If Not Missing Then
                        GageDate(GageDate.Length - 1) = d
                        ReDim Preserve GageDate(GageDate.Length)
                        GageSerialDate(GageSerialDate.Length - 1) = d.Subtract(Date.MinValue).Duration.TotalDays
                        ReDim Preserve GageSerialDate(GageSerialDate.Length)

                        Gage(Gage.Length - 1) = n
                        ReDim Preserve Gage(Gage.Length)

                    End If

                Loop Until EndofFile

                InputString.Close()

                DataProcessed = (GageDate.Length - 1) > 0
                If GageDate.Length > 1 Then
                    ReDim Preserve GageDate(GageDate.Length - 2)
                    ReDim Preserve GageSerialDate(GageSerialDate.Length - 2)
                    ReDim Preserve Gage(Gage.Length - 2)
                End If

                If DataProcessed Then
                    pnlPlot.Visible = True
                    lblRange.Visible = True
                    menFileExportDisplayHydroData.Visible = True
                    lblMousePosition.Visible = True
                End If

            Else

                ' Any other header, including the well-only export's, is read as date and
                ' piezometric level. Its first line is still discarded, so a file without a header
                ' loses its first row here.
                ReDim WellDate(0)
                ReDim Well(0)
                ReDim WellSerialDate(0)

                Do
                    d = Getdate()
                    n = GetNumber()
                    If ErrorsThrown > 5 Then
                        InputString.Close()
                        ReDim WellDate(0), Well(0), WellSerialDate(0)
                        ErrorsThrown = 0
                        Exit Sub
                    End If

                    If Not Missing Then
                        WellDate(WellDate.Length - 1) = d
                        ReDim Preserve WellDate(WellDate.Length)
                        WellSerialDate(WellSerialDate.Length - 1) = d.Subtract(Date.MinValue).Duration.TotalDays
                        ReDim Preserve WellSerialDate(WellSerialDate.Length)

                        Well(Well.Length - 1) = n
                        ReDim Preserve Well(Well.Length)

                    End If

                Loop Until EndofFile

                InputString.Close()

                DataProcessed = (WellDate.Length - 1) > 0
                If WellDate.Length > 1 Then
                    ReDim Preserve WellDate(WellDate.Length - 2)
                    ReDim Preserve WellSerialDate(WellSerialDate.Length - 2)
                    ReDim Preserve Well(Well.Length - 2)
                End If


                If DataProcessed Then
                    pnlPlot.Visible = True
                    lblRange.Visible = True
                    menFileExportDisplayHydroData.Visible = True
                    lblMousePosition.Visible = True
                End If
            End If

            'display plot of gage height
            PlotIt()

        End If

    End Sub

End Class
