Imports System.IO

''' <summary>
''' Job 1, the start, and job 2, opening the logo dialog from the main window.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Main_RunsTheMainWindowUntilItCloses_AndRefusesASecondStart()
        Dim out As New StringWriter
        ' Console.Out is saved here so the Finally block can put it back; without that, later
        ' tests would keep writing into this StringWriter.
        Dim console0 As TextWriter = Console.Out
        Dim shown As Boolean = False
        ' Its Tick event fires on the message loop that the entry point runs, so it can close the
        ' main window and let the first Invoke return.
        Dim closer As New Timer

        ' The main window is closed as soon as it shows.
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If TypeOf f Is MainControlForm Then
                                            ' The window's visibility is recorded before closing,
                                            ' because the assertion after the run is the only
                                            ' proof that the window appeared.
                                            shown = f.Visible
                                            f.Close()
                                            ' The loop stops once the form is closed, because
                                            ' closing it changes the OpenForms collection being
                                            ' enumerated.
                                            Exit For
                                        End If
                                    Next
                                End Sub
        closer.Interval = 100
        closer.Start()
        Console.SetOut(out)
        Try
            GetType(MainControlForm).Assembly.EntryPoint.Invoke(Nothing, Nothing)
            ' A second run in the same process must print the refusal line, the third expected
            ' entry, instead of opening another window.
            GetType(MainControlForm).Assembly.EntryPoint.Invoke(Nothing, Nothing)
        Finally
            Console.SetOut(console0)
            closer.Dispose()
        End Try

        Assert.True(shown)
        ' RemoveEmptyEntries drops the empty piece left after the final newline, so exactly three
        ' lines are compared.
        Assert.Equal(New String() {"Welcome Virtual Remote Tool!", "Goodby!", "多重起動！"}, _
                     out.ToString().Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    <Fact>
    Public Sub LogoButton_OpensTheDialog_WithTheProfileAndOptions()
        ' The history entry should reach the file combo box, as the assertion on cboSelFile
        ' checks.
        Using h As New Harness(history:={"/pictures/a.png"})
            Assert.Same(h.Main, h.Logo.Owner)
            Assert.True(h.Logo.Visible)
            Assert.True(h.Logo.Profile.Func.SetLogo)
            Assert.Equal(New Object() {"/pictures/a.png"}, h.Logo.cboSelFile.Items.Cast(Of Object).ToArray())
            ' The default profile yields 10 formats; compare the 3 for a JPEG-only profile below.
            Assert.Equal(10, h.Logo.cmbFormat.Items.Count)
            ' Nothing to convert or send until an image loads.
            For Each c As Control In New Control() {h.Logo._optType_0, h.Logo._optType_1, h.Logo.cmbFormat, h.Logo.cmdPreview, h.Logo.cmdTrans}
                Assert.False(c.Enabled, c.Name)
            Next
            Assert.False(Harness.Control(Of Button)(h.Logo, "btnPasswordSettings").Visible)
            ' Every control lies inside the dialog, the picture box in its 262 x 200 place.
            For Each c As Control In h.Logo.Controls.Cast(Of Control).Concat(h.Logo.fraLogoProc.Controls.Cast(Of Control)) _
                                     .Concat(h.Logo.fraTransForm.Controls.Cast(Of Control))
                ' Controls inside a frame are checked against that frame's client area, because
                ' their Parent is the frame.
                Assert.True(c.Parent.ClientRectangle.Contains(c.Bounds), c.Name)
            Next
            Assert.Equal(New Rectangle(8, 44, 262, 200), Harness.Control(Of Control)(h.Logo, "LdView").Bounds)
        End Using
    End Sub

    <Fact>
    Public Sub Profile_SetsTheLogoButtonAndTheFormatList()
        Using h As New Harness(Sub(p) p.Func.LogoSupportImageType = ImageSupportType.Jpeg)
            Assert.Equal(New String() {"RES_12107", "RES_12108", "RES_12109"}.Select(Function(k) Harness.Strings.GetString(k)), _
                         h.Logo.cmbFormat.Items.Cast(Of Object).Select(Function(i) i.ToString()))
        End Using
        Using h As New Harness(Sub(p)
                                   p.Func.LogoSupportImageType = ImageSupportType.Jpeg
                                   p.Func.UseLogoRunLengthEncoding = True
                               End Sub)
            ' Turning on run-length encoding brings the list back to the same 10 entries as the
            ' default profile.
            Assert.Equal(10, h.Logo.cmbFormat.Items.Count)
        End Using
        ' With openLogo off, no dialog opens; the window built afterwards must show btnLogo
        ' disabled.
        Using h As New Harness(Sub(p) p.Func.SetLogo = False, openLogo:=False)
            Dim main As New MainControlForm
            Assert.False(main.Controls("btnLogo").Enabled)
            ' Disposed here because this window is never shown or closed.
            main.Dispose()
        End Using
    End Sub

End Class
