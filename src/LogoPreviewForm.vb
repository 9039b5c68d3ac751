Imports System.IO

''' <summary>
''' Shows an image file at its own size. The file is read into memory, so it is not held open.
''' </summary>
Public Class LogoPreviewForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be set before the form is shown, because the Load handler reads the file at this path
    ''' and takes its title from it.
    ''' </summary>
    Private m_ViewFileName As String
    Private m_Picture As New PictureBox

    Public Property ViewFileName() As String
        Get
            Return m_ViewFileName
        End Get
        Set(ByVal Value As String)
            m_ViewFileName = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        ' With AutoScroll, scroll bars appear whenever the auto-sized picture is larger than the
        ' client area set in Load.
        Me.AutoScroll = True
        m_Picture.SizeMode = PictureBoxSizeMode.AutoSize
        Me.Controls.Add(m_Picture)
    End Sub

    Private Sub LogoPreviewForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim area As Rectangle = Screen.FromControl(Me).WorkingArea

        Me.Text = Path.GetFileName(ViewFileName)
        m_Picture.Image = New Bitmap(New MemoryStream(File.ReadAllBytes(ViewFileName)))
        ' The window is kept to at most three quarters of the screen's working area; for example,
        ' a 2000 x 500 image on a 1920 x 1080 area gives a 1440 x 500 client area with a
        ' horizontal scroll bar.
        Me.ClientSize = New Size(Math.Min(m_Picture.Width, area.Width * 3 \ 4), Math.Min(m_Picture.Height, area.Height * 3 \ 4))
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The bitmap made in Load belongs to this form and is freed with it; a form that never
        ' loaded has no image, hence the check.
        If disposing AndAlso m_Picture.Image IsNot Nothing Then
            m_Picture.Image.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
