Imports System.Drawing.Imaging

Public Class CutTests
    Inherits ScanHost

    Private ReadOnly pages As String = Path.Combine(Path.GetTempPath(), "two-pages.bmp")

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        Environment.SetEnvironmentVariable("CAMAPI_IMAGE", Nothing)
    End Sub

    ' With deskew on the preview outlines the page and the photo is the straightened page at
    ' the page's size.
    <Fact>
    Public Sub DeskewSavesTheStraightenedPage()
        StartScan()
        NewSaveFolder()
        scan.CheckBox自动纠偏.Checked = True
        Assert.True(WaitFor(Function() HasGreen(Field("bm_缓存"))), "no page outline")
        Using page = New Bitmap(TakePhoto())
            ' The virtual camera's page is 880 x 900 of the 1600 x 1200 frame, turned 4 degrees.
            Assert.InRange(page.Width, 860, 900)
            Assert.InRange(page.Height, 880, 920)
            Assert.InRange(CInt(page.GetPixel(20, page.Height \ 2).R), 200, 255)
        End Using
        scan.CheckBox自动纠偏.Checked = False
    End Sub

    ' With several pages on, each page of a two-page view gives its own file, the first is
    ' merged in merge mode, and both join a multi-page PDF.
    <Fact>
    Public Sub SeveralPagesGiveOneFileEach()
        Using view As New Bitmap(1600, 1200, PixelFormat.Format24bppRgb)
            Using g = Graphics.FromImage(view)
                g.Clear(Color.FromArgb(110, 110, 110))
                g.FillRectangle(Brushes.White, 100, 150, 600, 800)
                g.FillRectangle(Brushes.White, 900, 200, 500, 700)
            End Using
            view.Save(pages, ImageFormat.Bmp)
        End Using
        Environment.SetEnvironmentVariable("CAMAPI_IMAGE", pages)
        StartScan()
        Dim folder = NewSaveFolder()
        scan.CheckBox自动纠偏.Checked = True
        scan.RadioButton多图.Checked = True
        TakePhoto()
        Assert.True(WaitFor(Function() Directory.GetFiles(folder).Length = 2))
        Dim sizes = Directory.GetFiles(folder).Select(Function(f) Image.FromFile(f).Size).OrderBy(Function(s) s.Width).ToList()
        Assert.InRange(sizes(0).Width, 490, 510)
        Assert.InRange(sizes(1).Height, 790, 810)
        ' Merging takes the first page and the preview goes on.
        scan.CheckBox图像合并.Checked = True
        scan.Button主头拍照.PerformClick()
        Assert.True(WaitFor(Function() Global.Scan.My.MyProject.Forms.ImagesJoin.Label1.Text = "1"))
        Dim frame = Field("bm")
        Assert.True(WaitFor(Function() Field("bm") IsNot frame))
        scan.CheckBox图像合并.Checked = False
        ' While a multi-page PDF is open, both pages go into it and no file is kept.
        Dim pdfFolder = NewSaveFolder()
        scan.CheckBox保留素材.Checked = False
        scan.Bt_MultiPDF.PerformClick()
        Assert.True(WaitFor(Function() CInt(Field("thePdfCount")) = 1))
        scan.Button主头拍照.PerformClick()
        Assert.True(WaitFor(Function() CInt(Field("thePdfCount")) = 3), "pages in the PDF: " & CInt(Field("thePdfCount")))
        Assert.Empty(Directory.GetFiles(pdfFolder))
        Global.Scan.My.MyProject.Forms.MultiPDFDlg.Button完成.PerformClick()
        Assert.Equal(3, PdfPages(Directory.GetFiles(pdfFolder, "*.pdf").Single()))
        scan.CheckBox保留素材.Checked = True
        scan.RadioButton单图.Checked = True
        scan.CheckBox自动纠偏.Checked = False
    End Sub

    Private Shared Function HasGreen(ByVal overlay As Bitmap) As Boolean
        If overlay Is Nothing Then Return False
        For y = 0 To overlay.Height - 1 Step 2
            For x = 0 To overlay.Width - 1 Step 2
                Dim c = overlay.GetPixel(x, y)
                If c.A = 255 AndAlso c.G = 128 AndAlso c.R = 0 Then Return True
            Next
        Next
        Return False
    End Function

    ' A box drawn in crop mode is kept, moved and resized by its handles, and the photo saves
    ' exactly that area of the frame.
    <Fact>
    Public Sub CropBoxIsDrawnMovedResizedAndSaved()
        StartScan()
        NewSaveFolder()
        scan.ToolStripButton裁剪.PerformClick()
        Drag(scan.Panel11, PanelPoint(400, 300), PanelPoint(800, 700))
        AssertBox(400, 300, 800, 700)
        Drag(scan.Panel11, PanelPoint(600, 500), PanelPoint(700, 540))
        AssertBox(500, 340, 900, 740)
        Dim box As Rectangle = Field("RcDraw")
        Drag(scan.Panel11, PanelPoint((box.Right + 2) * 4, (box.Bottom + 2) * 4), PanelPoint((box.Right + 2) * 4 + 100, (box.Bottom + 2) * 4 + 60))
        AssertBox(500, 340, 1000, 800)
        Dim area() As Integer = Field("re")
        Using frame = CType(CType(Field("bm"), Bitmap).Clone(), Bitmap), photo = New Bitmap(TakePhoto())
            Assert.Equal(New Size(((area(2) - area(0)) \ 4) * 4, ((area(3) - area(1)) \ 4) * 4), photo.Size)
            For Each p In {New Point(3, 3), New Point(photo.Width - 3, photo.Height \ 2), New Point(photo.Width \ 2, photo.Height - 3)}
                Assert.Equal(frame.GetPixel(area(0) + p.X, area(1) + p.Y).ToArgb(), photo.GetPixel(p.X, p.Y).ToArgb())
            Next
        End Using
        scan.ToolStripButton裁剪.PerformClick()
    End Sub

    ' The panel point that shows a given frame pixel (the inverse of 坐标变换 at no rotation).
    Private Function PanelPoint(ByVal x As Integer, ByVal y As Integer) As Point
        Dim scale As Integer = Field("放大倍数")
        Dim startX As Integer = Field("图片起始X"), startY As Integer = Field("图片起始Y")
        Dim offsetX = If(startX < 0, -startX, -startX * scale / 100)
        Dim offsetY = If(startY < 0, -startY, -startY * scale / 100)
        Return New Point(CInt(x * scale / 100 + offsetX), CInt(y * scale / 100 + offsetY))
    End Function

    ' The box in frame pixels, within the quarter-pixel grid and the panel's rounding.
    Private Sub AssertBox(ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer)
        Dim area() As Integer = Field("re")
        Dim expected = {left, top, right, bottom}
        For i = 0 To 3
            Assert.InRange(area(i), expected(i) - 8, expected(i) + 8)
        Next
    End Sub

    ' getCutParameter: the top edge's slope is the angle to straighten, corner 0 to 1 the width
    ' and corner 0 to 3 the height; a page on its side swaps them and turns past 270.
    <Theory>
    <InlineData(5.0, -5.0, 800, 600)>
    <InlineData(-5.0, 5.0, 800, 600)>
    <InlineData(-80.0, 350.0, 600, 800)>
    Public Sub CutParameterGivesAngleAndSides(ByVal turn As Double, ByVal angle As Double, ByVal width As Integer, ByVal height As Integer)
        scan = Global.Scan.My.MyProject.Forms.Scan
        Dim a = turn * Math.PI / 180
        Dim corners(39) As Integer
        Dim pts = {New PointF(0, 0), New PointF(800, 0), New PointF(800, 600), New PointF(0, 600)}
        For i = 0 To 3
            corners(i * 2) = CInt(1000 + pts(i).X * Math.Cos(a) - pts(i).Y * Math.Sin(a))
            corners(i * 2 + 1) = CInt(1000 + pts(i).X * Math.Sin(a) + pts(i).Y * Math.Cos(a))
        Next
        SetField("pVal", corners)
        Run("getCutParameter", corners, 1)
        Assert.InRange(CDbl(Field("角度")), angle - 0.5, angle + 0.5)
        Assert.InRange(CInt(Field("last_w")), width - 2, width + 2)
        Assert.InRange(CInt(Field("last_h")), height - 2, height + 2)
        scan.Dispose()
    End Sub
End Class
