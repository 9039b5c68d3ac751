Imports System.IO
Imports System.Threading
Imports System.Xml.Serialization

''' <summary>
''' The main window. It loads the profile that ships beside the program and the options kept
''' between runs, opens the logo dialog, and carries out the dialog's requests with the projector.
''' </summary>
Public Class MainControlForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opened in the folder of the executing assembly, as AppPath finds it, not in the working
    ''' directory.
    ''' </summary>
    Public Const PROFILE_FILE As String = "Profile.xml"
    Public Const HELP_FILE As String = "VirtualRemoteTool.html"

    Private WithEvents btnLogo As New Button
    ''' <summary>
    ''' Nothing while no logo dialog is open; the click handler and the FormClosed handler keep it
    ''' so that at most one dialog exists.
    ''' </summary>
    Private WithEvents m_LogoForm As LogoForm = Nothing
    Private m_Profile As ProfileModel
    Private m_AppCtlInf As New AppControlInfo
    Private m_Projector As New Projector
    ''' <summary>
    ''' Set for every projector call, transfer or password; the dialog reads it back through the
    ''' ProcessingStatus event.
    ''' </summary>
    Private m_Processing As Boolean = False
    ''' <summary>
    ''' Set only while a logo transfer runs; the dialog reads it through LogoTransProcessingStatus.
    ''' </summary>
    Private m_LogoTransProcessing As Boolean = False
    Private m_Resources As New ResourceAccess("VirtualRemoteTool")

    Public Sub New()
        MyBase.New()
        Dim setting As ProfileSetting

        ' A missing or unreadable profile throws here, so the main window cannot be built without
        ' it.
        Using fs As New FileStream(Path.Combine(AppPath(), PROFILE_FILE), FileMode.Open, FileAccess.Read)
            setting = CType(New XmlSerializer(GetType(ProfileSetting)).Deserialize(fs), ProfileSetting)
        End Using
        ' Only the first setting of the file is used; a file with no settings throws here.
        m_Profile = setting.Setting(0)
        ' Keeps the default options when no options file exists yet, or when it cannot be
        ' deserialized.
        m_AppCtlInf.Load()

        Me.Text = m_Resources.GetString("CommonAppName")
        ' The font size string is parsed with the current culture, so the resource must be written
        ' in that culture's number format.
        Me.Font = New Font(m_Resources.GetString("CommonFontName"), Single.Parse(m_Resources.GetString("CommonFontSize")), FontStyle.Regular)
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.ClientSize = New Size(260, 72)
        btnLogo.Name = "btnLogo"
        btnLogo.Text = m_Resources.GetString("MainLogo")
        btnLogo.SetBounds(20, 20, 220, 32)
        ' Logo upload is offered only where the profile says the projector takes it.
        btnLogo.Enabled = m_Profile.Func.SetLogo
        Me.Controls.Add(btnLogo)
    End Sub

    Private Shared Function AppPath() As String
        Return Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    Private Sub btnLogo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogo.Click
        If m_LogoForm IsNot Nothing Then
            ' A second click brings the open dialog forward instead of making another.
            m_LogoForm.Activate()
            Exit Sub
        End If
        m_LogoForm = New LogoForm
        m_LogoForm.Profile = m_Profile
        m_LogoForm.AppCtlInf = m_AppCtlInf
        ' Shown modeless and owned by the main window, so the main window stays usable.
        m_LogoForm.Show(Me)
    End Sub

    ''' <summary>
    ''' The dialog has put its history into the options on closing; they are kept for the next run.
    ''' </summary>
    Private Sub m_LogoForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles m_LogoForm.FormClosed
        ' Saved before the dialog is disposed, since the dialog put its history into the options
        ' while closing.
        m_AppCtlInf.Save()
        m_LogoForm.Dispose()
        m_LogoForm = Nothing
    End Sub

    ''' <summary>
    ''' The dialog closes first, so that its history is kept; while it refuses (during a transfer),
    ''' the main window stays open too.
    ''' </summary>
    Private Sub MainControlForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        If m_LogoForm IsNot Nothing Then
            m_LogoForm.Close()
        End If
        ' Close can be refused by the dialog; only if it really closed has the FormClosed handler
        ' set the field to Nothing, so a field still set means the dialog stayed open.
        If m_LogoForm IsNot Nothing Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The dialog raises this with a ByRef flag and reads back the value written here.
    ''' </summary>
    Private Sub m_LogoForm_ProcessingStatus(ByRef Status As Boolean) Handles m_LogoForm.ProcessingStatus
        Status = m_Processing
    End Sub

    Private Sub m_LogoForm_LogoTransProcessingStatus(ByRef Status As Boolean) Handles m_LogoForm.LogoTransProcessingStatus
        Status = m_LogoTransProcessing
    End Sub

    Private Sub m_LogoForm_VRTUserAction(ByVal sender As Object, ByVal e As VRTActionEventArgs) Handles m_LogoForm.VRTUserAction
        Select Case e.UserAction
            Case VRTActionEventArgs.Action.LogoTransExecute
                LogoTransExecute(CType(e.Param, LogoActionEventArgs))
            Case VRTActionEventArgs.Action.ViewHelp
                ' The help page beside the program is opened as a file URI with the request's
                ' parameter as its fragment, for example VirtualRemoteTool.html#Logo for a
                ' parameter of "Logo".
                Help.ShowHelp(m_LogoForm, New Uri(Path.Combine(AppPath(), HELP_FILE)).AbsoluteUri & "#" & CStr(e.Param))
            Case VRTActionEventArgs.Action.ViewLogoPasswordSettings
                LogoPasswordSettings()
        End Select
    End Sub

    ''' <summary>
    ''' Sends the logo to the projector on a thread of its own; the dialog is disabled, and says it
    ''' is busy, until LogoTransDone.
    ''' </summary>
    Private Sub LogoTransExecute(ByVal param As LogoActionEventArgs)
        ' The file is read on the UI thread before any flag is set, so a read failure throws here
        ' and leaves the dialog enabled.
        Dim data As Byte() = File.ReadAllBytes(param.ImageFile)

        m_Processing = True
        m_LogoTransProcessing = True
        ' Flags are set and the dialog disabled before the thread starts, so the dialog cannot ask
        ' for a second transfer meanwhile.
        m_LogoForm.ChangeLogoTransProc(True)
        Dim worker As New Thread( _
            Sub()
                Dim sent As Boolean = False
                Try
                    ' Any exception from the projector is caught and leaves sent False, so
                    ' LogoTransDone still runs and re-enables the dialog.
                    sent = m_Projector.SendLogo(data, param.BitmapWidth, param.BitmapHeight, param.RunLengthEncoding)
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
                ' BeginInvoke moves the finish back onto the UI thread, because LogoTransDone
                ' touches controls and the flags the dialog reads.
                Me.BeginInvoke(New Action(Of Boolean)(AddressOf LogoTransDone), sent)
            End Sub)
        worker.Start()
    End Sub

    Private Sub LogoTransDone(ByVal sent As Boolean)
        ' The dialog is enabled again before the message box, which is owned by the dialog.
        m_LogoForm.ChangeLogoTransProc(False)
        m_LogoTransProcessing = False
        m_Processing = False
        MessageBox.Show(m_LogoForm, m_Resources.GetString(If(sent, "MainLogoSent", "MainLogoNotSent")), _
                        m_Resources.GetString("CommonAppName"), MessageBoxButtons.OK, _
                        If(sent, MessageBoxIcon.Information, MessageBoxIcon.Exclamation))
    End Sub

    ''' <summary>
    ''' Asks for the logo password and hands it to the projector; an empty answer or Cancel changes
    ''' nothing.
    ''' </summary>
    Private Sub LogoPasswordSettings()
        Dim dlg As New Form
        Dim lbl As New Label
        Dim txt As New TextBox
        Dim btnOK As New Button
        Dim btnCancel As New Button
        Dim password As String
        Dim sent As Boolean

        dlg.Text = m_Resources.GetString("CommonAppName")
        dlg.FormBorderStyle = FormBorderStyle.FixedDialog
        dlg.MaximizeBox = False
        dlg.MinimizeBox = False
        dlg.ShowInTaskbar = False
        dlg.StartPosition = FormStartPosition.CenterParent
        dlg.ClientSize = New Size(280, 100)
        lbl.Text = m_Resources.GetString("MainLogoPassword")
        lbl.SetBounds(12, 12, 256, 20)
        txt.UseSystemPasswordChar = True
        txt.SetBounds(12, 36, 256, 22)
        btnOK.Text = m_Resources.GetString("MainOK")
        btnOK.DialogResult = DialogResult.OK
        btnOK.SetBounds(112, 66, 75, 24)
        btnCancel.Text = m_Resources.GetString("MainCancel")
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.SetBounds(193, 66, 75, 24)
        dlg.Controls.AddRange(New Control() {lbl, txt, btnOK, btnCancel})
        dlg.AcceptButton = btnOK
        dlg.CancelButton = btnCancel

        password = ""
        ' The password is taken only on OK; Cancel or closing the box leaves it empty.
        If dlg.ShowDialog(m_LogoForm) = DialogResult.OK Then
            password = txt.Text
        End If
        dlg.Dispose()
        ' An empty password, from Cancel or an empty box, returns without calling the projector.
        If password = "" Then
            Exit Sub
        End If

        m_Processing = True
        ' This call runs on the UI thread, so neither window responds until the projector answers;
        ' m_Processing is set only around it.
        sent = m_Projector.SetLogoPassword(password)
        m_Processing = False
        MessageBox.Show(m_LogoForm, m_Resources.GetString(If(sent, "MainLogoPasswordSet", "MainLogoPasswordNotSet")), _
                        m_Resources.GetString("CommonAppName"), MessageBoxButtons.OK, _
                        If(sent, MessageBoxIcon.Information, MessageBoxIcon.Exclamation))
    End Sub

End Class
