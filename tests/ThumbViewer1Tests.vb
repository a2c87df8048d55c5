' Drives the real ThumbViewer1 through its own paint and mouse handlers and reads what it renders.
Public Class ThumbViewer1Tests

    ''' <summary>
    ''' Subclass that exposes the viewer's protected mouse handlers, so tests can send synthetic
    ''' events at a chosen x with y fixed at 50, inside the image rows the tests check.
    ''' </summary>
    Private Class Viewer
        Inherits ThumbViewer.ThumbViewer1

        Public Sub Hover(ByVal x As Integer)
            OnMouseMove(New MouseEventArgs(MouseButtons.None, 0, x, 50, 0))
        End Sub

        Public Sub Press(ByVal x As Integer)
            ' Mono's DoDragDrop waits for the mouse button to be released when the control has a
            ' window; without one it returns at once. The scroll position stays.
            If IsHandleCreated Then DestroyHandle()
            OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, x, 50, 0))
        End Sub

        ''' <summary>
        ''' Paints the whole control, child controls included, into a new bitmap of its size, so
        ''' pixels can be sampled without showing a window.
        ''' </summary>
        Public Function Render() As Bitmap
            Dim bmp As New Bitmap(Width, Height)
            DrawToBitmap(bmp, New Rectangle(0, 0, Width, Height))
            Return bmp
        End Function
    End Class

    Private Shared Function Filled(ByVal w As Integer, ByVal h As Integer, ByVal c As Color) As Bitmap
        Dim bmp As New Bitmap(w, h)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(c)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Compares ARGB integers because Color equality also compares names, so Color.Red would never
    ''' equal a colour read back from GetPixel.
    ''' </summary>
    Private Shared Sub AssertColor(ByVal expected As Color, ByVal bmp As Bitmap, ByVal x As Integer, ByVal y As Integer)
        Assert.Equal(expected.ToArgb(), bmp.GetPixel(x, y).ToArgb())
    End Sub

    ''' <summary>
    ''' The empty view counts as shown when more than 50 pixels in the band 55–250 by 80–104, where
    ''' the title text should be, are dark and the link is visible.
    ''' </summary>
    Private Shared Sub AssertTitleShown(ByVal v As Viewer)
        Dim bmp As Bitmap = v.Render()
        Dim dark As Integer = 0
        For x As Integer = 55 To 250
            For y As Integer = 80 To 104
                If bmp.GetPixel(x, y).GetBrightness() < 0.3 Then dark += 1
            Next
        Next
        Assert.True(dark > 50)
        Assert.True(v.Controls("LinkLabel1").Visible)
    End Sub

    <Fact>
    Public Sub EmptyControlShowsTitleAndLink()
        Using v As New Viewer()
            AssertTitleShown(v)
        End Using
    End Sub

    <Fact>
    Public Sub AddScalesLargeImageIntoItsSlot()
        Using v As New Viewer()
            v.Add("a", Filled(300, 200, Color.Red))
            ' The assertions below put the scaled image at columns 5–150 and rows 34–130, a 146 by
            ' 97 block that keeps the 3:2 shape of the 300x200 source.
            Assert.Equal(156, v.AutoScrollMinSize.Width)
            Dim bmp As Bitmap = v.Render()
            AssertColor(Color.Red, bmp, 5, 34)
            AssertColor(Color.Red, bmp, 150, 130)
            AssertColor(v.BackColor, bmp, 78, 33)
            AssertColor(v.BackColor, bmp, 78, 131)
            AssertColor(v.BackColor, bmp, 151, 80)
            Assert.False(v.Controls("LinkLabel1").Visible)

            ' A Nothing image is expected to add no slot: the scroll width stays at 156 and index
            ' 1 does not exist.
            v.Add("b", Nothing)
            Assert.Equal(156, v.AutoScrollMinSize.Width)
            Assert.Throws(Of ArgumentOutOfRangeException)(Function() v.GetStatus(1))
        End Using
    End Sub

    <Fact>
    Public Sub SmallImageKeepsItsSizeCentred()
        Using v As New Viewer()
            v.Width = 500
            v.Add("a", Filled(300, 200, Color.Red))
            v.Add("b", Filled(100, 120, Color.Blue))
            Dim bmp As Bitmap = v.Render()
            ' Blue spans columns 184–283 and rows 23–142, exactly 100 by 120, with background just
            ' past each edge.
            AssertColor(Color.Blue, bmp, 184, 23)
            AssertColor(Color.Blue, bmp, 283, 142)
            AssertColor(v.BackColor, bmp, 183, 80)
            AssertColor(v.BackColor, bmp, 284, 80)
            AssertColor(v.BackColor, bmp, 230, 22)
            AssertColor(v.BackColor, bmp, 230, 143)
        End Using
    End Sub

    <Fact>
    Public Sub GetStatusGivesImageSize()
        Using v As New Viewer()
            v.Add("a", Filled(30, 20, Color.Red))
            Assert.Equal("30x20", v.GetStatus(0))
        End Using
    End Sub

    <Fact>
    Public Sub HoverFramesSlotAndKeepsItPastLastImage()
        Using v As New Viewer()
            v.Width = 500
            v.Add("a", Filled(300, 300, Color.Red))
            v.Add("b", Filled(300, 300, Color.Red))
            ' Hovering at 400, beyond the second image, must leave the frame on the second slot,
            ' while x 4 in the first slot stays background.
            v.Hover(200)
            v.Hover(400)
            Dim bmp As Bitmap = v.Render()
            AssertColor(SystemColors.Highlight, bmp, 160, 80)
            AssertColor(SystemColors.Highlight, bmp, 308, 80)
            AssertColor(SystemColors.Highlight, bmp, 230, 9)
            AssertColor(v.BackColor, bmp, 4, 80)
        End Using
    End Sub

    <Fact>
    Public Sub DragSavesPressedImageOnly()
        Using v As New Viewer()
            v.Add("a", Filled(30, 20, Color.Red))
            ' Deleting first makes the later existence check meaningful, and File.Delete does not
            ' throw when the file is absent.
            Dim path As String = System.IO.Path.GetFullPath("temp.jpg")
            System.IO.File.Delete(path)
            ' x 200 lies past the only image, so no file may appear; x 10 lies on it and saves it
            ' at its full 30x20 size.
            v.Press(200)
            Assert.False(System.IO.File.Exists(path))
            v.Press(10)
            Using saved As Image = Image.FromFile(path)
                Assert.Equal(New Size(30, 20), saved.Size)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ClearAllDisposesImagesAndShowsEmptyView()
        Using v As New Viewer()
            Dim img As Bitmap = Filled(30, 20, Color.Red)
            v.Add("a", img)
            v.Add("b", Filled(30, 20, Color.Red))
            v.Render()
            v.ClearAll()
            ' Reading a property of a disposed image throws ArgumentException, which shows that
            ' ClearAll disposed what was added.
            Assert.Throws(Of ArgumentException)(Function() img.Width)
            Assert.Throws(Of ArgumentOutOfRangeException)(Function() v.GetStatus(0))
            Assert.Equal(New Size(156, 0), v.AutoScrollMinSize)
            AssertTitleShown(v)
        End Using
    End Sub

    <Fact>
    Public Sub ClearAllRepaints()
        ' The form is shown so that the viewer has a window, and the Invalidated event can then
        ' show that ClearAll asked for a repaint.
        Using f As New Form(), v As New Viewer()
            f.Controls.Add(v)
            f.Show()
            v.Add("a", Filled(30, 20, Color.Red))
            Dim repainted As Boolean = False
            AddHandler v.Invalidated, Sub(s, e) repainted = True
            v.ClearAll()
            Assert.True(repainted)
        End Using
    End Sub

    <Fact>
    Public Sub ScrolledViewPaintsHoversAndDragsAtScrolledPlaces()
        Using f As New Form(), v As New Viewer()
            f.Controls.Add(v)
            f.Show()
            ' Widths 160 to 164 let a saved file be traced back to its index, and index 2 is the
            ' blue one.
            For i As Integer = 0 To 4
                v.Add(i.ToString(), Filled(160 + i, 160, If(i = 2, Color.Blue, Color.Red)))
            Next
            ' The first paint hides the link, as it does before anyone can scroll.
            Application.DoEvents()
            ' 312 is two slots of the 156-pixel width that one image gave, so the blue third image
            ' fills the first visible slot; AutoScrollPosition reads back negated.
            v.AutoScrollPosition = New Point(312, 0)
            Assert.Equal(-312, v.AutoScrollPosition.X)
            v.Hover(170)
            Dim bmp As Bitmap = v.Render()
            AssertColor(Color.Blue, bmp, 78, 80)
            AssertColor(Color.Red, bmp, 200, 80)
            AssertColor(SystemColors.Highlight, bmp, 160, 80)

            ' x 10 in the scrolled view hits index 2, and its saved width of 162 shows the press
            ' was offset by the scroll.
            v.Press(10)
            Using saved As Image = Image.FromFile("temp.jpg")
                Assert.Equal(162, saved.Width)
            End Using
        End Using
    End Sub
End Class
