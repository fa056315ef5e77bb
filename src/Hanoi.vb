' Animates the recursive Towers of Hanoi solution on a form: disks stacked on three pegs are drawn
' into an off-screen bitmap, which is then copied to the window. Begin restacks every disk on peg
' 0 and starts a background thread whose MoveDisks recursion moves disks between peg lists,
' redraws the two pegs involved and reports progress to the UI thread through Invoke. The UI and
' the worker share the flags m_blnCancel, m_blnStep and m_blnMoveADisk. Stop sets cancel, Step
' lets a single move through, and resizing pauses the run in step mode so layout can redraw.
' FitToScreen derives disk and peg sizes from the window and the disk count, Relocate clamps them
' and positions every disk before Redraw paints, and mouse drags adjust those sizes while
' SafeToDraw allows it.
Option Strict On
Imports System.Threading.Thread

Public Class Hanoi

    ''' <summary>
    ''' Disks in index order. Disk k is scaled by m_sngPercent^k, so index 0 is the largest and sits
    ''' at the bottom of peg 0 after ResetDisks.
    ''' </summary>
    Dim m_dDisks() As clsDisk
    ''' <summary>
    ''' Always three pegs, indices 0 to 2. Each keeps its disks in m_lodPeg with the bottom disk
    ''' first and the top disk last, which MoveDisks relies on when it takes Last.
    ''' </summary>
    Dim m_pPegs(2) As clsPeg
    Dim m_intIndentX As Integer = 10
    ''' <summary>
    ''' Per-index shrink factor. Disk 2's axes are 0.95^2 = 0.9025 of the default disk axes.
    ''' </summary>
    Dim m_sngPercent As Single = 0.95F
    Dim m_intDefaultDiskA As Integer = 150
    ''' <summary>
    ''' Besides setting the disk's minor axis, twice this value is reserved below the pegs' floor,
    ''' and it is the lower bound for m_intDefaultDiskA in Relocate and in mouse drags.
    ''' </summary>
    Dim m_intDefaultDiskB As Integer = 50
    ''' <summary>
    ''' Vertical step between stacked disks. MoveDisks shifts a peg's bottom marker by exactly this
    ''' amount per move.
    ''' </summary>
    Dim m_intDefaultDiskH As Integer = 12
    Dim m_intDefaultPegA As Integer = 12
    ''' <summary>
    ''' Kept in the same ratio to m_intDefaultPegA as m_intDefaultDiskB is to m_intDefaultDiskA, so
    ''' pegs and disks share one perspective.
    ''' </summary>
    Dim m_intDefaultPegB As Integer = 4
    Dim m_intIndentTop As Integer = 10
    Dim m_intIndentBottom As Integer = 30
    ''' <summary>
    ''' Set by Stop and by any drawing exception. MoveDisks checks it at every recursion level so a
    ''' stop unwinds the whole solution without further moves.
    ''' </summary>
    Dim m_blnCancel As Boolean = False
    ''' <summary>
    ''' While True and no step is pending, the worker waits before each move. In that state
    ''' SafeToDraw also lets the UI thread redraw mid-run.
    ''' </summary>
    Dim m_blnStep As Boolean = False
    ''' <summary>
    ''' Set by Step and cleared by the worker after one move, so each press releases exactly one
    ''' disk.
    ''' </summary>
    Dim m_blnMoveADisk As Boolean = False
    ''' <summary>
    ''' Holds the whole scene. Paint, Redraw and MoveDisks copy it to the form with
    ''' DrawImageUnscaled.
    ''' </summary>
    Dim m_bmpDrawingSurface As Bitmap
    Dim m_dblSecPerMove As Double
    Dim m_decDelay As Decimal             '# of seconds to pause between moves
    Dim m_sngTotalMoves As Single             '# of moves necessary to reach goal
    Dim m_sngMoves As Single                  '# of moves made thus far
    Dim m_blnSound As Boolean = False
    ''' <summary>
    ''' Last mouse position; MouseMove compares against it to decide the direction of each one-pixel
    ''' size change.
    ''' </summary>
    Dim m_intY As Integer
    Dim m_intX As Integer

    Private Sub Hanoi_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        m_pPegs = Nothing
        m_dDisks = Nothing
        m_bmpDrawingSurface.Dispose()
        m_bmpDrawingSurface = Nothing

    End Sub

    ''' <summary>
    ''' While the button reads "Stop" a run is in progress, so the window can only close once the
    ''' run has been stopped.
    ''' </summary>
    Private Sub Hanoi_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        If btnBegin.Text = "Stop" Then
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' Worked example with client width 900 and 8 disks: DiskA = 150 - 20 = 130, DiskB = ceil(43.3)
    ''' = 44, PegA = ceil(0.95^28 * 130) = ceil(30.9) = 31, PegB = ceil(31 * 44 / 130) = 11.
    ''' </summary>
    Private Sub FitToScreen()

        '*****************************************
        'Fit Default Sizes Into Session
        '*****************************************
        m_intDefaultDiskA = CInt(Math.Ceiling(ClientRectangle.Width / 6) - 2 * m_intIndentX)
        m_intDefaultDiskB = CInt(Math.Ceiling(m_intDefaultDiskA / 3))
        ' The peg uses the size a disk of index n + 20 would have, so it is always narrower than
        ' the smallest disk, whose index is n - 1.
        m_intDefaultPegA = CInt(Math.Ceiling((m_sngPercent ^ Convert.ToDouble(nudDisks.Value + 20)) * m_intDefaultDiskA))
        m_intDefaultPegB = CInt(Math.Ceiling(m_intDefaultPegA * m_intDefaultDiskB / m_intDefaultDiskA))
        ' Uses the form's Height minus the top indents, the bottom indent and 4 * DiskB, then
        ' divides by the disk count and floors the result so the full stack fits.
        m_intDefaultDiskH = Convert.ToInt32(Int((Height - 4 * m_intIndentTop - m_intIndentBottom - 4 * m_intDefaultDiskB) / nudDisks.Value))


    End Sub

    Private Sub Hanoi_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Buttons are pinned 20 pixels from the right edge, and the bottom row 40 pixels from the
        ' bottom, measured on the form's outer size.
        btnBegin.Left = Width - btnBegin.Width - 20
        btnStep.Left = Width - btnStep.Width - 20
        btnContinue.Left = Width - btnContinue.Width - 20
        btnFit.Left = Width - btnFit.Width - 20
        btnSound.Left = btnFit.Left - 20 - btnSound.Width
        btnAbout.Left = btnSound.Left - 20 - btnAbout.Width

        btnFit.Top = Height - btnFit.Height - 40
        btnSound.Top = Height - btnSound.Height - 40
        btnAbout.Top = Height - btnAbout.Height - 40

        ' Sizes must exist before Initialize, because Initialize ends in ResetDisks and Relocate,
        ' which clamp and lay out from these defaults.
        FitToScreen()

        Initialize()

        '*****************************************
        'The following are used for time displays.
        'Seconds per move value discovered empirically.
        '   Do not test time for 26 or less disks,
        '   since it will default to the Minimized
        '   format for time.  Time tests performed on a
        '   dual core laptop (Vista 32bit OS, 2.66 MHz, 4 gig RAM)
        m_dblSecPerMove = 0.020266145769747283
        ' Repeated here because Initialize ran while m_dblSecPerMove was still 0, so the label it
        ' produced counted only the user delay.
        lblTime.Text = FormatTimeString((m_dblSecPerMove) * (2 ^ Convert.ToDouble(nudDisks.Value) - 1), False)
        '*****************************************

    End Sub

    Private Sub Initialize()

        '*****************************************
        'Not necessary to create m_pPegs() each time.
        '*****************************************
        If WindowState <> FormWindowState.Minimized Then
            For i As Integer = 0 To 2
                m_pPegs(i) = New clsPeg()
            Next
            ' ReDim takes an upper bound, so n disks need nudDisks.Value - 1.
            ReDim m_dDisks(Convert.ToInt32(nudDisks.Value - 1))
            For i As Integer = 0 To m_dDisks.Count - 1
                m_dDisks(i) = New clsDisk()
                ' Index drives both the disk's scale exponent in Relocate and its stacking order.
                m_dDisks(i).Index = i
            Next
        End If
        '*****************************************
        'Recalculate time to complete
        '*****************************************
        lblTime.Text = FormatTimeString(m_dblSecPerMove * (2 ^ Convert.ToDouble(nudDisks.Value) - 1), False)

        '******************************************
        ResetDisks()

    End Sub

    ''' <summary>
    ''' Predicate for RemoveAll in ResetDisks, which clears each peg's list of the entries it
    ''' matches before the disks are restacked.
    ''' </summary>
    Private Function IsADisk(ByVal dDisk As clsDisk) As Boolean

        Return IsReference(dDisk)

    End Function

    ''' <summary>
    ''' Restacks disks 0 to n-1 on peg 0 in index order, largest first, then lays everything out
    ''' again.
    ''' </summary>
    Private Sub ResetDisks()


        '*****************************************
        For i As Integer = 0 To 2
            m_pPegs(i).m_lodPeg.RemoveAll(AddressOf IsADisk)
        Next
        '*****************************************

        For i As Integer = 0 To m_dDisks.Count - 1
            ' Peg must match the list the disk is in, because Relocate takes CenterX from the
            ' disk's Peg.
            m_dDisks(i).Peg = 0
            m_pPegs(0).m_lodPeg.Add(m_dDisks(i))
        Next

        Relocate()

    End Sub

    ''' <summary>
    ''' Clamps the size defaults only downward, when they exceed what the current window and disk
    ''' count allow; larger limits never enlarge them.
    ''' </summary>
    Private Sub Relocate()

        If Not SafeToDraw() Then Exit Sub

        '*****************************************
        If m_intDefaultDiskA > CInt(Math.Ceiling(Width / 6) - 2 * m_intIndentX) Then
            ' Example: shrinking the width to 600 with DiskA 130 gives a limit of 100 - 20 = 80,
            ' which exceeds DiskB 44, so DiskA becomes 80. A limit at or below DiskB sets DiskA to
            ' DiskB instead.
            If CInt(Math.Ceiling(Width / 6) - 2 * m_intIndentX) > m_intDefaultDiskB Then
                m_intDefaultDiskA = CInt(Math.Ceiling(Width / 6) - 2 * m_intIndentX)
            Else
                m_intDefaultDiskA = m_intDefaultDiskB
            End If
        End If

        ' Caps the peg below the smallest disk's size, with a floor of 1 pixel.
        If m_intDefaultPegA > CInt(Math.Ceiling((m_sngPercent ^ Convert.ToDouble(nudDisks.Value + 20)) * m_intDefaultDiskA)) Then
            If CInt(Math.Ceiling((m_sngPercent ^ Convert.ToDouble(nudDisks.Value + 20)) * m_intDefaultDiskA)) > 1 Then
                m_intDefaultPegA = CInt(Math.Ceiling((m_sngPercent ^ Convert.ToDouble(nudDisks.Value + 20)) * m_intDefaultDiskA))
            Else
                m_intDefaultPegA = 1
            End If
        End If

        ' Caps the disk height so all n disks fit, with a floor of 1 pixel.
        If m_intDefaultDiskH > Convert.ToInt32(Int((Height - 4 * m_intIndentTop - m_intIndentBottom - 4 * m_intDefaultDiskB) / nudDisks.Value)) Then
            If Convert.ToInt32(Int((Height - 4 * m_intIndentTop - m_intIndentBottom - 4 * m_intDefaultDiskB) / nudDisks.Value)) > 0 Then
                m_intDefaultDiskH = Convert.ToInt32(Int((Height - 4 * m_intIndentTop - m_intIndentBottom - 4 * m_intDefaultDiskB) / nudDisks.Value))
            Else
                m_intDefaultDiskH = 1
            End If
        End If
        '*****************************************

        m_intDefaultPegB = CInt(Math.Ceiling(m_intDefaultPegA * m_intDefaultDiskB / m_intDefaultDiskA))

        'Ensure buffers are equal on left and right of the screen.
        Dim intBuffer As Integer = CInt(Math.Round((ClientRectangle.Width - 6 * m_intDefaultDiskA - 2 * m_intIndentX) / 2))

        For i = 0 To 2
            With m_pPegs(i)
                .SemiMajorAxis = m_intDefaultPegA
                .SemiMinorAxis = m_intDefaultPegB

                '******************************************
                .PegCenterTopY = m_intIndentTop + .SemiMinorAxis
                ' Starts at the floor. Once the disks are stacked it is moved to the top disk's
                ' centre.
                .PegCenterBottomY = ClientRectangle.Height - 2 * m_intDefaultDiskB - m_intIndentBottom
                If i = 0 Then
                    m_pPegs(i).PegCenterX = m_intIndentX + m_intDefaultDiskA
                Else
                    m_pPegs(i).PegCenterX = m_pPegs(i - 1).PegCenterX + 2 * m_intDefaultDiskA + intBuffer
                End If
                '******************************************

                For j As Integer = 0 To m_pPegs(i).m_lodPeg.Count - 1

                    With m_pPegs(i).m_lodPeg(j)
                        .DiskHeight = m_intDefaultDiskH

                        ' Disk k's axes are m_sngPercent^k times the defaults, so each higher disk
                        ' is 5 % smaller than the one below.
                        .SemiMajorAxis = CInt(Math.Ceiling((m_sngPercent ^ .Index) * m_intDefaultDiskA))
                        .SemiMinorAxis = CInt(Math.Ceiling((m_sngPercent ^ .Index) * m_intDefaultDiskB))

                        '**************************************************************
                        .CenterX = m_pPegs(.Peg).PegCenterX
                        ' The j-th disk from the bottom sits (j + 1) disk heights above the floor,
                        ' so the bottom disk's centre is one height up.
                        .CenterY = m_pPegs(i).PegCenterBottomY - (j + 1) * .DiskHeight
                        '**************************************************************
                    End With
                Next
                If .m_lodPeg.Count > 0 Then
                    ' MoveDisks uses this marker as the top of the stack, moving it down or up one
                    ' DiskH per move. An empty peg keeps the floor position.
                    .PegCenterBottomY = .m_lodPeg.Last.CenterY
                End If
            End With
        Next
        Redraw()

    End Sub

    ''' <summary>
    ''' Copies the bitmap to the form through a new Graphics. It is skipped whenever SafeToDraw is
    ''' false, which covers an unpaused run where the worker is drawing into the same bitmap.
    ''' </summary>
    Private Sub Hanoi_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        Try

            If Not SafeToDraw() Then Exit Sub

            '**********************************************
            Dim g As Graphics = CreateGraphics()
            g.DrawImageUnscaled(m_bmpDrawingSurface, 0, 0)
            g.Dispose()
            '**********************************************

            Exit Sub
        Catch ex As Exception
            ' A failure also stops any run, since MoveDisks sees m_blnCancel.
            MessageBox.Show("Paint conflict")
            m_blnCancel = True
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the scene from scratch at client size. Each peg's disks are drawn first and the peg
    ''' is drawn over them.
    ''' </summary>
    Private Sub Redraw()

        Try

            '**************************************************
            If Not IsNothing(m_bmpDrawingSurface) Then m_bmpDrawingSurface.Dispose()
            m_bmpDrawingSurface = New Bitmap(ClientRectangle.Width, ClientRectangle.Height, Imaging.PixelFormat.Format32bppPArgb)

            Dim g As Graphics = Graphics.FromImage(m_bmpDrawingSurface)
            g.Clear(SystemColors.Control)

            For i = 0 To 2
                With m_pPegs(i)
                    For Each dDisk In .m_lodPeg
                        dDisk.DrawDisk(g)
                    Next

                    .DrawPeg(g, 0)
                End With
            Next

            g.Dispose()
            g = CreateGraphics()
            g.DrawImageUnscaled(m_bmpDrawingSurface, 0, 0)
            g.Dispose()
            '**************************************************

            Exit Sub
        Catch ex As Exception
            MessageBox.Show("Redraw conflict")
            m_blnCancel = True
        End Try

    End Sub

    ''' <summary>
    ''' True only when the window is not minimized and either no run is active ("Begin"), or the run
    ''' is paused in step mode with no step pending. In an unpaused run only the worker draws.
    ''' </summary>
    Private Function SafeToDraw() As Boolean

        '**********************************************
        Return (WindowState <> FormWindowState.Minimized _
                        AndAlso ((btnBegin.Text = "Stop" And m_blnStep And Not m_blnMoveADisk) Or btnBegin.Text = "Begin"))
        '**********************************************

    End Function


    Private Sub nudDisks_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudDisks.Enter
        ' Selects the first characters so typing replaces the current value.
        nudDisks.Select(0, 2)
    End Sub

    Private Sub nudDisks_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudDisks.ValueChanged

        ' The disk count is disabled during a run, so this rebuild only happens while idle.
        Initialize()

    End Sub

    Private Sub btnBegin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBegin.Click

        If btnBegin.Text = "Begin" Then
            ' Runs before the caption changes, so SafeToDraw still sees "Begin" and the restacked
            ' disks are drawn.
            ResetDisks()
            nudDisks.Enabled = False
            btnBegin.Text = "Stop"

            m_blnCancel = False
            ' The recursive solution takes 2^n - 1 moves, e.g. 1023 for 10 disks.
            m_sngTotalMoves = CSng(2 ^ Convert.ToDouble(nudDisks.Value) - 1)
            m_sngMoves = 0
            ' A new thread per run. btnContinue is enabled only after this, so thdMove is set
            ' whenever btnContinue_Click reads IsAlive. It runs in the background, so closing the
            ' window after Stop ends it with the program instead of leaving it to Invoke on the
            ' closed form.
            thdMove = New System.Threading.Thread(AddressOf PreMove) With {.IsBackground = True}
            btnContinue.Enabled = True
            thdMove.Start()

        Else
            m_blnCancel = True
            m_blnStep = False
            m_blnMoveADisk = False

            btnContinue.Text = "Reset Disks"
            btnBegin.Enabled = False
            btnStep.Enabled = False
            btnBegin.Text = "Begin"

        End If

    End Sub

    ''' <summary>
    ''' Created on the worker in PreMove and passed to Invoke, so ReportPercentMethod always runs on
    ''' the UI thread.
    ''' </summary>
    Public rpDelegate As ReportPercent
    Private thdMove As System.Threading.Thread

    ''' <summary>
    ''' Worker entry point. MoveDisks returns either when the solution is complete or when
    ''' m_blnCancel unwinds it, and one final progress report follows in both cases.
    ''' </summary>
    Private Sub PreMove()
        thdMove.Priority = System.Threading.ThreadPriority.Highest
        rpDelegate = New ReportPercent(AddressOf ReportPercentMethod)
        MoveDisks(m_dDisks.Count, 0, 2, 1)
        'Two lines below are here because if SoundPlay pauses this procedure,
        'a disk may still appear not to have reached its destination before
        'the thread is terminated.  These lines ensure it at least gets
        'tallied as having been moved.  A stopped run keeps its own tally.
        If Not m_blnCancel Then m_sngMoves = m_sngTotalMoves
        Invoke(rpDelegate)
        thdMove.Abort()

    End Sub

    ''' <summary>
    ''' Both flags are needed: m_blnStep makes the worker wait before each move, and m_blnMoveADisk
    ''' lets a single move through.
    ''' </summary>
    Private Sub btnStep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStep.Click

        m_blnStep = True
        m_blnMoveADisk = True

    End Sub

    ''' <summary>
    ''' Clearing m_blnStep releases a paused worker at full speed. Once the thread has ended, the
    ''' button instead restores idle controls, and after a stop or a completed run it restacks the
    ''' disks.
    ''' </summary>
    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click

        m_blnStep = False

        If Not thdMove.IsAlive Then
            nudDisks.Enabled = True

            If m_blnCancel Then
                ResetDisks()
                m_blnCancel = False
            End If

            btnContinue.Text = "Continue"
            btnContinue.Enabled = False
            btnBegin.Enabled = True
            btnStep.Enabled = True

            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Classic recursion: move n-1 disks to the spare peg, the largest to the destination, then the
    ''' n-1 onto it. For n = 2 from peg 0 to 2 this gives 0→1, 0→2, 1→2, which is 3 = 2^2 - 1 moves.
    ''' Only the n = 1 case moves a disk, always the top one (Last) of the origin list.
    ''' </summary>
    Private Sub MoveDisks(ByVal intNumber As Integer, ByVal bytOrigin As Byte, ByVal bytDestination As Byte, ByVal bytOther As Byte)
        '****************Procedure Declarations****************
        'bytOrigin represents the peg to move from
        'bytDestination represents the peg to move to
        'bytOther represents the peg that remains
        '******************************************************
        'First:     Remove the disk from the CIRCLE collection
        '           and move the remaining disks.
        'Second:    Prepare (erase the disk and re-draw it 
        '           in its new location).
        'Finally:   Insert the disk into the CIRCLE collection
        '******************************************************
        If m_blnCancel Then Exit Sub

        If intNumber > 1 Then
            MoveDisks(intNumber - 1, bytOrigin, bytOther, bytDestination)
            MoveDisks(1, bytOrigin, bytDestination, bytOther)
            MoveDisks(intNumber - 1, bytOther, bytDestination, bytOrigin)
        Else

            '**************************************************************
            'Solving The Towers of Hanoi recursively, there is always one 
            'and only one move where the destination is made one larger than
            'the smallest disk.  I delay only before this move.
            'i.e. intNumber = 1 or intNumber = 64
            '**************************************************************
            While m_blnStep And Not m_blnMoveADisk And Not m_blnCancel
                'Do Nothing
            End While
            ' Step mode skips the delay, because the wait above already paces the moves.
            If Not m_blnStep Then System.Threading.Thread.Sleep(Convert.ToInt32(Int(m_decDelay * 1000)))

            ' Checked again because Stop may arrive during the wait or the sleep.
            If m_blnCancel Then Exit Sub

            '**************************************************************
            'Test:      Remove the disk from the peg and update numbers 
            '           and locations for the remaining disks.
            '**************************************************************
            Dim dDisk As clsDisk = m_pPegs(bytOrigin).m_lodPeg.Last
            m_pPegs(bytOrigin).m_lodPeg.Remove(dDisk)
            ' When minimized, no drawing happens, but the lists, Peg and the tally are still
            ' updated.
            If WindowState <> FormWindowState.Minimized Then
                Try

                    Dim g As Graphics = Graphics.FromImage(m_bmpDrawingSurface)

                    '******************************************************************
                    With m_pPegs(bytOrigin)
                        .ErasePeg(g, 1)

                        dDisk.EraseDisk(g)

                        ' The origin's top drops by one disk height once its top disk is gone, and
                        ' its remaining disks and peg are redrawn over the erased area.
                        .PegCenterBottomY += m_intDefaultDiskH
                        For Each dDiskX In .m_lodPeg
                            dDiskX.DrawDisk(g)
                        Next

                        .DrawPeg(g, 0)
                    End With
                    '******************************************************************

                    '******************************************************************
                    With m_pPegs(bytDestination)
                        .ErasePeg(g, 0)
                        ' The destination's top rises one disk height, and the moved disk is
                        ' centred there before its stack is redrawn.
                        .PegCenterBottomY -= m_intDefaultDiskH
                        dDisk.CenterX = .PegCenterX
                        dDisk.CenterY = .PegCenterBottomY
                        For Each dDiskX In .m_lodPeg
                            dDiskX.DrawDisk(g)
                        Next
                        dDisk.DrawDisk(g)

                        If m_blnSound Then My.Computer.Audio.Play(AppDomain.CurrentDomain.BaseDirectory & "Click2.wav")

                        .DrawPeg(g, 1)
                    End With
                    '******************************************************************


                    '******************************************************************
                    g.Dispose()
                    g = CreateGraphics()
                    g.DrawImageUnscaled(m_bmpDrawingSurface, 0, 0)
                    g.Dispose()
                    '******************************************************************

                Catch ex As Exception
                    MessageBox.Show("MoveDisk conflict")
                    m_blnCancel = True
                End Try
            End If

            ' The list update comes after drawing, so the destination's redraw loop above excludes
            ' the moved disk, which is drawn separately.
            m_pPegs(bytDestination).m_lodPeg.Add(dDisk)
            dDisk.Peg = bytDestination

            ' Consumes the step granted by btnStep, so the next move waits again.
            m_blnMoveADisk = False

            m_sngMoves += 1
            ' Invoke blocks until the UI thread has updated the title.
            Invoke(rpDelegate)

        End If

        Exit Sub

    End Sub


    Delegate Sub ReportPercent()

    ''' <summary>
    ''' Shows truncated progress in the title, e.g. 511 of 1023 moves gives 49%. When the tally
    ''' reaches the total, the button click takes the Stop branch, because the caption still reads
    ''' "Stop".
    ''' </summary>
    Private Sub ReportPercentMethod()

        Text = CInt(Int(100 * m_sngMoves / m_sngTotalMoves)).ToString & "%"
        If m_sngMoves = m_sngTotalMoves Then btnBegin.PerformClick()

    End Sub

    ''' <summary>
    ''' Adds the user delay for every move, then splits the total into years of 365.25 days, days,
    ''' hours, minutes and seconds rounded to 2 places. For example, 3725.5 s appends "1 Hours  2
    ''' Minutes  5.5 Seconds". The flag is inverted on entry, so a call with False recurses exactly
    ''' once for the "Minimized Time" part, and that inner call does not recurse.
    ''' </summary>
    Private Function FormatTimeString(ByVal dblSeconds As Double, Optional ByVal blnMinimizedTime As Boolean = False, Optional ByVal strTime As String = "Visible Time: ") As String

        dblSeconds += Convert.ToDouble(m_decDelay) * (2 ^ Convert.ToDouble(nudDisks.Value) - 1)
        blnMinimizedTime = Not blnMinimizedTime

        Dim dblMinutes, dblHours, dblDays, dblYears, dblSecondsPerYear, dblSecondsPerDay As Double
        dblSecondsPerYear = 365.25 * 24 * 3600
        dblSecondsPerDay = 24 * 3600
        If dblSeconds > dblSecondsPerYear Then
            dblYears = Int(dblSeconds / dblSecondsPerYear)
            strTime &= dblYears.ToString & " Years  "
        End If
        If dblSeconds - dblYears * dblSecondsPerYear >= dblSecondsPerDay Then
            dblDays = Int((dblSeconds - dblYears * dblSecondsPerYear) / dblSecondsPerDay)
            strTime &= dblDays.ToString & " Days  "
        End If
        If (dblSeconds - dblYears * dblSecondsPerYear - dblDays * dblSecondsPerDay) >= 3600 Then
            dblHours = Int((dblSeconds - dblYears * dblSecondsPerYear - dblDays * dblSecondsPerDay) / 3600)
            strTime &= dblHours.ToString & " Hours  "
        End If
        If (dblSeconds - dblYears * dblSecondsPerYear - dblDays * dblSecondsPerDay - dblHours * 3600) >= 60 Then
            dblMinutes = Int((dblSeconds - dblYears * dblSecondsPerYear - dblDays * dblSecondsPerDay - dblHours * 3600) / 60)
            strTime &= dblMinutes.ToString & " Minutes  "
        End If
        If (dblSeconds - dblYears * dblSecondsPerYear - dblDays * dblSecondsPerDay - dblHours * 3600 - dblMinutes * 60) > 0 Then
            strTime &= New Decimal(Math.Round(dblSeconds - dblYears * dblSecondsPerYear - dblDays * dblSecondsPerDay - dblHours * 3600 - dblMinutes * 60, 2)).ToString & " Seconds"
        End If

        If blnMinimizedTime Then
            ' Removes the delay share, divides the rest by 241.484, and lets the inner call add
            ' the delay back.
            strTime = FormatTimeString((dblSeconds - Convert.ToDouble(m_decDelay) * (2 ^ Convert.ToDouble(nudDisks.Value) - 1)) / 241.484, blnMinimizedTime, strTime & "          Minimized Time: ")
        End If

        Return strTime
    End Function

    Private Sub nudDelay_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudDelay.Enter
        nudDelay.Select(0, 6)
    End Sub

    Private Sub nudDelay_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudDelay.ValueChanged

        ' The worker reads m_decDelay before each move, so a change takes effect during a run.
        m_decDelay = nudDelay.Value
        lblTime.Text = FormatTimeString(m_dblSecPerMove * (2 ^ Convert.ToDouble(nudDisks.Value) - 1), False)

    End Sub

    ''' <summary>
    ''' Pausing in step mode makes SafeToDraw true, so layout changes during the drag can redraw.
    ''' The 100 ms sleep is on the UI thread before the resize proceeds.
    ''' </summary>
    Private Sub Hanoi_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeBegin

        If btnBegin.Text = "Stop" Then
            m_blnStep = True
            m_blnMoveADisk = False
            System.Threading.Thread.Sleep(100)
        End If

    End Sub

    Private Sub Hanoi_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If btnBegin.Text = "Stop" And Not WindowState = FormWindowState.Minimized Then
            m_blnStep = True
            m_blnMoveADisk = False
            System.Threading.Thread.Sleep(100)
        End If
        ' Resize can fire before Initialize has created the pegs; layout waits until they exist.
        If Not IsNothing(m_pPegs(0)) Then
            Relocate()
            Invalidate()
        End If
    End Sub

    Private Sub Hanoi_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        Relocate()
    End Sub

    Private Sub btnSound_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSound.Click

        ' The flag and the caption are toggled independently; MoveDisks reads only the flag.
        m_blnSound = Not m_blnSound
        If btnSound.Text = "Sound On" Then
            btnSound.Text = "Sound Off"
        Else
            btnSound.Text = "Sound On"
        End If

    End Sub

    ''' <summary>
    ''' The cursor shows the drag mode: left changes the disk axes, right changes the peg width and
    ''' disk height.
    ''' </summary>
    Private Sub Hanoi_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown

        If e.Button = MouseButtons.Left Then
            Cursor = Cursors.Hand
        ElseIf e.Button = MouseButtons.Right Then
            Cursor = Cursors.SizeAll
        End If

        m_intX = e.X
        m_intY = e.Y

    End Sub

    Private Sub Hanoi_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Each event changes a size by at most 1 pixel, whatever the distance moved, and then
    ''' re-derives PegB and lays out again.
    ''' </summary>
    Private Sub Hanoi_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

        If e.Button = MouseButtons.Left AndAlso SafeToDraw() Then
            ' DiskA stays at least DiskB, and DiskB stays between 1 and DiskA.
            If e.X < m_intX And m_intDefaultDiskA > m_intDefaultDiskB Then
                m_intDefaultDiskA -= 1
            ElseIf e.X > m_intX And m_intDefaultDiskA < CInt(Math.Ceiling(Width / 6)) Then
                m_intDefaultDiskA += 1
            End If
            If e.Y > m_intY And m_intDefaultDiskB > 1 Then
                m_intDefaultDiskB -= 1
            ElseIf e.Y < m_intY And m_intDefaultDiskB < m_intDefaultDiskA Then
                m_intDefaultDiskB += 1
            End If

            m_intDefaultPegB = CInt(Math.Ceiling(m_intDefaultPegA * m_intDefaultDiskB / m_intDefaultDiskA))

            Relocate()

            m_intX = e.X
            m_intY = e.Y
        ElseIf e.Button = MouseButtons.Right AndAlso SafeToDraw() Then
            ' PegA stays between 1 and the peg limit used in FitToScreen, and DiskH stays between
            ' 1 and the height that fits all disks.
            If e.X < m_intX And m_intDefaultPegA > 1 Then
                m_intDefaultPegA -= 1
            ElseIf e.X > m_intX And m_intDefaultPegA < CInt(Math.Ceiling((m_sngPercent ^ Convert.ToDouble(nudDisks.Value + 20)) * m_intDefaultDiskA)) Then
                m_intDefaultPegA += 1
            End If

            If e.Y > m_intY And m_intDefaultDiskH > 1 Then
                m_intDefaultDiskH -= 1
            ElseIf e.Y < m_intY And m_intDefaultDiskH < Convert.ToInt32(Int((Height - 4 * m_intIndentTop - m_intIndentBottom - 4 * m_intDefaultDiskB) / nudDisks.Value)) Then
                m_intDefaultDiskH += 1
            End If

            m_intDefaultPegB = CInt(Math.Ceiling(m_intDefaultPegA * m_intDefaultDiskB / m_intDefaultDiskA))

            Relocate()

            m_intX = e.X
            m_intY = e.Y

        End If

    End Sub

    Private Sub btnFit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFit.Click

        If Not SafeToDraw() Then Exit Sub

        ' Unlike Relocate, which only shrinks, FitToScreen also enlarges sizes to fill the window.
        FitToScreen()
        Relocate()

    End Sub

    Private Sub btnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbout.Click

        ' Modal, so the form waits until the dialog closes.
        AboutTOH.ShowDialog()

    End Sub

End Class
