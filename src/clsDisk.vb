''' <summary>
''' Holds the geometry and colours of one disk and paints it as a short elliptical cylinder on a
''' supplied Graphics. CenterX and CenterY locate the centre of the top face, and the bottom face
''' lies DiskHeight pixels lower because GDI+ y grows downward. DrawDisk paints the disk in its own
''' colours, and EraseDisk repaints the same shapes in the system Control colour. To move a disk,
''' erase it at the old centre, then change CenterX or CenterY, then draw it at the new one.
''' </summary>
Public Class clsDisk

    Private m_intHeight As Integer
    Private m_intSemiMajorAxis As Integer
    Private m_intSemiMinorAxis As Integer
    Private m_intCenterX As Integer
    Private m_intCenterY As Integer
    ''' <summary>
    ''' The defaults give a light top face over a darker side.
    ''' </summary>
    Private m_sdbTopColor As Brush = Brushes.LightGreen
    Private m_sdbBottomColor As Brush = Brushes.Green
    Private m_sdpRimColor As Pen = Pens.Black
    ''' <summary>
    ''' Peg and Index are only stored here; neither drawing method reads them.
    ''' </summary>
    Private m_intPeg As Integer
    Private m_intIndex As Integer

    Public Property DiskHeight() As Integer
        Get
            Return m_intHeight
        End Get
        Set(ByVal value As Integer)
            m_intHeight = value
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

    Public Property CenterX() As Integer
        Get
            Return m_intCenterX
        End Get
        Set(ByVal value As Integer)
            m_intCenterX = value
        End Set
    End Property

    Public Property CenterY() As Integer
        Get
            Return m_intCenterY
        End Get
        Set(ByVal value As Integer)
            m_intCenterY = value
        End Set
    End Property

    Public Property TopColor() As Brush
        Get
            Return m_sdbTopColor
        End Get
        Set(ByVal value As Brush)
            m_sdbTopColor = value
        End Set
    End Property

    Public Property BottomColor() As Brush
        Get
            Return m_sdbBottomColor
        End Get
        Set(ByVal value As Brush)
            m_sdbBottomColor = value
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

    Public Property Peg() As Integer
        Get
            Return m_intPeg
        End Get
        Set(ByVal value As Integer)
            m_intPeg = value
        End Set
    End Property

    Public Property Index() As Integer
        Get
            Return m_intIndex
        End Get
        Set(ByVal value As Integer)
            m_intIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Covers the area DrawDisk paints with SystemBrushes.Control, so it hides the disk only when
    ''' the surface behind it is the Control colour. It must run while the geometry still matches
    ''' the last DrawDisk call, or it will leave pieces of the old disk behind.
    ''' </summary>
    Public Sub EraseDisk(ByVal gDisk As Graphics)

        With gDisk
            .FillPie(SystemBrushes.Control, CenterX - SemiMajorAxis, CenterY + DiskHeight - SemiMinorAxis, 2 * SemiMajorAxis, 2 * SemiMinorAxis, 0, 360)
            .FillRectangle(SystemBrushes.Control, CenterX - SemiMajorAxis, CenterY, 2 * SemiMajorAxis, DiskHeight)
            .FillPie(SystemBrushes.Control, CenterX - SemiMajorAxis, CenterY - SemiMinorAxis, 2 * SemiMajorAxis, 2 * SemiMinorAxis, 0, 360)
            ' The rim outline is repainted because the filled pie does not reach the part of
            ' DrawDisk's stroke that lies just outside the top ellipse.
            .DrawEllipse(SystemPens.Control, CenterX - SemiMajorAxis, CenterY - SemiMinorAxis, 2 * SemiMajorAxis, 2 * SemiMinorAxis)
        End With
    End Sub

    ''' <summary>
    ''' Paints the bottom face, then the side, then the top face, so each shape covers the one
    ''' before it where they overlap.
    ''' </summary>
    Public Sub DrawDisk(ByVal gDisk As Graphics)

        With gDisk
            ' The bottom face's bounding box is centred on (CenterX, CenterY + DiskHeight). For
            ' example, CenterX 100, SemiMajorAxis 40 and SemiMinorAxis 10 give x from 60 to 140
            ' and a box 20 pixels high around that y.
            .FillPie(BottomColor, CenterX - SemiMajorAxis, CenterY + DiskHeight - SemiMinorAxis, 2 * SemiMajorAxis, 2 * SemiMinorAxis, 0, 360)
            ' The rectangle runs from the top centre line down to the bottom centre line, joining
            ' the two ellipses into the visible side and hiding the upper half of the bottom
            ' ellipse.
            .FillRectangle(BottomColor, CenterX - SemiMajorAxis, CenterY, 2 * SemiMajorAxis, DiskHeight)
            ' The top face is drawn last so it lies over the upper end of the side rectangle.
            .FillPie(TopColor, CenterX - SemiMajorAxis, CenterY - SemiMinorAxis, 2 * SemiMajorAxis, 2 * SemiMinorAxis, 0, 360)
            .DrawEllipse(m_sdpRimColor, CenterX - SemiMajorAxis, CenterY - SemiMinorAxis, 2 * SemiMajorAxis, 2 * SemiMinorAxis)
        End With
    End Sub
End Class
