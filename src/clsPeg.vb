''' <summary>
''' Keeps a peg's geometry, its colours and the disks stacked on it, and paints the peg as a
''' vertical elliptical cylinder between PegCenterTopY and PegCenterBottomY. The disks live in the
''' public m_lodPeg list, and its count decides how thick the base rim is drawn. DrawPeg and
''' ErasePeg trace the same shapes, one in the peg colours and one in the system Control colour.
''' Both methods create new pens through RimColor on every call.
''' </summary>
Public Class clsPeg

    ''' <summary>
    ''' Callers add and remove disks here directly, and DiskCount reads its Count.
    ''' </summary>
    Public m_lodPeg As New List(Of clsDisk)
    Private m_intHeight As Integer
    Private m_intSemiMajorAxis As Integer
    Private m_intSemiMinorAxis As Integer
    Private m_sdbColor As Brush = Brushes.DarkGray
    Private m_sdbTopColor As Brush = Brushes.LightGray
    Private m_sdpRimColor As Pen = Pens.Black
    Private m_intCenterX As Integer
    Private m_intCenterTopY As Integer
    Private m_intCenterBottomY As Integer

    ''' <summary>
    ''' PegWidth is stored as the semi-major axis, so it shares storage with SemiMajorAxis. An odd
    ''' width is rounded down: setting 41 stores 20, which reads back as 40.
    ''' </summary>
    Public Property PegWidth() As Integer
        Get
            Return 2 * m_intSemiMajorAxis
        End Get
        Set(ByVal value As Integer)
            m_intSemiMajorAxis = value \ 2
        End Set
    End Property

    Public Property PegCenterX() As Integer
        Get
            Return m_intCenterX
        End Get
        Set(ByVal value As Integer)
            m_intCenterX = value
        End Set
    End Property

    Public Property PegCenterTopY() As Integer
        Get
            Return m_intCenterTopY
        End Get
        Set(ByVal value As Integer)
            m_intCenterTopY = value
        End Set
    End Property

    Public Property PegCenterBottomY() As Integer
        Get
            Return m_intCenterBottomY
        End Get
        Set(ByVal value As Integer)
            m_intCenterBottomY = value
        End Set
    End Property

    Public Property SemiMajorAxis() As Integer
        Get
            Return m_intSemiMajorAxis
        End Get
        Set(ByVal value As Integer)
            m_intSemiMajorAxis = value
        End Set
    End Property

    Public Property SemiMinorAxis() As Integer
        Get
            Return m_intSemiMinorAxis
        End Get
        Set(ByVal value As Integer)
            m_intSemiMinorAxis = value
        End Set
    End Property

    Public Property PegColor() As Brush
        Get
            Return m_sdbColor
        End Get
        Set(ByVal value As Brush)
            m_sdbColor = value
        End Set
    End Property

    Public Property PegTopColor() As Brush
        Get
            Return m_sdbTopColor
        End Get
        Set(ByVal value As Brush)
            m_sdbTopColor = value
        End Set
    End Property

    Public Property RimColor() As Pen
        Get
            Return m_sdpRimColor
        End Get
        Set(ByVal value As Pen)
            m_sdpRimColor = value
        End Set
    End Property

    Public ReadOnly Property DiskCount() As Integer
        Get
            Return m_lodPeg.Count
        End Get
    End Property

    ''' <summary>
    ''' Paints DrawPeg's shapes in the Control colour. It repeats DrawPeg's choice of rim width
    ''' because erasing a 5-pixel rim with a 1-pixel pen would leave an outer ring showing.
    ''' </summary>
    Public Sub ErasePeg(ByVal gPeg As Graphics, Optional ByVal intIncrement As Integer = 0)

        ' intIncrement lets the caller base the choice on the count before or after a pending
        ' change. With 1 disk and intIncrement -1, the sum is 0, so the thin pen is chosen.
        If DiskCount + intIncrement > 0 Then
            RimColor = New Pen(SystemColors.Control, 5)
        Else
            RimColor = New Pen(SystemColors.Control, 1)
        End If

        With gPeg
            ' CInt(PegWidth / 2) equals SemiMajorAxis because PegWidth is always even, so every
            ' shape shares the left edge PegCenterX - SemiMajorAxis.
            .DrawEllipse(RimColor, PegCenterX - CInt(PegWidth / 2), PegCenterBottomY - SemiMinorAxis, 2 * SemiMajorAxis, 2 * SemiMinorAxis)
            .FillPie(SystemBrushes.Control, PegCenterX - CInt(PegWidth / 2), PegCenterBottomY - SemiMinorAxis, 2 * SemiMajorAxis, 2 * SemiMinorAxis, 0, 360)
            .FillRectangle(SystemBrushes.Control, PegCenterX - CInt(PegWidth / 2), PegCenterTopY, PegWidth + 1, PegCenterBottomY - PegCenterTopY)
            .FillPie(SystemBrushes.Control, PegCenterX - CInt(PegWidth / 2), PegCenterTopY - SemiMinorAxis, 2 * SemiMajorAxis, 2 * SemiMinorAxis, 0, 360)
            ' The thick pen is disposed before the 1-pixel pen replaces it for the top rim.
            RimColor.Dispose()
            RimColor = New Pen(SystemColors.Control, 1)
            .DrawEllipse(RimColor, PegCenterX - CInt(PegWidth / 2), PegCenterTopY - SemiMinorAxis, 2 * SemiMajorAxis, 2 * SemiMinorAxis)
        End With
        RimColor.Dispose()

    End Sub

    ''' <summary>
    ''' Strokes the bottom outline first and then fills over it, so only the part of the stroke
    ''' outside the ellipse stays visible as a base ring.
    ''' </summary>
    Public Sub DrawPeg(ByVal gPeg As Graphics, Optional ByVal intIncrement As Integer = 0)

        ' On an empty peg, DrawPeg(g, 1) gives 0 + 1 > 0 and draws the 5-pixel base as if an
        ' incoming disk were already counted.
        If DiskCount + intIncrement > 0 Then
            RimColor = New Pen(Color.Black, 5)
        Else
            RimColor = New Pen(Color.Black, 1)
        End If

        With gPeg
            .DrawEllipse(RimColor, PegCenterX - CInt(PegWidth / 2), PegCenterBottomY - SemiMinorAxis, 2 * SemiMajorAxis, 2 * SemiMinorAxis)
            .FillPie(PegColor, PegCenterX - CInt(PegWidth / 2), PegCenterBottomY - SemiMinorAxis, 2 * SemiMajorAxis, 2 * SemiMinorAxis, 0, 360)
            .FillRectangle(PegColor, PegCenterX - CInt(PegWidth / 2), PegCenterTopY, PegWidth + 1, PegCenterBottomY - PegCenterTopY)
            .FillPie(PegTopColor, PegCenterX - CInt(PegWidth / 2), PegCenterTopY - SemiMinorAxis, 2 * SemiMajorAxis, 2 * SemiMinorAxis, 0, 360)
            RimColor.Dispose()
            RimColor = New Pen(Color.Black, 1)
            ' m_sdpRimColor is the field behind RimColor, so this uses the 1-pixel black pen
            ' assigned just above.
            .DrawEllipse(m_sdpRimColor, PegCenterX - CInt(PegWidth / 2), PegCenterTopY - SemiMinorAxis, 2 * SemiMajorAxis, 2 * SemiMinorAxis)
        End With
        ' Disposes the 1-pixel pen; RimColor keeps pointing to it until the next draw or erase
        ' assigns a new pen.
        RimColor.Dispose()

    End Sub
End Class
