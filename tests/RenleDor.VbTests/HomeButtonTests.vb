Imports System.Reflection

Public Class HomeButtonTests

    ''' <summary>Calls a control's protected On… handler, as Windows Forms does for a real event.</summary>
    Friend Shared Sub Raise(target As Control, handler As String, args As EventArgs)
        target.GetType().GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, {args})
    End Sub

    ''' <summary>Paints the control on a bitmap of its size, as a repaint does.</summary>
    Private Shared Sub Paint(ctl As HomeButton.HomeButton)
        Using bmp As New Bitmap(95, 65), g = Graphics.FromImage(bmp)
            Raise(ctl, "OnPaint", New PaintEventArgs(g, New Rectangle(0, 0, 95, 65)))
        End Using
    End Sub

    <Fact>
    Public Sub ClickRaisesHomeAndHoverHighlights()
        Using ctl As New HomeButton.HomeButton()
            Dim button = CType(ctl.Controls(0), Button)
            Dim seen As New List(Of HomeButton.HomeButton.DisplayView)
            AddHandler ctl.ReDraw, Sub(v) seen.Add(v)

            Raise(button, "OnClick", EventArgs.Empty)
            Assert.Equal({HomeButton.HomeButton.DisplayView.Home}, seen.ToArray())

            Assert.Equal(Color.Gray, button.BackColor)
            Raise(button, "OnMouseEnter", EventArgs.Empty)
            ' A repaint while the pointer is over the button keeps the red.
            Paint(ctl)
            Assert.Equal(Color.Red, button.BackColor)
            Raise(button, "OnMouseLeave", EventArgs.Empty)
            Assert.Equal(Color.Gray, button.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub PaintClipsToTheHouseAndSizesTheButton()
        Using ctl As New HomeButton.HomeButton()
            ' A host's Paint handler runs too.
            Dim painted = 0
            AddHandler ctl.Paint, Sub() painted += 1
            Paint(ctl)
            Paint(ctl)
            Assert.Equal(2, painted)
            Dim button = ctl.Controls(0)
            Assert.Equal(New Rectangle(0, 0, 26, 26), button.Bounds)
            ' Inside the walls, beside the roof and outside the house.
            Assert.True(ctl.Region.IsVisible(13, 15))
            Assert.False(ctl.Region.IsVisible(2, 2))
            Assert.False(ctl.Region.IsVisible(60, 40))
        End Using
    End Sub

End Class
