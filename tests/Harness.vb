Imports System.Drawing.Imaging
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Xml.Serialization

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the main window with the shipped profile changed as a test asks, opens the logo dialog
''' with its button, and answers the modal windows the program shows: message boxes are recorded
''' and closed, the file dialog is given FileToOpen, and any other dialog goes to OnDialog.
''' </summary>
Public Class Harness
    Implements IDisposable

    Public Shared ReadOnly AppDir As String = Path.GetDirectoryName(GetType(MainControlForm).Assembly.Location)
    Public Shared ReadOnly WorkDir As String = Path.Combine(Path.GetTempPath(), "vrt-tests")
    Public Shared ReadOnly Strings As New ResourceAccess("VirtualRemoteTool")
    Private Shared ReadOnly s_Profile As Byte() = File.ReadAllBytes(Path.Combine(AppDir, MainControlForm.PROFILE_FILE))

    Public Main As MainControlForm
    Public Logo As LogoForm
    Public Messages As New List(Of String)
    Public FileToOpen As String
    Public OnDialog As Action(Of Form)
    Private WithEvents m_Timer As New System.Windows.Forms.Timer
    Private m_DialogTicks As Integer = 0

    Shared Sub New()
        ' The options file goes under this folder instead of the user's.
        Directory.CreateDirectory(WorkDir)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", WorkDir)
    End Sub

    Public Sub New(Optional ByVal profile As Action(Of ProfileModel) = Nothing, Optional ByVal history As String() = Nothing, _
                   Optional ByVal openLogo As Boolean = True)
        Dim serializer As New XmlSerializer(GetType(ProfileSetting))
        Dim setting As ProfileSetting = CType(serializer.Deserialize(New MemoryStream(s_Profile)), ProfileSetting)
        If profile IsNot Nothing Then
            profile(setting.Setting(0))
        End If
        Using fs As New FileStream(Path.Combine(AppDir, MainControlForm.PROFILE_FILE), FileMode.Create)
            serializer.Serialize(fs, setting)
        End Using
        ' The history as the last run kept it.
        Dim options As New AppControlInfo
        For i As Integer = 1 To If(history Is Nothing, 0, history.Length)
            options.AppOption.Hist.SetLogoImgFile(i, history(i - 1))
        Next
        options.AppOption.Hist.LogoSelCnt = If(history Is Nothing, 0, history.Length)
        options.Save()
        m_Timer.Interval = 50
        m_Timer.Start()
        If openLogo Then
            Main = New MainControlForm
            Main.Show()
            CType(Main.Controls("btnLogo"), Button).PerformClick()
            Logo = CType(Main.OwnedForms(0), LogoForm)
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Opens the file with the dialog's Open button, as a user picks it in the file dialog.
    ''' </summary>
    Public Sub Open(ByVal fname As String)
        FileToOpen = fname
        Logo.cmdOpen.PerformClick()
        FileToOpen = Nothing
    End Sub

    ''' <summary>
    ''' A copy of a test file from data/ in the work folder, under the given name.
    ''' </summary>
    Public Shared Function DataFile(ByVal name As String, Optional ByVal asName As String = Nothing) As String
        Dim fname As String = Path.Combine(WorkDir, If(asName, name))
        File.Copy(Path.Combine(AppDir, "data", name), fname, True)
        Return fname
    End Function

    Public Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until As DateTime = DateTime.Now.AddSeconds(10)
        Do While Not condition() AndAlso DateTime.Now < until
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Assert.True(condition())
    End Sub

    Public Shared Function Control(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' The file the dialog will send, as GetLogoFName gives it.
    ''' </summary>
    Public Function LogoFile() As String
        Return CStr(GetType(LogoForm).GetMethod("GetLogoFName", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Logo, Nothing))
    End Function

    ''' <summary>
    ''' A test image: w x h, the left half in one colour and the right half in another.
    ''' </summary>
    Public Shared Function MakeImage(ByVal name As String, ByVal w As Integer, ByVal h As Integer, ByVal format As ImageFormat, _
                                     Optional ByVal left As Color = Nothing, Optional ByVal right As Color = Nothing) As String
        Dim fname As String = Path.Combine(WorkDir, name)
        Using bmp As New Bitmap(w, h, PixelFormat.Format24bppRgb)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(If(left.IsEmpty, Color.Red, left))
                g.FillRectangle(New SolidBrush(If(right.IsEmpty, Color.Blue, right)), w \ 2, 0, w - w \ 2, h)
            End Using
            bmp.Save(fname, format)
        End Using
        Return fname
    End Function

    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.Close()
            ElseIf f.GetType().Name = "DialogForm" AndAlso f.Visible AndAlso FileToOpen IsNot Nothing Then
                ' Mono's file dialog hangs when it closes while it still makes thumbnails.
                m_DialogTicks += 1
                If m_DialogTicks < 10 Then
                    Continue For
                End If
                m_DialogTicks = 0
                CType(FileDialogPart("fileNameComboBox"), ComboBox).Text = FileToOpen
                FileToOpen = Nothing
                CType(FileDialogPart("openSaveButton"), Button).PerformClick()
            ElseIf f.Modal AndAlso f.Visible AndAlso OnDialog IsNot Nothing AndAlso f.GetType().Name <> "DialogForm" Then
                OnDialog(f)
            End If
        Next
    End Sub

    Private Function FileDialogPart(ByVal name As String) As Object
        Return GetType(FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Logo.dlgLogoOpen)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Main IsNot Nothing Then
            Main.Close()
            Main.Dispose()
        End If
        m_Timer.Dispose()
        File.WriteAllBytes(Path.Combine(AppDir, MainControlForm.PROFILE_FILE), s_Profile)
    End Sub

End Class
