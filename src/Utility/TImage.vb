Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Color
Imports System.Drawing.Imaging

Namespace Utility
Public Class TImage

    ''' <summary>
    ''' The image is loaded only to read its size and is then disposed, which releases the file,
    ''' while the PictureBox loads the file itself from ImageLocation; Zoom is chosen when either
    ''' side is larger than the box, e.g. 800x600 in 400x300, otherwise the image is centred at its
    ''' own size.
    ''' </summary>
    Public Shared Sub FitlyDisplayImage(ByRef pb As Windows.Forms.PictureBox, ByVal imageLocation As String)
        On Error Resume Next
        Dim img As Image = System.Drawing.Image.FromFile(imageLocation)
        pb.ImageLocation = imageLocation
        If img.Width > pb.Width Or img.Height > pb.Height Then
            pb.SizeMode = PictureBoxSizeMode.Zoom
        Else
            pb.SizeMode = PictureBoxSizeMode.CenterImage
        End If
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the source onto a white bitmap of the same size, so transparent areas turn white, then
    ''' writes the text twice in fixed 29-point Arial: first a black copy offset by one pixel as a
    ''' shadow, then the coloured copy on top. col is parsed as an HTML colour such as "#FF0000",
    ''' and alpha applies to both copies. newFile must differ from oldFile, because the source image
    ''' is still open when the bitmap is saved.
    ''' </summary>
    Public Shared Sub AddWatermarkText(ByVal oldFile As String, ByVal newFile As String, ByVal format As ImageFormat, ByVal text As String, ByVal pos As WatermarkPosition, ByVal col As String, ByVal alpha As Integer)
        '加载原始图片    
        Dim old_image As Image = Image.FromFile(oldFile)
        '新建图片对象    
        Dim new_bitmap As Bitmap = New Bitmap(old_image.Width, old_image.Height)
        '创建新的绘制面， 创建画板
        Dim new_g As Graphics = Graphics.FromImage(new_bitmap)
        '背景填充为白色
        new_g.Clear(Color.White)
        '绘制old_image到0，0的位置
        new_g.DrawImage(old_image, New Rectangle(0, 0, old_image.Width, old_image.Height), 0, 0, old_image.Width, old_image.Height, GraphicsUnit.Pixel)

        '创建字体对象 （字体，大小）    
        Dim font As Font = New Font("Arial", 29)
        '获取文字的宽度和高度
        Dim size As SizeF = new_g.MeasureString(text, font)
        '创建坐标变量
        Dim x As Single = 0
        Dim y As Single = 0
        ' The text is centre-aligned, so x marks its horizontal middle: with text 200 wide, the
        ' left positions use x = 100 so the text starts at the left edge, and an image 1000 wide
        ' gives the right positions x = 900 so the text ends at the right edge. A pos outside the
        ' enum leaves x and y at 0.
        Select Case pos
            Case WatermarkPosition.LeftTop
                x = size.Width / 2
                y = 8
            Case WatermarkPosition.LeftBottom
                x = size.Width / 2
                y = old_image.Height - size.Height
            Case WatermarkPosition.RightTop
                x = old_image.Width - (size.Width / 2)
                y = 8
            Case WatermarkPosition.RightBottom
                x = old_image.Width - (size.Width / 2)
                y = old_image.Height - size.Height
            Case WatermarkPosition.Center
                x = old_image.Width / 2
                y = (old_image.Height / 2) - (size.Height / 2)
        End Select

        '创建刷子    
        Try
            Dim stringFormat As StringFormat = New StringFormat()
            stringFormat.Alignment = StringAlignment.Center
            Dim brush As SolidBrush = New SolidBrush(Color.FromArgb(alpha, 0, 0, 0))
            '绘制文字
            new_g.DrawString(text, font, brush, x + 1, y + 1, stringFormat)
            Dim brush2 As SolidBrush = New SolidBrush(Color.FromArgb(alpha, ColorTranslator.FromHtml(col)))
            new_g.DrawString(text, font, brush2, x, y, stringFormat)
            '清理资源
            brush.Dispose()
            brush2.Dispose()
            stringFormat.Dispose()
            '保存  
            new_bitmap.Save(newFile, format)
        Finally
            font.Dispose()
            old_image.Dispose()
            new_bitmap.Dispose()
            new_g.Dispose()
        End Try
    End Sub

    Public Enum WatermarkPosition As Integer
        LeftTop = 1
        LeftBottom = 2
        RightTop = 3
        RightBottom = 4
        Center = 5
    End Enum

End Class
End Namespace
