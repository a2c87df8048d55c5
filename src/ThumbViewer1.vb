''' <summary>
''' A horizontally scrolling strip that draws added images as thumbnails, one per 156-pixel slot,
''' outlines the slot under the mouse and lets a thumbnail be dragged out as a file. Add appends to
''' the parallel images and urls lists and widens the scroll area, and ClearAll disposes and empties
''' both. OnPaint draws only the slots currently in view, while MouseMove and MouseDown map a mouse
''' X to a slot with (e.X - AutoScrollPosition.X) \ 156. With no images, a caption is painted and
''' LinkLabel1 is shown instead.
''' </summary>
Public Class ThumbViewer1

    '取得した画像、URLを保存するリスト
    Private images As New ArrayList
    Private urls As New ArrayList

    ''' <summary>
    ''' Each slot is sizeThumb plus widthSpace on both sides, 146 + 5 + 5 = 156, which is the
    ''' literal slot width used throughout.
    ''' </summary>
    Const widthSpace As Integer = 5
    Const heightSpace As Integer = 10
    Const sizeThumb As Integer = 146

    'マウスカーソルが乗っているサムネイル画像の番号
    Private onmouse As Integer = -1
    Public revise As String

    Public Sub New()

        ' These three styles together make every repaint triggered by Invalidate draw off screen
        ' first, so the strip does not flicker while the mouse moves.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.AutoScroll = True

        InitializeComponent()
    End Sub

    Public Sub ClearAll()
        If images.Count > 0 Then
            For i As Integer = 0 To images.Count - 1
                images(i).Dispose()
            Next
            images.Clear()
            urls.Clear()
            onmouse = -1
            ' This shrinks the scroll area back to a single empty slot.
            Me.AutoScrollMinSize = New Size(156, 0)
            Me.Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        If images.Count > 0 Then
            If LinkLabel1.Visible Then LinkLabel1.Visible = False

            Dim imgleft As Integer = Nothing, imgright As Integer = Nothing

            ' AutoScrollPosition.X is zero or negative once scrolled, so negating it gives the
            ' scrolled offset; scrolled 400 pixels with a 300-pixel client gives slots 400\156 = 2
            ' through 700\156 = 4.
            imgleft = (0 - AutoScrollPosition.X) \ 156
            imgright = (0 - AutoScrollPosition.X + ClientRectangle.Width) \ 156

            ' The right edge can fall past the last thumbnail, so the range is clamped to stay
            ' inside the list.
            If imgright >= images.Count Then imgright = images.Count - 1

            For i As Integer = imgleft To imgright
                '左上座標を設定し、長方形を作成
                Dim rect As New Rectangle((AutoScrollPosition.X + widthSpace) + (156 * i), heightSpace, sizeThumb, sizeThumb)
                'サムネイルのサイズ
                Dim longSide As Integer

                longSide = images(i).Size.Width
                If longSide < images(i).Size.Height Then longSide = images(i).Size.Height

                If longSide > sizeThumb Then
                    rect.Width = images(i).Size.Width * sizeThumb / longSide
                    rect.Height = images(i).Size.Height * sizeThumb / longSide
                Else
                    ' Images already within 146 pixels are drawn at natural size and never
                    ' enlarged.
                    rect.Size = images(i).Size
                End If
                If rect.Width < sizeThumb Then rect.X = rect.X + (sizeThumb - rect.Width) / 2
                If rect.Height < sizeThumb Then rect.Y = rect.Y + (sizeThumb - rect.Height) / 2

                '描画
                e.Graphics.DrawImage(images(i), rect)
            Next

            'サムネイル画像にカーソルが重なっていれば強調表示
            If onmouse <> -1 Then
                '左上座標を設定し、長方形を作成
                Dim rect As New Rectangle((AutoScrollPosition.X + widthSpace) + (156 * onmouse), heightSpace, sizeThumb, sizeThumb)
                '長方形の外枠を描画
                e.Graphics.DrawRectangle(SystemPens.Highlight, rect)
                '外枠を大きくする描画(範囲選択時のようなやつ)
                rect.Location = New Point(rect.X - 1, rect.Y - 1)
                ' A second rectangle one pixel larger on every side makes the outline two pixels
                ' thick.
                rect.Size = New Size(rect.Width + 2, rect.Height + 2)
                e.Graphics.DrawRectangle(SystemPens.Highlight, rect)
            End If

        Else
            e.Graphics.DrawString("ジャケ写取得 for SonicStage" & vbCrLf & "Copyright(c)2009 Example Author", SystemFonts.DefaultFont, Brushes.Black, 55, 80)
            If LinkLabel1.Visible = False Then LinkLabel1.Visible = True
        End If
    End Sub

    Public Sub Add(ByVal url As String, ByVal img As Image)
        If img IsNot Nothing Then
            ' The width is set for Count + 1 slots before the image is added; a Nothing image is
            ' dropped, but the control still repaints.
            Me.AutoScrollMinSize = New Size(156 * (images.Count + 1), 0)

            urls.Add(url)
            images.Add(img)
        End If
        Me.Invalidate()
    End Sub

    Public Function GetStatus(ByVal i As Integer) As String
        Dim img As Image = CType(images(i), Image)
        ' This gives the full-size dimensions, e.g. "300x200"; an index outside the list throws.
        Return String.Format("{0}x{1}", img.Width, img.Height)
    End Function

    Private Sub ThumbViewer1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If images.Count > 0 Then
            ' Repainting happens only when the slot changes, and a position past the last
            ' thumbnail keeps the previous highlight.
            If onmouse <> (e.X - AutoScrollPosition.X) \ 156 Then
                Dim index As Integer = (e.X - AutoScrollPosition.X) \ 156

                If index <= images.Count - 1 Then
                    onmouse = (e.X - AutoScrollPosition.X) \ 156

                    Me.Invalidate()
                End If
            End If
        End If
    End Sub

    Private Sub ThumbViewer1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        '変数宣言
        Dim index As Integer
        Dim dragData As System.Windows.Forms.DataObject
        Dim fileNames() As String
        Dim img As Image

        ' Presses on empty space right of the last thumbnail start no drag.
        If images.Count > (e.X - AutoScrollPosition.X) \ 156 Then
            '表示されているジャケット画像かどうか
            index = (e.X - AutoScrollPosition.X) \ 156

            img = CType(images(index), Image)

            'FileDrop
            img.Save("temp.jpg")
            ' The image is saved relative to the current directory, so the FileDrop list gets its
            ' absolute path; each drag overwrites the same file.
            fileNames = New String() {System.IO.Path.GetFullPath("temp.jpg")}
            dragData = New System.Windows.Forms.DataObject(System.Windows.Forms.DataFormats.FileDrop, _
                                                             fileNames)
            'ドラッグ開始
            DoDragDrop(dragData, _
                       System.Windows.Forms.DragDropEffects.All)
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        System.Diagnostics.Process.Start("http://thumbviewer-author.example/")
    End Sub
End Class
