Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices

' Stand-in for AxLEADLib.AxLEAD, an imaging ActiveX control that can't be had here. It does the
' imaging work LogoForm asks of it over System.Drawing: it loads an image file, reports what the
' file holds (GetFileInfo), saves BMP (1, 4, 8 or 24 bits), JPEG (by quality factor), PNG (8 or 24
' bits) and GIF, builds a canvas (CreateBitmap, Fill, Combine) and paints its bitmap fitted to its
' size. Failures are raised with the control's error numbers, as LogoForm's LEAD_ERROR lists them.
Namespace Global.AxLEADLib

    Public Class AxLEAD
        Inherits Control
        Implements ISupportInitialize

        Private Const LERR_NO_BITMAP As Integer = 20002
        Private Const LERR_FILE_WRITE As Integer = 20005
        Private Const LERR_FILE_FORMAT As Integer = 20009
        Private Const LERR_FILE_NOT_FOUND As Integer = 20010
        Private Const LERR_NOT_SUPPORTED As Integer = 20016

        ' File formats as Save takes them and GetFileInfo reports them.
        Private Const FILE_GIF As Short = 2
        Private Const FILE_BMP As Short = 6
        Private Const FILE_JPEG As Short = 23
        Private Const FILE_PNG As Short = 75

        ' Every bitmap held by a control, by its handle, so that Combine can take another's.
        Private Shared s_Bitmaps As New Dictionary(Of Integer, System.Drawing.Bitmap)
        Private Shared s_LastHandle As Integer = 0
        Private m_Handle As Integer = 0

        ' Display settings; the stand-in always paints the bitmap fitted to the control.
        Public OcxState As AxHost.State
        Public ScaleMode As Short
        Public BorderStyle As Short
        Public PaintDither As Short
        Public PaintPalette As Short
        Public AutoRepaint As Boolean
        Public CtlAutoSize As Boolean
        Public AutoSetRects As Boolean
        Public PaintSizeMode As Short

        ' What GetFileInfo found in the file.
        Public InfoFormat As Short
        Public InfoWidth As Integer
        Public InfoHeight As Integer
        Public InfoBits As Short
        Public InfoPage As Short
        Public InfoSizeDisk As Integer
        Public InfoSizeMem As Integer
        Public InfoCompress As String
        Public InfoAnimation As Boolean

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>
        ''' The imaging library's own unlock key; the stand-in unlocks nothing and locks nothing.
        ''' </summary>
        Public Sub UnlockSupport(ByVal type As Short, ByVal key As String)
        End Sub

        ''' <summary>
        ''' The handle of the bitmap held, 0 with none; LogoForm sets 0 to free it.
        ''' </summary>
        Public Property Bitmap() As Integer
            Get
                Return m_Handle
            End Get
            Set(ByVal value As Integer)
                ' In this stub any value assigned frees the bitmap held and leaves none; in the
                ' LEAD control, assigning another bitmap's handle copies that bitmap into this
                ' control.
                SetImage(Nothing)
            End Set
        End Property

        Public ReadOnly Property BitmapWidth() As Integer
            Get
                Return HeldImage(m_Handle).Width
            End Get
        End Property

        Public ReadOnly Property BitmapHeight() As Integer
            Get
                Return HeldImage(m_Handle).Height
            End Get
        End Property

        Public ReadOnly Property BitmapXRes() As Integer
            Get
                Return CInt(HeldImage(m_Handle).HorizontalResolution)
            End Get
        End Property

        Public ReadOnly Property BitmapYRes() As Integer
            Get
                Return CInt(HeldImage(m_Handle).VerticalResolution)
            End Get
        End Property

        Public Sub Load(ByVal file As String, ByVal bits As Short, ByVal page As Short, ByVal pages As Short)
            ' The bits, page and pages arguments are ignored in this stub, and the image is always
            ' held as 32-bit ARGB; in the LEAD control, bits chooses the bits per pixel of the
            ' loaded bitmap.
            Dim img As Image = Decode(ReadFile(file))
            SetImage(New System.Drawing.Bitmap(img))
            img.Dispose()
        End Sub

        Public Sub GetFileInfo(ByVal file As String, ByVal page As Short)
            Dim data As Byte() = ReadFile(file)
            Dim img As Image = Decode(data)
            Dim p As Integer

            InfoSizeDisk = data.Length
            InfoWidth = img.Width
            InfoHeight = img.Height
            InfoPage = 1
            InfoCompress = ""
            InfoAnimation = False
            Select Case data(0)
                Case &H42
                    InfoFormat = FILE_BMP
                    InfoBits = BitConverter.ToInt16(data, 28)
                Case &H89
                    ' IHDR: bit depth times the channels of the colour type.
                    InfoFormat = FILE_PNG
                    InfoBits = data(24) * CShort(Choose(data(25) + 1, 1, 0, 3, 1, 2, 0, 4))
                Case &H47
                    InfoFormat = FILE_GIF
                    InfoBits = (data(10) And 7) + 1
                    InfoAnimation = img.GetFrameCount(New FrameDimension(img.FrameDimensionsList(0))) > 1
                Case &HFF
                    ' The start-of-frame marker: precision times components, and whether the
                    ' frame is progressive (SOF2, SOF6, SOF10, SOF14).
                    InfoFormat = FILE_JPEG
                    p = 2
                    Do While p + 9 < data.Length AndAlso data(p) = &HFF
                        If data(p + 1) >= &HC0 AndAlso data(p + 1) <= &HCF AndAlso _
                           data(p + 1) <> &HC4 AndAlso data(p + 1) <> &HC8 AndAlso data(p + 1) <> &HCC Then
                            InfoBits = data(p + 4) * data(p + 9)
                            InfoCompress = If((data(p + 1) And 3) = 2, "Progressive JPEG", "JPEG")
                            Exit Do
                        End If
                        p = p + 2 + data(p + 2) * 256 + data(p + 3)
                    Loop
                Case Else
                    img.Dispose()
                    Err.Raise(LERR_FILE_FORMAT)
            End Select
            InfoSizeMem = ((InfoWidth * InfoBits + 31) \ 32) * 4 * InfoHeight
            img.Dispose()
        End Sub

        ''' <summary>
        ''' Writes the bitmap in the given format and bits per pixel; quality is the JPEG quality
        ''' factor, 2 the best and larger numbers smaller files. Returns 0 when written.
        ''' </summary>
        Public Function Save(ByVal file As String, ByVal format As Short, ByVal bits As Short, _
                             ByVal quality As Short, ByVal flags As Short) As Short
            Dim source As System.Drawing.Bitmap = HeldImage(m_Handle)
            Dim img As System.Drawing.Bitmap
            Dim fileFormat As ImageFormat = Nothing

            Select Case format
                Case FILE_BMP
                    fileFormat = ImageFormat.Bmp
                Case FILE_PNG
                    fileFormat = ImageFormat.Png
                Case FILE_GIF
                    fileFormat = ImageFormat.Gif
                    bits = 8
                Case FILE_JPEG
                    fileFormat = ImageFormat.Jpeg
                    bits = 24
                Case Else
                    Err.Raise(LERR_NOT_SUPPORTED)
            End Select
            If bits = 24 Then
                img = New System.Drawing.Bitmap(source.Width, source.Height, PixelFormat.Format24bppRgb)
                Using g As Graphics = Graphics.FromImage(img)
                    g.DrawImageUnscaled(source, 0, 0)
                End Using
            Else
                img = ToIndexed(source, bits)
            End If
            Try
                If format = FILE_JPEG Then
                    Dim params As New EncoderParameters(1)
                    params.Param(0) = New EncoderParameter(Encoder.Quality, CLng(Math.Max(1, 100 - 2 * quality)))
                    img.Save(file, Array.Find(ImageCodecInfo.GetImageEncoders(), _
                                              Function(c) c.FormatID = ImageFormat.Jpeg.Guid), params)
                Else
                    img.Save(file, fileFormat)
                End If
            Catch ex As Exception
                Err.Raise(LERR_FILE_WRITE, , ex.Message)
            Finally
                img.Dispose()
            End Try
            Return 0
        End Function

        Public Sub CreateBitmap(ByVal width As Integer, ByVal height As Integer, ByVal bits As Short)
            ' The bits argument is ignored in this stub and the canvas is always 32-bit ARGB,
            ' unlike the LEAD control, which creates the bitmap with the bits per pixel asked for.
            SetImage(New System.Drawing.Bitmap(width, height, PixelFormat.Format32bppArgb))
        End Sub

        ''' <summary>
        ''' Fills the bitmap with a colour given as RGB() makes it.
        ''' </summary>
        Public Sub Fill(ByVal colour As Integer)
            Using g As Graphics = Graphics.FromImage(HeldImage(m_Handle))
                g.Clear(ColorTranslator.FromOle(colour))
            End Using
        End Sub

        ''' <summary>
        ''' Adds the source bitmap, from (sx, sy) on, onto the w x h area at (x, y), channel by
        ''' channel up to 255. LogoForm asks only for this addition, onto a black canvas.
        ''' </summary>
        Public Sub Combine(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, _
                           ByVal source As Integer, ByVal sx As Integer, ByVal sy As Integer, ByVal op As Integer)
            ' The op argument is ignored in this stub and the pixels are always added; in the LEAD
            ' control, that argument chooses the combine operation.
            Dim target As System.Drawing.Bitmap = HeldImage(m_Handle)
            Dim src As System.Drawing.Bitmap = HeldImage(source)
            Dim dst As Integer() = ReadPixels(target)
            Dim add As Integer() = ReadPixels(src)
            Dim t As Integer
            Dim s As Integer

            For row As Integer = 0 To Math.Min(h, Math.Min(target.Height - y, src.Height - sy)) - 1
                For col As Integer = 0 To Math.Min(w, Math.Min(target.Width - x, src.Width - sx)) - 1
                    t = (y + row) * target.Width + x + col
                    s = (sy + row) * src.Width + sx + col
                    dst(t) = Color.FromArgb(255, _
                        Math.Min(255, Color.FromArgb(dst(t)).R + Color.FromArgb(add(s)).R), _
                        Math.Min(255, Color.FromArgb(dst(t)).G + Color.FromArgb(add(s)).G), _
                        Math.Min(255, Color.FromArgb(dst(t)).B + Color.FromArgb(add(s)).B)).ToArgb()
                Next
            Next
            WritePixels(target, dst)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If m_Handle <> 0 Then
                e.Graphics.DrawImage(HeldImage(m_Handle), ClientRectangle)
            End If
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            SetImage(Nothing)
            MyBase.Dispose(disposing)
        End Sub

        Private Sub SetImage(ByVal img As System.Drawing.Bitmap)
            If m_Handle <> 0 Then
                s_Bitmaps(m_Handle).Dispose()
                s_Bitmaps.Remove(m_Handle)
                m_Handle = 0
            End If
            If img IsNot Nothing Then
                s_LastHandle += 1
                m_Handle = s_LastHandle
                s_Bitmaps.Add(m_Handle, img)
            End If
            Invalidate()
        End Sub

        Private Shared Function HeldImage(ByVal handle As Integer) As System.Drawing.Bitmap
            If Not s_Bitmaps.ContainsKey(handle) Then
                Err.Raise(LERR_NO_BITMAP)
            End If
            Return s_Bitmaps(handle)
        End Function

        Private Shared Function ReadFile(ByVal file As String) As Byte()
            If Not System.IO.File.Exists(file) Then
                Err.Raise(LERR_FILE_NOT_FOUND)
            End If
            Return System.IO.File.ReadAllBytes(file)
        End Function

        ''' <summary>
        ''' Decodes from memory, so the file is not held open.
        ''' </summary>
        Private Shared Function Decode(ByVal data As Byte()) As Image
            Try
                Return Image.FromStream(New MemoryStream(data))
            Catch ex As Exception
                Err.Raise(LERR_FILE_FORMAT)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' An indexed copy: the image's own colours when they fit in 2 ^ bits, otherwise the
        ''' nearest of black and white (1 bit), the 16 VGA colours (4 bits) or a 6 x 7 x 6 colour
        ''' cube (8 bits).
        ''' </summary>
        Private Shared Function ToIndexed(ByVal source As System.Drawing.Bitmap, ByVal bits As Integer) As System.Drawing.Bitmap
            Dim pixels As Integer() = ReadPixels(source)
            Dim index As New Dictionary(Of Integer, Integer)
            Dim palette As New List(Of Integer)
            Dim indexed(pixels.Length - 1) As Byte
            Dim i As Integer

            For i = 0 To pixels.Length - 1
                pixels(i) = pixels(i) Or &HFF000000
                If Not index.ContainsKey(pixels(i)) AndAlso index.Count <= 1 << bits Then
                    index.Add(pixels(i), index.Count)
                End If
            Next
            If index.Count <= 1 << bits Then
                palette.AddRange(index.Keys)
            Else
                index.Clear()
                Select Case bits
                    Case 1
                        palette.AddRange(New Integer() {&HFF000000, &HFFFFFFFF})
                    Case 4
                        palette.AddRange(New Integer() {&HFF000000, &HFF800000, &HFF008000, &HFF808000, _
                                                        &HFF000080, &HFF800080, &HFF008080, &HFFC0C0C0, _
                                                        &HFF808080, &HFFFF0000, &HFF00FF00, &HFFFFFF00, _
                                                        &HFF0000FF, &HFFFF00FF, &HFF00FFFF, &HFFFFFFFF})
                    Case Else
                        For r As Integer = 0 To 5
                            For g As Integer = 0 To 6
                                For b As Integer = 0 To 5
                                    palette.Add(Color.FromArgb(r * 255 \ 5, g * 255 \ 6, b * 255 \ 5).ToArgb())
                                Next
                            Next
                        Next
                End Select
            End If
            For i = 0 To pixels.Length - 1
                If Not index.ContainsKey(pixels(i)) Then
                    ' The nearest colour of the cube is the nearest step of each channel.
                    Dim c As Color = Color.FromArgb(pixels(i))
                    index.Add(pixels(i), If(bits = 8, ((c.R * 5 + 127) \ 255) * 42 + ((c.G * 6 + 127) \ 255) * 6 + (c.B * 5 + 127) \ 255, _
                                            Nearest(palette, pixels(i))))
                End If
                indexed(i) = CByte(index(pixels(i)))
            Next

            Dim format As PixelFormat = CType(Choose(bits \ 4 + 1, PixelFormat.Format1bppIndexed, _
                                                     PixelFormat.Format4bppIndexed, PixelFormat.Format8bppIndexed), PixelFormat)
            Dim result As New System.Drawing.Bitmap(source.Width, source.Height, format)
            Dim colours As ColorPalette = result.Palette
            For i = 0 To colours.Entries.Length - 1
                colours.Entries(i) = If(i < palette.Count, Color.FromArgb(palette(i)), Color.Black)
            Next
            result.Palette = colours

            ' Rows of packed indices: 8 / bits pixels a byte, the first in the highest bits.
            Dim data As BitmapData = result.LockBits(New Rectangle(0, 0, result.Width, result.Height), _
                                                     ImageLockMode.WriteOnly, format)
            Dim row(data.Stride - 1) As Byte
            For y As Integer = 0 To result.Height - 1
                Array.Clear(row, 0, row.Length)
                For x As Integer = 0 To result.Width - 1
                    i = x * bits
                    row(i \ 8) = row(i \ 8) Or CByte(indexed(y * result.Width + x) << (8 - bits - i Mod 8))
                Next
                Marshal.Copy(row, 0, IntPtr.Add(data.Scan0, y * data.Stride), row.Length)
            Next
            result.UnlockBits(data)
            Return result
        End Function

        Private Shared Function Nearest(ByVal palette As List(Of Integer), ByVal argb As Integer) As Integer
            Dim c As Color = Color.FromArgb(argb)
            Dim best As Integer = 0
            Dim bestDistance As Integer = Integer.MaxValue
            Dim p As Color
            Dim d As Integer

            For i As Integer = 0 To palette.Count - 1
                p = Color.FromArgb(palette(i))
                d = (CInt(p.R) - c.R) ^ 2 + (CInt(p.G) - c.G) ^ 2 + (CInt(p.B) - c.B) ^ 2
                If d < bestDistance Then
                    best = i
                    bestDistance = d
                End If
            Next
            Return best
        End Function

        Private Shared Function ReadPixels(ByVal bmp As System.Drawing.Bitmap) As Integer()
            Dim data As BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), _
                                                  ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            Dim pixels(bmp.Width * bmp.Height - 1) As Integer
            For y As Integer = 0 To bmp.Height - 1
                Marshal.Copy(IntPtr.Add(data.Scan0, y * data.Stride), pixels, y * bmp.Width, bmp.Width)
            Next
            bmp.UnlockBits(data)
            Return pixels
        End Function

        Private Shared Sub WritePixels(ByVal bmp As System.Drawing.Bitmap, ByVal pixels As Integer())
            Dim data As BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), _
                                                  ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
            For y As Integer = 0 To bmp.Height - 1
                Marshal.Copy(pixels, y * bmp.Width, IntPtr.Add(data.Scan0, y * data.Stride), bmp.Width)
            Next
            bmp.UnlockBits(data)
        End Sub

    End Class

End Namespace
