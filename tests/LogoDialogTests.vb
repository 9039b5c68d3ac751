Imports System.Drawing.Imaging
Imports System.IO

''' <summary>
''' Jobs 3 to 8: opening, picking, converting, padding, run-length encoding and previewing images in
''' the logo dialog, and the rules they rest on.
''' </summary>
Public Class LogoDialogTests

    ''' <summary>
    ''' Eleven 301 x 199 JPEGs are opened in turn through the file dialog, one more than the ten the
    ''' list keeps, so the first one, open0.jpg, must have dropped off.
    ''' </summary>
    <Fact>
    Public Sub Open_ShowsTheImageFitted_AndKeepsTenFilesNewestFirst()
        Using h As New Harness()
            Dim files As New List(Of String)
            ' i runs 0 to 10 inclusive, so eleven files; each is opened as soon as it is drawn,
            ' and the history grows newest first.
            For i As Integer = 0 To 10
                files.Add(Harness.MakeImage("open" & i & ".jpg", 301, 199, ImageFormat.Jpeg))
                h.Open(files(i))
            Next
            Dim view As Control = Harness.Control(Of Control)(h.Logo, "LdView")
            Assert.True(view.Visible)
            ' 262 x 173 keeps the source's width-to-height ratio (301/199 ≈ 1.513 against 262/173
            ' ≈ 1.514), so the view is scaled to fit, not stretched.
            Assert.Equal(New Size(262, 173), view.Size)
            ' Reversing the eleven names and taking ten gives open10 down to open1, the order the
            ' combo box must show.
            Assert.Equal(files.AsEnumerable().Reverse().Take(10), h.Logo.cboSelFile.Items.Cast(Of String))

            ' A file opened again moves to the top, once.
            h.Open(files(5))
            ' files(5) was already listed, so opening it again must move it to the top without a
            ' second entry and without growing the list past ten.
            Assert.Equal(files(5), h.Logo.cboSelFile.Items(0))
            Assert.Equal(10, h.Logo.cboSelFile.Items.Count)
            Assert.Equal(1, h.Logo.cboSelFile.Items.Cast(Of String).Count(Function(f) f = files(5)))
            ' The harness's timer recorded no message box, so none of the twelve opens raised an
            ' error.
            Assert.Empty(h.Messages)
        End Using
    End Sub

    ''' <summary>
    ''' A text file gets through the file dialog but is no image: the dialog must report LOGO_ERR7
    ''' once and add nothing to the history.
    ''' </summary>
    <Fact>
    Public Sub Open_RefusesAFileThatIsNoImage()
        Using h As New Harness()
            Dim fname As String = Path.Combine(Harness.WorkDir, "notes.txt")
            File.WriteAllText(fname, "no image")
            h.Open(fname)
            Assert.Equal(New String() {Harness.Strings.GetString("LOGO_ERR7")}, h.Messages)
            Assert.Equal(0, h.Logo.cboSelFile.Items.Count)
        End Using
    End Sub

    ''' <summary>
    ''' Which files TransOptionInit lets go as they are, by the projector's image type.
    ''' </summary>
    <Theory>
    <InlineData("baseline.jpg", ImageSupportType.GifPng, True)>
    <InlineData("baseline.jpg", ImageSupportType.Bmp, False)>
    <InlineData("progressive.jpg", ImageSupportType.GifPng, False)>
    <InlineData("grey.jpg", ImageSupportType.GifPng, False)>
    <InlineData("bitmap.jpg", ImageSupportType.GifPng, False)>
    <InlineData("bitmap.bmp", ImageSupportType.GifPng, True)>
    <InlineData("bitmap.bmp", ImageSupportType.Jpeg, False)>
    <InlineData("plain.png", ImageSupportType.GifPng, True)>
    <InlineData("plain.png", ImageSupportType.Jpeg, False)>
    <InlineData("interlaced.png", ImageSupportType.GifPng, False)>
    <InlineData("plain.gif", ImageSupportType.GifPng, True)>
    <InlineData("interlaced.gif", ImageSupportType.GifPng, False)>
    <InlineData("animated.gif", ImageSupportType.GifPng, False)>
    Public Sub History_DecidesWhetherTheFileGoesAsItIs(ByVal name As String, ByVal type As ImageSupportType, ByVal asItIs As Boolean)
        Dim fname As String
        If name.StartsWith("baseline") Then
            ' MakeImage only draws a two-colour picture in the given format; the progressive,
            ' grey, interlaced and animated cases are copied from data/.
            fname = Harness.MakeImage(name, 40, 30, ImageFormat.Jpeg)
        ElseIf name.StartsWith("bitmap") Then
            ' bitmap.jpg gets BMP bytes under a .jpg name, and its case expects it not to go as it
            ' is, while bitmap.bmp does for the same image type.
            fname = Harness.MakeImage(name, 40, 30, ImageFormat.Bmp)
        Else
            fname = Harness.DataFile(name)
        End If
        ' The history holds just this file, and the image type is written into the profile before
        ' the main window reads it.
        Using h As New Harness(Sub(p) p.Func.LogoSupportImageType = type, {fname})
            ' Picking the entry is what loads the file and sets the options checked below.
            h.Logo.cboSelFile.SelectedIndex = 0
            ' Option 0 (as it is) is both allowed and chosen exactly when the file can go
            ' unchanged; otherwise the format list is open for a conversion.
            Assert.Equal(asItIs, h.Logo._optType_0.Enabled)
            Assert.Equal(asItIs, h.Logo._optType_0.Checked)
            Assert.Equal(Not asItIs, h.Logo.cmbFormat.Enabled)
            ' When the file can't go as it is, the file to send is the converted copy logo.tmp.jpg
            ' in the temp folder.
            Assert.Equal(If(asItIs, fname, Path.Combine(Path.GetTempPath(), "logo.tmp.jpg")), h.LogoFile())
            ' The label shows the byte length of whichever file will be sent, then the LOGO_WIN6
            ' unit text.
            Assert.Equal(New FileInfo(h.LogoFile()).Length & " " & Harness.Strings.GetString("LOGO_WIN6"), h.Logo.lblTransSizeD.Text)
            ' The two-line notice joining RES_12124 and ChangeImageFormatAndTrans appears only
            ' when a conversion is needed.
            Assert.Equal(Not asItIs, h.Messages.Contains(Harness.Strings.GetString("RES_12124") & vbCrLf & _
                                                           Harness.Strings.GetString("ChangeImageFormatAndTrans")))
        End Using
    End Sub

    <Fact>
    Public Sub History_DropsAFileThatNoLongerLoads()
        ' gone.png is never written, so the first history entry can't load.
        Dim gone As String = Path.Combine(Harness.WorkDir, "gone.png")
        Dim kept As String = Harness.MakeImage("kept.png", 20, 20, ImageFormat.Png)
        Using h As New Harness(history:={gone, kept})
            ' Picking the missing file reports LOGO_ERR1 once, drops that entry so only kept.png
            ' remains, and leaves Transfer disabled.
            h.Logo.cboSelFile.SelectedIndex = 0
            Assert.Equal(New String() {Harness.Strings.GetString("LOGO_ERR1")}, h.Messages)
            Assert.Equal(New Object() {kept}, h.Logo.cboSelFile.Items.Cast(Of Object).ToArray())
            Assert.False(h.Logo.cmdTrans.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' The size shown turns red past the limit: 65532 bytes for the 64k projector, 262140
    ''' otherwise, 65536 in run-length mode.
    ''' </summary>
    <Fact>
    Public Sub TransferSize_TurnsRedPastTheProjectorsLimit()
        ' Each 24-bit row is 100 x 3 = 300 bytes, a multiple of 4 so unpadded: 300 x 200 = 60000,
        ' plus the 54-byte headers gives 60054, under 65532.
        Dim small As String = Harness.MakeImage("small.bmp", 100, 200, ImageFormat.Bmp)  ' 60054 bytes
        ' 600-byte rows x 120 = 72000, plus 54 gives 72054: past 65532 but within 262140.
        Dim large As String = Harness.MakeImage("large.bmp", 200, 120, ImageFormat.Bmp)  ' 72054 bytes
        ' Each case is limit setting, file, expected red: setting 0 holds the small file but not
        ' the large one, setting 1 holds the large one.
        For Each c In New Object()() {New Object() {0, small, False}, New Object() {0, large, True}, New Object() {1, large, False}}
            Using h As New Harness(Sub(p) p.SubFunc.LogoSupportImageSize = CInt(c(0)), {CStr(c(1))})
                h.Logo.cboSelFile.SelectedIndex = 0
                Assert.Equal(CBool(c(2)), h.Logo.lblTransSizeD.ForeColor = Color.Red)
            End Using
        Next
        ' In run-length mode the size shown is that of the encoded data, and large.bmp's two
        ' colour halves encode well under 65536.
        Using h As New Harness(Sub(p) p.Func.UseLogoRunLengthEncoding = True, {large})
            h.Logo.cboSelFile.SelectedIndex = 0
            Assert.False(h.Logo.lblTransSizeD.ForeColor = Color.Red)
        End Using
    End Sub

    <Fact>
    Public Sub Convert_WritesEveryFormatOfTheList()
        Dim fname As String = Path.Combine(Harness.WorkDir, "convert.bmp")
        ' Each pixel's colour follows its position, so a point can be checked after conversion: at
        ' (40, 30) the source is (40 x 4, 30 x 5, 70 x 2) = (160, 150, 140).
        Using bmp As New Bitmap(64, 48)
            For x As Integer = 0 To 63
                For y As Integer = 0 To 47
                    bmp.SetPixel(x, y, Color.FromArgb(x * 4, y * 5, (x + y) * 2))
                Next
            Next
            bmp.Save(fname, ImageFormat.Bmp)
        End Using
        Using h As New Harness(history:={fname})
            ' The shipped profile lets this BMP go as it is, so option 0 starts checked; option 1
            ' opens the format list.
            h.Logo.cboSelFile.SelectedIndex = 0
            Assert.True(h.Logo._optType_0.Checked)
            h.Logo._optType_1.PerformClick()
            Assert.True(h.Logo.cmbFormat.Enabled)

            Dim jpegSizes As New List(Of Long)
            ' Choosing an entry rewrites the file to send at once, so it is read straight after.
            For i As Integer = 0 To h.Logo.cmbFormat.Items.Count - 1
                h.Logo.cmbFormat.SelectedIndex = i
                Dim data As Byte() = File.ReadAllBytes(h.LogoFile())
                Dim text As String = h.Logo.cmbFormat.Items(i).ToString()
                ' The first two entries are the 1- and 4-bit BMPs, with too few colours to keep
                ' the sample near its source.
                If i > 1 Then
                    ' Past 2 and 16 colours, the colours stay near the source's (160, 150, 140).
                    Using img As New Bitmap(New MemoryStream(data))
                        ' A summed distance under 64 over red, green and blue leaves room for JPEG
                        ' loss and palette rounding.
                        Dim c As Color = img.GetPixel(40, 30)
                        Assert.True(Math.Abs(c.R - 160) + Math.Abs(c.G - 150) + Math.Abs(c.B - 140) < 64, text & ": " & c.ToString())
                    End Using
                End If
                Assert.Equal(data.Length & " " & Harness.Strings.GetString("LOGO_WIN6"), h.Logo.lblTransSizeD.Text)
                ' The entry's own text picks the header check, so the loop holds whatever number
                ' of entries each format has.
                If text.StartsWith("BMP") Then
                    ' Bits per pixel of the bitmap header: 1, 4, 8 and 24 in list order.
                    Assert.Equal(CInt(Choose(i + 1, 1, 4, 8, 24)), CInt(BitConverter.ToInt16(data, 28)))
                ElseIf text.StartsWith("JPEG") Then
                    ' A JPEG starts with the SOI marker FF D8; only its first byte is checked.
                    Assert.Equal(&HFF, CInt(data(0)))
                    ' Sizes are kept in list order for the quality comparison after the loop.
                    jpegSizes.Add(data.Length)
                ElseIf text.StartsWith("PNG") Then
                    ' IHDR: 8-bit palette for 256 colours, 8-bit RGB for full colour.
                    Assert.Equal(If(text.Contains("256"), "8 3", "8 2"), data(24) & " " & data(25))
                Else
                    ' Any other entry must be GIF, whose header starts GIF87a or GIF89a.
                    Assert.Equal("GIF8", System.Text.Encoding.ASCII.GetString(data, 0, 4))
                End If
            Next
            ' Standard, quality first and size first.
            Assert.True(jpegSizes(1) > jpegSizes(0) AndAlso jpegSizes(0) > jpegSizes(2), String.Join(",", jpegSizes))

            ' Going back to as it is must restore the source path and close the format list again.
            h.Logo._optType_0.PerformClick()
            Assert.Equal(fname, h.LogoFile())
            Assert.False(h.Logo.cmbFormat.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub EvenSize_PadsAnOddImageWithBlackAtTheRightAndBottom()
        ' 301 x 199 is odd both ways, so each side grows by one, to 302 x 200.
        Dim fname As String = Harness.MakeImage("odd.bmp", 301, 199, ImageFormat.Bmp)
        Using h As New Harness(Sub(p) p.Func.LogoRestrict = LogoRestrict.MultipleTwo, {fname})
            h.Logo.cboSelFile.SelectedIndex = 0
            ' Even as it is, the file goes through a padded copy.
            Assert.Equal(Path.Combine(Path.GetTempPath(), "logo.tmp.jpg"), h.LogoFile())
            ' Index 3 is the 24-bit BMP, which is lossless, so the exact colours below can be
            ' compared.
            h.Logo.cmbFormat.SelectedIndex = 3
            Using bmp As New Bitmap(New MemoryStream(File.ReadAllBytes(h.LogoFile())))
                Assert.Equal(New Size(302, 200), bmp.Size)
                ' (300, 198) is the last source pixel, in the blue right half; column 301 and row
                ' 199 are the padding.
                Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(0, 0).ToArgb())
                Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(300, 198).ToArgb())
                Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(301, 0).ToArgb())
                Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(0, 199).ToArgb())
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' In run-length mode the options lock to 256-colour BMP and the file to send holds what
    ''' makelogo (or makelogo2 for two colours) returned, less its 13-byte header; the stand-in's
    ''' encoding is described in stubs/logo.c.
    ''' </summary>
    <Fact>
    Public Sub RunLength_LocksTheOptions_AndSendsTheEncodedImage()
        Dim two As String = Harness.MakeImage("two.png", 8, 2, ImageFormat.Png)
        Dim three As String = Path.Combine(Harness.WorkDir, "three.png")
        Using bmp As New Bitmap(3, 1)
            bmp.SetPixel(0, 0, Color.Red)
            bmp.SetPixel(1, 0, Color.Lime)
            bmp.SetPixel(2, 0, Color.Blue)
            bmp.Save(three, ImageFormat.Png)
        End Using
        Using h As New Harness(Sub(p) p.Func.UseLogoRunLengthEncoding = True, {two, three})
            ' two.png has 8 x 2 pixels, each row 4 red then 4 blue, so after the colours 255,0,0
            ' and 0,0,255 the runs read 4, 4, 4, 4.
            h.Logo.cboSelFile.SelectedIndex = 0
            Assert.False(h.Logo._optType_0.Enabled)
            Assert.False(h.Logo._optType_1.Enabled)
            Assert.True(h.Logo._optType_1.Checked)
            Assert.False(h.Logo.cmbFormat.Enabled)
            Assert.Equal(Harness.Strings.GetString("RES_12105"), h.Logo.cmbFormat.Text)
            ' Two colours: the colours, then runs alternating between them.
            Assert.Equal(New Byte() {255, 0, 0, 0, 0, 255, 4, 4, 4, 4}, File.ReadAllBytes(h.LogoFile()))

            ' Three colours take the other encoding: three runs of one pixel, each length followed
            ' by its red, green and blue bytes.
            h.Logo.cboSelFile.SelectedIndex = 1
            Assert.Equal(New Byte() {1, 255, 0, 0, 1, 0, 255, 0, 1, 0, 0, 255}, File.ReadAllBytes(h.LogoFile()))

            ' Each conversion frees the 1 MB of pixels it hands to logo.dll for a 512 x 512 image:
            ' twenty more conversions keep the memory in use within a few MB.
            h.Logo.cboSelFile.Items.Add(Harness.MakeImage("big.png", 512, 512, ImageFormat.Png))
            ' Collecting and waiting for finalizers first makes the working set show what is still
            ' held, not garbage waiting to be freed.
            Dim used As Func(Of Long) = Function()
                                            GC.Collect()
                                            GC.WaitForPendingFinalizers()
                                            Return Process.GetCurrentProcess().WorkingSet64
                                        End Function
            Dim before As Long
            ' Selecting 2 then 0 converts the 512 x 512 image and the two-colour one once per
            ' pass; the baseline is taken after the first pass so one-time allocations don't
            ' count.
            For i As Integer = 0 To 20
                h.Logo.cboSelFile.SelectedIndex = 2
                h.Logo.cboSelFile.SelectedIndex = 0
                If i = 0 Then before = used()
            Next
            ' Only growth past 10 MB fails; a shrink passes.
            Assert.InRange(used() - before, Long.MinValue, 10000000)
        End Using
    End Sub

    <Fact>
    Public Sub Preview_ShowsTheFileToSend_AndReportsAMissingOne()
        Dim fname As String = Harness.MakeImage("preview.png", 30, 20, ImageFormat.Png)
        Dim shown As New List(Of String)
        Using h As New Harness(history:={fname})
            ' Each preview window's file is recorded and the window closed, so the modal call
            ' returns.
            h.OnDialog = Sub(f)
                             shown.Add(CType(f, LogoPreviewForm).ViewFileName)
                             f.Close()
                         End Sub
            h.Logo.cboSelFile.SelectedIndex = 0
            ' The first preview shows the source as it is; after switching to conversion, the
            ' second shows the converted file.
            h.Logo.cmdPreview.PerformClick()
            h.Logo._optType_1.PerformClick()
            h.Logo.cmdPreview.PerformClick()
            Assert.Equal(New String() {fname, h.LogoFile()}, shown)

            File.Delete(h.LogoFile())
            ' With the file to send gone, the preview reports LOGO_ERR13 with the missing path on
            ' a second line.
            h.Logo.cmdPreview.PerformClick()
            Assert.Equal(New String() {Harness.Strings.GetString("LOGO_ERR13") & vbCrLf & h.LogoFile()}, h.Messages)
        End Using
    End Sub

    ''' <summary>
    ''' The interlace checks read the file's own bytes, also where its path has capitals.
    ''' </summary>
    <Fact>
    Public Sub InterlaceChecks_ReadTheFlagsOfPngAndGifFiles()
        Using h As New Harness()
            ' Each copy gets an upper-case extension, so the checks can't rest on a lower-case
            ' .png or .gif name.
            Assert.True(h.Logo.CheckInterlacePng(Harness.DataFile("interlaced.png", "Interlaced-Check.PNG")))
            Assert.False(h.Logo.CheckInterlacePng(Harness.DataFile("plain.png", "Plain-Check.PNG")))
            Assert.True(h.Logo.CheckInterlaceGif(Harness.DataFile("interlaced.gif", "Interlaced-Check.GIF")))
            ' Its frames follow an application and a graphic control extension.
            Assert.False(h.Logo.CheckInterlaceGif(Harness.DataFile("animated.gif", "Animated-Check.GIF")))
        End Using
    End Sub

End Class
