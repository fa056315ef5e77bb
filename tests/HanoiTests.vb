''' <summary>
''' Drives the real Hanoi form: each test shows a new one, works its controls and pumps its
''' messages while the worker runs, then stops any run and closes it.
''' </summary>
Public Class HanoiTests

    Private Shared Sub WithForm(ByVal test As Action(Of Hanoi))
        ' Invariant culture makes the decimal point in expected texts such as "45.33" match on any
        ' machine.
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Dim f As New Hanoi()
        f.Show()
        ' Lets the shown form handle its queued messages before the test reads its controls or
        ' layout.
        Application.DoEvents()
        Try
            test(f)
        Finally
            If Not f.IsDisposed Then
                ' "Stop" is Begin's caption only while a run is going, so this click ends a run
                ' that the test left behind.
                If f.btnBegin.Text = "Stop" Then f.btnBegin.PerformClick()
                ' The cleanup needs the form out of its running state before Close, which
                ' ClosingIsRefusedOnlyWhileRunning shows is refused mid-run. A timeout returns
                ' False rather than throwing, so Close is still tried.
                WaitFor(Function() ResetAfterRun(f))
                f.Close()
            End If
        End Try
    End Sub

    ''' <summary>Clicks Continue; True once it has reset, which it does only when the worker has ended.</summary>
    Private Shared Function ResetAfterRun(ByVal f As Hanoi) As Boolean
        ' Each poll clicks again. A paused run is resumed by Continue, and an ended run shows
        ' "Reset Disks" until the next click turns it back to "Continue".
        f.btnContinue.PerformClick()
        Return f.btnContinue.Text = "Continue"
    End Function

    ''' <summary>
    ''' Polls every 10 ms and pumps messages before each check, so the form's updates from the
    ''' worker get applied. It checks at least once even for zero seconds, returns True at the first
    ''' success and False after the limit.
    ''' </summary>
    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Double = 20) As Boolean
        Dim limit As DateTime = DateTime.Now.AddSeconds(seconds)
        Do
            Application.DoEvents()
            If condition() Then Return True
            Threading.Thread.Sleep(10)
        Loop While DateTime.Now < limit
        Return False
    End Function

    ''' <summary>
    ''' With a condition that never holds, this only pumps messages for the whole span, giving a
    ''' running worker time to show a change.
    ''' </summary>
    Private Shared Sub Pump(ByVal seconds As Double)
        WaitFor(Function() False, seconds)
    End Sub

    Private Shared Function Field(ByVal f As Hanoi, ByVal name As String) As Object
        ' GetField returns Nothing for an unknown name, so a misspelt field fails here with a
        ' NullReferenceException.
        Return GetType(Hanoi).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    Private Shared Function Peg(ByVal f As Hanoi, ByVal i As Integer) As clsPeg
        ' Index 0 is the peg the disks start on and 2 is the one Begin solves onto.
        Return CType(Field(f, "m_pPegs"), clsPeg())(i)
    End Function

    ''' <summary>The disk indexes on each peg from the bottom up, e.g. "0,1||2".</summary>
    Private Shared Function Stacks(ByVal f As Hanoi) As String
        ' An empty peg gives an empty segment, so "0,1,2||" means every disk is still on the first
        ' peg.
        Return String.Join("|", Enumerable.Range(0, 3).Select(Function(i) String.Join(",", Peg(f, i).m_lodPeg.Select(Function(d) d.Index))))
    End Function

    Private Shared Sub Raise(ByVal f As Hanoi, ByVal handler As String, ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        ' Calls the private handler directly with a one-click event at (x, y), so drags can be
        ' tested without real mouse input.
        GetType(Hanoi).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {New MouseEventArgs(button, 1, x, y, 0)})
    End Sub

    ''' <summary>A point just inside the left edge of the disk's bottom face, drawn in its BottomColor.</summary>
    Private Shared Function LeftEdge(ByVal disk As clsDisk) As Point
        ' Reads the disk's current geometry on each call, so after a move the point follows the
        ' disk to its new place.
        Return New Point(disk.CenterX - disk.SemiMajorAxis + 2, disk.CenterY + disk.DiskHeight)
    End Function

    Private Shared Sub Solve(ByVal f As Hanoi, ByVal disks As Integer)
        f.nudDisks.Value = disks
        ' A zero delay keeps the run short enough for WaitFor's 20-second limit.
        f.nudDelay.Value = 0
        f.btnBegin.PerformClick()
        ' "Reset Disks" on Continue is the sign that the run has ended.
        Assert.True(WaitFor(Function() f.btnContinue.Text = "Reset Disks"))
    End Sub

    <Fact>
    Public Sub StartStacksTenDisksOnTheFirstPegAndShowsBothEstimates()
        WithForm(Sub(f)
                     Assert.Equal("The Towers of Hanoi", f.Text)
                     Assert.Equal("0,1,2,3,4,5,6,7,8,9||", Stacks(f))
                     ' Five disks need 31 moves against 1023 for ten, and 6.83 s in the next test
                     ' is 31/1023 of 225.33 s.
                     Assert.Equal("Visible Time: 3 Minutes  45.33 Seconds          Minimized Time: 3 Minutes  24.69 Seconds", f.lblTime.Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub NumberOfDisksRebuildsTheStackAndTheEstimate()
        WithForm(Sub(f)
                     f.nudDisks.Value = 5
                     Assert.Equal("0,1,2,3,4||", Stacks(f))
                     Assert.StartsWith("Visible Time: 6.83 Seconds ", f.lblTime.Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub DelayChangesTheEstimateAndThePauseDuringARun()
        WithForm(Sub(f)
                     f.nudDisks.Value = 3
                     f.nudDelay.Value = 1
                     ' Three disks take 7 moves, so one second of delay gives about 1.02 s per
                     ' move here.
                     Assert.StartsWith("Visible Time: 7.14 Seconds ", f.lblTime.Text)
                     f.btnBegin.PerformClick()
                     ' The caption shows completed moves as a truncated percentage: 1 of 7 is
                     ' 14.28, shown as 14%.
                     Assert.True(WaitFor(Function() f.Text = "14%"))
                     f.nudDelay.Value = 0
                     ' Six more moves at one second each would take six seconds.
                     Assert.True(WaitFor(Function() f.btnContinue.Text = "Reset Disks", 3))
                 End Sub)
    End Sub

    <Fact>
    Public Sub BeginSolvesOntoTheThirdPegAndDrawsTheMoves()
        WithForm(Sub(f)
                     f.nudDisks.Value = 3
                     ' Keeps this disk object so its position can be read again after the solve.
                     Dim bottom As clsDisk = Peg(f, 0).m_lodPeg(0)
                     Dim was As Point = LeftEdge(bottom)
                     Solve(f, 3)
                     Assert.Equal("||0,1,2", Stacks(f))
                     Assert.Equal("100%", f.Text)
                     Dim surface = CType(Field(f, "m_bmpDrawingSurface"), Bitmap)
                     ' The old spot no longer shows green and the new one does, so the bitmap was
                     ' redrawn with the disk at its final place.
                     Assert.NotEqual(Color.Green.ToArgb(), surface.GetPixel(was.X, was.Y).ToArgb())
                     Assert.Equal(Color.Green.ToArgb(), surface.GetPixel(LeftEdge(bottom).X, LeftEdge(bottom).Y).ToArgb())
                 End Sub)
    End Sub

    <Fact>
    Public Sub StopEndsTheRunUntilResetDisks()
        WithForm(Sub(f)
                     f.btnBegin.PerformClick()
                     ' Clicking twice starts a run and stops it at once.
                     f.btnBegin.PerformClick()
                     Assert.Equal("Begin", f.btnBegin.Text)
                     Assert.False(f.btnBegin.Enabled)
                     Assert.False(f.btnStep.Enabled)
                     Assert.Equal("Reset Disks", f.btnContinue.Text)
                     Assert.True(WaitFor(Function() ResetAfterRun(f)))
                     ' Reset restores all ten disks to the first peg.
                     Assert.Equal("0,1,2,3,4,5,6,7,8,9||", Stacks(f))
                 End Sub)
    End Sub

    <Fact>
    Public Sub StepMakesOneMovePerClick()
        WithForm(Sub(f)
                     f.nudDisks.Value = 3
                     ' Clicking Step before Begin makes the run pause after a single move.
                     f.btnStep.PerformClick()
                     f.btnBegin.PerformClick()
                     Assert.True(WaitFor(Function() f.Text = "14%"))
                     ' The half-second pump checks that no second move follows by itself.
                     Pump(0.5)
                     ' The first move of three disks takes the smallest, index 2, to the third
                     ' peg.
                     Assert.Equal("0,1||2", Stacks(f))
                     f.btnStep.PerformClick()
                     Assert.True(WaitFor(Function() f.Text = "28%"))
                     ' The second move puts disk 1 on the middle peg.
                     Assert.Equal("0|1|2", Stacks(f))
                 End Sub)
    End Sub

    <Fact>
    Public Sub ContinueResumesAfterAStepAndResetsAfterTheRun()
        WithForm(Sub(f)
                     f.nudDisks.Value = 3
                     f.nudDelay.Value = 0
                     f.btnStep.PerformClick()
                     f.btnBegin.PerformClick()
                     Assert.True(WaitFor(Function() f.Text = "14%"))
                     ' Continue after a step runs the remaining six moves without pausing.
                     f.btnContinue.PerformClick()
                     Assert.True(WaitFor(Function() f.btnContinue.Text = "Reset Disks"))
                     Assert.True(WaitFor(Function() ResetAfterRun(f)))
                     Assert.Equal("0,1,2||", Stacks(f))
                     ' After a reset, the controls for a new run are enabled again and Continue is
                     ' not.
                     Assert.True(f.btnBegin.Enabled And f.btnStep.Enabled And f.nudDisks.Enabled)
                     Assert.False(f.btnContinue.Enabled)
                 End Sub)
    End Sub

    ''' <summary>
    ''' The program plays Click2.wav from its own folder, where a missing file kills it at the first move.
    ''' The test host swallows that failure, so the file is looked for beside the program here.
    ''' </summary>
    <Fact>
    Public Sub SoundOnPlaysClick2WavThroughARun()
        WithForm(Sub(f)
                     Assert.True(IO.File.Exists(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Click2.wav")))
                     ' The caption names the next action, so it reads "Sound Off" while sound is
                     ' on.
                     f.btnSound.PerformClick()
                     Assert.Equal("Sound Off", f.btnSound.Text)
                     Solve(f, 3)
                     Assert.Equal("||0,1,2", Stacks(f))
                     f.btnSound.PerformClick()
                     Assert.Equal("Sound On", f.btnSound.Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub FitToScreenSizesTheDisksFromTheWindowAgain()
        WithForm(Sub(f)
                     Dim bottom As clsDisk = Peg(f, 0).m_lodPeg(0)
                     f.Width -= 200
                     ' A net widening of 200 still leaves the disks at the size set by the
                     ' narrower window, so shrunk is smaller than the fitted size.
                     f.Width += 400
                     Dim shrunk As Integer = bottom.SemiMajorAxis
                     f.btnFit.PerformClick()
                     ' Fit sets the major axis to ceil(client width / 6) − 20. A 1200-pixel client
                     ' area gives 200 − 20 = 180.
                     Assert.Equal(CInt(Math.Ceiling(f.ClientRectangle.Width / 6)) - 20, bottom.SemiMajorAxis)
                     Assert.True(bottom.SemiMajorAxis > shrunk)
                 End Sub)
    End Sub

    <Fact>
    Public Sub AboutOpensTheDialogAndOkClosesIt()
        WithForm(Sub(f)
                     Dim seen As String = Nothing
                     Dim about As AboutTOH = Nothing
                     ' The About click returns only after the dialog closes, so a timer ticking
                     ' inside the dialog's message loop reads the dialog and clicks OK.
                     Dim t As New Timer With {.Interval = 100}
                     AddHandler t.Tick, Sub()
                                            about = Application.OpenForms.OfType(Of AboutTOH)().FirstOrDefault()
                                            ' Ticks before the dialog exists or is visible simply
                                            ' try again 100 ms later.
                                            If about Is Nothing OrElse Not about.Visible Then Return
                                            t.Stop()
                                            seen = about.Text & "|" & about.lblTitle.Text
                                            about.btnOK.PerformClick()
                                        End Sub
                     t.Start()
                     f.btnAbout.PerformClick()
                     Assert.Equal("About The Towers of Hanoi|The Towers of Hanoi", seen)
                     Assert.False(about.Visible)
                 End Sub)
    End Sub

    <Fact>
    Public Sub DraggingResizesDisksAndPegsButNotDuringATimedRun()
        WithForm(Sub(f)
                     Dim bottom As clsDisk = Peg(f, 0).m_lodPeg(0)
                     Dim diskA As Integer = bottom.SemiMajorAxis, diskB As Integer = bottom.SemiMinorAxis
                     Dim surface = CType(Field(f, "m_bmpDrawingSurface"), Bitmap)
                     Raise(f, "OnMouseDown", MouseButtons.Left, 200, 200)
                     ' A left drag of (−10, −10) shrinks the disk's major axis by one and grows
                     ' its minor axis by one.
                     Raise(f, "OnMouseMove", MouseButtons.Left, 190, 190)
                     ' Each redraw makes a new bitmap and releases the one it replaces.
                     Assert.Throws(Of ArgumentException)(Function() surface.Width)
                     Assert.Equal(diskA - 1, bottom.SemiMajorAxis)
                     Assert.Equal(diskB + 1, bottom.SemiMinorAxis)

                     Dim pegA As Integer = Peg(f, 0).SemiMajorAxis, diskH As Integer = bottom.DiskHeight
                     Raise(f, "OnMouseDown", MouseButtons.Right, 200, 200)
                     ' A right drag of (−10, +10) narrows the peg by one and flattens the disk by
                     ' one.
                     Raise(f, "OnMouseMove", MouseButtons.Right, 190, 210)
                     Assert.Equal(pegA - 1, Peg(f, 0).SemiMajorAxis)
                     Assert.Equal(diskH - 1, bottom.DiskHeight)

                     f.btnBegin.PerformClick()
                     ' Once a timed run has started, the same kind of drag leaves the peg's size
                     ' as it was.
                     Raise(f, "OnMouseMove", MouseButtons.Right, 180, 220)
                     Assert.Equal(pegA - 1, Peg(f, 0).SemiMajorAxis)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ResizingLaysOutAgainAndPausesARunUntilContinue()
        WithForm(Sub(f)
                     f.nudDisks.Value = 4
                     f.btnBegin.PerformClick()
                     ' 6% is the first of 15 moves, since 1/15 is 6.67 truncated.
                     Assert.True(WaitFor(Function() f.Text = "6%"))
                     Dim x As Integer = Peg(f, 2).PegCenterX
                     ' Widening lays the pegs out again at once, pushing the third peg's center to
                     ' the right.
                     f.Width += 200
                     Assert.True(Peg(f, 2).PegCenterX > x)
                     ' A move already past its pause may still finish.
                     Pump(0.5)
                     Dim paused As String = f.Text
                     Pump(1)
                     ' An unchanged caption over a full second shows that the run is paused.
                     Assert.Equal(paused, f.Text)
                     f.btnContinue.PerformClick()
                     Assert.True(WaitFor(Function() f.Text <> paused))
                 End Sub)
    End Sub

    <Fact>
    Public Sub ClosingIsRefusedOnlyWhileRunning()
        WithForm(Sub(f)
                     f.btnBegin.PerformClick()
                     f.Close()
                     ' The close was refused because a run was going.
                     Assert.False(f.IsDisposed)
                     f.btnBegin.PerformClick()
                     Assert.True(WaitFor(Function() ResetAfterRun(f)))
                     f.Close()
                     Assert.True(f.IsDisposed)
                 End Sub)
    End Sub

    <Fact>
    Public Sub FormatTimeStringCountsYearsDaysHoursMinutesAndSecondsInBothEstimates()
        WithForm(Sub(f)
                     f.nudDelay.Value = 0
                     ' A year counts as 365.25 days, so this input splits into exactly one of each
                     ' larger unit plus 1.5 seconds.
                     Dim seconds As Double = 365.25 * 86400 + 86400 + 3600 + 60 + 1.5
                     ' The arguments are the seconds, False and the label prefix, and the result
                     ' holds both estimates.
                     Dim text As String = GetType(Hanoi).GetMethod("FormatTimeString", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {seconds, False, "Visible Time: "}).ToString
                     ' The minimized figure is worked out separately from the same input and shows
                     ' no years.
                     Assert.Equal("Visible Time: 1 Years  1 Days  1 Hours  1 Minutes  1.5 Seconds          Minimized Time: 1 Days  12 Hours  24 Minutes  14.9 Seconds", text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub RelocateShrinksToTheWindowButNotBelowItsFloors()
        WithForm(Sub(f)
                     Dim bottom As clsDisk = Peg(f, 0).m_lodPeg(0)
                     Dim diskB As Integer = bottom.SemiMinorAxis
                     ' The window width is 6 × minor axis + 60, narrower than the disk needs, and
                     ' 150 pixels is too short for the stack's height.
                     f.Size = New Size(6 * (diskB + 20) - 60, 150)
                     ' The major axis stops shrinking once it equals the minor axis, and the disk
                     ' height stops at 1.
                     Assert.Equal(diskB, bottom.SemiMajorAxis)
                     Assert.Equal(1, bottom.DiskHeight)
                     ' The peg floor is ceil(0.95^30 × minor axis). A minor axis of 40 gives
                     ' 0.2146 × 40 = 8.58, so 9.
                     Assert.Equal(CInt(Math.Ceiling(0.95F ^ 30 * diskB)), Peg(f, 0).SemiMajorAxis)
                 End Sub)
    End Sub

End Class
