Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Namespace Imag_writer


''' <summary>
''' Produces watermarked copies and thumbnails of image files with GDI+. Each public text method
''' redraws the source onto an opaque 24-bit canvas and passes that canvas's Graphics to the private
''' AddWaterMarkText. That method renders the text into its own transparent bitmap and hands it to
''' addWatermarkImage for scaling and corner placement. Public methods catch and log their own
''' exceptions, so a failure shows only as a missing or unchanged output file.
''' </summary>
Public Class ClassImageWaterMark

    Public Sub New()

    End Sub

    ''' <summary>
    ''' 添加水印(文字水印)
    ''' </summary>
    ''' <param name="oldPath">源文件</param>
    ''' <param name="newPath">打水印后的文件</param>
    ''' <param name="wmtType">水印类型:0为文字水印 1为图片水印</param>
    ''' <param name="sWaterMarkContent">水印内容(文字或图片完整路径)</param>
    ''' <param name="waterMarkerPostion">水印位置 左上 右上 右下 左下</param>
    ''' <param name="fontSize">文字水印的文字大小</param>
    ''' <param name="fontColor">文字水印的文字颜色</param>
    Public Sub AddWaterMarkText(ByVal oldPath As String, ByVal newPath As String, ByVal wmtType As EnumWaterMarkType,
                             ByVal sWaterMarkContent As String, ByVal waterMarkerPostion As EnumWaterMarkPosition, ByVal fontSize As Integer, ByVal fontColor As Color)
        ' Only the 文字水印 type draws anything; any other type value saves a plain copy of the
        ' source. The text is bold Arial Black at fontSize points in fontColor.
        Try
            '水印内容存放地方
            Using oldImg As Image = Image.FromFile(oldPath)
            ' The source is redrawn onto a new 24bpp bitmap because Graphics.FromImage cannot draw
            ' on indexed-format images. This format has no alpha, so transparent areas of the
            ' source end up white after the Clear below.
            Dim bitmap As Bitmap = New Bitmap(oldImg.Width, oldImg.Height, PixelFormat.Format24bppRgb)

            '将bitMap转化为格图
            Dim picture As Graphics = Graphics.FromImage(bitmap)

            picture.Clear(Color.White)
            picture.SmoothingMode = SmoothingMode.HighQuality
            picture.InterpolationMode = InterpolationMode.High

            ''** 将图片由新的graphics中的存放到bitmap**//
            picture.DrawImage(oldImg, 0, 0, oldImg.Width, oldImg.Height)

            Select Case wmtType
                Case EnumWaterMarkType.文字水印
                    Dim font As Font = Nothing
                    Dim crSize As SizeF = Nothing
                    ' MeasureString gives the rendered text size in this font, and the private
                    ' overload sizes its text bitmap from it. The size finally drawn may still be
                    ' reduced by addWatermarkImage's scaling.
                    font = New Font("Arial Black", CType(fontSize, Single), FontStyle.Bold)
                    '1.Verdana
                    '2.Arial Black
                    '3.Blk
                    '4.Impact
                    'used 2

                    '字体大小
                    crSize = picture.MeasureString(sWaterMarkContent, font)
                    AddWaterMarkText(picture, sWaterMarkContent, waterMarkerPostion, oldImg.Width, oldImg.Height, crSize, font, fontColor)
                    font.Dispose()
            End Select


            '此处的bitmap必须新建一个对象来装载
            '因为添加完水印后需要立即保存出一个副本图片文件
            '加完水印的文件:bitmap.save()
            picture.Dispose()
            ' No format is passed to Save, so newPath's extension does not choose the encoder.
            ' newPath must differ from oldPath, because the file opened by Image.FromFile stays
            ' locked until oldImg is disposed; a failed save is only logged.
            bitmap.Save(newPath)
            '回收再利用中经常碰到的内存溢出异常
            bitmap.Dispose()
            oldImg.Dispose()
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddWaterMarkText")
        End Try
    End Sub

    ''' <summary>
    ''' 添加水印(文字水印)
    ''' </summary>
    ''' <param name="oldPath">源文件</param>
    ''' <param name="newPath">打水印后的文件</param>
    ''' <param name="wmtType">水印类型:0为文字水印 1为图片水印</param>
    ''' <param name="sWaterMarkContent">水印内容(文字或图片完整路径)</param>
    ''' <param name="waterMarkerPostion">水印位置 左上 右上 右下 左下</param>
    ''' <param name="fontSize">文字水印的文字大小</param>
    Public Sub AddWaterMarkText(ByVal oldPath As String, ByVal newPath As String, ByVal wmtType As EnumWaterMarkType,
                             ByVal sWaterMarkContent As String, ByVal waterMarkerPostion As EnumWaterMarkPosition, ByVal fontSize As Integer)
        ' Same steps as the overload above, except the text colour is fixed to white.
        Try
            '水印内容存放地方
            Using oldImg As Image = Image.FromFile(oldPath)
            Dim bitmap As Bitmap = New Bitmap(oldImg.Width, oldImg.Height, PixelFormat.Format24bppRgb)

            '将bitMap转化为格图
            Dim picture As Graphics = Graphics.FromImage(bitmap)

            picture.Clear(Color.White)
            picture.SmoothingMode = SmoothingMode.HighQuality
            picture.InterpolationMode = InterpolationMode.High

            ''** 将图片由新的graphics中的存放到bitmap**//
            picture.DrawImage(oldImg, 0, 0, oldImg.Width, oldImg.Height)


            Select Case wmtType
                Case EnumWaterMarkType.文字水印
                    Dim font As Font = Nothing
                    Dim crSize As SizeF = Nothing
                    font = New Font("Arial Black", CType(fontSize, Single), FontStyle.Bold)
                    '1.Verdana
                    '2.Arial Black
                    '3.Blk
                    '4.Impact
                    'used 2

                    '字体大小
                    crSize = picture.MeasureString(sWaterMarkContent, font)
                    AddWaterMarkText(picture, sWaterMarkContent, waterMarkerPostion, oldImg.Width, oldImg.Height, crSize, font, Color.White)
                    font.Dispose()
            End Select

            '此处的bitmap必须新建一个对象来装载
            '因为添加完水印后需要立即保存出一个副本图片文件
            '加完水印的文件:bitmap.save()
            picture.Dispose()
            bitmap.Save(newPath)
            '回收再利用中经常碰到的内存溢出异常
            bitmap.Dispose()
            oldImg.Dispose()
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddWaterMarkText")
        End Try
    End Sub

    ''' <summary>
    ''' 添加水印(图片水印)
    ''' </summary>
    ''' <param name="path">Path.</param>
    ''' <param name="path_syp">Path_syp.</param>
    ''' <param name="path_sypf">Path_sypf.</param>
    ''' <remarks></remarks>
    Public Sub AddWaterPic(ByVal path As String, ByVal path_syp As String, ByVal path_sypf As String)
        ' Draws the image at path_sypf onto the image at path at its own pixel size, flush with
        ' the bottom-right corner, and saves the result to path_syp. It draws straight onto the
        ' loaded image, so the source's pixel format must be one Graphics.FromImage accepts.
        Try
            '创建水印图片（即在要加水印的图片上画图片）
            Dim waterFrom As Image
            '获取要加水印的图片，即创建一个画板（可理解为在这张图上操作）
            Using waterPic As Image = Image.FromFile(path)

            '获取水印图片
            waterFrom = Image.FromFile(path_sypf)

            '创建Graphic对象
            Dim g As Graphics = Graphics.FromImage(waterPic)

            '在g对象中实现画图 将水印图片画到原图片的右下角
            Dim r As Rectangle = New Rectangle(waterPic.Width - waterFrom.Width, waterPic.Height - waterFrom.Height, waterFrom.Width, waterFrom.Height)
            ' Example: an 800×600 base with a 100×50 mark gives the rectangle (700, 550, 100, 50).
            ' A mark larger than the base gets a negative origin and is clipped at the edges.
            g.DrawImage(waterFrom, r, 0, 0, waterFrom.Width, waterFrom.Height, GraphicsUnit.Pixel)

            '释放对象
            g.Dispose()
            waterFrom.Dispose()

            '保存
            waterPic.Save(path_syp)
            ' The Save above keeps the source's own file format. path_syp must not equal path,
            ' since the source file stays locked while waterPic is open.
            waterPic.Dispose()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddWaterPic")
        End Try
    End Sub

    '加水印
    ''' <summary>
    ''' 添加水印
    ''' </summary>
    ''' <param name="oldPath">源图片文件路径（含文件名称）</param>
    ''' <param name="newPath">处理后的图片文件路径（含文件名称）</param>
    ''' <param name="wmtType">水印类型，文字，图片，</param>
    ''' <param name="sWaterMarkContent">水印文字，或水印图片路径</param>
    ''' <param name="waterMarkerPostion">水印出现位置 左上 右上 右下 左下</param>
    ''' <param name="fontSize">文字大小</param>
    ''' <param name="fontName">文字字体</param>
    ''' <param name="fontColor">字体颜色</param>
    ''' <remarks>不支持彩图图片</remarks>
    Public Sub addWaterMark(ByVal oldPath As String, ByVal newPath As String, ByVal wmtType As EnumWaterMarkType,
                            ByVal sWaterMarkContent As String, ByVal waterMarkerPostion As EnumWaterMarkPosition, ByVal fontSize As Integer, ByVal fontName As String, ByVal fontColor As UInt32)
        ' Works like the Color overload but takes a caller-chosen font family and a packed ARGB
        ' colour. The 图片水印 branch is empty, so that type only produces a white-backed 24-bit copy.
        Try
            '水印内容存放地方
            Using oldImg As Image = Image.FromFile(oldPath)
            Dim bitmap As Bitmap = New Bitmap(oldImg.Width, oldImg.Height, PixelFormat.Format24bppRgb)

            '将bitMap转化为格图
            Dim picture As Graphics = Graphics.FromImage(bitmap)

            picture.Clear(Color.White)
            picture.SmoothingMode = SmoothingMode.HighQuality
            picture.InterpolationMode = InterpolationMode.High

            ''** 将图片由新的graphics中的存放到bitmap**//
            picture.DrawImage(oldImg, 0, 0, oldImg.Width, oldImg.Height)

            Select Case wmtType
                Case EnumWaterMarkType.图片水印

                Case EnumWaterMarkType.文字水印
                    Dim font As Font = Nothing
                    Dim crSize As SizeF = Nothing
                    ' An unknown family name does not throw here; GDI+ substitutes a default
                    ' family, so the text still renders, in another face.
                    font = New Font(fontName, CType(fontSize, Single), FontStyle.Bold)
                    crSize = picture.MeasureString(sWaterMarkContent, font)
                    ' The UInt32 bits are reinterpreted as Int32, so values above Int32.MaxValue
                    ' do not overflow. FromArgb then reads alpha from the top byte: &HFFFF0000UI
                    ' becomes -65536, which is opaque red. An alpha byte of zero gives invisible
                    ' text.
                    AddWaterMarkText(picture, sWaterMarkContent, waterMarkerPostion, oldImg.Width, oldImg.Height, crSize, font, Color.FromArgb(BitConverter.ToInt32(BitConverter.GetBytes(fontColor), 0)))
                    font.Dispose()
            End Select

            '加完水印的文件:bitmap.save()
            picture.Dispose()
            bitmap.Save(newPath)
            '回收再利用中经常碰到的内存溢出异常
            bitmap.Dispose()
            oldImg.Dispose()
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "addWaterMark")
        End Try
    End Sub

    ''' <summary>
    ''' 添加水印
    ''' </summary>
    ''' <param name="oldPath">源图片文件路径（含文件名称）</param>
    ''' <param name="newPath">处理后的图片文件路径（含文件名称）</param>
    ''' <param name="wmtType">水印类型，文字，图片，</param>
    ''' <param name="sWaterMarkContent">水印文字，或水印图片路径</param>
    ''' <param name="waterMarkerPostion">水印出现位置 左上 右上 右下 左下</param>
    ''' <param name="fontSize">文字大小</param>
    ''' <param name="fontColor">字体颜色</param>
    ''' <remarks>不支持彩图图片</remarks>
    Public Sub addWaterMark(ByVal oldPath As String, ByVal newPath As String, ByVal wmtType As EnumWaterMarkType,
                            ByVal sWaterMarkContent As String, ByVal waterMarkerPostion As EnumWaterMarkPosition, ByVal fontSize As Integer, ByVal fontColor As Color)
        ' Uses fixed bold Arial Black with the caller's size and colour; only the 文字水印 type draws
        ' text.
        Try
            '水印内容存放地方
            Using oldImg As Image = Image.FromFile(oldPath)
            Dim bitmap As Bitmap = New Bitmap(oldImg.Width, oldImg.Height, PixelFormat.Format24bppRgb)

            '将bitMap转化为格图
            Dim picture As Graphics = Graphics.FromImage(bitmap)

            picture.Clear(Color.White)
            picture.SmoothingMode = SmoothingMode.HighQuality
            picture.InterpolationMode = InterpolationMode.High

            ''** 将图片由新的graphics中的存放到bitmap**//
            picture.DrawImage(oldImg, 0, 0, oldImg.Width, oldImg.Height)

            Select Case wmtType
                Case EnumWaterMarkType.图片水印

                Case EnumWaterMarkType.文字水印
                    Dim font As Font = Nothing
                    Dim crSize As SizeF = Nothing
                    font = New Font("Arial Black", CType(fontSize, Single), FontStyle.Bold)
                    crSize = picture.MeasureString(sWaterMarkContent, font)
                    AddWaterMarkText(picture, sWaterMarkContent, waterMarkerPostion, oldImg.Width, oldImg.Height, crSize, font, fontColor)
                    font.Dispose()
            End Select

            '加完水印的文件:bitmap.save()
            picture.Dispose()
            bitmap.Save(newPath)
            '回收再利用中经常碰到的内存溢出异常
            bitmap.Dispose()
            oldImg.Dispose()
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "addWaterMark")
        End Try
    End Sub

    ''' <summary>
    ''' 添加水印
    ''' </summary>
    ''' <param name="oldPath">源图片文件路径（含文件名称）</param>
    ''' <param name="newPath">处理后的图片文件路径（含文件名称）</param>
    ''' <param name="wmtType">水印类型，文字，图片，</param>
    ''' <param name="sWaterMarkContent">水印文字，或水印图片路径</param>
    ''' <param name="waterMarkerPostion">水印出现位置 左上 右上 右下 左下</param>
    ''' <remarks>不支持彩图图片</remarks>
    Public Sub addWaterMark(ByVal oldPath As String, ByVal newPath As String, ByVal wmtType As EnumWaterMarkType,
                            ByVal sWaterMarkContent As String, ByVal waterMarkerPostion As EnumWaterMarkPosition)
        ' Picks the font size automatically from the image width and always draws white text.
        Try
            '水印内容存放地方
            Using oldImg As Image = Image.FromFile(oldPath)
            Dim bitmap As Bitmap = New Bitmap(oldImg.Width, oldImg.Height, PixelFormat.Format24bppRgb)

            '将bitMap转化为格图
            Dim picture As Graphics = Graphics.FromImage(bitmap)

            picture.Clear(Color.White)
            picture.SmoothingMode = SmoothingMode.HighQuality
            picture.InterpolationMode = InterpolationMode.High

            ''** 将图片由新的graphics中的存放到bitmap**//
            picture.DrawImage(oldImg, 0, 0, oldImg.Width, oldImg.Height)

            Select Case wmtType
                Case EnumWaterMarkType.图片水印

                Case EnumWaterMarkType.文字水印
                    Dim font As Font = Nothing
                    Dim crSize As SizeF
                    ' AutoGetFontsSize returns both the measured size and the font through ByRef.
                    ' Its loop always runs at least once, so font is never Nothing here, and this
                    ' method owns and disposes it.
                    AutoGetFontsSize(sWaterMarkContent, oldImg.Width, picture, crSize, font)
                    AddWaterMarkText(picture, sWaterMarkContent, waterMarkerPostion, oldImg.Width, oldImg.Height, crSize, font, Color.White)
                    font.Dispose()
            End Select

            '加完水印的文件:bitmap.save()
            picture.Dispose()
            bitmap.Save(newPath)
            '回收再利用中经常碰到的内存溢出异常
            bitmap.Dispose()
            oldImg.Dispose()
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "addWaterMark")
        End Try
    End Sub
    '计算文字大小
    ''' <summary>
    ''' 计算文字大小
    ''' </summary>
    Private Sub AutoGetFontsSize(ByVal _watermarkText As String, ByVal _width As Integer, ByVal picture As Graphics, ByRef crSize As SizeF, ByRef crFont As Font)
        ' Tries 15 bold Arial Black sizes from 32 down to 4 in steps of 2 and keeps the first
        ' whose measured width is strictly less than _width. Example: for a 300-pixel-wide image
        ' where the text measures 350, 320 and 290 at sizes 32, 30 and 28, size 28 is returned. If
        ' no size fits, the size-4 font is returned even though it is too wide.
        Dim mSize As Integer() = New Integer(14) {32, 30, 28, 26, 24, 22, 20, 18, 16, 14, 12, 10, 8, 6, 4}

        Dim crFont_ As Font = Nothing
        Dim crSize_ As SizeF = Nothing

        '循环所有的字体大小, size是以大小顺序排列,所以找到会即时退出
        For i As Integer = 0 To mSize.Length - 1
            ' Each rejected font is disposed before the next is created, so only the returned font
            ' remains alive and the caller must dispose it.
            If crFont_ IsNot Nothing Then crFont_.Dispose()
            crFont_ = New Font("Arial Black", CType(mSize(i), Single), FontStyle.Bold)
            crSize_ = picture.MeasureString(_watermarkText, crFont_)
            If crSize_.Width < _width Then
                Exit For
            End If
        Next i

        crSize = crSize_
        crFont = crFont_
    End Sub


    ''' <summary>
    ''' 写水印文字到图片上
    ''' </summary>
    Private Sub AddWaterMarkText(ByVal picture As Graphics, ByVal _watermarkText As String, ByVal _watermarkPosition As EnumWaterMarkPosition, ByVal _width As Integer, ByVal _height As Integer, ByVal crSize As SizeF, ByVal crFont As Font, ByVal color As Color)
        Try
            ' The text bitmap is 32bpp ARGB and never cleared, so everything outside the glyphs
            ' stays transparent. It is 3 pixels larger than the measured size: a 120.4×30.6
            ' measure gives a 123×34 bitmap, since CInt rounds 123.4 to 123 and 33.6 to 34.
            Dim bitmap As Bitmap = New Bitmap(CInt(crSize.Width + 3.0F), CInt(crSize.Height + 3.0F), System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            Dim g As Graphics = Graphics.FromImage(bitmap) ' 由内存图片创建完成画笔
            Dim p As PointF = New PointF(0.0F, 0.0F) ' 设置水印字符串的左上角的起始位置
            g.SmoothingMode = SmoothingMode.HighQuality

            '生成一个新的背景图 ，写文字
            Dim brush As SolidBrush = New SolidBrush(color)
            g.DrawString(_watermarkText, crFont, brush, p.X, p.Y, StringFormat.GenericDefault) ' 把水印文字写到内存画笔上
            brush.Dispose()
            g.Save()
            g.Dispose()
            Dim wmCopy As Bitmap = New Bitmap(bitmap)
            ' From here the rendered text is treated as an ordinary image, so text follows the
            ' same scaling and corner rules as any image passed to addWatermarkImage.
            addWatermarkImage(picture, wmCopy, _watermarkPosition, _width, _height) ' 把画好水印的画布写到图片上：画布、图片、水印位置、宽（原图）、高
            wmCopy.Dispose()
            bitmap.Dispose()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "addWatermarkText")
        End Try
    End Sub

    ''' <summary>
    ''' 写水印图片到图片上
    ''' </summary>
    Private Sub addWatermarkImage(ByVal picture As Graphics, ByVal iTheImage As Image, ByVal _watermarkPosition As EnumWaterMarkPosition, ByVal _width As Integer, ByVal _height As Integer)
        Try
            Dim lwmImage As Image = New Bitmap(iTheImage)

            Dim x As Integer = 0
            Dim y As Integer = 0
            Dim wWidth As Integer = 0
            Dim wHeight As Integer = 0
            Dim percent As Double = 1.0


            ' The mark keeps its natural size only when the base is more than four times the mark
            ' on both sides. Otherwise it is scaled to a quarter of the base along the tighter
            ' side. The middle branches handle one short side, and the else branch compares W*h
            ' with H*w to pick the smaller ratio. Example: base 800×400 and mark 150×120 give 800
            ' > 600 but 400 < 480, so percent = 100/120 ≈ 0.833 and the mark is drawn 125×100.
            If _width > lwmImage.Width * 4 And _height > lwmImage.Height * 4 Then
                percent = 1.0
            ElseIf _width > lwmImage.Width * 4 And _height < lwmImage.Height * 4 Then 'level*4(宽度比1行4个大，且高度比一行4个小)
                percent = (_height / 4.0) / (CType(lwmImage.Height, Double))
            ElseIf _width < lwmImage.Width * 4 And _height > lwmImage.Height * 4 Then '反之
                percent = (_width / 4.0) / (CType(lwmImage.Width, Double))
            Else
                If _width * lwmImage.Height > _height * lwmImage.Width Then  '宽高比都大于一行4个
                    percent = (_height / 4.0) / (CType(lwmImage.Height, Double))
                Else
                    percent = (_width / 4.0) / (CType(lwmImage.Width, Double))
                End If
            End If

            ' Convert.ToInt32 rounds halves to even, so 112.5 becomes 112.
            wWidth = Convert.ToInt32(lwmImage.Width * percent)
            wHeight = Convert.ToInt32(lwmImage.Height * percent)

            ' Corners keep a 10-pixel margin. For the 800×400 example at 右下角, x = 800-125-10 = 665
            ' and y = 400-100-10 = 290. A value not listed leaves x and y at 0, the top-left with
            ' no margin.
            Select Case _watermarkPosition
                Case EnumWaterMarkPosition.右上角
                    x = _width - wWidth - 10
                    y = 10

                Case EnumWaterMarkPosition.右下角
                    x = _width - wWidth - 10
                    y = _height - wHeight - 10

                Case EnumWaterMarkPosition.左上角
                    x = 10
                    y = 10

                Case EnumWaterMarkPosition.左下角
                    x = 10
                    y = _height - wHeight - 10
            End Select

            '________________________________________________________________
            '写水印图片到图片上
            picture.DrawImage(lwmImage, New Rectangle(x, y, wWidth, wHeight), 0, 0, lwmImage.Width, lwmImage.Height, GraphicsUnit.Pixel)
            lwmImage.Dispose()
            '________________________________________________________________
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "addWatermarkImage")
        End Try
    End Sub

    ''' <summary>
    ''' 写水印图片到图片上
    ''' </summary>
    Private Sub addWatermarkImage(ByVal picture As Graphics, ByVal WaterMarkPicPath As String, ByVal _watermarkPosition As String, ByVal _width As Integer, ByVal _height As Integer)
        ' CType converts the position string to the enum's underlying integer, so the string must
        ' hold a number such as "2", not a member name. This overload has no Try, so a failed
        ' conversion or image load reaches the caller.
        Dim lwmImage As Image = New Bitmap(WaterMarkPicPath)
        addWatermarkImage(picture, lwmImage, CType(_watermarkPosition, EnumWaterMarkPosition), _width, _height)
    End Sub

    ''' <summary>
    ''' 按指定质量保存图片
    ''' </summary>
    ''' <param name="image"></param>
    ''' <param name="savePath"></param>
    ''' <param name="ici"></param>
    ''' <remarks></remarks>
    Private Sub SaveImage(ByVal image As Image, ByVal savePath As String, ByVal ici As ImageCodecInfo)
        '设置原图片质量
        Dim myEncoder As System.Drawing.Imaging.Encoder = System.Drawing.Imaging.Encoder.Quality

        '用指定的质量ici保存image 注意:ici同时定义了文件的格式(MimeType)
        Dim myEncoderParameters As EncoderParameters = New EncoderParameters(1)
        ' The quality is passed as a Long (90&), which selects the 64-bit EncoderParameter
        ' constructor that the Quality parameter expects; 90 is on its 0–100 scale.
        Dim myEncoderParameter As EncoderParameter = New EncoderParameter(myEncoder, 90&)
        myEncoderParameters.Param(0) = myEncoderParameter
        image.Save(savePath, ici, myEncoderParameters)
        myEncoderParameters.Dispose()
    End Sub

    ''' <summary>
    ''' 返回目标文件的ImageCodecInfo
    ''' </summary>
    ''' <param name="mimeType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCodecInfo(ByVal mimeType As String) As ImageCodecInfo
        Dim CodecInfo() As ImageCodecInfo
        ' Returns the first installed encoder whose MimeType equals the given string, or Nothing
        ' when none matches.
        CodecInfo = ImageCodecInfo.GetImageEncoders()
        For Each myCodecInfo As ImageCodecInfo In CodecInfo
            If myCodecInfo.MimeType = mimeType Then
                Return myCodecInfo
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' 生成缩略图
    ''' </summary>
    ''' <param name="SourceImagePath">原图片位置</param>
    ''' <param name="ThumbnailImagePath">处理后的缩略图位置</param>
    ''' <param name="ThumbnailImageWidth">缩略图的宽度</param>
    ''' <remarks></remarks>
    Public Sub ToThumbnailImages(ByVal SourceImagePath As String, ByVal ThumbnailImagePath As String,
    ByVal ThumbnailImageWidth As Integer)
        ' Fits the thumbnail inside a box ThumbnailImageWidth wide and three quarters as high,
        ' keeping the source's aspect ratio. The result is saved at quality 90 with the encoder
        ' chosen from the source file's extension, not from ThumbnailImagePath.
        Try
            '创建Bitmap对象
            Dim sourceBitmap As Bitmap
            'Graphics对象
            Dim targetGraphics As Graphics
            'HashTable缓存
            Dim FormatHash As Hashtable = New Hashtable()
            '设置图片格式
            FormatHash(".jpeg") = "image/jpeg"
            FormatHash(".jpg") = "image/jpeg"
            FormatHash(".png") = "image/png"
            FormatHash(".tif") = "image/tiff"
            FormatHash(".tiff") = "image/tiff"
            FormatHash(".bmp") = "image/bmp"
            FormatHash(".gif") = "image/gif"
            '截取图片格式名，转换为小写
            Dim fmtstr As String = SourceImagePath.Substring(SourceImagePath.LastIndexOf(".")).ToLower()
            '读取原图片（SourceImagePath为原图片存放的路径）
            Dim TakeImage As Image = Image.FromFile(SourceImagePath)
            '计算缩略图高度
            Dim ThumbnailImageHeight As Integer = CInt((ThumbnailImageWidth / 4) * 3)
            '原图片宽度
            Dim srcWidth As Integer = TakeImage.Width
            '原图片高度
            Dim srcHeight As Integer = TakeImage.Height
            ' The box height is ThumbnailImageWidth × 3 / 4. Sources at least 4:3 wide keep the
            ' requested width: 1600×900 at width 200 gives height 900×200/1600 = 112.5, rounded to
            ' 112. Taller sources keep the box height: 600×800 at width 200 keeps 150 and gets
            ' width 600×150/800 = 112.5, rounded to 112.
            If srcWidth / srcHeight >= 4 / 3 Then
                ThumbnailImageHeight = CInt((srcHeight * ThumbnailImageWidth) / srcWidth)
            Else
                ThumbnailImageWidth = CInt((srcWidth * ThumbnailImageHeight) / srcHeight)
            End If
            '判断图片宽度，高度，如果有一个小于1，就退出
            If ThumbnailImageWidth < 1 Or ThumbnailImageHeight < 1 Then
                ' Reached for very thin sources, where one side rounds to 0; for example, 2000×1
                ' at width 200 gives height CInt(0.1) = 0, and no file is written.
                TakeImage.Dispose()
                Exit Sub
            End If
            '建立bitmap
            sourceBitmap = New Bitmap(ThumbnailImageWidth, ThumbnailImageHeight, PixelFormat.Format32bppArgb)
            '在内存里执行绘制
            targetGraphics = Graphics.FromImage(sourceBitmap)
            '清空底版
            targetGraphics.Clear(Color.Transparent)
            targetGraphics.SmoothingMode = SmoothingMode.HighQuality
            '使用高质量插值法
            targetGraphics.InterpolationMode = InterpolationMode.High
            '绘制缩略图
            targetGraphics.DrawImage(TakeImage, New Rectangle(0, 0, ThumbnailImageWidth, ThumbnailImageHeight))
            targetGraphics.Dispose()
            '释放图片
            TakeImage.Dispose()
            ' The lower-cased text from the last dot of the source path is looked up in the table.
            ' A path without a dot makes the fmtstr Substring call throw earlier, and an extension
            ' outside the table leaves GetCodecInfo with no matching encoder.
            SaveImage(sourceBitmap, ThumbnailImagePath, GetCodecInfo(CStr(FormatHash(fmtstr))))
            sourceBitmap.Dispose()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToThumbnailImages")
        End Try
    End Sub
End Class
End Namespace
