Imports System.Drawing.Imaging
Imports System.IO

''' <summary>
''' Jobs 9 to 13: what the main window does for the logo dialog, and what it keeps between runs.
''' </summary>
Public Class MainWindowTests

    ''' <summary>
    ''' The path where the Projector class wrote a received item.
    ''' </summary>
    Private Shared Function Received(ByVal name As String) As String
        Return Path.Combine(Projector.Folder, name)
    End Function

    <Fact>
    Public Sub Transfer_SendsTheFileToTheProjector_WhileTheDialogWaits()
        Dim fname As String = Harness.MakeImage("send.bmp", 40, 30, ImageFormat.Bmp)
        ' Earlier runs' output is removed, so the files read below come from this transfer.
        If Directory.Exists(Projector.Folder) Then
            Directory.Delete(Projector.Folder, True)
        End If
        Using h As New Harness(history:={fname})
            h.Logo.cboSelFile.SelectedIndex = 0
            h.Logo.cmdTrans.PerformClick()
            ' Until the projector has it, the dialog is disabled and won't close.
            Assert.False(h.Logo.Enabled)
            ' Both close requests must be refused while the send is under way.
            h.Logo.Close()
            h.Main.Close()
            Assert.True(h.Logo.Visible AndAlso h.Main.Visible)
            ' WaitFor pumps messages until the dialog is enabled again, failing after 10 seconds.
            h.WaitFor(Function() h.Logo.Enabled)

            ' This 40 x 30 BMP went as it is, so the projector got the file's bytes unchanged,
            ' with its size and the run-length flag beside them.
            Assert.Equal(File.ReadAllBytes(fname), File.ReadAllBytes(Received("logo.bin")))
            Assert.Equal("width=40" & vbLf & "height=30" & vbLf & "runlength=False" & vbLf, File.ReadAllText(Received("logo.txt")))
            Assert.Equal(New String() {Harness.Strings.GetString("MainLogoSent")}, h.Messages)
        End Using
    End Sub

    ''' <summary>
    ''' Nothing is sent past the size limit, nor in a format the projector does not take.
    ''' </summary>
    <Fact>
    Public Sub Transfer_RefusesAFileTooLargeOrOfAFormatTheProjectorLacks()
        ' 72054 bytes, past the 64k limit of 65532.
        Dim large As String = Harness.MakeImage("toolarge.bmp", 200, 120, ImageFormat.Bmp)
        Using h As New Harness(Sub(p) p.SubFunc.LogoSupportImageSize = LogoSupportImageSize.SizeLimit64k, {large})
            h.Logo.cboSelFile.SelectedIndex = 0
            h.Logo.cmdTrans.PerformClick()
            ' The refusal names the limit on a second line, and the dialog stays enabled, as
            ' nothing is pending.
            Assert.Equal(New String() {Harness.Strings.GetString("LOGO_ERR17") & vbCrLf & "65532"}, h.Messages)
            Assert.True(h.Logo.Enabled)
        End Using

        Dim small As String = Harness.MakeImage("small.bmp", 40, 30, ImageFormat.Bmp)
        Using h As New Harness(Sub(p) p.Func.LogoSupportImageType = ImageSupportType.Bmp, {small})
            h.Logo.cboSelFile.SelectedIndex = 0
            h.Logo._optType_1.PerformClick()
            ' Each refusal key pairs by position with a format entry: RES_12114 with RES_12107,
            ' RES_12115 with RES_12110, RES_12116 with RES_12112; Choose counts from 1, hence the
            ' + 1.
            For Each key As String In New String() {"RES_12114", "RES_12115", "RES_12116"}
                ' Cleared on each pass, so each assert sees only that transfer's message.
                h.Messages.Clear()
                h.Logo.cmbFormat.SelectedIndex = h.Logo.cmbFormat.FindStringExact(Harness.Strings.GetString( _
                    CStr(Choose(Array.IndexOf(New String() {"RES_12114", "RES_12115", "RES_12116"}, key) + 1, "RES_12107", "RES_12110", "RES_12112"))))
                h.Logo.cmdTrans.PerformClick()
                Assert.Equal(New String() {Harness.Strings.GetString(key)}, h.Messages)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' What the projector takes by LogoSupportImageType: BMP, JPEG, PNG, GIF.
    ''' </summary>
    <Fact>
    Public Sub SupportChecks_FollowTheProfilesImageType()
        ' Keys are profile image types; the letters give T or F for BMP, JPEG, PNG and GIF in that
        ' order, so type 2 takes all four and type 3 only JPEG.
        Dim expected As New Dictionary(Of Integer, String) From {{0, "TFFF"}, {1, "TTFF"}, {2, "TTTT"}, {3, "FTFF"}}
        For Each type As Integer In expected.Keys
            Using h As New Harness(Sub(p) p.Func.LogoSupportImageType = type)
                Assert.Equal(expected(type), String.Concat(New Boolean() {h.Logo.IsPjSupportBMP(), h.Logo.IsPjSupportJPEG(), _
                                                           h.Logo.IsPjSupportPNG(), h.Logo.IsPjSupportGIF()}.Select(Function(b) If(b, "T", "F"))))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub Help_OpensTheLogoTopicOfTheShippedHelpFile()
        ' A shell script is set as the help viewer; it writes its arguments to viewer.txt, so the
        ' test can read what the program asked it to show.
        Dim viewer As String = Path.Combine(Harness.WorkDir, "viewer.sh")
        Dim shown As String = Path.Combine(Harness.WorkDir, "viewer.txt")
        File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "echo ""$@"" > " & shown & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & viewer).WaitForExit()
        ' A previous run's output is removed, so WaitFor passes only on this run's call.
        File.Delete(shown)
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", viewer)
        Try
            Using h As New Harness()
                h.Logo.cmdHelp.PerformClick()
                h.WaitFor(Function() File.Exists(shown) AndAlso File.ReadAllText(shown) <> "")
            End Using
        Finally
            ' Reset in Finally so later tests don't start the script.
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", Nothing)
        End Try
        Dim helpFile As String = Path.Combine(Harness.AppDir, MainControlForm.HELP_FILE)
        ' The viewer got the help file as a file URI with the #logo fragment, and the help file
        ' holds an element with that id.
        Assert.Equal(New Uri(helpFile).AbsoluteUri & "#logo", File.ReadAllText(shown).Trim())
        Assert.Contains("id=""logo""", File.ReadAllText(helpFile))
    End Sub

    <Fact>
    Public Sub LogoPassword_IsAskedForAndHandedToTheProjector()
        ' Nothing means the password dialog is cancelled; a string means it is typed in and
        ' accepted.
        Dim answer As String = Nothing
        Directory.CreateDirectory(Projector.Folder)
        File.Delete(Received("password.txt"))
        Using h As New Harness(Sub(p) p.Func.LogoPasswordSettings = True)
            Dim button As Button = Harness.Control(Of Button)(h.Logo, "btnPasswordSettings")
            Assert.True(button.Visible)
            h.OnDialog = Sub(f)
                             If answer Is Nothing Then
                                 f.CancelButton.PerformClick()
                             Else
                                 f.Controls.OfType(Of TextBox)().First().Text = answer
                                 CType(f.AcceptButton, Button).PerformClick()
                             End If
                         End Sub
            button.PerformClick()
            ' Cancelling sends nothing; an empty password, even accepted, also sends nothing and
            ' shows no message.
            Assert.False(File.Exists(Received("password.txt")))
            answer = ""
            button.PerformClick()
            Assert.False(File.Exists(Received("password.txt")))
            Assert.Empty(h.Messages)

            answer = "1234"
            button.PerformClick()
            ' A non-empty password is written as given, and MainLogoPasswordSet is reported once.
            Assert.Equal("1234", File.ReadAllText(Received("password.txt")))
            Assert.Equal(New String() {Harness.Strings.GetString("MainLogoPasswordSet")}, h.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Close_KeepsTheHistoryForTheNextStart()
        Dim first As String = Harness.MakeImage("first.png", 20, 20, ImageFormat.Png)
        Dim second As String = Harness.MakeImage("second.png", 20, 20, ImageFormat.Png)
        Using h As New Harness()
            h.Open(first)
            ' Cancel closes the dialog and the main window then owns no forms, so the button opens
            ' a fresh dialog.
            h.Logo.cmdCancel.PerformClick()
            Assert.Empty(h.Main.OwnedForms)
            CType(h.Main.Controls("btnLogo"), Button).PerformClick()
            h.Logo = CType(h.Main.OwnedForms(0), LogoForm)
            h.Open(second)
            ' Closing the main window closes the dialog first.
            h.Main.Close()
            Assert.False(h.Main.Visible)
        End Using
        ' Load reads the options file written on close; the open folder kept is the work folder
        ' both files came from.
        Dim kept As New AppControlInfo
        kept.Load()
        Assert.Equal(Harness.WorkDir, kept.AppOption.Hist.LogoFileOpenPath)

        ' The next start: the main window reads the options file again.
        Dim main As New MainControlForm
        main.Show()
        CType(main.Controls("btnLogo"), Button).PerformClick()
        Dim logo As LogoForm = CType(main.OwnedForms(0), LogoForm)
        ' The new start lists second above first, newest first, from the saved history.
        Assert.Equal(New Object() {second, first}, logo.cboSelFile.Items.Cast(Of Object).ToArray())
        Assert.Equal(Harness.WorkDir, logo.LogoFileOpenPath)
        main.Close()
        main.Dispose()
    End Sub

End Class
