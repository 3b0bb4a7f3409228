Public Class HomeButton
    ''' <summary>
    ''' Top is 0 and the rest count up, so Home is 14. Inserting or reordering members changes the
    ''' numbers a host may rely on.
    ''' </summary>
    Public Enum DisplayView As Integer
        Top = 0
        Bottom
        Front
        Back
        LHS
        RHS
        CnrFrontTopRight
        CnrFrontRightBottom
        CnrFrontTopLeft
        CnrFrontLeftBottom
        CnrBackTopRight
        CnrBackTopLeft
        CnrBackBottomRight
        CnrBackBottomLeft
        Home

    End Enum

    Private _btnSize As Integer = 50

    Property btnSize As Integer
        Get
            Return _btnSize
        End Get
        Set(value As Integer)
            _btnSize = value
        End Set
    End Property

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        btnHome.BackColor = Color.Gray

    End Sub

    ''' <summary>
    ''' Outline of the house, roof peak first, with a door notch between x 12 and 14 up to y 20. The
    ''' largest X and Y (26, 26) set the button size, so moving a point changes the clickable area.
    ''' </summary>
    Private verts As System.Drawing.Point() = {New System.Drawing.Point(0, 13), _
                                            New System.Drawing.Point(13, 0), _
                                            New System.Drawing.Point(26, 13), _
                                            New System.Drawing.Point(22, 13), _
                                            New System.Drawing.Point(22, 26), _
                                            New System.Drawing.Point(12, 26), _
                                            New System.Drawing.Point(12, 20), _
                                            New System.Drawing.Point(14, 20), _
                                            New System.Drawing.Point(14, 26), _
                                            New System.Drawing.Point(4, 26), _
                                            New System.Drawing.Point(4, 13)}

    ''' <summary>
    ''' This class only ever raises it with DisplayView.Home.
    ''' </summary>
    Public Event ReDraw(ByVal displayView As DisplayView)

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        'for first time add button, needs to execute it's on_paint event
        'for it to appear, this will do no harm
        SetUpButton()

        'For bits that are not part of the polygon to be transparent
        Dim myPath As New System.Drawing.Drawing2D.GraphicsPath()
        myPath.AddPolygon(verts)
        myPath.CloseFigure()
        Dim MyRegion As Region = New Region(myPath)
        myPath.Dispose()
        ' Clips the whole 95x65 control to the house shape, so the area outside it shows what lies
        ' behind. The region it replaces is released here.
        Dim oldRegion As Region = Me.Region
        Me.Region = MyRegion
        If oldRegion IsNot Nothing Then oldRegion.Dispose()

        MyBase.OnPaint(e)

    End Sub

    Private Sub SetUpButton()


        Dim newWidth As Integer
        Dim newHeight As Integer

        'User presses THIS button to rotate a position view
        Dim myPath As New System.Drawing.Drawing2D.GraphicsPath()
        myPath.AddPolygon(verts)
        myPath.CloseFigure()
        Dim MyRegion As Region = New Region(myPath)
        myPath.Dispose()
        Dim oldRegion As Region = btnHome.Region
        btnHome.Region = MyRegion
        If oldRegion IsNot Nothing Then oldRegion.Dispose()

        'There might be button only region at top left (?)
        'this would upset clickability of button
        'Additionally make sure button is completely
        'visible along the boundary between 2 views
        btnHome.Location = New Point(0, 0)

        'remove any border that is obvious at bottom right
        btnHome.FlatStyle = FlatStyle.Flat
        btnHome.FlatAppearance.BorderSize = 0    'this is important
        btnHome.FlatAppearance.BorderColor = Color.FromArgb(0, 255, 255, 255)   'this wasnt needed - presumably because size = 0

        'Adjust width and height so full lhs is shown at top left
        newWidth = polyMaxX(verts)
        newHeight = polyMaxY(verts)
        ' With the current outline this gives a 26x26 button at (0, 0).
        btnHome.SetBounds(btnHome.Location.X, btnHome.Location.Y, newWidth, newHeight)

    End Sub

    Private Function polyMaxX(ByVal verts() As Drawing.Point) As Integer

        Dim i As Integer
        Dim x As Integer

        ' An empty array throws here, so the outline needs at least one point.
        x = verts(0).X
        For i = 1 To verts.Length - 1
            If verts(i).X > x Then
                x = verts(i).X
            End If
        Next
        polyMaxX = x

    End Function

    Private Function polyMaxY(ByVal verts() As Drawing.Point) As Integer

        Dim i As Integer
        Dim y As Integer

        y = verts(0).Y
        For i = 1 To verts.Length - 1
            If verts(i).Y > y Then
                y = verts(i).Y
            End If
        Next
        polyMaxY = y

    End Function

    Private Sub btnHome_Click(sender As System.Object, e As System.EventArgs) Handles btnHome.Click

        'e.g. happens when top-centre cube is clicked and it goes straight to home view
        'would need setting to topRHS view if working in terms of pan-around
        RaiseEvent ReDraw(DisplayView.Home)

    End Sub

    Private Sub btnHome_MouseEnter(sender As Object, e As EventArgs) Handles btnHome.MouseEnter

        btnHome.BackColor = Color.Red

    End Sub

    Private Sub btnHome_MouseLeave(sender As Object, e As EventArgs) Handles btnHome.MouseLeave

        ' Matches the grey set in New.
        btnHome.BackColor = Color.Gray

    End Sub


End Class
